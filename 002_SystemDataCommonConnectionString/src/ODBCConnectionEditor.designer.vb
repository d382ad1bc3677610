<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ODBCConnectionEditor
    Inherits ConnectionEditorBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ODBCConnectionEditor))
        Me.DSNLessTabPage = New System.Windows.Forms.TabPage()
        Me.DriversCombo = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BuildButton = New System.Windows.Forms.Button()
        Me.CnnStrTextBox = New System.Windows.Forms.TextBox()
        Me.DSNTabPage = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.UserNameTextBox = New System.Windows.Forms.TextBox()
        Me.DSNCombo = New System.Windows.Forms.ComboBox()
        Me.RefreshDSNButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.BuildDSNButton = New System.Windows.Forms.Button()
        Me.CnnStrDSNTextBox = New System.Windows.Forms.TextBox()
        Me.CnnStrLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.PlusMinusImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.DSNLessTabPage.SuspendLayout()
        Me.DSNTabPage.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'DSNLessTabPage
        '
        Me.DSNLessTabPage.Controls.Add(Me.DriversCombo)
        Me.DSNLessTabPage.Controls.Add(Me.Label7)
        Me.DSNLessTabPage.Controls.Add(Me.BuildButton)
        Me.DSNLessTabPage.Controls.Add(Me.CnnStrTextBox)
        Me.DSNLessTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DSNLessTabPage.Name = "DSNLessTabPage"
        Me.DSNLessTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DSNLessTabPage.Size = New System.Drawing.Size(337, 213)
        Me.DSNLessTabPage.TabIndex = 1
        Me.DSNLessTabPage.Text = "DSN Less Connection"
        Me.DSNLessTabPage.UseVisualStyleBackColor = True
        '
        'DriversCombo
        '
        Me.DriversCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DriversCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DriversCombo.FormattingEnabled = True
        Me.DriversCombo.Location = New System.Drawing.Point(53, 5)
        Me.DriversCombo.Name = "DriversCombo"
        Me.DriversCombo.Size = New System.Drawing.Size(186, 21)
        Me.DriversCombo.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Drivers:"
        '
        'BuildButton
        '
        Me.BuildButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BuildButton.Location = New System.Drawing.Point(245, 4)
        Me.BuildButton.Name = "BuildButton"
        Me.BuildButton.Size = New System.Drawing.Size(75, 23)
        Me.BuildButton.TabIndex = 1
        Me.BuildButton.Text = "Build..."
        Me.BuildButton.UseVisualStyleBackColor = True
        '
        'CnnStrTextBox
        '
        Me.CnnStrTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CnnStrTextBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CnnStrTextBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CnnStrTextBox.Location = New System.Drawing.Point(6, 32)
        Me.CnnStrTextBox.Multiline = True
        Me.CnnStrTextBox.Name = "CnnStrTextBox"
        Me.CnnStrTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.CnnStrTextBox.Size = New System.Drawing.Size(314, 172)
        Me.CnnStrTextBox.TabIndex = 2
        '
        'DSNTabPage
        '
        Me.DSNTabPage.Controls.Add(Me.TableLayoutPanel1)
        Me.DSNTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DSNTabPage.Name = "DSNTabPage"
        Me.DSNTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DSNTabPage.Size = New System.Drawing.Size(337, 213)
        Me.DSNTabPage.TabIndex = 0
        Me.DSNTabPage.Text = "DSN Connection"
        Me.DSNTabPage.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.UserNameTextBox, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DSNCombo, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.RefreshDSNButton, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.PasswordTextBox, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.BuildDSNButton, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CnnStrDSNTextBox, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CnnStrLinkLabel, 1, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(331, 207)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'UserNameTextBox
        '
        Me.UserNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.UserNameTextBox, 2)
        Me.UserNameTextBox.Location = New System.Drawing.Point(71, 32)
        Me.UserNameTextBox.Name = "UserNameTextBox"
        Me.UserNameTextBox.Size = New System.Drawing.Size(237, 20)
        Me.UserNameTextBox.TabIndex = 1
        '
        'DSNCombo
        '
        Me.DSNCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DSNCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DSNCombo.FormattingEnabled = True
        Me.DSNCombo.Location = New System.Drawing.Point(71, 3)
        Me.DSNCombo.Name = "DSNCombo"
        Me.DSNCombo.Size = New System.Drawing.Size(169, 21)
        Me.DSNCombo.TabIndex = 0
        '
        'RefreshDSNButton
        '
        Me.RefreshDSNButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefreshDSNButton.Location = New System.Drawing.Point(246, 3)
        Me.RefreshDSNButton.Name = "RefreshDSNButton"
        Me.RefreshDSNButton.Size = New System.Drawing.Size(62, 23)
        Me.RefreshDSNButton.TabIndex = 4
        Me.RefreshDSNButton.TabStop = False
        Me.RefreshDSNButton.Text = "Refresh"
        Me.RefreshDSNButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 29)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "DSN:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(3, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 26)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "User:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(3, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 26)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Password:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.PasswordTextBox, 2)
        Me.PasswordTextBox.Location = New System.Drawing.Point(71, 58)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(237, 20)
        Me.PasswordTextBox.TabIndex = 2
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'BuildDSNButton
        '
        Me.BuildDSNButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BuildDSNButton.Location = New System.Drawing.Point(246, 84)
        Me.BuildDSNButton.Name = "BuildDSNButton"
        Me.BuildDSNButton.Size = New System.Drawing.Size(62, 20)
        Me.BuildDSNButton.TabIndex = 3
        Me.BuildDSNButton.TabStop = False
        Me.BuildDSNButton.Text = "Build..."
        Me.BuildDSNButton.UseVisualStyleBackColor = True
        '
        'CnnStrDSNTextBox
        '
        Me.CnnStrDSNTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.CnnStrDSNTextBox, 3)
        Me.CnnStrDSNTextBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CnnStrDSNTextBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CnnStrDSNTextBox.Location = New System.Drawing.Point(3, 110)
        Me.CnnStrDSNTextBox.Multiline = True
        Me.CnnStrDSNTextBox.Name = "CnnStrDSNTextBox"
        Me.CnnStrDSNTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.CnnStrDSNTextBox.Size = New System.Drawing.Size(305, 79)
        Me.CnnStrDSNTextBox.TabIndex = 3
        Me.CnnStrDSNTextBox.Visible = False
        '
        'CnnStrLinkLabel
        '
        Me.CnnStrLinkLabel.ActiveLinkColor = System.Drawing.Color.OrangeRed
        Me.CnnStrLinkLabel.AutoSize = True
        Me.CnnStrLinkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CnnStrLinkLabel.Font = New System.Drawing.Font("Trebuchet MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CnnStrLinkLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CnnStrLinkLabel.ImageIndex = 0
        Me.CnnStrLinkLabel.ImageList = Me.PlusMinusImageList
        Me.CnnStrLinkLabel.LinkArea = New System.Windows.Forms.LinkArea(3, 20)
        Me.CnnStrLinkLabel.LinkColor = System.Drawing.Color.DodgerBlue
        Me.CnnStrLinkLabel.Location = New System.Drawing.Point(71, 81)
        Me.CnnStrLinkLabel.Name = "CnnStrLinkLabel"
        Me.CnnStrLinkLabel.Size = New System.Drawing.Size(169, 26)
        Me.CnnStrLinkLabel.TabIndex = 4
        Me.CnnStrLinkLabel.TabStop = True
        Me.CnnStrLinkLabel.Text = "   Connection String"
        Me.CnnStrLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CnnStrLinkLabel.UseCompatibleTextRendering = True
        Me.CnnStrLinkLabel.VisitedLinkColor = System.Drawing.Color.CornflowerBlue
        '
        'PlusMinusImageList
        '
        Me.PlusMinusImageList.ImageStream = CType(resources.GetObject("PlusMinusImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PlusMinusImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PlusMinusImageList.Images.SetKeyName(0, "Plus9.png")
        Me.PlusMinusImageList.Images.SetKeyName(1, "Minus9.png")
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.DSNTabPage)
        Me.MainTabControl.Controls.Add(Me.DSNLessTabPage)
        Me.MainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabControl.Location = New System.Drawing.Point(0, 0)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(345, 239)
        Me.MainTabControl.TabIndex = 0
        '
        'ODBCConnectionEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.MainTabControl)
        Me.Name = "ODBCConnectionEditor"
        Me.Size = New System.Drawing.Size(345, 239)
        Me.DSNLessTabPage.ResumeLayout(False)
        Me.DSNLessTabPage.PerformLayout()
        Me.DSNTabPage.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.MainTabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DSNLessTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DriversCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents BuildButton As System.Windows.Forms.Button
    Friend WithEvents CnnStrTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DSNTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents UserNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DSNCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RefreshDSNButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BuildDSNButton As System.Windows.Forms.Button
    Friend WithEvents CnnStrDSNTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents CnnStrLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents PlusMinusImageList As System.Windows.Forms.ImageList
End Class
