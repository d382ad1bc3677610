' A dialog that shows one connection-editor control in BodyPanel, chosen by the ConnectionType
' property, and passes ConnectionString reads and writes through to that editor. A string set
' before any editor exists is held in _TempCnnStr and copied into the editor on Load. Setting
' ConnectionType removes the previous editor and builds the matching one. On Load the title falls
' back to the editor's DefaultTitle, and the form can resize to the editor's preferred size. OK
' and Cancel set DialogResult before closing.
Option Strict On
Imports System.Drawing.Drawing2D

Friend Class DBConnectionDialogForm

#Region "Properties"

    Private _CurrentEditor As ConnectionEditorBase
    ''' <summary>
    ''' Holds a connection string given while no editor exists, so Load can hand it over once one is
    ''' built.
    ''' </summary>
    Private _TempCnnStr As String = ""
    Private _CnnType As ConnectionType
    Private _CustomConnectionEditor As ConnectionEditorBase
    Private _DialogTitle As String
    Private _UsePreferedsize As Boolean

    Public Property DialogTitle() As String
        Get
            Return _DialogTitle
        End Get
        Set(value As String)
            _DialogTitle = value
        End Set
    End Property


    Public Property CustomConnectionEditor() As ConnectionEditorBase
        Get
            Return _CustomConnectionEditor
        End Get
        Set(ByVal value As ConnectionEditorBase)
            _CustomConnectionEditor = value
            ' Refreshes only when Custom is already selected; otherwise the editor is picked up
            ' the next time Custom is chosen.
            If _CnnType = ConnectionType.Custom Then UpdateCurrentFrame()
        End Set
    End Property

    Public Property UsePreferedsize As Boolean
        Get
            Return _UsePreferedsize
        End Get
        Set(value As Boolean)
            _UsePreferedsize = value
        End Set
    End Property

    Public Property ConnectionType() As ConnectionType
        Get
            Return _CnnType
        End Get
        Set(ByVal value As ConnectionType)
            ' The skip needs an existing editor, so on a fresh form setting the default
            ' MicrosoftSQLServer value still builds the editor.
            If _CnnType = value AndAlso _CurrentEditor IsNot Nothing Then Return
            _CnnType = value
            UpdateCurrentFrame()
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            ' Once an editor exists, reads and writes go to it and _TempCnnStr is no longer
            ' consulted.
            If _CurrentEditor Is Nothing Then
                Return _TempCnnStr
            Else
                Return _CurrentEditor.ConnectionString
            End If
        End Get
        Set(ByVal value As String)
            If _CurrentEditor Is Nothing Then
                _TempCnnStr = value
            Else
                _CurrentEditor.ConnectionString = value
            End If
        End Set
    End Property

#End Region

#Region "Event Handlers"

    Private Sub TestConnectionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestConnectionButton.Click
        pic_DatabaseStatusOK.Visible = False
        pic_DatabaseStatusFault.Visible = False

        ' Short-circuit: with no editor, TestConnection is not called and the fault icon is shown.
        If _CurrentEditor IsNot Nothing AndAlso _CurrentEditor.TestConnection Then
            pic_DatabaseStatusOK.Visible = True
        Else
            pic_DatabaseStatusFault.Visible = True
        End If
    End Sub

    Private Sub PropertiesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesButton.Click
        If _CurrentEditor IsNot Nothing Then _CurrentEditor.ShowAdvancedProperties()
    End Sub

#End Region

#Region "Functions"


    Private Sub AdjustSize()
        If _CurrentEditor Is Nothing Then Return
        ' Width comes from the editor alone; height adds both panels, e.g. editor 400x300,
        ' TopPanel 60, BottomPanel 40 gives a 400x400 client area.
        Me.ClientSize = New Size(_CurrentEditor.PreferedSize.Width, _CurrentEditor.PreferedSize.Height + TopPanel.Height + BottomPanel.Height)
    End Sub

    Private Sub UpdateCurrentFrame()

        ' The old editor is disposed here, unless it is still the CustomConnectionEditor, which is
        ' shown again when Custom is chosen again.
        If _CurrentEditor IsNot Nothing Then
            BodyPanel.Controls.Remove(_CurrentEditor)
            If _CurrentEditor IsNot _CustomConnectionEditor Then _CurrentEditor.Dispose()
            _CurrentEditor = Nothing
        End If

        Select Case _CnnType
            Case ConnectionType.MicrosoftSQLServer
                _CurrentEditor = New MSSQLConnectionEditor
            Case ConnectionType.MicrosoftAccess
                _CurrentEditor = New MSAccessConnectionEditor
            Case ConnectionType.Oracle
                _CurrentEditor = New OracleConnectionEditor
            Case ConnectionType.OleDB
                _CurrentEditor = New OleDBConnectionEditor
            Case ConnectionType.ODBC
                _CurrentEditor = New ODBCConnectionEditor
            Case ConnectionType.Custom
                ' If no custom editor has been assigned, _CurrentEditor stays Nothing and nothing
                ' is added to BodyPanel.
                _CurrentEditor = CustomConnectionEditor
        End Select

        If _CurrentEditor IsNot Nothing Then
            _CurrentEditor.Location = New Point(0, 0)
            ' Fill docking makes the editor follow BodyPanel when the form resizes.
            _CurrentEditor.Dock = DockStyle.Fill
            BodyPanel.Controls.Add(_CurrentEditor)
        End If

    End Sub

    Private Sub DBConnectionDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A buffered string with no editor means ConnectionType was never set, so the dialog
        ' refuses to open.
        If _CurrentEditor Is Nothing AndAlso _TempCnnStr <> "" Then
            MessageBox.Show("You must specify the Connection Type", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Me.Close()
        End If

        ' With neither an editor nor a string, an editor is built from the current (default)
        ' connection type.
        If _CurrentEditor Is Nothing And _TempCnnStr = "" Then
            UpdateCurrentFrame()
        End If
        ' Applies a string that was set before ConnectionType created the editor.
        If _CurrentEditor IsNot Nothing And (_TempCnnStr <> "") Then
            _CurrentEditor.ConnectionString = _TempCnnStr
        End If

        ' An explicit DialogTitle wins; the editor's DefaultTitle is used only when none was
        ' given.
        If _DialogTitle = "" And _CurrentEditor IsNot Nothing Then
            _DialogTitle = _CurrentEditor.DefaultTitle
        End If
        If _UsePreferedsize Then AdjustSize()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TopPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TopPanel.Paint
        Dim G As Graphics = e.Graphics
        G.SmoothingMode = SmoothingMode.HighQuality
        ' The title is drawn in black one pixel lower-right, then in white on top, giving a shadow
        ' effect.
        Using TitleFont As New Font("Trebuchet MS", 12, FontStyle.Bold)
            G.DrawString(_DialogTitle, TitleFont, Brushes.Black, 10, 10)
            G.DrawString(_DialogTitle, TitleFont, Brushes.White, 9, 9)
        End Using

    End Sub

#End Region

End Class
