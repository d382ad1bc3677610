' Runs two background loops: a scan loop that walks the configured projects and starts a scan when
' a project's weekly, daily, hourly or continuous schedule matches the clock, and a dispatcher
' that converts queued files on a bounded number of worker threads. sub_ThreadingStart empties the
' file queue and starts both loops, while fkt_ThreadingStop sets the shared stop flag, which the
' dispatcher polls, and aborts the scan loop directly. The dispatcher works on a snapshot of
' gl_ListConvertFileStack and starts at most one worker per pass while fewer than
' gl_iInstanceCounterTotal are active. It then waits until every snapshot item has reported
' finished. Workers record the items to drop in a shared list, and the dispatcher removes them
' from the queue only after all workers of that snapshot have been aborted and the counters reset.
Option Explicit On
Imports System.Threading
Imports System.Text
''' <summary>
''' The module fields are shared by the scan loop, the dispatcher and the workers. Only the
''' worker-side counter updates go through Interlocked, and only the additions to the delete list
''' are guarded by SyncLock.
''' </summary>
Module mod_multithreading


    ''' <summary>
    ''' Stop flag. It is set by fkt_ThreadingStop and cleared by sub_ThreadingStart. The scan loop
    ''' checks it after each project, and the dispatcher checks it before each start attempt and
    ''' after each pass.
    ''' </summary>
    Public gl_bThreadRunTaskStackSTOP As Boolean = False
    ''' <summary>
    ''' Indexed by a project's iThreadID in fkt_ScanRoutineThreadsStop. A negative iThreadID means
    ''' the project has no entry here and is skipped.
    ''' </summary>
    Public ThreadsFileScanner As New List(Of Thread)
    Public ThreadsFileConverter As New List(Of Thread)
    ''' <summary>
    ''' Holds the workers of the current snapshot. A worker's position in this list is the id
    ''' written into its item's iThreadID. The list is cleared before a snapshot starts and again
    ''' after its workers are aborted.
    ''' </summary>
    Public ThreadsFileConverterActive As New List(Of Thread)
    ''' <summary>
    ''' The dispatcher thread running Sub_ThreadRunTaskStack. fkt_ThreadingStop does not abort it;
    ''' it ends by seeing the stop flag.
    ''' </summary>
    Private ThreadRunTaskStack As Thread
    ''' <summary>
    ''' The scan loop thread. fkt_ScanRoutineThreadsStop aborts it before it handles any per-project
    ''' thread.
    ''' </summary>
    Public ThreadsFileScannerStartUps As Thread
    Private dy_iThreadID As Integer = 0
    ''' <summary>
    ''' The next free position in ThreadsFileConverterActive. The dispatcher only adds to that list
    ''' right before using this id and then advances it, so it stays equal to the list's Count
    ''' during a snapshot.
    ''' </summary>
    Private dy_iThreadFileConverterActiveID As Integer = 0
    ''' <summary>
    ''' Counts the workers of the current snapshot that reached their end. The dispatcher's Do Until
    ''' ends when this equals the snapshot's item count, so a worker that never reaches its final
    ''' lines keeps the dispatcher waiting.
    ''' </summary>
    Private gl_iFileActiveFinishedCount As Integer
    ''' <summary>
    ''' Collects the items to take out of gl_ListConvertFileStack after a snapshot: those that
    ''' converted and those whose error count passed 5. The dispatcher clears it before starting a
    ''' snapshot's workers and reads it only after aborting them.
    ''' </summary>
    Private gl_ListConvertFileStackToDelete As New List(Of cls_ListConvertFileStack)
    ''' <summary>
    ''' Returns 0 on success and 1 if stopping threw or failed; the error is logged.
    ''' </summary>
    Public Function fkt_ThreadingStop() As Integer
10:     Dim UPT_Log As New System.Text.StringBuilder

20:     UPT_Log.Append("mod_multithreading.fkt_ThreadingStop").AppendLine()
30:     Try


            ' The flag is set before anything is aborted so that the dispatcher, which is never
            ' aborted here, leaves its loops at its next check.
            gl_bThreadRunTaskStackSTOP = True
            ' fkt_ScanRoutineThreadsStop reports success with 1 and failure with 0, the reverse of
            ' this function. A 0 from it becomes the 1 this function returns.
            If fkt_ScanRoutineThreadsStop() = 0 Then Return 1

210:
        Catch ex As Exception
220:        UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
230:        UPT_Log.Append(ex.ToString()).AppendLine()
240:        clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
250:        Return 1
        End Try

270:    Return 0

    End Function
    ''' <summary>
    ''' Clears the stop flag first, because a previous stop leaves it set and both loops would
    ''' otherwise exit at once. Then empties the file queue, starts the scan loop and starts the
    ''' dispatcher.
    ''' </summary>
    Public Sub sub_ThreadingStart()
