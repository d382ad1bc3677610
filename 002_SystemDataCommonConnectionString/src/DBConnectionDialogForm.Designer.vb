<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBConnectionDialogForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DBConnectionDialogForm))
        Me.BodyPanel = New System.Windows.Forms.Panel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.BottomPanel = New System.Windows.Forms.Panel
        Me.pic_DatabaseStatusFault = New System.Windows.Forms.PictureBox
        Me.pic_DatabaseStatusOK = New System.Windows.Forms.PictureBox
        Me.PropertiesButton = New System.Windows.Forms.Button
        Me.TestConnectionButton = New System.Windows.Forms.Button
        Me.BottomPanel.SuspendLayout()
        CType(Me.pic_DatabaseStatusFault, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_DatabaseStatusOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BodyPanel
        '
        Me.BodyPanel.BackColor = System.Drawing.Color.White
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(0, 38)
        Me.BodyPanel.Name = "BodyPanel"
        Me.BodyPanel.Size = New System.Drawing.Size(419, 256)
        Me.BodyPanel.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(276, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(349, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "Cancel"
        '
        'TopPanel
        '
        Me.TopPanel.BackgroundImage = CType(resources.GetObject("TopPanel.BackgroundImage"), System.Drawing.Image)
        Me.TopPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(419, 38)
        Me.TopPanel.TabIndex = 2
        '
        'BottomPanel
        '
        Me.BottomPanel.BackgroundImage = My.Resources.Resources.skin
        Me.BottomPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BottomPanel.Controls.Add(Me.pic_DatabaseStatusFault)
        Me.BottomPanel.Controls.Add(Me.pic_DatabaseStatusOK)
        Me.BottomPanel.Controls.Add(Me.PropertiesButton)
        Me.BottomPanel.Controls.Add(Me.TestConnectionButton)
        Me.BottomPanel.Controls.Add(Me.Cancel_Button)
        Me.BottomPanel.Controls.Add(Me.OK_Button)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 294)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(419, 31)
        Me.BottomPanel.TabIndex = 1
        '
        'pic_DatabaseStatusFault
        '
        Me.pic_DatabaseStatusFault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pic_DatabaseStatusFault.BackColor = System.Drawing.Color.Transparent
        Me.pic_DatabaseStatusFault.Image = My.Resources.Resources.redDot
        Me.pic_DatabaseStatusFault.Location = New System.Drawing.Point(187, 3)
        Me.pic_DatabaseStatusFault.Name = "pic_DatabaseStatusFault"
        Me.pic_DatabaseStatusFault.Size = New System.Drawing.Size(25, 25)
        Me.pic_DatabaseStatusFault.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic_DatabaseStatusFault.TabIndex = 9
        Me.pic_DatabaseStatusFault.TabStop = False
        Me.pic_DatabaseStatusFault.Visible = False
        '
        'pic_DatabaseStatusOK
        '
        Me.pic_DatabaseStatusOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pic_DatabaseStatusOK.BackColor = System.Drawing.Color.Transparent
        Me.pic_DatabaseStatusOK.Image = My.Resources.Resources.greenDot
        Me.pic_DatabaseStatusOK.Location = New System.Drawing.Point(187, 3)
        Me.pic_DatabaseStatusOK.Name = "pic_DatabaseStatusOK"
        Me.pic_DatabaseStatusOK.Size = New System.Drawing.Size(25, 25)
        Me.pic_DatabaseStatusOK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic_DatabaseStatusOK.TabIndex = 8
        Me.pic_DatabaseStatusOK.TabStop = False
        Me.pic_DatabaseStatusOK.Visible = False
        '
        'PropertiesButton
        '
        Me.PropertiesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PropertiesButton.Location = New System.Drawing.Point(3, 4)
        Me.PropertiesButton.Name = "PropertiesButton"
        Me.PropertiesButton.Size = New System.Drawing.Size(75, 23)
        Me.PropertiesButton.TabIndex = 3
        Me.PropertiesButton.Text = "Properties..."
        Me.PropertiesButton.UseVisualStyleBackColor = True
        '
        'TestConnectionButton
        '
        Me.TestConnectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TestConnectionButton.Location = New System.Drawing.Point(84, 4)
        Me.TestConnectionButton.Name = "TestConnectionButton"
        Me.TestConnectionButton.Size = New System.Drawing.Size(97, 23)
        Me.TestConnectionButton.TabIndex = 0
        Me.TestConnectionButton.Text = "Test Connection"
        Me.TestConnectionButton.UseVisualStyleBackColor = True
        '
        'DBConnectionDialogForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(419, 325)
        Me.Controls.Add(Me.BodyPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(394, 169)
        Me.Name = "DBConnectionDialogForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CnnStrDialog"
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        CType(Me.pic_DatabaseStatusFault, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_DatabaseStatusOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents PropertiesButton As System.Windows.Forms.Button
    Friend WithEvents TestConnectionButton As System.Windows.Forms.Button
    Friend WithEvents pic_DatabaseStatusFault As System.Windows.Forms.PictureBox
    Friend WithEvents pic_DatabaseStatusOK As System.Windows.Forms.PictureBox
End Class
