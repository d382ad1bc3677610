' Presents an ODBC connection-string editor with two tabs: one picks a named data source plus user
' and password, the other picks a driver directly. The selected tab's connection-string text box
' is the source of truth. UpdateCSB rebuilds _csb from it before every read, test or
' advanced-properties dialog, and setting ConnectionString parses into _csb, which UpdateControls
' then pushes back into the tabs. Control events rebuild a tab's text box from a fresh builder.
' The data source and driver lists are filled on load and again on demand.
Imports System.Data.Odbc

Public Class ODBCConnectionEditor
	Inherits ConnectionEditorBase

	''' <summary>
	''' UpdateCSB replaces this on each read, so whatever the selected tab's text box holds
	''' overrides any values kept here between calls.
	''' </summary>
	Private _csb As New OdbcConnectionStringBuilder

#Region " Editor overrides "
	Public Overrides ReadOnly Property DefaultTitle() As String
		Get
			Return "ODBC Connection Editor"
		End Get
	End Property

	Public Overrides ReadOnly Property ConnectionProperties() As System.Data.Common.DbConnectionStringBuilder
		Get
			' Refreshing first makes the returned builder include edits typed into the text box
			' since the last set.
			UpdateCSB()
			Return _csb
		End Get
	End Property

	Public Overrides ReadOnly Property PreferedSize() As Size
		Get
			Return New Size(345, 239)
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

		' The connection is opened and closed only to see whether that succeeds. Any exception is
		' reported and turned into False, and the Finally block restores the cursor and disposes
		' the connection on both paths.
		Dim cn As New OdbcConnection(_csb.ConnectionString)
		Me.Cursor = Cursors.WaitCursor

		Try
			cn.Open()
			cn.Close()
			Return True
		Catch ex As Exception
			MessageBox.Show("Test connection failed because of an error in initializing provider." + vbCrLf + ex.Message, "Connection Test", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		Finally
			Me.Cursor = Cursors.Default
			cn.Dispose()
		End Try
	End Function

	Public Overrides Sub ShowAdvancedProperties()
		Dim dlg As New AdvancedPropertiesDialog

		UpdateCSB()
		' The dialog works on a separate builder, so cancelling leaves _csb untouched; only OK
		' copies its string back and refreshes the tabs.
		dlg.ConnectionProperties = New OdbcConnectionStringBuilder(_csb.ConnectionString)
		If dlg.ShowDialog(Me) = DialogResult.OK Then
			_csb.ConnectionString = dlg.ConnectionProperties.ConnectionString
			UpdateControls()
		End If
		dlg.Dispose()
	End Sub
#End Region

	Private Sub UpdateCSB()
		' Starting from a new builder drops keys no longer present in the text. Tab index 0 is the
		' DSN tab, and a text that fails to parse is shown in a message box instead of
		' propagating.
		_csb = New OdbcConnectionStringBuilder

		Try
			If MainTabControl.SelectedIndex = 0 Then
				_csb.ConnectionString = CnnStrDSNTextBox.Text
			Else
				_csb.ConnectionString = CnnStrTextBox.Text
			End If

		Catch ex As Exception
			MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub UpdateControls()
		' Filling the lists here means a set arriving before Load still has items to select.
		If DSNCombo.Items.Count = 0 Then LoadDSN()
		If DriversCombo.Items.Count = 0 Then LoadDrivers()

		With _csb
			If .Dsn <> "" Then
				MainTabControl.SelectedTab = DSNTabPage
				DSNCombo.SelectedValue = _csb.Dsn
				' Text is passed ByRef, so VB writes the found value back into the text box, and a
				' missing key clears it.
				.TryGetValue("UID", UserNameTextBox.Text)
				.TryGetValue("PWD", PasswordTextBox.Text)
				CnnStrDSNTextBox.Text = PrettyFormat(_csb.ConnectionString)

			ElseIf .Driver <> "" Then
				MainTabControl.SelectedTab = DSNLessTabPage
				' The list holds bare driver names, so a braced value such as "{X}" is unwrapped
				' to "X" before selecting.
				DriversCombo.SelectedValue = UnEmbracket(.Driver)
				CnnStrTextBox.Text = PrettyFormat(_csb.ConnectionString)
			ElseIf MainTabControl.SelectedIndex = 0 Then
				CnnStrDSNTextBox.Text = PrettyFormat(_csb.ConnectionString)
			Else
				CnnStrTextBox.Text = PrettyFormat(_csb.ConnectionString)
			End If
		End With


	End Sub

	
	Private Sub ODBCConnectionFrame_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		LoadDSN()
		LoadDrivers()
	End Sub

	Private Sub LoadDSN()
		' The selection is captured before rebinding because replacing DataSource resets it.
		Dim cur As String = DSNCombo.SelectedValue
		Dim ods As DataTable = ConnectionStringHelper.GetODBCDataSources()
		ods.DefaultView.Sort = "Name"

		DSNCombo.DisplayMember = "Name"
		DSNCombo.ValueMember = "Name"
		DSNCombo.DataSource = ods.DefaultView

		If Not cur Is Nothing Then
			DSNCombo.SelectedValue = cur
		End If
	End Sub

	Private Sub LoadDrivers()
		Dim cur As String = DriversCombo.SelectedValue
		Dim dt As DataTable = ConnectionStringHelper.GetODBCDrivers
		dt.DefaultView.Sort = "DriverName"

		DriversCombo.DisplayMember = "DriverName"
		DriversCombo.ValueMember = "DriverName"
		DriversCombo.DataSource = dt.DefaultView

		If Not cur Is Nothing Then
			DriversCombo.SelectedValue = cur
		End If
	End Sub

	Private Sub DSN_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DSNCombo.Validated, UserNameTextBox.Validated, PasswordTextBox.Validated
		' Any of the three DSN inputs losing focus regenerates the DSN tab's text from them alone,
		' dropping other keys typed into that text box.
		Dim csb As New OdbcConnectionStringBuilder()

		With csb
			.Dsn = DSNCombo.SelectedValue
			.Add("UID", UserNameTextBox.Text)
			.Add("PWD", PasswordTextBox.Text)
			
			CnnStrDSNTextBox.Text = PrettyFormat(.ConnectionString)
		End With

	End Sub

	Private Sub EditCnnStr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildDSNButton.Click
		Dim csb As New OdbcConnectionStringBuilder

		csb.ConnectionString = ConnectionStringHelper.EditODBCConnection(CnnStrDSNTextBox.Text, Me.Handle)
		' An empty result is treated as cancel. If the returned DSN is not in the list, the list
		' is reloaded once and the selection retried.
		If csb.ConnectionString <> "" Then
			DSNCombo.SelectedValue = csb.Dsn
			If DSNCombo.SelectedIndex < 0 Then
				LoadDSN()
				DSNCombo.SelectedValue = csb.Dsn
			End If

			csb.TryGetValue("UID", UserNameTextBox.Text)
			csb.TryGetValue("PWD", PasswordTextBox.Text)
			CnnStrDSNTextBox.Text = PrettyFormat(csb.ConnectionString)
		End If
	End Sub

	Private Sub BuildButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildButton.Click
		Dim csb As New OdbcConnectionStringBuilder

		csb.ConnectionString = ConnectionStringHelper.EditODBCConnection(CnnStrTextBox.Text, Me.Handle)
		If csb.ConnectionString <> "" Then
			DriversCombo.SelectedValue = UnEmbracket(csb.Driver)
			CnnStrTextBox.Text = PrettyFormat(csb.ConnectionString)
		End If
	End Sub

	Private Sub DriversCombo_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DriversCombo.Validated
		Dim csb As New OdbcConnectionStringBuilder

		' Only names not already starting with "{" get wrapped, so "X" becomes "{X}" and "{X}" is
		' unchanged.
		csb.Driver = Embracket(DriversCombo.SelectedValue)
		CnnStrTextBox.Text = PrettyFormat(csb.ConnectionString)
	End Sub

	Private Function Embracket(ByVal sDriver As String) As String
		If Len(sDriver) > 0 AndAlso sDriver(0) = "{" Then
			Return sDriver
		Else
			Return "{" & sDriver & "}"
		End If
	End Function

	Private Function UnEmbracket(ByVal sDriver As String) As String
		If Len(sDriver) > 0 AndAlso sDriver(0) = "{" Then
			' Drops the first and last characters, so "{X}" gives "X".
			Return sDriver.Substring(1, sDriver.Length - 2)
		Else
			Return sDriver
		End If
	End Function

	''' <summary>
	''' Inside a braced value "}}" is an escaped brace, so "PWD={a}}b;c}" also stays on one line.
	''' </summary>
	Private Function PrettyFormat(ByVal sConnectionString As String)
		' "DSN=a;UID=b" becomes "DSN=a;" plus a line break, then "UID=b". A braced value such as
		' "PWD={a;b}" is kept whole.
		Return System.Text.RegularExpressions.Regex.Replace(sConnectionString, "=\{(?:[^}]|\}\})*\}|;", Function(m) If(m.Value = ";", ";" & vbCrLf, m.Value))
	End Function

	Private Sub RefreshDSNButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshDSNButton.Click
		LoadDSN()
	End Sub

	Private Sub CnnStrLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles CnnStrLinkLabel.LinkClicked
		' The link toggles the DSN tab's text box, and image index 1 or 0 marks it shown or
		' hidden.
		CnnStrDSNTextBox.Visible = Not CnnStrDSNTextBox.Visible
		If CnnStrDSNTextBox.Visible Then
			CnnStrLinkLabel.ImageIndex = 1
		Else
			CnnStrLinkLabel.ImageIndex = 0
		End If
	End Sub


End Class