10:     Dim UPT_Log As New System.Text.StringBuilder

40:     UPT_Log.Append("mod_multithreading.sub_ThreadingStart").AppendLine()

50:     Try

            gl_bThreadRunTaskStackSTOP = False

90:         gl_ListConvertFileStack.Clear()

130:        ThreadsFileScannerStartUps = New System.Threading.Thread(AddressOf sub_ThreadScanRoutineStartUps)
140:        ThreadsFileScannerStartUps.Priority = ThreadPriority.Normal
150:        ThreadsFileScannerStartUps.Start()


100:        ThreadRunTaskStack = New System.Threading.Thread(AddressOf Sub_ThreadRunTaskStack)
110:        ThreadRunTaskStack.Priority = ThreadPriority.Normal
120:        ThreadRunTaskStack.Start()

160:
        Catch ex As Exception
170:        UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
180:        UPT_Log.Append(ex.ToString()).AppendLine()
190:        clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
200:
        End Try

    End Sub
    ''' <summary>
    ''' Reloads the settings on the caller's own thread, which is the scan loop; no new thread is
    ''' started, whatever the log text says. Any exception is logged and not rethrown, so the scan
    ''' loop carries on with whatever settings are then loaded.
    ''' </summary>
    Private Sub Sub_ThreadsReadSettings()
        Dim dy_Result As Integer
10:     Dim UPT_Log As New System.Text.StringBuilder
30:     UPT_Log.Append("mod_multithreading.Sub_ThreadsReadSettings").AppendLine()

40:


50:     Try

60:         UPT_Log.Append("Start Thread for Reading settings").AppendLine()
70:         clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events4ProgramFunction, EventLogEntryType.Information, True)


80:         dy_Result = fkt_scanloadSettings(False)
90:         If dy_Result > 1 Then
100:            If (dy_Result >= 2) Then
160:
                End If
170:
            End If

180:
        Catch ex As Exception
190:        UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
200:        UPT_Log.Append(ex.ToString()).AppendLine()
210:        clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
220:
        End Try

    End Sub
    ''' <summary>
    ''' The scan loop: it runs each project's schedule check in turn, synchronously on this thread,
    ''' with a 3 second pause between projects. It starts over with the first project after the
    ''' last. When the INI key savetogglesvc reads "1", the current pass ends early and the next
    ''' pass reloads the settings before scanning.
    ''' </summary>
    Public Sub sub_ThreadScanRoutineStartUps()
10:     Dim UPT_Log As New System.Text.StringBuilder
20:     Dim UPT_LogLocal As New System.Text.StringBuilder
        Dim i As Integer
        Dim dy_sSetSaveSettings As String
        ' Nothing sets this to True, so the Do loop ends only through the Exit Do on the stop
        ' flag, an exception, or an abort of this thread.
        Dim dy_boolCheckWhile As Boolean

30:     UPT_Log.Append("mod_multithreading.sub_ThreadScanRoutineStartUps").AppendLine()
40:

50:     dy_sSetSaveSettings = "0"

60:     dy_boolCheckWhile = False

70:     Try

80:

90:


100:


110:        gl_ListScanRoutineActiveRunningCounter.Clear()

120:        If Not (gl_iScanRoutineCounter < gl_ListScanRoutineData.Count + 1) Then
                ' Caps the counter at one more than the project count. With 3 projects, a stored 7
                ' becomes 4, while a 2 stays as it is.
                gl_iScanRoutineCounter = gl_ListScanRoutineData.Count + 1
            End If

130:        UPT_LogLocal.Append("gl_ListScanRoutineData.Count:" & gl_ListScanRoutineData.Count).AppendLine()
140:        UPT_LogLocal.Append("gl_ListScanRoutineActiveRunningCounter.Count:" & gl_ListScanRoutineActiveRunningCounter.Count).AppendLine()
150:        UPT_LogLocal.Append("gl_iScanRoutineCounter:" & gl_iScanRoutineCounter).AppendLine()
160:        clsLog.Eventlog(UPT_LogLocal, cls_LogEvents.EventFunction.Events2ScanFunction, EventLogEntryType.Information, True)
170:        Do While (dy_boolCheckWhile = False)

180:            dy_sSetSaveSettings = clsFU.INIRead(gl_sIniFile, "Settings", "savetogglesvc", "0")
190:            If dy_sSetSaveSettings = "1" Then
200:                UPT_LogLocal.Append("Neue Einstellungen wurden gesetzt, daher Einstellungen neu einlesen.").AppendLine()
210:                clsLog.Eventlog(UPT_LogLocal, cls_LogEvents.EventFunction.Events2ScanFunction, EventLogEntryType.Warning, True)
220:                Sub_ThreadsReadSettings()
230:
                End If


240:            UPT_LogLocal.Clear()
250:            UPT_LogLocal.Append("mod_multithreading.sub_ThreadScanRoutineStartUps").AppendLine()
260:            For i = 0 To gl_ListScanRoutineData.Count - 1

270:                UPT_LogLocal.Clear()

280:                UPT_LogLocal.Append("> Check Project No i: " & i & " of total project count:" & gl_ListScanRoutineData.Count - 1).AppendLine()
290:                UPT_LogLocal.Append("gl_ListScanRoutineData(i).sProjectName: " & gl_ListScanRoutineData(i).sProjectName).AppendLine()
300:                UPT_LogLocal.Append("gl_ListScanRoutineActiveRunningCounter.Count:" & gl_ListScanRoutineActiveRunningCounter.Count.ToString()).AppendLine()
310:                UPT_LogLocal.Append("gl_iScanRoutineCounter:" & gl_iScanRoutineCounter.ToString()).AppendLine()
320:                clsLog.Eventlog(UPT_LogLocal, cls_LogEvents.EventFunction.Events2ScanFunction, EventLogEntryType.Warning, True)

330:                dy_sSetSaveSettings = clsFU.INIRead(gl_sIniFile, "Settings", "savetogglesvc", "0")

340:                If dy_sSetSaveSettings = "1" Then

350:                    Exit For
                    End If

370:                sub_ThreadScanRoutine(gl_ListScanRoutineData(i))

380:                If gl_bThreadRunTaskStackSTOP = True Then
390:                    UPT_Log.Append("Sub_ThreadRunTaskStack STOPPED").AppendLine()
400:                    clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events3ConvertionFunction, EventLogEntryType.Information, True)
410:                    Exit Do
                    End If

430:                Thread.Sleep(3000)

440:
                Next
450:
            Loop

460:


        Catch ex As Exception
470:        UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
480:        UPT_Log.Append(ex.ToString()).AppendLine()
490:        clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
500:
        End Try

    End Sub
    ''' <summary>
    ''' First aborts the scan loop thread. Then, for each project with a thread id of zero or more,
    ''' it aborts that project's thread and sets its status. Exceptions from single threads are
    ''' swallowed so the remaining projects are still handled. A second pass waits on each of those
    ''' threads before returning 1. If ThreadsFileScannerStartUps is Nothing because start never
    ''' ran, the first Abort throws, the outer Catch logs it and 0 is returned.
    ''' </summary>
    Private Function fkt_ScanRoutineThreadsStop() As Integer
        Dim i As Integer
