' Checks each database editor both ways. The fields must be filled from a given string, and the
' string returned after OK must reflect edits made in the fields. The tests also cover the
' advanced properties dialog and a failing connection test. Each test builds a DBConnectionDialog
' and drives its form with DialogDriver.ShowDialog. The action casts the editor to its concrete
' type, reads or sets its controls and clicks a button, and the test then asserts on the values
' captured and on ConnectionString.
Imports System.Data.OracleClient
Imports Xunit

Public Class EditorTests

    <Fact>
    Public Sub SqlServerEditorFillsItsFieldsAndGivesTheSqlClientString()
        Dim oDialog As New DBConnectionDialog With {.ConnectionType = ConnectionType.MicrosoftSQLServer,
                                                   .ConnectionString = "Data Source=srv;Initial Catalog=db;User ID=u;Password=p"}
        Dim sFields As String = ""
        Dim eResult As DialogResult = ShowDialog(oDialog, Sub(f, e)
                                                              Dim oEditor As MSSQLConnectionEditor = CType(e, MSSQLConnectionEditor)
                                                              ' The field values are captured while the form is
                                                              ' open, because the form is disposed once ShowDialog
                                                              ' returns.
                                                              sFields = String.Join("|", oEditor.ServerComboBox.Text, oEditor.SQLSecRadioButton.Checked, oEditor.UserTextBox.Text, oEditor.PasswordTextBox.Text, oEditor.DatabaseComboBox.Text)
                                                              oEditor.ServerComboBox.Text = "srv2"
                                                              oEditor.WindowsSecRadioButton.Checked = True
                                                              oEditor.DatabaseComboBox.Text = "db2"
                                                              f.OK_Button.PerformClick()
                                                          End Sub)
        Assert.Equal(DialogResult.OK, eResult)
        ' A string with User ID must select SQL Server security and fill in the user and the
        ' password.
        Assert.Equal("srv|True|u|p|db", sFields)
        ' After a switch to Windows security, the user and the password drop out and Integrated
        ' Security=True takes their place, in the order shown.
        Assert.Equal("Data Source=srv2;Initial Catalog=db2;Integrated Security=True", oDialog.ConnectionString)
    End Sub

    <Fact>
    Public Sub AccessAndOracleEditorsFillTheirFieldsAndGiveTheirStrings()
        Dim oAccess As New DBConnectionDialog With {.ConnectionType = ConnectionType.MicrosoftAccess, .ConnectionString = "Dbq=/data/a.accdb;Uid=admin;Pwd=secret"}
        Dim sFields As String = ""
        ShowDialog(oAccess, Sub(f, e)
                                Dim oEditor As MSAccessConnectionEditor = CType(e, MSAccessConnectionEditor)
                                sFields = String.Join("|", oEditor.DatabaseTextBox.Text, oEditor.UserTextBox.Text, oEditor.PasswordTextBox.Text)
                                oEditor.DatabaseTextBox.Text = "/data/b.accdb"
                                oEditor.PasswordTextBox.Text = ""
                                f.OK_Button.PerformClick()
                            End Sub)
        Assert.Equal("/data/a.accdb|admin|secret", sFields)
        ' The driver keyword is put first. The keywords come back in lower case, and the cleared
        ' password removes pwd altogether.
        Assert.Equal("Driver={Microsoft Access Driver (*.mdb, *.accdb)};dbq=/data/b.accdb;uid=admin", oAccess.ConnectionString)

        Dim oOracle As New DBConnectionDialog With {.ConnectionType = ConnectionType.Oracle, .ConnectionString = "Data Source=orcl;User ID=scott;Password=tiger"}
        ShowDialog(oOracle, Sub(f, e)
                                Dim oEditor As OracleConnectionEditor = CType(e, OracleConnectionEditor)
                                sFields = String.Join("|", oEditor.DataSourceTextBox.Text, oEditor.UserTextBox.Text, oEditor.PasswordTextBox.Text)
                                oEditor.DataSourceTextBox.Text = "orcl2"
                                f.OK_Button.PerformClick()
                            End Sub)
        Assert.Equal("orcl|scott|tiger", sFields)
        ' The result is parsed back rather than compared as text, so only the values count, not
        ' keyword order or spelling. The user stays unchanged.
        Dim oResult As New OracleConnectionStringBuilder(oOracle.ConnectionString)
        Assert.Equal("orcl2", oResult.DataSource)
        Assert.Equal("scott", oResult.UserID)
    End Sub

    <Fact>
    Public Sub PropertiesDialogAppliesItsEditOnOkOnly()
        Dim oDialog As New DBConnectionDialog With {.ConnectionType = ConnectionType.MicrosoftAccess, .ConnectionString = "Dbq=/data/a.accdb"}
        Dim sAfterOk As String = "", sAfterCancel As String = ""
        ShowDialog(oDialog, Sub(f, e)
                                Dim oEditor As MSAccessConnectionEditor = CType(e, MSAccessConnectionEditor)
                                ' Registered inside the action, before the click, because the
                                ' properties dialog is modal and the click blocks until it closes.
                                OnNextForm(Function(d) TypeOf d Is AdvancedPropertiesDialog, Sub(d)
                                                                                                 ' The edit goes to the dialog's copy of the builder,
                                                                                                 ' not to the editor's own builder.
                                                                                                 CType(d, AdvancedPropertiesDialog).ConnectionProperties("Dbq") = "/data/ok.accdb"
                                                                                                 CType(d, AdvancedPropertiesDialog).OK_Button.PerformClick()
                                                                                             End Sub)
                                f.PropertiesButton.PerformClick()
                                ' OK must carry the edited Dbq into the database box.
                                sAfterOk = oEditor.DatabaseTextBox.Text
                                OnNextForm(Function(d) TypeOf d Is AdvancedPropertiesDialog, Sub(d)
                                                                                                 CType(d, AdvancedPropertiesDialog).ConnectionProperties("Dbq") = "/data/cancel.accdb"
                                                                                                 CType(d, AdvancedPropertiesDialog).Cancel_Button.PerformClick()
                                                                                             End Sub)
                                f.PropertiesButton.PerformClick()
                                ' Cancel must leave the value set by the earlier OK.
                                sAfterCancel = oEditor.DatabaseTextBox.Text
                                f.OK_Button.PerformClick()
                            End Sub)
        Assert.Equal("/data/ok.accdb", sAfterOk)
        Assert.Equal("/data/ok.accdb", sAfterCancel)
        ' The final string keeps the value chosen with OK.
        Assert.Contains("dbq=/data/ok.accdb", oDialog.ConnectionString)
    End Sub

    <Fact>
    Public Sub FailedTestConnectionShowsTheRedDotAndTheError()
        ' Both cases must fail the connection test. The SQL Server case uses port 1 with a 2 s
        ' Connect Timeout, so it fails quickly. The Oracle case has no password.
        For Each oCase As DBConnectionDialog In {New DBConnectionDialog With {.ConnectionType = ConnectionType.MicrosoftSQLServer, .ConnectionString = "Data Source=localhost,1;User ID=u;Password=p;Connect Timeout=2"},
                                                 New DBConnectionDialog With {.ConnectionType = ConnectionType.Oracle, .ConnectionString = "Data Source=orcl;User ID=scott"}}
            Dim oMessages As New List(Of String)
            Dim bRed As Boolean, bGreen As Boolean
            ShowDialog(oCase, Sub(f, e)
                                  ' The message box opens inside the click, so the handler for it
                                  ' must be registered beforehand.
                                  OnNextMessageBox("Connection Test", oMessages)
                                  f.TestConnectionButton.PerformClick()
                                  bRed = f.pic_DatabaseStatusFault.Visible
                                  bGreen = f.pic_DatabaseStatusOK.Visible
                                  f.Cancel_Button.PerformClick()
                              End Sub)
            ' Each editor must show exactly one "Connection Test" box, with the fault dot shown
            ' and the OK dot hidden.
            Assert.Equal({"Connection Test"}, oMessages)
            Assert.True(bRed)
            Assert.False(bGreen)
        Next
    End Sub

End Class
