' Checks how DBConnectionDialog picks the editor, the title and the size for its form. The form is
' driven through the DialogDriver helpers, whose actions end by clicking OK or Cancel.
Imports Xunit

Public Class DialogTests

    <Fact>
    Public Sub CustomTypeShowsTheCallersEditorOrAsksForAType()
        Dim oCustom As New OracleConnectionEditor
        Dim oShown As ConnectionEditorBase = Nothing
        ' With the Custom type, the form must show the caller's own editor instance and pass the
        ' string through it.
        Dim oDialog As New DBConnectionDialog With {.ConnectionType = ConnectionType.Custom, .CustomConnectionEditor = oCustom, .ConnectionString = "Data Source=custom"}
        ShowDialog(oDialog, Sub(f, e)
                                oShown = e
                                f.OK_Button.PerformClick()
                            End Sub)
        Assert.Same(oCustom, oShown)
        Assert.Contains("Data Source=custom", oDialog.ConnectionString)

        Dim oMessages As New List(Of String)
        ' This is registered before the modal call, which blocks. Without an editor, one "Error"
        ' box is expected and the result is not OK.
        OnNextMessageBox("Error", oMessages)
        Dim oNoEditor As New DBConnectionDialog With {.ConnectionType = ConnectionType.Custom, .ConnectionString = "Data Source=x"}
        Assert.NotEqual(DialogResult.OK, oNoEditor.ShowDialog())
        Assert.Equal({"Error"}, oMessages)
    End Sub

    <Fact>
    Public Sub CustomEditorSurvivesASwitchOfTypeAndASecondShow()
        Dim oCustom As New OracleConnectionEditor
        Dim oDialog As New DBConnectionDialog With {.ConnectionType = ConnectionType.Custom, .CustomConnectionEditor = oCustom}
        ' Starts True, so that if the action never runs, the check that follows fails.
        Dim bDisposed As Boolean = True
        ShowDialog(oDialog, Sub(f, e)
                                ' Switching away from Custom and back must not dispose the
                                ' caller's editor. The second show must then reuse the same
                                ' instance.
                                f.ConnectionType = ConnectionType.ODBC
                                f.ConnectionType = ConnectionType.Custom
                                bDisposed = oCustom.IsDisposed
                                f.OK_Button.PerformClick()
                            End Sub)
        Assert.False(bDisposed)
        Dim oShown As ConnectionEditorBase = Nothing
        Assert.Equal(DialogResult.OK, ShowDialog(oDialog, Sub(f, e)
                                                              oShown = e
                                                              f.OK_Button.PerformClick()
                                                          End Sub))
        Assert.Same(oCustom, oShown)
    End Sub

    <Fact>
    Public Sub CustomTypeWithoutAnEditorFailsItsTest()
        Dim bRed As Boolean
        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.Custom},
                   Sub(f, e)
                       ' Both clicks must run without throwing, because a throw would fail the
                       ' test through the driver. The fault dot must show and the OK dot must be
                       ' hidden.
                       f.PropertiesButton.PerformClick()
                       f.TestConnectionButton.PerformClick()
                       bRed = f.pic_DatabaseStatusFault.Visible AndAlso Not f.pic_DatabaseStatusOK.Visible
                       f.Cancel_Button.PerformClick()
                   End Sub)
        Assert.True(bRed)
    End Sub

    <Fact>
    Public Sub TitleComesFromTheCallerOrTheEditorAndSizeFromTheEditor()
        Dim sTitle As String = "", oSize As Drawing.Size
        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.Oracle, .DialogTitle = "Pick a database"},
                   Sub(f, e)
                       sTitle = f.DialogTitle
                       f.Cancel_Button.PerformClick()
                   End Sub)
        ' A title given by the caller wins.
        Assert.Equal("Pick a database", sTitle)

        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.Oracle, .UsePreferedsize = True},
                   Sub(f, e)
                       sTitle = f.DialogTitle
                       oSize = f.ClientSize - New Drawing.Size(0, f.TopPanel.Height + f.BottomPanel.Height)
                       f.Cancel_Button.PerformClick()
                   End Sub)
        ' With no title set, the editor's DefaultTitle is used. UsePreferedsize sizes the client
        ' area, less the top and bottom panels, to the editor's PreferedSize.
        Assert.Equal("Oracle Connection Editor", sTitle)
        Assert.Equal(New Drawing.Size(400, 120), oSize)
    End Sub

End Class