10:     Dim UPT_Log As New System.Text.StringBuilder

30:     UPT_Log.Append("mod_multithreading.fkt_ScanRoutineThreadsStop").AppendLine()

40:     Try

270:        ThreadsFileScannerStartUps.Abort()

50:         For i = 0 To gl_ListScanRoutineData.Count - 1
60:             If gl_ListScanRoutineData(i).iThreadID >= 0 Then

70:                 Try
80:                     ThreadsFileScanner(gl_ListScanRoutineData(i).iThreadID).Abort()
90:                     fkt_setstatus(gl_ListScanRoutineData(i), "Thread to Stop")

100:
                    Catch ex As Exception
110:

                    End Try
120:
                End If

130:
            Next

140:        If (Not IsNothing(gl_ListScanRoutineData)) AndAlso gl_ListScanRoutineData.Count > 0 Then

150:            For i = 0 To gl_ListScanRoutineData.Count - 1
160:                If gl_ListScanRoutineData(i).iThreadID >= 0 Then

170:                    Do

                            ' Check Thread States
                            If (ThreadsFileScanner.Item(gl_ListScanRoutineData(i).iThreadID).ThreadState = ThreadState.Aborted) Then
                                ' ThreadState is a flag set and is compared for exact equality
                                ' here. The loop keeps spinning only while the state is exactly
                                ' WaitSleepJoin. A combined value such as AbortRequested with
                                ' WaitSleepJoin matches neither test, so it gets a second Abort
                                ' and the wait ends.
                                Exit Do
                            End If

                            ' Check Thread States
