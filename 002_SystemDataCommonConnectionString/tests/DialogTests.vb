Imports Xunit

Public Class DialogTests

    <Fact>
    Public Sub CustomTypeShowsTheCallersEditorOrAsksForAType()
        Dim oCustom As New OracleConnectionEditor
        Dim oShown As ConnectionEditorBase = Nothing
        Dim oDialog As New DBConnectionDialog With {.ConnectionType = ConnectionType.Custom, .CustomConnectionEditor = oCustom, .ConnectionString = "Data Source=custom"}
        ShowDialog(oDialog, Sub(f, e)
                                oShown = e
                                f.OK_Button.PerformClick()
                            End Sub)
        Assert.Same(oCustom, oShown)
        Assert.Contains("Data Source=custom", oDialog.ConnectionString)

        Dim oMessages As New List(Of String)
        OnNextMessageBox("Error", oMessages)
        Dim oNoEditor As New DBConnectionDialog With {.ConnectionType = ConnectionType.Custom, .ConnectionString = "Data Source=x"}
        Assert.NotEqual(DialogResult.OK, oNoEditor.ShowDialog())
        Assert.Equal({"Error"}, oMessages)
    End Sub

    <Fact>
    Public Sub TitleComesFromTheCallerOrTheEditorAndSizeFromTheEditor()
        Dim sTitle As String = "", oSize As Drawing.Size
        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.Oracle, .DialogTitle = "Pick a database"},
                   Sub(f, e)
                       sTitle = f.DialogTitle
                       f.Cancel_Button.PerformClick()
                   End Sub)
        Assert.Equal("Pick a database", sTitle)

        ShowDialog(New DBConnectionDialog With {.ConnectionType = ConnectionType.Oracle, .UsePreferedsize = True},
                   Sub(f, e)
                       sTitle = f.DialogTitle
                       oSize = f.ClientSize - New Drawing.Size(0, f.TopPanel.Height + f.BottomPanel.Height)
                       f.Cancel_Button.PerformClick()
                   End Sub)
        Assert.Equal("Oracle Connection Editor", sTitle)
        Assert.Equal(New Drawing.Size(400, 120), oSize)
    End Sub

End Class
