' Checks how fkt_scanloadSettings builds gl_ListScanRoutineData from the [Projects] list and each
' project's own section, and which result codes it returns. WriteProjects writes four projects
' that differ in where they are marked active, and P4 also varies key case and its schedule
' values.
Imports Xunit

Public Class LoadSettingsTests

    Private Sub WriteProjects(ByVal sP4Hour As String)
        ' P1 is active in both places. P2 is inactive in its own section, and P3 is inactive in
        ' the list. P4 writes its key in lower case.
        WriteIni("[Settings]", "InstanceCounterTotal=2",
                 "[Projects]", "P1=1", "P2=1", "P3=0", "P4=1",
                 "[P1]", "ProjectActive=1", "sourcepath=/tmp/p1", "intervalindex=3", "formatfile=*.csv",
                 "[P2]", "ProjectActive=0",
                 "[P3]", "ProjectActive=1",
                 "[P4]", "projectactive=1", "intervalindex=0", "weekday=2", "hour=" & sP4Hour, "binfilemodus=1", "ScanOnlyLastXHour=4")
    End Sub

    Private Function ProjectNames() As String
        Return String.Join(",", gl_ListScanRoutineData.Select(Function(p) p.sProjectName))
    End Function

    <Fact>
    Public Sub LoadsProjectsActiveInBothPlacesAndReportsChanges()
        WriteProjects("8")
        gl_bLicenceOneProject = False
        gl_ListScanRoutineData.Clear()

        Assert.Equal(3, fkt_scanloadSettings(True))
        ' Only projects marked 1 in both the list and their section are loaded, and the key's case
        ' does not matter.
        Assert.Equal("P1,P4", ProjectNames())
        Dim oP4 As cls_ListScanRoutineData = gl_ListScanRoutineData(1)
        Assert.Equal(2, oP4.iWeekday)
        Assert.Equal(1, oP4.iBinfilemodus)
        Assert.Equal(4, oP4.iScanOnlyLastXHour)
        ' With no formatfile key, the pattern becomes "*".
        Assert.Equal("*", oP4.sFormatfile)
        Assert.Equal(2, gl_iInstanceCounterTotal)

        ' Reading unchanged settings gives 1.
        Assert.Equal(1, fkt_scanloadSettings(True))

        clsFU.INIWrite(gl_sIniFile, "P4", "hour", "9")
        ' With False, the changed hour is not taken over (it stays 8). With True, the result is 3
        ' and the new hour 9 is taken over.
        Assert.Equal(1, fkt_scanloadSettings(False))
        Assert.Equal(8, gl_ListScanRoutineData(1).iHour)
        Assert.Equal(3, fkt_scanloadSettings(True))
        Assert.Equal(9, gl_ListScanRoutineData(1).iHour)
    End Sub

    <Fact>
    Public Sub OneProjectLicenceKeepsOnlyTheFirstProject()
        WriteProjects("8")
        gl_bLicenceOneProject = True
        gl_ListScanRoutineData.Clear()

        Assert.Equal(3, fkt_scanloadSettings(True))
        Assert.Equal("P1", ProjectNames())
    End Sub

    <Fact>
    Public Sub UnreadableScheduleGivesZero()
        WriteProjects("eight")
        gl_bLicenceOneProject = False

        ' A value that is not a number, here "eight", makes the whole load give 0.
        Assert.Equal(0, fkt_scanloadSettings(True))
    End Sub

End Class
