' Keeps an OracleConnectionStringBuilder in step with three text boxes. UpdateCSB copies the boxes
' into the builder before the string is read, before a test and before the advanced dialog opens.
' UpdateControls copies the builder back into the boxes after a new string is set or after OK in
' that dialog.
Imports System.Data.OracleClient

''' <summary>
''' Editor for an Oracle connection (data source, user and password).
''' </summary>
Public Class OracleConnectionEditor

    ''' <summary>
    ''' Holds every keyword of the string, so keywords without a box survive a round trip.
    ''' </summary>
    Private _csb As New OracleConnectionStringBuilder

    Public Overrides ReadOnly Property DefaultTitle() As String
        Get
            Return "Oracle Connection Editor"
        End Get
    End Property

    Public Overrides ReadOnly Property PreferedSize() As Size
        Get
            Return New Size(400, 120)
        End Get
    End Property

    Public Overrides Property ConnectionString() As String
        Get
            ' Box edits reach the string only here, so the getter always reflects what is on
            ' screen.
            UpdateCSB()
            Return _csb.ConnectionString
        End Get
        Set(ByVal value As String)
            ' Replaces all keywords at once, then shows the three that have boxes.
            _csb.ConnectionString = value
            UpdateControls()
        End Set
    End Property

    Public Overrides Function TestConnection() As Boolean
        UpdateCSB()
        ' A failure to open shows the error text in a "Connection Test" box and gives False; the
        ' cursor is restored either way.
        Dim Cnn As New OracleConnection(_csb.ConnectionString)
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
        ' Only OK refreshes the boxes from the builder.
        If ShowAdvancedPropertiesDialog(_csb) = DialogResult.OK Then UpdateControls()
    End Sub

    Private Sub UpdateCSB()
        ' Unlike the Access editor, an empty box is still assigned to its keyword.
        _csb.DataSource = DataSourceTextBox.Text
        _csb.UserID = UserTextBox.Text
        _csb.Password = PasswordTextBox.Text
    End Sub

    Private Sub UpdateControls()
        DataSourceTextBox.Text = _csb.DataSource
        UserTextBox.Text = _csb.UserID
        PasswordTextBox.Text = _csb.Password
    End Sub

End Class
