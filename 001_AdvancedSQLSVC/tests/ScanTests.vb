' Calls fkt_scanproject directly on temporary folders and checks the entries it adds to
' gl_ListConvertFileStack. It checks the converter command line built for each entry, the filters
' used in bin file mode, and the result for a missing folder.
Imports Xunit

Public Class ScanTests

    <Fact>
    Public Sub QueuesEachMatchingFileOnceWithTheConverterCommandLine()
        WriteIni("[Settings]")
        Dim sSource As String = NewFolder()
        IO.Directory.CreateDirectory(sSource & "sub")
        IO.File.WriteAllText(sSource & "a.csv", "1")
        IO.File.WriteAllText(sSource & "sub/b.csv", "2")
        IO.File.WriteAllText(sSource & "c.txt", "3")
        gl_ListConvertFileStack.Clear()
        Dim oProject As New cls_ListScanRoutineData With {.sProjectName = "P1", .sSourcepath = sSource, .sFormatfile = "*.csv;*.txt"}

        ' Patterns are separated by ";" and subfolders are searched. A second scan of the same
        ' files must not queue them again.
        Assert.Equal(0, fkt_scanproject(oProject))
        Assert.Equal(0, fkt_scanproject(oProject))

        Assert.Equal("a.csv,b.csv,c.txt", String.Join(",", gl_ListConvertFileStack.Select(Function(f) f.sFilename).OrderBy(Function(s) s)))
        Dim oItem As cls_ListConvertFileStack = gl_ListConvertFileStack.Find(Function(f) f.sFilename = "b.csv")
        ' The parameters start with a space and carry two spaces after /STARTSFROMSERVICE. The
        ' subfolder is given relative to the source path.
        Assert.Equal(" /STARTSFROMSERVICE  /PROJECT:""P1"" /SOURCE:""" & sSource & "sub/b.csv"" /SUBFOLDER:""sub""", oItem.sExeParameter)
        ' The converter path is joined with a backslash, whatever the platform.
        Assert.Equal(New clsThisApp().AppPath & "\AdvancedSQLV2.exe", oItem.sExeFile)
        Assert.Contains("/SUBFOLDER:""""", gl_ListConvertFileStack.Find(Function(f) f.sFilename = "a.csv").sExeParameter)
        ' Checked after both scans, the status still reports the three files from the first scan.
        Assert.StartsWith("new files added to stack: 3", clsFU.INIRead(gl_sFileStatus, "Status", "P1"))
    End Sub

    <Fact>
    Public Sub BinfilemodusSkipsIndexedAndOldFiles()
        WriteIni("[Settings]")
        Dim sSource As String = NewFolder()
        For Each sName As String In {"new.csv", "done.csv", "old.csv"}
            IO.File.WriteAllText(sSource & sName, sName)
        Next
        IO.File.SetLastWriteTime(sSource & "old.csv", Now.AddHours(-5))
        ' The index file has a header line followed by one file name per line; a listed name is
        ' skipped.
        IO.File.WriteAllText(gl_sPathAllUserApplication & "PBin_Sourcefile.db", "INDEX FILE DATABASE" & vbNewLine & "done.csv")
        gl_ListConvertFileStack.Clear()

        ' Only new.csv is queued: done.csv is listed in the index, and old.csv, 5 hours old, is
        ' older than the 2-hour window.
        fkt_scanproject(New cls_ListScanRoutineData With {.sProjectName = "PBin", .sSourcepath = sSource, .sFormatfile = "*.csv", .iBinfilemodus = 1, .iScanOnlyLastXHour = 2})

        Assert.Equal("new.csv", String.Join(",", gl_ListConvertFileStack.Select(Function(f) f.sFilename)))
    End Sub

    <Fact>
    Public Sub MissingSourceFolderGives100()
        WriteIni("[Settings]")
        ' A source folder that does not exist gives 100.
        Assert.Equal(100, fkt_scanproject(New cls_ListScanRoutineData With {.sProjectName = "P1", .sSourcepath = "/nonexistent/folder/", .sFormatfile = "*"}))
    End Sub

End Class
