' Edits an OLE DB connection string through two views: provider-specific fields on tab 0 and the
' raw string on the other tab. One OleDbConnectionStringBuilder holds the state. UpdateCSB
' rebuilds it from whichever tab is active, and UpdateControls pushes it back into both views, so
' each getter, the test and the advanced dialog call UpdateCSB first. Choosing a provider runs
' CheckProperties, which shows or hides fields and sets the Has flags that UpdateCSB consults. The
' advanced dialog and the Data Links dialog each round-trip the string and then refresh the
' controls.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public Class OleDBConnectionEditor
    Inherits ConnectionEditorBase

    'Contain Selected connection property from property grid
    Private _csb As New OleDb.OleDbConnectionStringBuilder()

    ''' <summary>
    ''' CheckProperties sets these flags from the selected provider, and UpdateCSB writes a key only
    ''' when its flag is True. Until a provider is selected they stay False, so only Provider and
    ''' Data Source are written.
    ''' </summary>
    Private HasLocation As Boolean
    Private HasIntegratedSec As Boolean
    Private HasUserAndPassword As Boolean
    Private HasInitialCatalog As Boolean
    Private HasPersistSecInfo As Boolean

    Public Overrides ReadOnly Property DefaultTitle() As String
        Get
            Return "OleDb Connection Editor"
        End Get
    End Property

    Public Overrides ReadOnly Property ConnectionProperties() As Data.Common.DbConnectionStringBuilder
        Get
            UpdateCSB()
            Return _csb
        End Get
    End Property

    Public Overrides ReadOnly Property PreferedSize() As System.Drawing.Size
        Get
            Return New Size(310, 252)
        End Get
    End Property

    Public Overrides Property ConnectionString() As String
        Get
            UpdateCSB()
            Return _csb.ConnectionString
        End Get
        Set(ByVal value As String)
            ' Parsing happens in the builder, so a malformed string raises an exception here
            ' before any control changes.
            _csb.ConnectionString = value
            UpdateControls()
        End Set
    End Property

    Public Overrides Function TestConnection() As Boolean
        UpdateCSB()
        ' Success means Open did not throw. Any failure shows a message and returns False, and
        ' Finally restores the cursor and disposes the connection on both paths.
        Dim cnn As New System.Data.OleDb.OleDbConnection(_csb.ConnectionString)

        Me.Cursor = Cursors.WaitCursor
        Try
            cnn.Open()
            cnn.Close()
            Return True
        Catch ex As Exception
            MessageBox.Show("Test connection failed because of an error in initializing provider." + vbCrLf + ex.Message, "Connection Test", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Me.Cursor = Cursors.Default
            cnn.Dispose()
        End Try
    End Function

    Public Overrides Sub ShowAdvancedProperties()
        Dim dlg As New AdvancedPropertiesDialog

        UpdateCSB()
        ' The dialog edits a separate builder parsed from the string, so cancelling leaves _csb
        ' unchanged.
        dlg.ConnectionProperties = New System.Data.OleDb.OleDbConnectionStringBuilder(_csb.ConnectionString)

        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _csb.ConnectionString = dlg.ConnectionProperties.ConnectionString
            UpdateControls()
        End If
        dlg.Dispose()

    End Sub

    'ControlsToCSB
    Private Sub UpdateCSB()
        ' Index 0 is the field view. The builder is recreated rather than updated, so keys from a
        ' previously selected provider do not linger.
        If MainOleDBTab.SelectedIndex = 0 Then
            ' Each value goes through the builder, which quotes it where needed.
            _csb = New System.Data.OleDb.OleDbConnectionStringBuilder()
            _csb("Provider") = CStr(OleDbProvidersCombo.SelectedValue)
            _csb("Data Source") = DataSourceTextBox.Text
            If HasLocation Then
                _csb("Location") = LocationTextBox.Text
            End If
            If HasIntegratedSec Then
                _csb("Integrated Security") = IIf(WindowsSecRadioButton.Checked, "SSPI", "")
            End If
            ' Enabled is False while Windows security is checked, so credentials are omitted in
            ' that case even if the boxes hold text.
            If HasUserAndPassword AndAlso UserNameTextBox.Enabled Then
                _csb("User ID") = UserNameTextBox.Text
                _csb("Password") = PasswordTextBox.Text
            End If
            If HasPersistSecInfo Then
                ' This comes from no control: it is always set when the provider supports the key.
                _csb("Persist Security Info") = True
            End If
            If HasInitialCatalog Then
                _csb("Initial Catalog") = InitialCatalogTextBox.Text
            End If
        Else
            _csb = New System.Data.OleDb.OleDbConnectionStringBuilder
            ' Any other tab parses the raw text as typed, including the line breaks that
            ' PrettyFormat added.
            _csb.ConnectionString = CnnStrTextBox.Text
        End If
    End Sub

    'CSBToControls
    Private Sub UpdateControls()
        Dim TempStr As String = ""

        With _csb
            'get OleDB Provider
            OleDbProvidersCombo.SelectedValue = _csb.Provider
            ' An unmatched SelectedValue leaves SelectedIndex at -1. SetProvider then falls back
            ' to a prefix match, so for example "SQLOLEDB.1" selects the item whose ProgID is
            ' "SQLOLEDB".
            If OleDbProvidersCombo.SelectedIndex < 0 Then
                SetProvider(_csb.Provider)
            End If
            'get DataSource
            DataSourceTextBox.Text = _csb.DataSource
            'get Location
            .TryGetValue("Location", LocationTextBox.Text)
            'get Integrated Security
            If .TryGetValue("Integrated Security", TempStr) Then
                ' The comparison is exact and case-sensitive, so a value such as "true" leaves
                ' Windows security unchecked.
                WindowsSecRadioButton.Checked = TempStr = "SSPI"
            Else
                WindowsSecRadioButton.Checked = False
            End If
            'get UserName
            .TryGetValue("User ID", UserNameTextBox.Text)
            'get Password
            .TryGetValue("Password", PasswordTextBox.Text)
            'get Initial Catalog
            .TryGetValue("Initial Catalog", InitialCatalogTextBox.Text)
            CnnStrTextBox.Text = PrettyFormat(_csb.ConnectionString)
        End With
    End Sub

    ''' <summary>
    ''' The first alternative consumes "=" followed by a single- or double-quoted value, with
    ''' doubled quotes as escapes, and returns it unchanged. Only semicolons outside quotes reach
    ''' the second alternative.
    ''' </summary>
    Private Function PrettyFormat(ByVal sConnectionString As String)
        ' A line break follows every semicolon. For example, "a=1;b=2" becomes "a=1;" and "b=2" on
        ' separate lines. A quoted value such as Password="a;b" is kept whole.
        Return System.Text.RegularExpressions.Regex.Replace(sConnectionString, "=(""(?:[^""]|"""")*""|'(?:[^']|'')*')|;", Function(m) If(m.Value = ";", ";" + vbCrLf, m.Value))
    End Function

    Private Sub OleDBProvidersCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OleDbProvidersCombo.SelectedIndexChanged
        ' While the list is being bound or cleared, the index can be -1, and there is no provider
        ' to inspect then.
        If OleDbProvidersCombo.SelectedIndex >= 0 Then
            CheckProperties()
        End If
    End Sub

    Private Sub CheckProperties()
        ' This blank builder carries only the provider. HasProperty compares its descriptor names
        ' exactly, so the names below include their spaces.
        Dim TempCSB As New System.Data.OleDb.OleDbConnectionStringBuilder
        TempCSB.Provider = OleDbProvidersCombo.SelectedValue

        'Show Location
        If Not HasProperty(TempCSB, "Location") Then
            LocationTextBox.Visible = False
            LocationLabel.Visible = False
            HasLocation = False
        Else
            LocationTextBox.Visible = True
            LocationLabel.Visible = True
            HasLocation = True
        End If

        'Show Initial Catalog
        If Not HasProperty(TempCSB, "Initial Catalog") Then
            InitialCatalogTextBox.Visible = False
            InitialCatalogLabel.Visible = False
            HasInitialCatalog = False
        Else
            InitialCatalogTextBox.Visible = True
            InitialCatalogLabel.Visible = True
            HasInitialCatalog = True
        End If

        'Show UserName and Password
        If Not HasProperty(TempCSB, "User ID") Then
            UserNameTextBox.Visible = False
            UserNameLabel.Visible = False
            PasswordLabel.Visible = False
            PasswordTextBox.Visible = False
            HasUserAndPassword = False
        Else
            UserNameTextBox.Visible = True
            UserNameLabel.Visible = True
            PasswordLabel.Visible = True
            PasswordTextBox.Visible = True
            HasUserAndPassword = True
        End If

        'Show Integrated Security
        If Not HasProperty(TempCSB, "Integrated Security") Then
            IntegratedSecurityPanel.Visible = False
            ' With no integrated security available, provider security is forced as the selected
            ' option.
            ProviderSecRadioButton.Checked = True
            HasIntegratedSec = False
        Else
            IntegratedSecurityPanel.Visible = True
            HasIntegratedSec = True
        End If
        HasPersistSecInfo = HasProperty(TempCSB, "Persist Security Info")

    End Sub

    ''' <summary>
    ''' The descriptor names are scanned linearly. The return type is undeclared, so the Boolean
    ''' comes back as Object.
    ''' </summary>
    Private Function HasProperty(ByVal Obj As Object, ByVal PropertyName As String)
        Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Obj)
        For Each p As PropertyDescriptor In properties
            If p.Name = PropertyName Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub LoadProviders()
        Dim DS As DataTable

        ' Providers load once, and later calls return at once.
        If OleDbProvidersCombo.Items.Count > 0 Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        DS = ConnectionStringHelper.GetOleDbProviders()
        ' ProgIDs beginning with MSDASQL are filtered out, and the combo binds to this filtered,
        ' name-sorted view rather than to the table.
        DS.DefaultView.RowFilter = "ProgID Not Like 'MSDASQL*'"
        DS.DefaultView.Sort = "Name"
        OleDbProvidersCombo.Items.Clear()
        OleDbProvidersCombo.DisplayMember = "Name"
        OleDbProvidersCombo.ValueMember = "ProgID"
        OleDbProvidersCombo.DataSource = DS.DefaultView
        If OleDbProvidersCombo.Items.Count > 0 Then
            ' Selecting the first item raises SelectedIndexChanged, which runs CheckProperties for
            ' it.
            OleDbProvidersCombo.SelectedIndex = 0
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub OleDbConnectionFrame_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadProviders()
        ' A string assigned before Load is applied only now, once the provider list exists to
        ' select from.
        If _csb.ConnectionString <> "" Then
            UpdateControls()
        End If
    End Sub

    Private Sub WindowsSecRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WindowsSecRadioButton.CheckedChanged
        ' Disabling the credential boxes also makes UpdateCSB skip User ID and Password.
        Dim bUseUserPass As Boolean = Not WindowsSecRadioButton.Checked
        UserNameTextBox.Enabled = bUseUserPass
        PasswordTextBox.Enabled = bUseUserPass
    End Sub

    Private Sub UpdateByDatalink()
        UpdateCSB()
        Dim datLinks As Object
        Dim adoCnn As Object
        Try
            ' Both objects are late-bound COM objects, and any failure, including an unregistered
            ' class, ends in the message box.
            datLinks = CreateObject("DataLinks")
            adoCnn = CreateObject("ADODB.Connection")
            ' Passing the form handle makes the Data Links dialog a child of this form.
            datLinks.hWnd = Me.Handle
            If _csb.ConnectionString = "" Then
                ' With no current string, PromptNew builds a new connection and returns Nothing
                ' when cancelled.
                adoCnn = datLinks.PromptNew()
                If Not adoCnn Is Nothing Then
                    _csb.ConnectionString = adoCnn.ConnectionString
                    UpdateControls()
                End If
            Else
                adoCnn.ConnectionString = _csb.ConnectionString
                ' PromptEdit edits the given connection in place and returns True only when the
                ' user confirms.
                If datLinks.PromptEdit(adoCnn) Then
                    _csb.ConnectionString = adoCnn.ConnectionString
                    UpdateControls()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub SetProvider(ByVal Provider As String)
        Dim v As DataRowView
        For Each v In OleDbProvidersCombo.Items
            ' IndexOf equal to 0 means Provider starts with this ProgID. The first match in sorted
            ' order wins.
            If Provider.IndexOf(v.Row("ProgID").ToString) = 0 Then
                OleDbProvidersCombo.SelectedItem = v
                Return
            End If
        Next
        ' With no match, the selection is cleared.
        OleDbProvidersCombo.SelectedIndex = -1
    End Sub

    Private Sub DLButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DLButton.Click
        UpdateByDatalink()
    End Sub

    Private Sub MainOleDBTab_Deselecting(sender As Object, e As System.Windows.Forms.TabControlCancelEventArgs) Handles MainOleDBTab.Deselecting
        ' Deselecting fires while SelectedIndex still names the tab being left, so UpdateCSB reads
        ' the view the user just edited. SelectedIndexChanged then rewrites both views from the
        ' result.
        UpdateCSB()
    End Sub

    Private Sub MainOleDBTab_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainOleDBTab.SelectedIndexChanged
        UpdateControls()
    End Sub

End Class
