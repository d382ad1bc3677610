' Presents a SQL Server connection editor form that keeps one SqlConnectionStringBuilder in step
' with the server, database, security-mode and credential controls. UpdateCSB copies the controls
' into the builder and UpdateControls copies the builder back, so members that return or use the
' connection string call UpdateCSB first, and members that replace it call UpdateControls
' afterwards. Server names are enumerated lazily on the first server drop-down or on Refresh.
' Database names are fetched on the database drop-down only when the server or credentials differ
' from those of the last fetch, which is kept in LastCnn.
Imports System.ComponentModel
Imports System.Data.Common

Public Class MSSQLConnectionEditor
    Private ServersTable As DataTable
    ''' <summary>
    ''' Shared builder holding the current settings between syncs with the controls; TestConnection,
    ''' the advanced dialog and the public properties all read or replace it.
    ''' </summary>
    Private _csb As New SqlClient.SqlConnectionStringBuilder
    ''' <summary>
    ''' Connection string of the last database listing, compared on each database drop-down to skip
    ''' repeated queries.
    ''' </summary>
    Private LastCnn As String


    Public Overrides ReadOnly Property DefaultTitle() As String
        Get
            Return "SQL Server Connection Editor"
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(350, 201)
        End Get
    End Property

    Public Overrides ReadOnly Property ConnectionProperties() As System.Data.Common.DbConnectionStringBuilder
        Get
            ' Pulls pending edits from the controls so the caller gets what is on screen, not what
            ' was last validated.
            UpdateCSB()
            Return _csb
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
        ' The test is a real open and close; any exception is shown to the user and turned into
        ' False.
        Dim Cnn As New SqlClient.SqlConnection(_csb.ConnectionString)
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
            ' Runs on success and failure alike, so the cursor is restored and the connection
            ' released either way.
            Cnn.Dispose()
        End Try
    End Function

    Public Overrides Sub ShowAdvancedProperties()
        Dim AdvDlg As New AdvancedPropertiesDialog
        UpdateCSB()
        ' The dialog edits a copy, so cancelling leaves _csb untouched; only OK copies the result
        ' back and refreshes the controls.
        AdvDlg.ConnectionProperties = New SqlClient.SqlConnectionStringBuilder(_csb.ConnectionString)
        If AdvDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _csb.ConnectionString = AdvDlg.ConnectionProperties.ConnectionString
            UpdateControls()
        End If
        AdvDlg.Dispose()
    End Sub

    Private Sub EnableControls(ByVal State As Boolean)
        UserTextBox.Enabled = State
        PasswordTextBox.Enabled = State
    End Sub

    Private Sub WindowsSecRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WindowsSecRadioButton.CheckedChanged
        If WindowsSecRadioButton.Checked Then
            EnableControls(False)
        Else
            EnableControls(True)
        End If
    End Sub


    ''' <summary>
    ''' With Windows security the User ID and Password keys are removed, so stale credentials do not
    ''' remain in the string. An exception part-way leaves the earlier properties already set.
    ''' </summary>
    Private Sub UpdateCSB()
        'Avoids errors due to the switching from a database different software like mysql or oracle.
        Try
            _csb.DataSource = ServerComboBox.Text
            _csb.IntegratedSecurity = WindowsSecRadioButton.Checked
            If SQLSecRadioButton.Checked Then
                _csb.UserID = UserTextBox.Text
                _csb.Password = PasswordTextBox.Text
            Else
                If _csb.ContainsKey("User ID") Then _csb.Remove("User ID")
                If _csb.ContainsKey("Password") Then _csb.Remove("Password")
            End If
            _csb.InitialCatalog = DatabaseComboBox.Text
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateControls()
        ' Both radio buttons are set explicitly rather than relying on the other one being
        ' cleared.
        WindowsSecRadioButton.Checked = _csb.IntegratedSecurity
        SQLSecRadioButton.Checked = Not _csb.IntegratedSecurity
        UserTextBox.Text = _csb.UserID
        PasswordTextBox.Text = _csb.Password
        DatabaseComboBox.Text = _csb.InitialCatalog
        ServerComboBox.Text = _csb.DataSource
    End Sub

    Private Sub MSSQLConnectionFrame_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' An empty editor defaults to Windows security; a string with a DataSource assigned before
        ' Load keeps its own mode.
        If _csb.DataSource = "" Then _csb.IntegratedSecurity = True
        UpdateControls()
    End Sub

    Private Sub LoadServers()
        Dim Factory As SqlClient.SqlClientFactory = SqlClient.SqlClientFactory.Instance
        ' Without enumerator support ServersTable stays Nothing, so the next server drop-down
        ' tries again.
        If Factory.CanCreateDataSourceEnumerator Then
            Dim LocalExist As Boolean
            Me.Cursor = Cursors.WaitCursor
            ServersTable = Factory.CreateDataSourceEnumerator.GetDataSources
            ServerComboBox.Items.Clear()
            For Each Row As DataRow In ServersTable.Rows
                Dim ConnectionString As String
                If Not Row.Item(1) Is DBNull.Value Then
                    ' A row with "HOST" and "SQLEXPRESS" becomes "HOST\SQLEXPRESS".
                    ConnectionString = Row.Item(0) & "\" & Row.Item(1)
                Else
                    ConnectionString = CStr(Row.Item(0))
                    'This workaround exists because the non-named instance by default returns null value (DBNull.Value )
                    'instead of (local) string and it happens only if the instance is non-named.
                    If ConnectionString = My.Computer.Name Then LocalExist = True
                End If
                ServerComboBox.Items.Add(ConnectionString)
            Next
            ' "(Local)" goes to the top only when a default instance on this machine was listed.
            If LocalExist Then ServerComboBox.Items.Insert(0, "(Local)")
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub LoadDatabases()
        Dim Cnn As New SqlClient.SqlConnection
        ' Works on a copy so the 5-second timeout does not end up in the edited string.
        Dim csb As New SqlClient.SqlConnectionStringBuilder(_csb.ConnectionString)
        Dim ds As DataTable

        ' Recorded before the attempt, so a failed listing also counts as the last one until the
        ' settings change.
        LastCnn = _csb.ConnectionString
        csb.ConnectTimeout = 5
        Cnn.ConnectionString = csb.ConnectionString

        Me.Cursor = Cursors.WaitCursor
        Try
            DatabaseComboBox.Items.Clear()
            Cnn.Open()
            ds = Cnn.GetSchema("Databases")
            For Each row In ds.Rows
                DatabaseComboBox.Items.Add(row("database_name").ToString)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cnn.Close()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        LoadServers()
    End Sub

    Private Sub DatabaseComboBox_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles DatabaseComboBox.DropDown
        Dim CSB As New SqlClient.SqlConnectionStringBuilder(LastCnn)
        UpdateCSB()
        ' Only server, security mode and credentials are compared; changing just the database name
        ' does not reload the list.
        If (CSB.DataSource <> _csb.DataSource) Or
            (CSB.IntegratedSecurity <> _csb.IntegratedSecurity) Or
            (CSB.UserID <> _csb.UserID) Or
            (CSB.Password <> _csb.Password) Then
            LoadDatabases()
        End If
    End Sub

    Private Sub ServerComboBox_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles ServerComboBox.DropDown
        ' Enumeration runs only once here; RefreshButton forces a new one.
        If ServersTable Is Nothing Then LoadServers()
    End Sub

    ''' <summary>
    ''' Leaving any edited control pushes its value into the builder.
    ''' </summary>
    Private Sub ControlsValidated(ByVal sender As Object, ByVal e As EventArgs) Handles SQLSecRadioButton.Validated, _
            WindowsSecRadioButton.Validated, ServerComboBox.Validated, UserTextBox.Validated, DatabaseComboBox.Validated, _
            PasswordTextBox.Validated
        UpdateCSB()
    End Sub

    Private Sub ServerComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ServerComboBox.TextChanged
        ' The database list cannot be opened while no server is named.
        DatabaseComboBox.Enabled = ServerComboBox.Text <> ""
        UpdateCSB()
    End Sub
End Class
