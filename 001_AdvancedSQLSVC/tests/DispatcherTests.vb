' Tests the dispatcher Sub_ThreadRunTaskStack on its own thread, fed by a queue that
' fkt_scanproject fills, and then the whole scan loop that sub_ThreadingStart runs. Each test
' writes its ini file through WriteIni, sets the shared counters and sets the stop flag
' gl_bThreadRunTaskStackSTOP to False before it starts a thread. It ends that thread by setting
' the flag and joining it. Progress is read from AdvancedSQLV2.log beside the assembly and from
' the status ini gl_sFileStatus.
Imports System.Threading
Imports Xunit

Public Class DispatcherTests

    <Fact>
    Public Sub DropsConvertedFilesAndRetriesFailuresUpToTheLimit()
        WriteIni("[Settings]")
        Dim sSource As String = NewFolder()
        For Each sName As String In {"ok.csv", "retry.csv", "limit.csv"}
            IO.File.WriteAllText(sSource & sName, sName)
        Next
        gl_ListConvertFileStack.Clear()
        fkt_scanproject(New cls_ListScanRoutineData With {.sProjectName = "PRun", .sSourcepath = sSource, .sFormatfile = "*.csv"})
        ' Two files are deleted after they are queued, so their runs fail; the test sees this
        ' through retry.csv's error count.
        IO.File.Delete(sSource & "retry.csv")
        IO.File.Delete(sSource & "limit.csv")
        Dim oRetry As cls_ListConvertFileStack = gl_ListConvertFileStack.Find(Function(f) f.sFilename = "retry.csv")
        ' limit.csv starts with an error count of 5, and retry.csv starts at 0. The test expects
        ' limit.csv to be run once more (its path is in the log) and then dropped, while retry.csv
        ' stays queued.
        gl_ListConvertFileStack.Find(Function(f) f.sFilename = "limit.csv").iErrorCount = 5
        gl_iInstanceCounterTotal = 1
        gl_bThreadRunTaskStackSTOP = False

        Dim oDispatcher As New Thread(AddressOf Sub_ThreadRunTaskStack)
        oDispatcher.Start()
        Dim iMostActive As Integer = 0
        WaitFor(Function()
                    ' This is sampled every 100 ms. With gl_iInstanceCounterTotal at 1, more than
                    ' one active converter at any sample fails the test.
                    iMostActive = Math.Max(iMostActive, gl_iInstanceCounterActive)
                    Return oRetry.iErrorCount = 2
                End Function, 90)
        gl_bThreadRunTaskStackSTOP = True
        Assert.True(oDispatcher.Join(30000))

        Assert.Equal(1, iMostActive)
        ' ok.csv and limit.csv must have left the queue, leaving only the retry.csv entry.
        Assert.Equal({oRetry}, gl_ListConvertFileStack)
        Dim sLog As String = IO.File.ReadAllText(New clsThisApp().AppPath & "/AdvancedSQLV2.log")
        Assert.Contains("/SOURCE:" & sSource & "ok.csv", sLog)
        Assert.Contains("/SOURCE:" & sSource & "limit.csv", sLog)
        Assert.Equal("waiting for next file...", clsFU.INIRead(gl_sFileStatus, "Status", "PRun"))
    End Sub

    <Fact>
    Public Sub HoldsBackAFileUntilItsWriterIsDone()
        WriteIni("[Settings]")
        Dim sSource As String = NewFolder()
        IO.File.WriteAllText(sSource & "busy.csv", "1")
        gl_ListConvertFileStack.Clear()
        fkt_scanproject(New cls_ListScanRoutineData With {.sProjectName = "PBusy", .sSourcepath = sSource, .sFormatfile = "*.csv"})
        Dim sLogFile As String = New clsThisApp().AppPath & "/AdvancedSQLV2.log"
        IO.File.Delete(sLogFile)
        gl_iInstanceCounterTotal = 1
        gl_bThreadRunTaskStackSTOP = False

        Dim oDispatcher As New Thread(AddressOf Sub_ThreadRunTaskStack)
        ' FileShare.None holds the file locked. While it is held for 7 s, no converter may start,
        ' so no log appears. After the lock is released, the file must be converted within 30 s.
        Using oWriter As New IO.FileStream(sSource & "busy.csv", IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            oDispatcher.Start()
            Thread.Sleep(7000)
            Assert.False(IO.File.Exists(sLogFile))
        End Using
        WaitFor(Function() IO.File.Exists(sLogFile) AndAlso IO.File.ReadAllText(sLogFile).Contains(sSource & "busy.csv"), 30)
        gl_bThreadRunTaskStackSTOP = True
        Assert.True(oDispatcher.Join(30000))
    End Sub

    <Fact>
    Public Sub ScanLoopQueuesAndConvertsAndReloadsOnSavetoggle()
        Dim sSource As String = NewFolder()
        IO.File.WriteAllText(sSource & "loop.csv", "1")
        ' Sets up one active project scanning the new folder, with InstanceCounterTotal=1 so that
        ' a single converter runs.
        WriteIni("[Settings]", "InstanceCounterTotal=1",
                 "[Projects]", "P1=1",
                 "[P1]", "ProjectActive=1", "intervalindex=3", "formatfile=*.csv", "sourcepath=" & sSource)
        gl_bLicenceOneProject = False
        ' Loads the project list before the threads start; 3 is the result the settings tests
        ' expect after a change.
        Assert.Equal(3, fkt_scanloadSettings(True))
        Dim sLogFile As String = New clsThisApp().AppPath & "/AdvancedSQLV2.log"
        IO.File.Delete(sLogFile)

        sub_ThreadingStart()
        WaitFor(Function() IO.File.Exists(sLogFile) AndAlso IO.File.ReadAllText(sLogFile).Contains(sSource & "loop.csv"), 60)
        ' Adds a second active project and sets savetogglesvc while the loop runs. The loop must
        ' notice this and reload, which brings gl_ListScanRoutineData to two entries.
        clsFU.INIWrite(gl_sIniFile, "Projects", "P2", "1")
        clsFU.INIWrite(gl_sIniFile, "P2", "ProjectActive", "1")
        clsFU.INIWrite(gl_sIniFile, "Settings", "savetogglesvc", "1")
        WaitFor(Function() gl_ListScanRoutineData.Count = 2, 60)
        Assert.Equal(0, fkt_ThreadingStop())

        ' After the reload, the toggle must read 0 again.
        Assert.Equal("0", clsFU.INIRead(gl_sIniFile, "Settings", "savetogglesvc"))
        Assert.True(ThreadsFileScannerStartUps.Join(10000))
        ' The dispatcher sees the stop flag after its 10 s pause.
        Thread.Sleep(12000)
    End Sub

End Class
