' Reads scan settings from the INI file, searches each project's source folder for files to
' convert, queues one converter job per new file, and runs queued jobs under a kill timer.
' fkt_scanloadSettings rebuilds gl_aProjectList and gl_ListScanRoutineData and returns a code that
' says whether the schedule changed. fkt_scanproject turns one project entry into
' cls_ListConvertFileStack items in gl_ListConvertFileStack, and fkt_StartSoftwareForConverting
' runs one such item. Failures raise the shared gl_iErrorCounter, and fkt_scanloadSettings
' restarts the service once it reaches gl_iErrorCounterMAX. gl_iTerminationTimeMIN, loaded with
' the settings, sets both the converter timeout and the timer interval.
Imports System.Text
Imports System.Threading
Imports System.Timers

Module mod_scanroutine
    ''' <summary>
    ''' Kill timer for a converter run that takes too long. The 900000 ms start value (15 minutes)
    ''' holds only until a reload sets Interval from TerminationTimeServiceMIN.
    ''' fkt_StartSoftwareForConverting enables it just around its wait, and the Elapsed handler
    ''' turns it off at its start, so an overrunning run gets one kill pass rather than one every
    ''' interval.
    ''' </summary>
    Private WithEvents tm_terminatetime As New Timers.Timer With {.Interval = 900000, .AutoReset = True} 'alle 15 Minuten
    ''' <summary>
    ''' Names of the active projects from the [Projects] section. The list is cleared and refilled
    ''' on each reload, and fkt_scanloadSettings then reads one INI section per name.
    ''' </summary>
    Public gl_aProjectList As New List(Of String)
    Public gl_aProjectData As New List(Of String)
    Public gl_iDayPrev As Integer
    Public gl_iHourPrev As Integer
    Public gl_iMinutePrev As Integer

    ''' <summary>
    ''' Command block shared by the service-restart call in fkt_scanloadSettings and by
    ''' fkt_StartSoftwareForConverting, which fills it with the current converter command. The timer
    ''' handler passes this same block to ShellAndWaitTerminate, so it has to describe the running
    ''' job when the timer fires.
    ''' </summary>
    Private mtShellAndWait As udtShellAndWait
    ''' <summary>
    ''' Separate block for the wmic call in the timer handler, so that call does not overwrite the
    ''' job held in mtShellAndWait.
    ''' </summary>
    Private mtShellAndWaitTerminate As udtShellAndWait
    Private dy_oldsProjectName As String
    '### tm_interval_Elapsed##
    'Hauptroutine - zum Readin des Arrays
    'neu 08.04.2013
    Public Function fkt_scanloadSettings(Optional bInit As Boolean = False) As Integer
        Dim dy_iERLStatus As Integer = 10
        Dim dy_sb As New StringBuilder
        dy_iERLStatus = 20
        ' dy_sb collects the error report for the Catch block, and dy_sbEvent collects the
        ' informational and warning text. Both start with the method name, so each log entry names
        ' its source.
        dy_sb.Append("mod_scanroutine.fkt_scanloadSettings").AppendLine
        dy_iERLStatus = 30
        Dim dy_sbEvent As New StringBuilder
        dy_iERLStatus = 40
        dy_sbEvent.Append("mod_scanroutine.fkt_scanloadSettings").AppendLine
        dy_iERLStatus = 60
        Try
            '### Variablen
            dy_iERLStatus = 70
            Dim dy_aKeysSection As New List(Of String)
            Dim dy_sProjectDataPart() As String
            Dim dy_sProjectName As String
            Dim dy_sDatavalue As String
            Dim dy_iRunSearchProjectfromList As Integer
            Dim dy_iProjectActive As Integer
            Dim dy_sSavetoggle As String
            dy_iERLStatus = 80

            dy_iERLStatus = 90
            dy_iERLStatus = 100
            dy_iERLStatus = 110
            dy_iERLStatus = 120
            dy_iERLStatus = 130
            ' Baseline result 1. Later steps inside the Try only raise it to 2 or 3, never lower
            ' it.
            dy_iRunSearchProjectfromList = 1
            dy_iERLStatus = 140
            dy_iERLStatus = 150
            '###
            '###
            Dim dy_sProjectList As String
            Dim dy_sTimehelper As String
            Dim dy_sStartApplNew As String
            Dim dy_ListScanRoutineDataItemOld As List(Of cls_ListScanRoutineData)
            dy_sStartApplNew = ""
            dy_iERLStatus = 160
            ' Without the INI file nothing is read or reset, and the baseline result 1 is returned
            ' after a warning.
            If clsFU.FileExists(gl_sIniFile) Then
                dy_iERLStatus = 170
                ' This check runs before ErrorCountMAXService is read below, so it compares
                ' against the limit left by the previous call. On the first call
                ' gl_iErrorCounterMAX has whatever value it held before any load.
                If gl_iErrorCounter >= gl_iErrorCounterMAX Then
                    dy_iERLStatus = 180
                    ' With administrative rights the service is restarted through the controller
                    ' executable in the application folder, and the counter is reset. Without them
                    ' only a warning can be logged.
                    If clsFU.isAdministrator Then
                        dy_iERLStatus = 190
                        ' With a service name of MySvc the arguments become  /RESTART
                        ' /SERVICENAME:"MySvc". The doubled quotes in the literal produce real
                        ' quote marks, so a name with spaces stays one argument.
                        dy_sTimehelper = " /RESTART "
                        dy_iERLStatus = 200
                        dy_sTimehelper &= " /SERVICENAME:""" & gl_sServiceName & """"
                        dy_iERLStatus = 210
                        dy_sbEvent.Append("Restart Service... " & vbNewLine & "gl_iErrorCounter: " & gl_iErrorCounter.ToString & vbNewLine & gl_sPathApplication & vbNewLine & dy_sTimehelper).AppendLine
                        dy_iERLStatus = 220
                        clsLog.Eventlog(dy_sbEvent, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Warning, True)
                        '### Linearer funkionsablauf
                        dy_iERLStatus = 230
                        With mtShellAndWait
                            dy_iERLStatus = 240
                            .bNoTerminate = False 'Ende wenn Prog Beendet
                            'defaultwert:
                            dy_iERLStatus = 250
                            .bLogFile = False
                            dy_iERLStatus = 260
                            .sCommand = gl_sPathApplication & "\AdvancedSVCCtrl.exe"
                            dy_iERLStatus = 270
                            .sArguments = dy_sTimehelper
                        End With
                        dy_iERLStatus = 280
                        dy_iERLStatus = 290
                        ' The call blocks this method, and gl_iErrorCounter is set back to 0 only
                        ' after it returns.
                        ShellAndWait(mtShellAndWait)
                        dy_iERLStatus = 300
                        gl_iErrorCounter = 0
                        dy_iERLStatus = 310
                    Else
                        dy_iERLStatus = 320
                        dy_iERLStatus = 330
                        ' The stamp has hour resolution, so it changes once per clock hour. While
                        ' the counter stays at the limit, this warning reaches the event log at
                        ' most once an hour, and gl_sLastErrorEventlogMessage keeps the stamp of
                        ' the last one written.
                        dy_sTimehelper = Now.ToString("yyyyMMddHH")
                        dy_iERLStatus = 340
                        'nur einmal pro Stunde Speichern
                        If gl_sLastErrorEventlogMessage <> dy_sTimehelper Then
                            dy_iERLStatus = 350
                            gl_sLastErrorEventlogMessage = dy_sTimehelper
                            dy_iERLStatus = 360
                            dy_sbEvent.Append("Restart Service necessary!!! Please Restart the Service! " & vbNewLine &
                                     "Please Check, is the Service Program is started with Administrative Rights. Read the manual for more informations." & vbNewLine &
                                     "gl_iErrorCounter: " & gl_iErrorCounter.ToString & vbNewLine &
                                     "Last selected counted Error:" & vbNewLine &
                                     gl_sLastError).AppendLine()
                            dy_iERLStatus = 370
                            clsLog.Eventlog(dy_sbEvent, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Warning, True)
                            dy_iERLStatus = 380
                        End If
                        dy_iERLStatus = 390
                    End If
                    dy_iERLStatus = 400
                End If
                dy_iERLStatus = 410
                '-
                'Pr? lade Befehl einlesen!
                dy_sSavetoggle = clsFU.INIRead(gl_sIniFile, "Settings", "savetogglesvc", "0")
                dy_iERLStatus = 420
                'einlesen maximale fehleranzahl
                gl_iErrorCounterMAX = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, "Settings", "ErrorCountMAXService", "20"))
                dy_iERLStatus = 430
                'eventlograte
                gl_sEventlogRate = clsFU.INIRead(gl_sIniFile, "Settings", "EventlogRateBit", "0")
                dy_iERLStatus = 440
                clsLog.EventlogRateBit = gl_sEventlogRate 'Min. Eventlog Status Populate to Logclass
                'einlesen anzahl suchthreads
                dy_iERLStatus = 450
                gl_iInstanceCounterTotal = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, "Settings", "InstanceCounterTotal", "1"))
                dy_iERLStatus = 460
                ' gl_iScanRoutineCounter is reset to InstanceCounterTotal on every call, whether
                ' or not projects are reloaded.
                gl_iScanRoutineCounter = gl_iInstanceCounterTotal
                dy_iERLStatus = 470
                If dy_sSavetoggle = "1" Then
                    dy_iERLStatus = 480
                    dy_iRunSearchProjectfromList = 2
                    dy_iERLStatus = 490
                End If
                dy_iERLStatus = 500
                ' Either trigger rebuilds the whole project list. With neither, the project data
                ' in memory stays as it was.
                If bInit Or dy_sSavetoggle = "1" Then
                    dy_iERLStatus = 510
                    'Hole Projekteinstellungen
                    clsLog.Eventlog("fkt_scanloadSettings", "Read Projects settings...", cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Information, False)
                    'einlesen der List
                    dy_iERLStatus = 520
                    ' Each entry is split on "€": part 0 is the project name and part 1 the active
                    ' flag. So "Alpha€1" adds Alpha and "Beta€0" is skipped. An entry without "€"
                    ' has no part 1 and throws, which aborts the reload with result 0.
                    dy_aKeysSection = clsFU.INIReadAllSection(gl_sIniFile, "Projects")
                    'anzahl projekte in liste ermitteln
                    dy_iERLStatus = 530
                    ' The list is emptied before refilling, so a project dropped from [Projects]
                    ' disappears from it on this reload.
                    gl_aProjectList.Clear()
                    dy_iERLStatus = 540
                    For Each dy_sDatavalue In dy_aKeysSection
                        dy_iERLStatus = 550
                        dy_sProjectDataPart = dy_sDatavalue.Split("€")
                        dy_iERLStatus = 560
                        dy_sProjectName = dy_sProjectDataPart(0)
                        dy_iERLStatus = 570
                        dy_iProjectActive = Int(dy_sProjectDataPart(1))
                        dy_iERLStatus = 580
                        If dy_iProjectActive > 0 Then
                            dy_iERLStatus = 590
                            gl_aProjectList.Add(dy_sProjectName)
                            dy_iERLStatus = 600
                            ' With a one-project licence the loop stops at the first active entry,
                            ' so only that project is listed.
                            If gl_bLicenceOneProject = True Then
                                Exit For
                            End If
                            dy_iERLStatus = 610
                        End If
                        dy_iERLStatus = 620
                    Next
                    dy_iERLStatus = 630
                    dy_iERLStatus = 640

                    '### einlesen der Settings
                    'INIFile hat sich geändert, lese Projectdaten neu ein...
                    'einlesen der Projects - Settings, anlegen in der Listvariable
                    'Optimierung gl_ListScanRoutineData
                    gl_ListScanRoutineDataOld.Clear()
                    dy_iERLStatus = 650
                    gl_ListScanRoutineDataOld = New List(Of cls_ListScanRoutineData)(gl_ListScanRoutineData)
                    dy_iERLStatus = 660
                    gl_ListScanRoutineData.Clear()
                    dy_iERLStatus = 670
                    For Each dy_sProjectList In gl_aProjectList
                        dy_iERLStatus = 680
                        ' An item is created for every listed name but added only when the check
                        ' below passes.
                        Dim dy_ListScanRoutineDataItem As New cls_ListScanRoutineData
                        dy_iERLStatus = 690
                        ' A project must also have ProjectActive = "1" in its own section. A name
                        ' listed as active in [Projects] but not here gets no entry, which shows
                        ' up as a count change in the comparison below.
                        If clsFU.INIRead(gl_sIniFile, dy_sProjectList, "ProjectActive", "") = "1" Then
                            dy_iERLStatus = 700
                            dy_ListScanRoutineDataItem.sProjectName = dy_sProjectList
                            dy_iERLStatus = 710
                            ' The stored "1" goes through Int32 to Boolean and gives True. Any
                            ' value reaching this line is "1" because of the check above.
                            dy_ListScanRoutineDataItem.bProjectActive = Convert.ToBoolean(Convert.ToInt32(clsFU.INIRead(gl_sIniFile, dy_sProjectList, "ProjectActive", "")))
                            dy_iERLStatus = 720
                            dy_ListScanRoutineDataItem.sSourcepath = clsFU.INIRead(gl_sIniFile, dy_sProjectList, "sourcepath", "")
                            dy_iERLStatus = 730
                            dy_ListScanRoutineDataItem.iIntervalIndex = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, dy_sProjectList, "intervalindex", "0"))
                            dy_iERLStatus = 740
                            dy_ListScanRoutineDataItem.iWeekday = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, dy_sProjectList, "weekday", "0"))
                            dy_iERLStatus = 750
                            ' Defaults when a key is missing: hour 8, minute 0, weekday 0,
                            ' interval index 0, and format pattern "*", which matches every file
                            ' in GetFiles. Bin-file mode defaults to 0 and ScanOnlyLastXHour to 0,
                            ' meaning no age limit.
                            dy_ListScanRoutineDataItem.iHour = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, dy_sProjectList, "hour", "8"))
                            dy_iERLStatus = 760
                            dy_ListScanRoutineDataItem.iMinute = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, dy_sProjectList, "minute", "0"))
                            dy_iERLStatus = 770
                            dy_ListScanRoutineDataItem.sFormatfile = clsFU.INIRead(gl_sIniFile, dy_sProjectList, "formatfile", "*")
                            dy_iERLStatus = 780
                            dy_ListScanRoutineDataItem.iBinfilemodus = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, dy_sProjectList, "binfilemodus", "0"))
                            dy_iERLStatus = 790
                            dy_ListScanRoutineDataItem.iScanOnlyLastXHour = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, dy_sProjectList, "ScanOnlyLastXHour", "0"))
                            dy_iERLStatus = 800
                            'ini
                            clsFU.INIWrite(gl_sIniFile, dy_sProjectList, "savetogglesvc", "0")
                            dy_iERLStatus = 810
                            'Eintrag in lsittevariable
                            gl_ListScanRoutineData.Add(dy_ListScanRoutineDataItem)
                            dy_iERLStatus = 820
                            dy_sStartApplNew &= " >" & dy_sProjectList & "<" & vbNewLine
                            dy_iERLStatus = 830
                            dy_sbEvent.Append("------------------------------------------------------------").AppendLine()
                            dy_iERLStatus = 840
                            dy_sbEvent.Append(".sProjectName:" & dy_ListScanRoutineDataItem.sProjectName).AppendLine()
                            dy_iERLStatus = 850
                            dy_sbEvent.Append(".bProjectActive:" & dy_ListScanRoutineDataItem.bProjectActive).AppendLine()
                            dy_iERLStatus = 860
                            dy_sbEvent.Append(".sSourcepath:" & dy_ListScanRoutineDataItem.sSourcepath).AppendLine()
                            dy_iERLStatus = 870
                            dy_sbEvent.Append(".iIntervalIndex:" & dy_ListScanRoutineDataItem.iIntervalIndex).AppendLine()
                            dy_iERLStatus = 880
                            dy_sbEvent.Append(".iWeekday:" & dy_ListScanRoutineDataItem.iWeekday).AppendLine()
                            dy_iERLStatus = 890
                            dy_sbEvent.Append(".iHour:" & dy_ListScanRoutineDataItem.iHour).AppendLine()
                            dy_iERLStatus = 900
                            dy_sbEvent.Append(".iMinute:" & dy_ListScanRoutineDataItem.iMinute).AppendLine()
                            dy_iERLStatus = 910
                            dy_sbEvent.Append(".sFormatfile:" & dy_ListScanRoutineDataItem.sFormatfile).AppendLine()
                            dy_iERLStatus = 920
                            dy_sbEvent.Append(".iBinfilemodus:" & dy_ListScanRoutineDataItem.iBinfilemodus).AppendLine()
                            dy_iERLStatus = 930
                            dy_sbEvent.Append(".iScanOnlyLastXHour:" & dy_ListScanRoutineDataItem.iScanOnlyLastXHour).AppendLine()
                            dy_iERLStatus = 940
                        End If
                        dy_iERLStatus = 950
                    Next
                    '-
                    'alles aufgelistet
                    dy_iERLStatus = 960
                    ' Clearing the global flag means the next call rereads projects only if bInit
                    ' is True or the flag is set to "1" again.
                    clsFU.INIWrite(gl_sIniFile, "Settings", "savetogglesvc", "0")
                    dy_iERLStatus = 970
                    clsLog.Eventlog(dy_sbEvent, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Information, True)
                    '-
                    'Terminationszeit einlesen
                    dy_iERLStatus = 980
                    ' The minutes are multiplied into milliseconds, so the default 5 gives 5 * 60
                    ' * 1000 = 300000 ms. A value above 35791 overflows the Integer product and
                    ' throws. A value of 0 or less is rejected by the timer's Interval setter. The
                    ' value is written back so the key exists with the value in use.
                    gl_iTerminationTimeMIN = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, "Settings", "TerminationTimeServiceMIN", "5"))
                    dy_iERLStatus = 990
                    tm_terminatetime.Interval = gl_iTerminationTimeMIN * 60 * 1000
                    dy_iERLStatus = 1000
                    clsFU.INIWrite(gl_sIniFile, "Settings", "TerminationTimeServiceMIN", gl_iTerminationTimeMIN.ToString)
                    dy_iERLStatus = 1010
                    'auf null zurücksetzen
                    gl_iErrorCounter = 0
                    dy_iERLStatus = 1020
                    clsFU.DeleteFile(gl_sFileStatus, True)
                    dy_iERLStatus = 1030
                    'Endresultat festlegen:
                    If gl_ListScanRoutineDataOld.Count <> gl_ListScanRoutineData.Count Then
                        dy_iERLStatus = 1040
                        dy_iRunSearchProjectfromList = 3
                        dy_iERLStatus = 1050
                    Else
                        dy_iERLStatus = 1060
                        dy_iERLStatus = 1070
                        For Each dy_ListScanRoutineDataItem As cls_ListScanRoutineData In gl_ListScanRoutineData
                            dy_iERLStatus = 1080
                            dy_iERLStatus = 1090
                            ' FindAll returns an empty list for a project that did not exist
                            ' before, and that case also yields 3.
                            dy_ListScanRoutineDataItemOld = gl_ListScanRoutineDataOld.FindAll(Function(y As cls_ListScanRoutineData) y.sProjectName = dy_ListScanRoutineDataItem.sProjectName)
                            dy_iERLStatus = 1100
                            If dy_ListScanRoutineDataItemOld.Count <> 0 Then
                                dy_iERLStatus = 1110
                                ' Only hour, interval index, minute, weekday, source path and
                                ' format pattern are compared. A change limited to bin-file mode
                                ' or ScanOnlyLastXHour leaves the result at 1 or 2. Example: hour
                                ' 8 before and 9 now gives 3.
                                If dy_ListScanRoutineDataItemOld(0).iHour <> dy_ListScanRoutineDataItem.iHour Then
                                    dy_iRunSearchProjectfromList = 3
                                End If
                                dy_iERLStatus = 1120
                                If dy_ListScanRoutineDataItemOld(0).iIntervalIndex <> dy_ListScanRoutineDataItem.iIntervalIndex Then
                                    dy_iRunSearchProjectfromList = 3
                                End If
                                dy_iERLStatus = 1130
                                If dy_ListScanRoutineDataItemOld(0).iMinute <> dy_ListScanRoutineDataItem.iMinute Then
                                    dy_iRunSearchProjectfromList = 3
                                End If
                                dy_iERLStatus = 1140
                                If dy_ListScanRoutineDataItemOld(0).iWeekday <> dy_ListScanRoutineDataItem.iWeekday Then
                                    dy_iRunSearchProjectfromList = 3
                                End If
                                dy_iERLStatus = 1150
                                If dy_ListScanRoutineDataItemOld(0).sSourcepath <> dy_ListScanRoutineDataItem.sSourcepath Then
                                    dy_iRunSearchProjectfromList = 3
                                End If
                                dy_iERLStatus = 1160
                                If dy_ListScanRoutineDataItemOld(0).sFormatfile <> dy_ListScanRoutineDataItem.sFormatfile Then
                                    dy_iRunSearchProjectfromList = 3
                                End If
                                dy_iERLStatus = 1170
                            Else
                                dy_iERLStatus = 1180
                                dy_iRunSearchProjectfromList = 3
                                dy_iERLStatus = 1190
                            End If
                            dy_iERLStatus = 1200
                            ' The first difference ends the loop, since the result cannot go above
                            ' 3.
                            If dy_iRunSearchProjectfromList >= 3 Then
                                dy_iERLStatus = 1210
                                Exit For
                            End If
                            dy_iERLStatus = 1230
                        Next
                        dy_iERLStatus = 1240
                    End If
                    dy_iERLStatus = 1250
                End If
                dy_iERLStatus = 1260
            Else
                dy_iERLStatus = 1270
                dy_sbEvent.Append("file not exist: " & vbNewLine & gl_sIniFile).AppendLine()
                dy_iERLStatus = 1280
                clsLog.Eventlog(dy_sbEvent, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Warning, True)
                dy_iERLStatus = 1290
            End If
            'Return Von RunSearchProjectfromList
            dy_iERLStatus = 1300
            Return dy_iRunSearchProjectfromList
        Catch ex As Exception
            dy_iERLStatus = 1320
            ' A failure counts toward gl_iErrorCounterMAX and returns 0, a value no success path
            ' produces.
            gl_iErrorCounter += 1
            dy_iERLStatus = 1330
            dy_sb.Append("Error Counter: " & gl_iErrorCounter).AppendLine()
            dy_iERLStatus = 1340
            dy_sb.Append("Error line: " & Err.Erl).AppendLine()
            dy_iERLStatus = 1350
            dy_sb.Append(ex.ToString).AppendLine()
            dy_iERLStatus = 1360
            clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            dy_iERLStatus = 1370
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Scans one project's source folder and its subfolders for each pattern in the format string,
    ''' then drops files that are in use, too old (bin-file mode), listed in the project's index
    ''' file, or already queued. One converter job per remaining file goes onto
    ''' gl_ListConvertFileStack. Returns 0 normally, 10 when the error counter had reached its limit
    ''' on entry, and 100 when the scan throws outside the per-file block.
    ''' </summary>
    Public Function fkt_scanproject(ListItemScanRoutineData As cls_ListScanRoutineData) As Integer
        '### Variablen
        Dim dy_iERLStatus As Integer = 10
        Dim dy_sb As New StringBuilder
        dy_iERLStatus = 20
        Dim dy_sbEvent As New StringBuilder
        dy_iERLStatus = 30
        dy_sb.Append("mod_scanroutine.fkt_scanproject").AppendLine()
        dy_iERLStatus = 40
        dy_sb.Append("Project:" & ListItemScanRoutineData.sProjectName).AppendLine()
        dy_iERLStatus = 50
        dy_sb.Append("iThreadID:" & ListItemScanRoutineData.iThreadID.ToString).AppendLine()
        dy_iERLStatus = 60
        dy_sbEvent.Append("mod_scanroutine.fkt_scanproject").AppendLine()
        dy_iERLStatus = 70
        dy_sbEvent.Append("Project:" & ListItemScanRoutineData.sProjectName).AppendLine()
        dy_iERLStatus = 80
        dy_sbEvent.Append("iThreadID:" & ListItemScanRoutineData.iThreadID.ToString).AppendLine()
        dy_iERLStatus = 90
        dy_iERLStatus = 100
        dy_iERLStatus = 110
        Dim dy_aSearchfilenames As New ArrayList
        Dim dy_sFilename As String
        dy_iERLStatus = 120
        Dim dy_sCMDLine As String = ""
        Dim dy_sFile As String
        dy_iERLStatus = 130
        dy_iERLStatus = 140
        Dim dy_sFilenameRAW As String
        dy_sFilenameRAW = ""
        dy_iERLStatus = 150
        Dim dy_iReturn As Integer
        dy_iReturn = 0
        dy_iERLStatus = 160

        dy_iERLStatus = 170
        dy_iERLStatus = 180

        '##
        Try
            dy_iERLStatus = 190
            Dim dy_ListConvertFileStack As New List(Of cls_ListConvertFileStack)
            dy_iERLStatus = 200
            Dim dy_ListConvertFileStackItem As New cls_ListConvertFileStack
            dy_iERLStatus = 210
            Dim dy_iCountNewFilesAdded As Integer
            dy_iCountNewFilesAdded = 0
            dy_iERLStatus = 220
            ' The format string is split on ";", so "*.sql;*.txt" gives two patterns searched one
            ' after the other; the array is also kept in the shared gl_arFormatfile. A file
            ' matching both patterns is found twice, and the second copy is dropped by the queue
            ' check further down.
            gl_arFormatfile = ListItemScanRoutineData.sFormatfile.Split(";")
            dy_iERLStatus = 230
            'Prüfen ob maximale Fehleranzahl erreicht worden ist
            If gl_iErrorCounter >= gl_iErrorCounterMAX Then
                dy_iERLStatus = 240
                dy_sb.Append("Error Counter >= MAX: " & gl_iErrorCounter).AppendLine
                dy_iERLStatus = 250
                'State für wenn der Dienst selbst blockiert und gestopt wurde
                dy_iReturn = 10
                dy_iERLStatus = 260
            End If
            dy_iERLStatus = 270
            dy_sb.Append("Scan Source path " & ListItemScanRoutineData.sSourcepath).AppendLine
            dy_iERLStatus = 280
            'Variable in welche der Pfad kopiert wird, dann von unten her kann samt unterordner gesucht werden. Pfad in der Datenbank fix.
            Dim dy_sSearchPathTMP As String
            dy_sSearchPathTMP = ListItemScanRoutineData.sSourcepath
            dy_iERLStatus = 290
            'Durchsucht den Stack Ordner nach Excel, BudgetListe Dateien.

            '### Prüfung ob Datei vor x Stunden verändert wurde, für Datenbank Load relevant.
            dy_iERLStatus = 300
            dy_iERLStatus = 310
            dy_iERLStatus = 320
            dy_sb.Append("iScanOnlyLastXHour" & ListItemScanRoutineData.iScanOnlyLastXHour).AppendLine
            dy_iERLStatus = 330
            dy_aSearchfilenames.Clear()
            dy_iERLStatus = 340
            For Each dy_sFilename In gl_arFormatfile
                dy_iERLStatus = 350
                ' GetFiles with AllDirectories walks every subfolder. A source path that does not
                ' exist throws here and ends the scan with result 100.
                Dim di As IO.DirectoryInfo = New IO.DirectoryInfo(dy_sSearchPathTMP)
                dy_iERLStatus = 360
                Dim aryFi As IO.FileInfo() = di.GetFiles(dy_sFilename, IO.SearchOption.AllDirectories)
                dy_iERLStatus = 370

                Dim fi As IO.FileInfo
                For Each fi In aryFi
                    dy_iERLStatus = 380
                    ' In bin-file mode (1) a file counts only if it was written within the last
                    ' iScanOnlyLastXHour hours, or always when that value is 0. Example: with 2
                    ' hours the limit is 120 minutes, so a file written 90 minutes ago passes and
                    ' one written 150 minutes ago does not.
                    If ListItemScanRoutineData.iBinfilemodus = 1 Then
                        dy_iERLStatus = 390
                        Dim lastModDate As DateTime = IO.File.GetLastWriteTime(fi.FullName)
                        dy_iERLStatus = 400
                        Dim dy_iDiffMinute As Integer = DateDiff(DateInterval.Minute, lastModDate, Now)
                        dy_iERLStatus = 410
                        If dy_iDiffMinute <= ListItemScanRoutineData.iScanOnlyLastXHour * 60 Or ListItemScanRoutineData.iScanOnlyLastXHour = 0 Then
                            dy_iERLStatus = 420
                            'if file not inuse, add in filestack
                            'Datei liste aufbauen, backend for search next file
                            'Add file to list
                            If clsFU.FileNotInUse(fi.FullName) Then
                                dy_iERLStatus = 430
                                dy_aSearchfilenames.Add(fi.FullName)
                                dy_iERLStatus = 440
                                dy_sb.Append("dy_iDiffMinute:" & dy_iDiffMinute.ToString & "  >Found File: " & fi.FullName).AppendLine()
                                dy_iERLStatus = 450
                                dy_sbEvent.Append("dy_iDiffMinute:" & dy_iDiffMinute.ToString & "  >Found File: " & fi.FullName).AppendLine()
                                dy_iERLStatus = 460
                            End If
                            dy_iERLStatus = 470
                        End If
                        dy_iERLStatus = 480
                    Else
                        dy_iERLStatus = 490
                        If clsFU.FileNotInUse(fi.FullName) Then
                            dy_iERLStatus = 500
                            dy_aSearchfilenames.Add(fi.FullName)
                            dy_iERLStatus = 510
                            dy_sb.Append("  >Found File: " & fi.FullName).AppendLine()
                            dy_iERLStatus = 520
                            dy_sbEvent.Append("  >Found File: " & fi.FullName).AppendLine()
                            dy_iERLStatus = 530
                        End If
                        dy_iERLStatus = 540
                    End If
                    dy_iERLStatus = 550
                Next
                dy_iERLStatus = 560
            Next
            dy_iERLStatus = 570
            ' These counts cover every file that passed the filters above, before the index and
            ' queue checks remove duplicates.
            dy_sbEvent.Append("found count files for convertion: " & dy_aSearchfilenames.Count).AppendLine()
            dy_iERLStatus = 580
            dy_sbEvent.Append("-----------------------------------" & dy_aSearchfilenames.Count).AppendLine()
            dy_iERLStatus = 590
            dy_sb.Append("found count files for convertion: " & dy_aSearchfilenames.Count).AppendLine()
            dy_iERLStatus = 600
            dy_sb.Append("-----------------------------------" & dy_aSearchfilenames.Count).AppendLine()
            dy_iERLStatus = 610
            'Create File FileDB for Index
            If ListItemScanRoutineData.iBinfilemodus = 1 Then
                dy_iERLStatus = 620
                gl_sSourcefiledb = gl_sPathAllUserApplication & ListItemScanRoutineData.sProjectName.Trim & "_Sourcefile.db"
                dy_iERLStatus = 630
                If Not clsFU.FileExists(gl_sSourcefiledb) Then
                    dy_iERLStatus = 640
                    clsFU.FileAppend(gl_sSourcefiledb, "INDEX FILE DATABASE")
                    dy_iERLStatus = 650
                End If
                dy_iERLStatus = 660
            End If
            '-
            dy_iERLStatus = 670
            For Each dy_sFile In dy_aSearchfilenames
                dy_iERLStatus = 680
                ' A failure on one file is logged and the loop moves on to the next file. Unlike
                ' the outer Catch, it does not raise gl_iErrorCounter.
                Try
                    dy_iERLStatus = 690
                    ' The name without its folder is the key for both duplicate checks below and
                    ' is stored as sFilename on the job.
                    dy_sFilenameRAW = clsFU.GetFileNameOnly(dy_sFile, True)
                    dy_sbEvent.Append("Check following file:" & dy_sFilenameRAW).AppendLine()
                    dy_sb.Append("Check following file:" & dy_sFilenameRAW).AppendLine()
                    dy_iERLStatus = 700

                    '###
                    'Datei bereits Kompiliert worden anschauen in DB
                    Dim dy_bFound As Boolean
                    dy_bFound = False 'Variable für spätere verwendung
                    dy_iERLStatus = 710
                    If ListItemScanRoutineData.iBinfilemodus = 1 Then
                        dy_iERLStatus = 720
                        ' A file name found in the index file counts as already processed and is
                        ' skipped. Only the name is looked up, not the folder.
                        If clsFU.SearchInFile(gl_sSourcefiledb, dy_sFilenameRAW) Then
                            dy_iERLStatus = 730
                            dy_bFound = True
                            dy_sbEvent.Append("> Datei bereits kompiliert worden, in der Datei:" & gl_sSourcefiledb).AppendLine()
                            dy_sb.Append("> Datei bereits kompiliert worden, in der Datei:" & gl_sSourcefiledb).AppendLine()
                            dy_iERLStatus = 740
                        End If
                        dy_iERLStatus = 750
                    End If

                    '### Datei liste durchiterieren und Abarbeitungsroutine anstoßen   gl_ListConvertFileStackItem.sFilename
                    dy_iERLStatus = 760
                    If dy_bFound = False Then
                        dy_iERLStatus = 770
                        dy_iERLStatus = 780
                        ' The queue check matches on file name and project name. While the first
                        ' is queued, two files with the same name in different subfolders of one
                        ' project count as the same job.
                        dy_ListConvertFileStack = gl_ListConvertFileStack.FindAll(Function(y As cls_ListConvertFileStack) y.sFilename = dy_sFilenameRAW And y.sProjectName = ListItemScanRoutineData.sProjectName)
                        dy_iERLStatus = 790
                        If dy_ListConvertFileStack.Count <> 0 Then
                            dy_iERLStatus = 800
                            dy_bFound = True
                            dy_sbEvent.Append("> Datei bereits im Abarbeitungs-Stack mit dem Projekt vorhanden.").AppendLine()
                            dy_sb.Append("> Datei bereits im Abarbeitungs-Stack mit dem Projekt vorhanden.").AppendLine()
                            dy_iERLStatus = 810
                        End If
                        dy_iERLStatus = 820
                    End If
                    dy_iERLStatus = 830
                    If dy_bFound = False Then
                        'Sourcepath
                        '############################################'Pfad nachmodifizieren...
                        dy_iERLStatus = 840
                        Dim dy_sFilePath As String
                        dy_sFilePath = clsFU.GetPathOnly(dy_sFile, True)
                        dy_iERLStatus = 850
                        dy_sFilePath = clsFU.AddBackSlash(dy_sFilePath)
                        dy_iERLStatus = 860
                        Dim dy_sSourcepathTEMP As String
                        dy_sSourcepathTEMP = clsFU.AddBackSlash(ListItemScanRoutineData.sSourcepath)
                        dy_iERLStatus = 870
                        Dim dy_sSubfolder As String
                        ' The subfolder is the file's folder with the source path cut off the
                        ' front. Example: source C:\Data and file C:\Data\A\B\x.sql give the
                        ' folder C:\Data\A\B\, and Substring(7) leaves \A\B\ before
                        ' RemoveBackSlash runs. With source C:\Data\ a root file's folder is no
                        ' longer than the source, so it gets "".
                        If dy_sFilePath.Length > ListItemScanRoutineData.sSourcepath.Length Then
                            dy_iERLStatus = 880
                            dy_sSubfolder = dy_sFilePath.Substring(ListItemScanRoutineData.sSourcepath.Length)
                            dy_iERLStatus = 890
                            dy_sSubfolder = clsFU.RemoveBackSlash(dy_sSubfolder, True)
                            dy_iERLStatus = 900
                        Else
                            dy_iERLStatus = 910
                            dy_sSubfolder = ""
                            dy_iERLStatus = 920
                        End If
                        dy_iERLStatus = 930
                        ' With a source path lacking its trailing backslash, a file directly in it
                        ' leaves just "\" here. This check turns that into an empty subfolder too.
                        If dy_sSubfolder = "\" Then
                            dy_sSubfolder = ""
                        End If
                        dy_iERLStatus = 940
                        'dieser muss dann unten her angehangen werden

                        'Argumente erstellen
                        dy_sCMDLine = " /STARTSFROMSERVICE "
                        dy_iERLStatus = 950
                        dy_sCMDLine &= " /PROJECT:" & Chr(34) & ListItemScanRoutineData.sProjectName.Trim & Chr(34)
                        dy_iERLStatus = 960
                        dy_sCMDLine &= " /SOURCE:" & Chr(34) & dy_sFile & Chr(34)
                        dy_iERLStatus = 970
                        dy_sCMDLine &= " /SUBFOLDER:" & Chr(34) & dy_sSubfolder & Chr(34)
                        dy_iERLStatus = 980
                        '### Add New ListItem and parameter
                        dy_ListConvertFileStackItem = New cls_ListConvertFileStack
                        dy_iERLStatus = 990
                        dy_ListConvertFileStackItem.sProjectName = ListItemScanRoutineData.sProjectName.Trim
                        dy_iERLStatus = 1000
                        dy_ListConvertFileStackItem.sExeParameter = dy_sCMDLine 'Argumente... HIER ÜBERGABEN
                        dy_iERLStatus = 1010
                        dy_ListConvertFileStackItem.sFilename = clsFU.GetFileNameOnly(dy_sFile, True)
                        dy_ListConvertFileStackItem.sFilenameAndPath = dy_sFile
                        dy_iERLStatus = 1020
                        ' gl_sPathApplication is made to end in a backslash before the executable
                        ' name is appended, so the path is valid whether or not the setting had
                        ' one.
                        gl_sPathApplication = clsFU.AddBackSlash(gl_sPathApplication)
                        dy_iERLStatus = 1030
                        dy_ListConvertFileStackItem.sExeFile = gl_sPathApplication & "AdvancedSQLV2.exe"
                        dy_iERLStatus = 1040
                        'Add Item to Stack
                        gl_ListConvertFileStack.Add(dy_ListConvertFileStackItem)
                        dy_iERLStatus = 1050
                        dy_sbEvent.Append("  >ADD File: " & dy_ListConvertFileStackItem.sFilename & "  >Parameter: " & dy_ListConvertFileStackItem.sExeParameter & "  >sExeFile: " & dy_ListConvertFileStackItem.sExeFile).AppendLine
                        dy_iERLStatus = 1060
                        dy_iCountNewFilesAdded += 1
                        dy_iERLStatus = 1070
                    End If
                    dy_iERLStatus = 1080
                Catch ex As Exception
                    dy_iERLStatus = 1090
                    dy_sb.Append("Error line: " & Err.Erl).AppendLine()
                    dy_iERLStatus = 1100
                    dy_sb.Append(ex.ToString).AppendLine()
                    dy_iERLStatus = 1110
                    clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
                    dy_iERLStatus = 1120
                End Try
                dy_sbEvent.Append("-----------------------------------" & dy_aSearchfilenames.Count).AppendLine()
                dy_sb.Append("-----------------------------------" & dy_aSearchfilenames.Count).AppendLine()
                dy_iERLStatus = 1130
            Next
            dy_iERLStatus = 1140
            ' The summary reports the size of the whole shared queue, which can include jobs from
            ' other projects, next to the number this scan added.
            dy_sbEvent.Append("Total files in stack: " & gl_ListConvertFileStack.Count.ToString & "    ScanFile Thread for Project: >" & ListItemScanRoutineData.sProjectName & "<  new files added: " & dy_iCountNewFilesAdded.ToString).AppendLine
            dy_iERLStatus = 1150
            clsLog.Eventlog(dy_sbEvent, cls_LogEvents.EventFunction.Events2ScanFunction, EventLogEntryType.Information, True)

            dy_iERLStatus = 1160
            ' The status line is written only when something was queued.
            ' dy_ListConvertFileStackItem then holds the last item added, since it is reassigned
            ' only for queued files. The same event text is logged again under Events1Middle.
            If dy_iCountNewFilesAdded > 0 Then
                dy_iERLStatus = 1170
                fkt_setstatus(dy_ListConvertFileStackItem, "new files added to stack: " & dy_iCountNewFilesAdded.ToString & "        " & Now)
                dy_iERLStatus = 1180
                clsLog.Eventlog(dy_sbEvent, cls_LogEvents.EventFunction.Events1Middle, EventLogEntryType.Information, True)
                dy_iERLStatus = 1190
            End If

            '### End
            dy_iERLStatus = 1200
        Catch ex As Exception
            dy_iERLStatus = 1210
            ' A scan failure counts toward the restart limit. gl_sLastError receives a timestamp
            ' followed by this report, and fkt_scanloadSettings includes that text in its restart
            ' warning.
            gl_iErrorCounter += 1
            dy_iERLStatus = 1220
            dy_sb.Append("Error Counter: " & gl_iErrorCounter).AppendLine()
            dy_iERLStatus = 1230
            dy_sb.Append("Error line: " & Err.Erl).AppendLine()
            dy_iERLStatus = 1240
            dy_sb.Append(ex.ToString).AppendLine()
            dy_iERLStatus = 1250
            clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            dy_iERLStatus = 1260
            gl_sLastError = Now.ToString
            dy_iERLStatus = 1270
            gl_sLastError &= dy_sb.ToString
            dy_iERLStatus = 1280
            dy_iReturn = 100
            dy_iERLStatus = 1290
        End Try

        dy_iERLStatus = 1300
        Return dy_iReturn
    End Function
    ''' <summary>
    ''' Runs the converter of one queued item with its arguments and blocks until fkt_startandwait
    ''' returns, with tm_terminatetime armed meanwhile. The result is the value from
    ''' fkt_startandwait, where a positive value is logged and counted as an error, or 1 when this
    ''' method throws.
    ''' </summary>
    Public Function fkt_StartSoftwareForConverting(ByRef dy_ListConvertFileStackItem As cls_ListConvertFileStack) As Integer
        '### Vars
        Dim dy_iERLStatus As Integer = 10
        Dim dy_sb As New StringBuilder
        dy_iERLStatus = 20
        dy_sb.Append("mod_scanroutine.fkt_StartSoftwareForConverting").AppendLine()
        dy_iERLStatus = 30
        dy_sb.Append(dy_ListConvertFileStackItem.sProjectName).AppendLine()
        dy_iERLStatus = 40
        dy_sb.Append(dy_ListConvertFileStackItem.sFilename).AppendLine()
        dy_iERLStatus = 50
        dy_sb.Append(dy_ListConvertFileStackItem.sExeParameter).AppendLine()
        '###
        Dim dy_iReturnValue As Integer
        dy_iERLStatus = 60
        dy_iReturnValue = 0
        dy_iERLStatus = 70
        Try
            dy_iERLStatus = 80
            ' The status shows the file name and start time before the run, and "waiting for next
            ' file..." after it.
            fkt_setstatus(dy_ListConvertFileStackItem, dy_ListConvertFileStackItem.sFilename & "        " & Now) 'status file
            dy_iERLStatus = 90
            'INI Werte in Listvariable things
            With mtShellAndWait
                dy_iERLStatus = 100
                .bNoTerminate = True 'Ende wenn Prog Beendet
                dy_iERLStatus = 110
                ' Example: 5 minutes gives 300000 ms, the same limit passed to fkt_startandwait
                ' and used as the timer interval.
                .lMilliseconds = gl_iTerminationTimeMIN * 60 * 1000
                'defaultwert:
                dy_iERLStatus = 120
                .bLogFile = False
                dy_iERLStatus = 130
                '### Argumente werden auf einzelne Dateien aufgesplittet und abgearbeitet.
                .sCommand = dy_ListConvertFileStackItem.sExeFile
                dy_iERLStatus = 140
                'Argumentübergabe! für Datei
                .sArguments = dy_ListConvertFileStackItem.sExeParameter
            End With
            dy_iERLStatus = 150

            dy_iERLStatus = 160
            ' Logs project, file and arguments before the converter starts.
            clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events1Middle, EventLogEntryType.Information, True)
            dy_iERLStatus = 170
            'starte die eventuell die Zeit zum Terminieren des Softwareexe
            tm_terminatetime.Enabled = True
            dy_iERLStatus = 180
            dy_iReturnValue = fkt_startandwait(dy_ListConvertFileStackItem.sExeFile, dy_ListConvertFileStackItem.sExeParameter, gl_iTerminationTimeMIN * 60 * 1000)
            dy_iERLStatus = 190
            ' Turning the timer off after each run keeps it from firing between jobs, when its
            ' name-based kill would hit whatever converter is started next.
            tm_terminatetime.Enabled = False
            dy_iERLStatus = 200
            fkt_setstatus(dy_ListConvertFileStackItem, "waiting for next file...")

            'hat Max 2000 ms Zeit zum weiteren Programmstart
            dy_iERLStatus = 210
            ' A fixed 2000 ms pause follows every run before the exit value is checked and
            ' returned.
            Wait(2000)
            dy_iERLStatus = 220
            ' Only positive values count as errors. Here gl_sLastError gets just the timestamp,
            ' not the report.
            If dy_iReturnValue > 0 Then
                dy_iERLStatus = 230
                gl_iErrorCounter += 1
                dy_iERLStatus = 240
                gl_sLastError = Now.ToString
                dy_iERLStatus = 260
                dy_sb.Append("Error Counter: " & gl_iErrorCounter.ToString).AppendLine()
                dy_iERLStatus = 270
                dy_sb.Append("Software ends with Error ExitCode " & dy_iReturnValue.ToString & "!! the Argument was: " & dy_ListConvertFileStackItem.sExeParameter).AppendLine()
                dy_iERLStatus = 280
                clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
                dy_iERLStatus = 290
            End If
            dy_iERLStatus = 300
        Catch ex As Exception
            dy_iERLStatus = 310
            dy_sb.Append("Error line: " & Err.Erl).AppendLine()
            dy_iERLStatus = 320
            dy_sb.Append(ex.ToString).AppendLine()
            dy_iERLStatus = 330
            clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            dy_iERLStatus = 340
            ' An exception in this method returns 1 but does not raise gl_iErrorCounter.
            dy_iReturnValue = 1
            dy_iERLStatus = 350
        End Try
        dy_iERLStatus = 360
        Return dy_iReturnValue
    End Function
    ''' <summary>
    ''' Runs when a converter has been running for the full interval. It disables the timer and asks
    ''' ShellAndWaitTerminate to end the job held in mtShellAndWait. After 2000 ms it has wmic
    ''' delete every process with the converter's executable name. Finally it kills the process
    ''' whose id is stored under ExcelProgId in [Settings], if that process is still running.
    ''' </summary>
    Private Sub tm_terminatetime_Elapsed(sender As Object, e As ElapsedEventArgs) Handles tm_terminatetime.Elapsed
        Dim dy_sb As New StringBuilder
        dy_sb.Append("mod_scanroutine.tm_terminatetime_Elapsed").AppendLine()
        Dim dy_iERLStatus As Integer
        Try
            dy_iERLStatus = 10
            '
            dy_iERLStatus = 20
            dy_sb.Append("Software will be kill after long time...").AppendLine()
            dy_iERLStatus = 30
            clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Warning, True)
            dy_iERLStatus = 40
            ' Disabled first, so AutoReset cannot raise another Elapsed while this kill pass is
            ' still running.
            tm_terminatetime.Enabled = False
            dy_iERLStatus = 50
            ShellAndWaitTerminate(mtShellAndWait)

            dy_iERLStatus = 60
            Wait(2000)
            dy_iERLStatus = 70
            Dim dy_sFileCMD As String
            Dim dy_sScriptCMD As String
            ' The wmic query matches by process name, so every instance with that name is removed,
            ' not only the one this service started.
            dy_sFileCMD = "wmic"   'wmic.exe
            dy_iERLStatus = 80
            dy_sScriptCMD = "process where name='AdvancedSQLV2.exe' delete"
            dy_iERLStatus = 90
            dy_sb.Append("KILL Software... " & vbNewLine & gl_sPathApplication & vbNewLine & dy_sScriptCMD).AppendLine()
            dy_iERLStatus = 100
            clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Warning, True)
            dy_iERLStatus = 110
            With mtShellAndWaitTerminate
                dy_iERLStatus = 120
                .bNoTerminate = False 'Ende wenn Prog Beendet
                'defaultwert:
                dy_iERLStatus = 130
                .bLogFile = False
                dy_iERLStatus = 140
                .sCommand = dy_sFileCMD
                dy_iERLStatus = 150
                .sArguments = dy_sScriptCMD
            End With
            dy_iERLStatus = 160
            dy_iERLStatus = 170
            ShellAndWait(mtShellAndWaitTerminate)

            dy_iERLStatus = 180
            Try
                dy_iERLStatus = 190
                Dim dy_iExcelProcessId As Integer
                ' The INI string is converted implicitly to Integer. A non-numeric value throws
                ' and is swallowed by the inner Catch, as is the exception GetProcessById raises
                ' when no process has the stored id. The default 0 skips this step.
                dy_iExcelProcessId = clsFU.INIRead(gl_sIniFile, "Settings", "ExcelProgId", "0")
                dy_iERLStatus = 200
                If dy_iExcelProcessId > 0 Then
                    dy_iERLStatus = 210
                    Dim dy_objProcess As System.Diagnostics.Process = Process.GetProcessById(dy_iExcelProcessId)
                    dy_iERLStatus = 220
                    If IsNothing(dy_objProcess) = False Then
                        dy_iERLStatus = 230
                        If dy_objProcess.HasExited = False Then
                            dy_iERLStatus = 240
                            dy_sb.Append("Excel Instance will be kill after long time...").AppendLine()
                            dy_iERLStatus = 250
                            clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Warning, True)
                            dy_iERLStatus = 260
                            dy_objProcess.Kill()
                            dy_iERLStatus = 270
                        End If
                        dy_iERLStatus = 280
                    End If
                    dy_iERLStatus = 290
                End If
                dy_iERLStatus = 300
            Catch ex As Exception
                ' Errors in this extra cleanup are swallowed, so the handler still ends normally
                ' after the kill pass above.
                dy_iERLStatus = 310
            End Try
        Catch ex As Exception
            ' Any other failure is only logged. If it came after the timer was turned off, the
            ' timer stays off until fkt_StartSoftwareForConverting enables it for the next run.
            dy_sb.Append("Error line: " & Err.Erl).AppendLine()
            dy_sb.Append(ex.ToString).AppendLine()
            clsLog.Eventlog(dy_sb, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
        End Try
    End Sub
End Module