180:                        If (ThreadsFileScanner.Item(gl_ListScanRoutineData(i).iThreadID).ThreadState <> ThreadState.WaitSleepJoin) Then
190:                            ThreadsFileScanner.Item(gl_ListScanRoutineData(i).iThreadID).Abort()
200:                            fkt_setstatus(gl_ListScanRoutineData(i), "Stopped Thread")
210:                            Exit Do
                            End If

230:
                        Loop

240:
                    End If

250:
                Next

260:
            End If


280:        Return 1


        Catch ex As Exception
300:        UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
310:        UPT_Log.Append(ex.ToString()).AppendLine()
320:        clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
330:        Return 0
        End Try

    End Function
    ''' <summary>
    ''' Runs one schedule check for one project and then marks the project as finished. It sets
    ''' iThreadID to -1, sets the status to "End Thread" and removes the project from
    ''' gl_ListScanRoutineActiveRunningCounter. A scan starts only when the current clock matches
    ''' the project's interval fields. Every branch sleeps 2 seconds, so each project costs about 5
    ''' seconds per pass together with the caller's 3 second pause.
    ''' </summary>
    Public Sub sub_ThreadScanRoutine(ByVal dy_ItemScanRoutineData As cls_ListScanRoutineData)

10:     Dim UPT_Log As New System.Text.StringBuilder
20:     Dim UPT_LogLocal As New System.Text.StringBuilder

30:     UPT_Log.Append("mod_multithreading.sub_ThreadScanRoutine").AppendLine()
40:     UPT_Log.Append(dy_ItemScanRoutineData.sProjectName).AppendLine()

50:     UPT_LogLocal.Append("mod_multithreading.sub_ThreadScanRoutine").AppendLine()
60:     UPT_LogLocal.Append(dy_ItemScanRoutineData.sProjectName).AppendLine()
70:     Try
80:
            ' This inner Try keeps a failure in the schedule check or the scan from skipping the
            ' cleanup steps that follow it. Those steps always reset the thread id and remove the
            ' project from the running list.
            Try
                ' If you start Thread Stuff...
90:             UPT_LogLocal.Append("Startet Folder Scan Thread for Project: >" & dy_ItemScanRoutineData.sProjectName & "<").AppendLine()
100:            clsLog.Eventlog(UPT_LogLocal, cls_LogEvents.EventFunction.Events4ProgramFunction, EventLogEntryType.Information, True)


110:            UPT_LogLocal.Remove(UPT_LogLocal.Length - 1, 1)

120:            Dim weekday As Integer = Now.DayOfWeek

130:            Dim dy_iHour As Integer = Now.Hour()
140:            Dim dy_iMin As Integer = Now.Minute()

150:            Select Case dy_ItemScanRoutineData.iIntervalIndex

                    ' Weekly: the match uses Now.DayOfWeek, which runs from 0 for Sunday to 6 for
                    ' Saturday, so iWeekday must be on that scale. With iWeekday 1, iHour 6 and
                    ' iMinute 30, only Monday 06:30 matches. The match depends only on weekday,
                    ' hour and minute, so it holds for every pass that falls inside that minute.
                    Case 0

160:                    fkt_setstatus(dy_ItemScanRoutineData, "Check Scan interval weekly...")
170:                    If (weekday = dy_ItemScanRoutineData.iWeekday) Then


                            ' Wenn es der richtige Wochentag ist 
180:                        If dy_iHour = dy_ItemScanRoutineData.iHour Then

                                ' Wenn es die Richtige Stunde ist
190:                            If dy_iMin = dy_ItemScanRoutineData.iMinute Then

200:                                fkt_setstatus(dy_ItemScanRoutineData, "Start scanning")
210:                                fkt_scanproject(dy_ItemScanRoutineData)
220:
                                End If

230:
                            End If
240:
                        End If

250:                    Thread.Sleep(2000)
260:

                    ' Daily: only the hour and minute are compared. With iHour 22 and iMinute 0,
                    ' the scan starts on any pass that runs between 22:00:00 and 22:00:59.
                    Case 1


270:                    fkt_setstatus(dy_ItemScanRoutineData, "Check Scan interval daily...")
280:                    If dy_iHour = dy_ItemScanRoutineData.iHour Then

                            ' Wenn es die Richtige Stunde ist
290:                        If dy_iMin = dy_ItemScanRoutineData.iMinute Then

300:                            fkt_setstatus(dy_ItemScanRoutineData, "Start scanning")
310:                            fkt_scanproject(dy_ItemScanRoutineData)
320:
                            End If

330:
                        End If

340:                    Thread.Sleep(2000)
350:

                    ' Hourly: only the minute is compared. With iMinute 15, passes at 00:15,
                    ' 01:15, 02:15 and so on start a scan.
                    Case 2

360:                    fkt_setstatus(dy_ItemScanRoutineData, "Check Scan interval hourly...")
370:                    If dy_iMin = dy_ItemScanRoutineData.iMinute Then

380:                        fkt_setstatus(dy_ItemScanRoutineData, "Start scanning")
390:                        fkt_scanproject(dy_ItemScanRoutineData)
400:

                        End If

410:                    Thread.Sleep(2000)
420:

                    ' Continuous: no clock check at all, so every pass of the scan loop scans this
                    ' project.
                    Case 3

430:                    fkt_setstatus(dy_ItemScanRoutineData, "Check Scan interval continuesly ...")
440:                    fkt_scanproject(dy_ItemScanRoutineData)
450:                    Thread.Sleep(2000)
460:
                End Select

470:
            Catch ex As Exception
480:            UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
490:            UPT_Log.Append(ex.ToString()).AppendLine()
500:            clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
510:
            End Try

520:        dy_ItemScanRoutineData.iThreadID = -1
530:        fkt_setstatus(dy_ItemScanRoutineData, "End Thread")
540:        gl_ListScanRoutineActiveRunningCounter.Remove(dy_ItemScanRoutineData)
550:        UPT_LogLocal.AppendLine("- Stopped Thread for Project: >" & dy_ItemScanRoutineData.sProjectName & "<")
560:        clsLog.Eventlog(UPT_LogLocal, cls_LogEvents.EventFunction.Events4ProgramFunction, EventLogEntryType.Information, True)
570:

        Catch ex As Exception
580:        UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
590:        UPT_Log.Append(ex.ToString()).AppendLine()
600:        clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
610:
        End Try

    End Sub
    ''' <summary>
    ''' The dispatcher. Whenever the queue has items, it copies them into a snapshot, starts workers
    ''' for the snapshot one by one and waits until all of them report finished. It then aborts the
    ''' workers, resets the counters and removes the finished or given-up items from the queue. It
    ''' sleeps 10 seconds between rounds and stops when it sees the stop flag.
    ''' </summary>
    Public Sub Sub_ThreadRunTaskStack()
        ' Holds the number of the last logged error, starting at 0. A failure with the same number
        ' as the previous logged one is not logged again; a different number is logged and becomes
        ' the new reference.
        Dim dy_iLastErrorNumber As Integer
10:     Dim UPT_Log As New System.Text.StringBuilder
20:     Dim UPT_LogLocal As New System.Text.StringBuilder
        Dim dy_iCount As Integer
        Dim dy_LogStack As String

30:     UPT_Log.Append("mod_multiThreadRedundance.Sub_ThreadRunTaskStack").AppendLine()

40:     UPT_LogLocal.Append("mod_multiThreadRedundance.Sub_ThreadRunTaskStack").AppendLine()
        ' The outer Do exists so that a failure can restart the whole dispatcher through Continue
        ' Do after a 30 second pause. It is left through the Exit Do after the Try, or when the
        ' error number is 5.
        Do


50:


60:

70:         dy_LogStack = ""
80:         Try

90:             Do
100:

110:


120:                Dim dy_ListConvertFileStack As cls_ListConvertFileStack

                    ' The next snapshot position to hand to a worker. It advances only when a
                    ' worker is actually started, so a file still in use is offered again on the
                    ' next 2 second pass and the files behind it wait. For example, with 3 files
                    ' and gl_iInstanceCounterTotal 2, files 0 and 1 start on the first two passes,
                    ' and file 2 waits until a worker lowers the active count.
                    Dim dy_iSnapshotIndex As Integer = 0
130:


140:                If gl_ListConvertFileStack.Count > 0 Then


150:                    gl_ListConvertFileStackToDelete.Clear()


160:                    Dim dy_ListConvertFileStackActive As New List(Of cls_ListConvertFileStack)(gl_ListConvertFileStack)

170:                    dy_iSnapshotIndex = 0



180:                    gl_iInstanceCounterActive = 0
190:                    gl_iFileActiveFinishedCount = 0


200:                    ThreadsFileConverterActive.Clear()

210:                    dy_iThreadFileConverterActiveID = 0

220:                    UPT_LogLocal.Append("Springe in Konvertierungsloop      dy_ListConvertFileStackActive.Count " & dy_ListConvertFileStackActive.Count.ToString & "    gl_iFileActiveFinishedCount: >" & gl_iFileActiveFinishedCount.ToString & "<").AppendLine()
230:                    clsLog.Eventlog(UPT_LogLocal, cls_LogEvents.EventFunction.Events3ConvertionFunction, EventLogEntryType.Information, True)

240:                    Do Until gl_iFileActiveFinishedCount = dy_ListConvertFileStackActive.Count
250:                        Try
260:                            dy_LogStack = "1 Starte convertierungsloop      dy_ListConvertFileStackActive.Count" & dy_ListConvertFileStackActive.Count.ToString & "    gl_iFileActiveFinishedCount: >" & gl_iFileActiveFinishedCount.ToString & "<"
270:                            clsLog.Eventlog("mod_multiThreadRedundance.Sub_ThreadRunTaskStack", dy_LogStack, cls_LogEvents.EventFunction.Events4ProgramFunction, EventLogEntryType.Information, False)

280:                            If gl_bThreadRunTaskStackSTOP = True Then
290:                                UPT_Log.Append("Sub_ThreadRunTaskStack STOPPED").AppendLine()
300:                                clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events3ConvertionFunction, EventLogEntryType.Information, True)
310:                                Exit Do
                                End If

330:                            If (gl_iInstanceCounterActive < gl_iInstanceCounterTotal) And (dy_iSnapshotIndex <= (dy_ListConvertFileStackActive.Count - 1)) Then

340:

350:                                dy_ListConvertFileStack = dy_ListConvertFileStackActive.Item(dy_iSnapshotIndex)

360:                                Dim dy_boolProcessFile As Boolean = False

370:                                If clsFU.FileNotInUse(dy_ListConvertFileStack.sFilenameAndPath) Then
380:                                    dy_boolProcessFile = True
390:
                                    End If


400:                                If dy_boolProcessFile Then
410:                                    Interlocked.Increment(gl_iInstanceCounterActive)
420:                                    ThreadsFileConverterActive.Add(New Thread(AddressOf sub_ThreadFileConverterActiveRoutine))
430:                                    ThreadsFileConverterActive(dy_iThreadFileConverterActiveID).Priority = ThreadPriority.Normal
440:                                    ThreadsFileConverterActive(dy_iThreadFileConverterActiveID).Start(dy_ListConvertFileStack)
450:                                    dy_ListConvertFileStackActive(dy_iSnapshotIndex).iThreadID = dy_iThreadFileConverterActiveID
460:                                    dy_iThreadFileConverterActiveID = dy_iThreadFileConverterActiveID + 1
470:                                    dy_iSnapshotIndex = dy_iSnapshotIndex + 1
480:
                                    End If


490:
                                Else
500:

                                End If

510:
                            Catch exinnerLoop As Exception

520:                            UPT_Log.Append("dy_iThreadFileConverterActiveID: " & dy_iThreadFileConverterActiveID).AppendLine()
530:                            UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
540:                            UPT_Log.Append(exinnerLoop.ToString()).AppendLine()
550:                            clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
560:                            Exit Do
                            End Try

580:                        Thread.Sleep(2000)
590:

                        Loop

600:                    For dy_iCount = 0 To ThreadsFileConverterActive.Count - 1
610:                        ThreadsFileConverterActive.Item(dy_iCount).Abort()

620:
                        Next

630:                    For dy_iCount = 0 To ThreadsFileConverterActive.Count - 1
640:                        Do

                                ' Waits on each worker the same way fkt_ScanRoutineThreadsStop
                                ' waits on project threads. A worker that has already ended is in
                                ' a state other than WaitSleepJoin, so it gets one more Abort and
                                ' the wait for it ends at once.
                                If (ThreadsFileConverterActive.Item(dy_iCount).ThreadState = ThreadState.Aborted) Then
                                    Exit Do
                                End If


650:                            If (ThreadsFileConverterActive.Item(dy_iCount).ThreadState <> ThreadState.WaitSleepJoin) Then
660:                                ThreadsFileConverterActive.Item(dy_iCount).Abort()
670:                                Exit Do
                                End If

690:
                            Loop
700:
                        Next
710:                    ThreadsFileConverterActive.Clear()
720:                    dy_iSnapshotIndex = 0
730:                    dy_iThreadFileConverterActiveID = 0
740:                    gl_iInstanceCounterActive = 0
750:                    gl_iFileActiveFinishedCount = 0
760:                    UPT_LogLocal.Append("Total files in stack: " & gl_ListConvertFileStack.Count.ToString & "    file counts for removing: >" & gl_ListConvertFileStackToDelete.Count.ToString & "<").AppendLine()
770:                    For Each dy_ListConvertFileStack3 In gl_ListConvertFileStackToDelete
780:                        gl_ListConvertFileStack.Remove(dy_ListConvertFileStack3)
790:
                        Next

800:                    UPT_LogLocal.Append("Total files in stack: " & gl_ListConvertFileStack.Count.ToString & "    after removing files").AppendLine()
810:                    clsLog.Eventlog(UPT_LogLocal, cls_LogEvents.EventFunction.Events2ScanFunction, EventLogEntryType.Information, True)
820:
                    End If

830:                If gl_bThreadRunTaskStackSTOP = True Then
840:                    UPT_Log.Append("Sub_ThreadRunTaskStack STOPPED").AppendLine()
850:                    clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events3ConvertionFunction, EventLogEntryType.Information, True)
860:                    Exit Do
                    End If

880:                Thread.Sleep(10000)

890:
                Loop

900:


            Catch ex As Exception

910:            Select Case Err.Number
                    ' An exception with error number 5 ends the dispatcher for good. Any other
                    ' number is retried after 30 seconds.
                    Case 5

920:                    Exit Do
                End Select

940:            If Err.Number <> dy_iLastErrorNumber Then
950:                UPT_Log.Append("Error number: " & CStr(Err.Number)).AppendLine()
960:                UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
970:                UPT_Log.Append(ex.ToString()).AppendLine()
980:                clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
990:                dy_iLastErrorNumber = Err.Number
1000:
                End If

1010:


1020:           Thread.Sleep(30000) ' use 30000 Milliseconds = 30 Seconds
1030:           Continue Do
            End Try

            ' Reached only when the inner Do has ended normally, which happens after the stop flag
            ' was seen. This ends the dispatcher thread.
            Exit Do
        Loop
    End Sub
    ''' <summary>
    ''' Converts one queued file on its own thread and then reports back to the dispatcher through
    ''' the shared counters. A result above 0 counts as a failure and raises the item's error count.
    ''' A result of 0 or less marks the item for removal from the queue.
    ''' </summary>
    Public Sub sub_ThreadFileConverterActiveRoutine(ByVal dy_ListConvertFileStackItem As cls_ListConvertFileStack)
