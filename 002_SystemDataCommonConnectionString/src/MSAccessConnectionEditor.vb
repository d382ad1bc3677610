Imports System.Data.Odbc

''' <summary>
''' Editor for a Microsoft Access database through the ODBC Access driver (database file, user
''' and password).
''' </summary>
Public Class MSAccessConnectionEditor

    Private _csb As New OdbcConnectionStringBuilder

    Public Overrides ReadOnly Property DefaultTitle() As String
        Get
            Return "Microsoft Access Connection Editor"
        End Get
    End Property

    Public Overrides ReadOnly Property PreferedSize() As Size
        Get
            Return New Size(400, 120)
        End Get
    End Property

    Public Overrides Property ConnectionString() As String
        Get
            UpdateCSB()
            Return _csb.ConnectionString
        End Get
        Set(ByVal value As String)
            _csb.ConnectionString = value
            UpdateControls()
        End Set
    End Property

    Public Overrides Function TestConnection() As Boolean
        UpdateCSB()
        Dim Cnn As New OdbcConnection(_csb.ConnectionString)
        Me.Cursor = Cursors.WaitCursor
        Try
            Cnn.Open()
            Cnn.Close()
            Return True
        Catch ex As Exception
            MessageBox.Show("Test connection failed because of an error in initializing provider." & _
                            ControlChars.NewLine & ex.Message, "Connection Test", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Me.Cursor = Cursors.Default
            Cnn.Dispose()
        End Try
    End Function

    Public Overrides Sub ShowAdvancedProperties()
        UpdateCSB()
        If ShowAdvancedPropertiesDialog(_csb) = DialogResult.OK Then UpdateControls()
    End Sub

    Private Sub UpdateCSB()
        ' A string passed in may name its own Access driver; only a missing one is filled in.
        If _csb.Driver = "" Then _csb.Driver = "{Microsoft Access Driver (*.mdb, *.accdb)}"
        SetValue("Dbq", DatabaseTextBox.Text)
        SetValue("Uid", UserTextBox.Text)
        SetValue("Pwd", PasswordTextBox.Text)
    End Sub

    ''' <summary>
    ''' An empty field leaves its keyword out of the string.
    ''' </summary>
    Private Sub SetValue(ByVal Keyword As String, ByVal Value As String)
        If Value = "" Then
            _csb.Remove(Keyword)
        Else
            _csb(Keyword) = Value
        End If
    End Sub

    Private Sub UpdateControls()
        ' A missing key sets the box to Nothing, which clears it.
        _csb.TryGetValue("Dbq", DatabaseTextBox.Text)
        _csb.TryGetValue("Uid", UserTextBox.Text)
        _csb.TryGetValue("Pwd", PasswordTextBox.Text)
    End Sub

End Class
