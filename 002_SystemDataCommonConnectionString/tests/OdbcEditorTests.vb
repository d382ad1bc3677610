' Tests drive the ODBC connection dialog through a callback that gets the dialog and its ODBC
' editor, fill in fields, press buttons and copy what they see into locals that are asserted only
' after the dialog has closed. Each callback ends by clicking Cancel or OK so that the dialog
' returns. The DSN, user, password and DSN-less server keywords come from environment variables
' read into fields.
Imports Xunit

''' <summary>
''' The ODBC editor against the PostgreSQL DSN that .ci/run sets up; its name, user, password and
''' the DSN-less server keywords come from the environment.
''' </summary>
Public Class OdbcEditorTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so these are read again per test; an unset
    ''' variable leaves Nothing.
    ''' </summary>
    Private ReadOnly sDsn As String = Environment.GetEnvironmentVariable("ODBC_TEST_DSN")
    Private ReadOnly sUser As String = Environment.GetEnvironmentVariable("ODBC_TEST_USER")
    Private ReadOnly sPassword As String = Environment.GetEnvironmentVariable("ODBC_TEST_PASSWORD")
    ''' <summary>
    ''' Holds one or more "key=value" pairs; the tests append it after a semicolon, and only its
    ''' first pair is checked when a string is read back.
    ''' </summary>
    Private ReadOnly sServer As String = Environment.GetEnvironmentVariable("ODBC_TEST_DSNLESS")

    <Fact>
    Public Sub ListsTheDsnAndConnectsThroughIt()
        Dim aDsns, aDrivers As String()
        Dim sText As String = ""
        Dim bGreen, bRed As Boolean
        Dim oMessages As New List(Of String)
        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.ODBC},
                   Sub(f, e)
                       Dim oEditor As ODBCConnectionEditor = CType(e, ODBCConnectionEditor)
                       ' The combo items are DataRowView rows; the DSN list exposes a "Name"
                       ' column and the driver list a "DriverName" column.
                       aDsns = oEditor.DSNCombo.Items.Cast(Of DataRowView).Select(Function(r) r("Name").ToString).ToArray
                       aDrivers = oEditor.DriversCombo.Items.Cast(Of DataRowView).Select(Function(r) r("DriverName").ToString).ToArray
                       oEditor.DSNCombo.SelectedValue = sDsn
                       oEditor.UserNameTextBox.Text = sUser
                       oEditor.PasswordTextBox.Text = sPassword
                       ' Validation runs before the DSN string is read so that the user, password
                       ' and selected DSN are in the text being checked.
                       oEditor.ValidateChildren()
                       sText = oEditor.CnnStrDSNTextBox.Text
                       f.TestConnectionButton.PerformClick()
                       bGreen = f.pic_DatabaseStatusOK.Visible

                       ' Prefixing "wrong" keeps the DSN and user valid, so only a bad password
                       ' can make this second test fail.
                       oEditor.PasswordTextBox.Text = "wrong" & sPassword
                       oEditor.ValidateChildren()
                       ' The final assertion expects exactly one message, with this caption, from
                       ' the failing test.
                       OnNextMessageBox("Connection Test", oMessages)
                       f.TestConnectionButton.PerformClick()
                       ' Requiring the green picture to be hidden as well catches a status left
                       ' over from the first, successful test.
                       bRed = f.pic_DatabaseStatusFault.Visible AndAlso Not f.pic_DatabaseStatusOK.Visible
                       f.Cancel_Button.PerformClick()
                   End Sub)
        Assert.Contains(sDsn, aDsns)
        Assert.Contains("PostgreSQL Unicode", aDrivers)
        ' The expected text puts each key on its own line, joined by ";" and CRLF, with no
        ' semicolon after PWD.
        Assert.Equal("Dsn=" & sDsn & ";" & vbCrLf & "UID=" & sUser & ";" & vbCrLf & "PWD=" & sPassword, sText)
        Assert.True(bGreen)
        Assert.True(bRed)
        Assert.Equal({"Connection Test"}, oMessages)
    End Sub

    <Fact>
    Public Sub PasswordWithASemicolonComesBackUnchanged()
        ' The braces quote the semicolon, so the password value is "a;b".
        Dim oDialog As New DBConnectionDialog With {.ConnectionType = ConnectionType.ODBC, .ConnectionString = "Dsn=" & sDsn & ";UID=" & sUser & ";PWD={a;b}"}
        Assert.Equal(DialogResult.OK, ShowDialog(oDialog, Sub(f, e) f.OK_Button.PerformClick()))
        Dim oResult As New Odbc.OdbcConnectionStringBuilder(oDialog.ConnectionString)
        ' Parsed values are compared rather than raw text because the editor may quote the value
        ' differently while keeping "a;b".
        Dim oPassed As New Odbc.OdbcConnectionStringBuilder("PWD={a;b}")
        Assert.Equal(oPassed("PWD"), oResult("PWD"))
    End Sub

    <Fact>
    Public Sub ListsTheSystemDsnWhenTheUserHasNoDataSources()
        ' This is Mono's registry folder for per-user ODBC data sources; moving it aside leaves
        ' the user with none.
        Dim sUserKey As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".mono/registry/CurrentUser/software/odbc/odbc.ini/odbc data sources")
        Dim aDsns As String() = {}
        IO.Directory.Move(sUserKey, sUserKey & ".away")
        Try
            ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.ODBC},
                       Sub(f, e)
                           aDsns = CType(e, ODBCConnectionEditor).DSNCombo.Items.Cast(Of DataRowView).Select(Function(r) r("Name").ToString).ToArray
                           f.Cancel_Button.PerformClick()
                       End Sub)
        Finally
            ' Finally restores the folder even when the dialog throws, so later tests still see
            ' the user DSNs.
            IO.Directory.Move(sUserKey & ".away", sUserKey)
        End Try
        Assert.Contains(sDsn, aDsns)
    End Sub

    <Fact>
    Public Sub DsnLessTabConnectsWithAPickedDriver()
        Dim sDriverText As String = ""
        Dim bGreen As Boolean
        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.ODBC}, Sub(f, e)
                                Dim oEditor As ODBCConnectionEditor = CType(e, ODBCConnectionEditor)
                                oEditor.MainTabControl.SelectedTab = oEditor.DSNLessTabPage
                                ' Focus moves onto the combo and then away from it before the text
                                ' is read; the assertion expects only the driver keyword at that
                                ' point.
                                oEditor.DriversCombo.Focus()
                                oEditor.DriversCombo.SelectedValue = "PostgreSQL Unicode"
                                oEditor.CnnStrTextBox.Focus()
                                sDriverText = oEditor.CnnStrTextBox.Text
                                oEditor.CnnStrTextBox.Text &= ";" & sServer & ";UID=" & sUser & ";PWD=" & sPassword
                                f.TestConnectionButton.PerformClick()
                                bGreen = f.pic_DatabaseStatusOK.Visible
                                f.Cancel_Button.PerformClick()
                            End Sub)
        Assert.Equal("Driver={PostgreSQL Unicode}", sDriverText)
        Assert.True(bGreen)
    End Sub

    <Fact>
    Public Sub PassedStringSelectsItsTabAndFillsIt()
        Dim sFields As String = ""
        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.ODBC, .ConnectionString = "Dsn=" & sDsn & ";UID=" & sUser & ";PWD=" & sPassword},
                   Sub(f, e)
                       Dim oEditor As ODBCConnectionEditor = CType(e, ODBCConnectionEditor)
                       ' String.Join renders the Boolean as "True".
                       sFields = String.Join("|", oEditor.MainTabControl.SelectedTab Is oEditor.DSNTabPage, oEditor.DSNCombo.SelectedValue, oEditor.UserNameTextBox.Text, oEditor.PasswordTextBox.Text)
                       f.Cancel_Button.PerformClick()
                   End Sub)
        Assert.Equal(String.Join("|", True, sDsn, sUser, sPassword), sFields)

        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.ODBC, .ConnectionString = "Driver={PostgreSQL Unicode};" & sServer},
                   Sub(f, e)
                       Dim oEditor As ODBCConnectionEditor = CType(e, ODBCConnectionEditor)
                       ' Only the first pair of the server keywords is checked,
                       ' case-insensitively; for "Server=x;Port=y" that is "server=x".
                       sFields = String.Join("|", oEditor.MainTabControl.SelectedTab Is oEditor.DSNLessTabPage, oEditor.DriversCombo.SelectedValue, oEditor.CnnStrTextBox.Text.ToLower.Contains(sServer.Split(";"c)(0).ToLower))
                       f.Cancel_Button.PerformClick()
                   End Sub)
        Assert.Equal(String.Join("|", True, "PostgreSQL Unicode", True), sFields)
    End Sub

End Class