10:     Dim UPT_Log As New System.Text.StringBuilder
20:     Dim UPT_LogLocal As New System.Text.StringBuilder
        Dim dy_Result As Integer

30:     UPT_Log.Append("mod_multithreading.sub_ThreadFileConverterActiveRoutine").AppendLine()
40:     UPT_Log.Append(dy_ListConvertFileStackItem.sProjectName).AppendLine()

31:     UPT_LogLocal.Append("mod_multithreading.sub_ThreadFileConverterActiveRoutine").AppendLine()
41:     UPT_LogLocal.Append(dy_ListConvertFileStackItem.sProjectName).AppendLine()
50:     Try

60:         UPT_LogLocal.Append("Startet Thread for Project: >" & dy_ListConvertFileStackItem.sProjectName & "<    file: >" & dy_ListConvertFileStackItem.sFilename & "<").AppendLine()
70:         clsLog.Eventlog(UPT_LogLocal, cls_LogEvents.EventFunction.Events3ConvertionFunction, EventLogEntryType.Information, True)

            ' Output check if error

200:        dy_Result = fkt_StartSoftwareForConverting(dy_ListConvertFileStackItem)
210:        If dy_Result > 0 Then
220:            dy_ListConvertFileStackItem.iErrorCount += 1
230:            If dy_ListConvertFileStackItem.iErrorCount > 5 Then
240:                SyncLock gl_ListConvertFileStackToDelete
                        ' The item is given up once its count passes 5. Until then it stays in
                        ' gl_ListConvertFileStack and is offered again in a later snapshot.
                        gl_ListConvertFileStackToDelete.Add(dy_ListConvertFileStackItem)
                    End SyncLock
260:
                End If
270:
            Else

280:            SyncLock gl_ListConvertFileStackToDelete
                    ' Several workers may add to the delete list at once, which is why each
                    ' addition is made under SyncLock on that list.
                    gl_ListConvertFileStackToDelete.Add(dy_ListConvertFileStackItem)
                End SyncLock


320:
            End If


380:

        Catch ex As Exception

390:        UPT_Log.Append("Error line: " & CStr(Err.Erl)).AppendLine()
400:        UPT_Log.Append(ex.ToString()).AppendLine()
410:        clsLog.Eventlog(UPT_Log, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
420:
        End Try
        Thread.Sleep(1000)
        ' The finished count is raised before the active count is lowered. These lines sit outside
        ' the Try, so they also run after a logged exception. An Abort reaching the worker is
        ' raised again at the end of the Catch, though, so an aborted worker never reaches them;
        ' the dispatcher resets both counters itself after aborting.
        Interlocked.Increment(gl_iFileActiveFinishedCount)
        ' Lowering the active count frees a slot, so the dispatcher can start the next snapshot
        ' item on its following pass.
        Interlocked.Decrement(gl_iInstanceCounterActive)

    End Sub
End Module
