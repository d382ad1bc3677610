' Runs an external command as a child process and blocks until it exits or is flagged as
' terminated, then optionally appends a timing line to a log file. All state lives in the
' udtShellAndWait structure passed ByRef. The caller fills in the command, arguments, poll
' interval and log options. ShellAndWait fills in the times and the process, and
' ShellAndWaitTerminate uses that process and sets the flag the poll loop checks. Before each log
' write, the log is deleted if it has outgrown its size limit, so it starts over instead of
' growing without bound.
Option Explicit On

Module modShellAndWait
    Public Structure udtShellAndWait
        ' Variables to pass/receive
        Dim sCommand As String                      ' Command to run
        Dim sArguments As String                    ' Arguments ( for example file to process )
        Dim bShellAndWaitRunning As Boolean
        Dim bNoTerminate As Boolean                 ' No forced termination

        ''' <summary>
        ''' ShellAndWait uses this as the wait per poll round and writes back the value it used:
        ''' 1000 when zero or negative, and -1 when bNoTerminate is set.
        ''' </summary>
        Dim lMilliseconds As Integer                ' Giveup Time
        Dim bLogFile As Boolean                     ' Save to LogFIle ?
        Dim sLogFile As String                      ' Name of LogFile ?
        ''' <summary>
        ''' Size limit in bytes, checked before each log write. A value of 0 selects 102400.
        ''' </summary>
        Dim lMaxSize As Integer                     ' Max. Size of LogFile

        ' Internal Variables
        Dim dStart As Date                          ' 1st Time of ShellAndWait
        Dim dFinish As Date                         ' 2nd Time of ShellAndWait
        ''' <summary>
        ''' Holds the elapsed time as the time-of-day part of a Date, printed as HH:mm:ss, so a run
        ''' of 25 hours prints 01:00:00.
        ''' </summary>
        Dim dDiff As Date                           ' Duration of script call
        ''' <summary>
        ''' Whole elapsed seconds, counted by DateDiff.
        ''' </summary>
        Dim lSeconds As Long

        Dim bTerminated As Boolean                  ' Forced script termination
        Dim dTerminated As Date                     ' Forced and final time of ShellAndWait
        ''' <summary>
        ''' Keeps the started Process so that ShellAndWaitTerminate can ask its main window to
        ''' close.
        ''' </summary>
        Dim tProcess As PROCESS_INFORMATION         ' Shell Start() process
        Private tStart As STARTUPINFO               ' useless declaration, just for completeness
    End Structure

    Public Structure PROCESS_INFORMATION
        Dim pProcess As Process
    End Structure

    Private Structure STARTUPINFO
        Private iDummy As Integer
    End Structure
    '
    Private Const mclMaxDefault = 102400            ' Default to 100 Kb filesize
    Private Const mclMillisecondsDefault = 1000     ' Default to 1 seconds between status checks
    ''' <summary>
    ''' Passed to WaitForExit, -1 waits with no timeout, so a bNoTerminate run only checks
    ''' bTerminated again after the process has exited.
    ''' </summary>
    Private Const INFINITE As Long = -1             ' Default for no termination

    Public Function ShellAndWait(ByRef tShellAndWait As udtShellAndWait) As Boolean
        tShellAndWait.dStart = Now
        tShellAndWait.bTerminated = False
        '
        ' Checking time interval
        '
        Dim lMilliseconds As Integer
        lMilliseconds = tShellAndWait.lMilliseconds
        If lMilliseconds <= 0 Then lMilliseconds = mclMillisecondsDefault
        If tShellAndWait.bNoTerminate Then lMilliseconds = INFINITE

        tShellAndWait.lMilliseconds = lMilliseconds

        tShellAndWait.bShellAndWaitRunning = True

        With tShellAndWait.tProcess
            .pProcess = New Process
            With .pProcess

                .EnableRaisingEvents = True
                .StartInfo.FileName = tShellAndWait.sCommand
                If Not String.IsNullOrEmpty(tShellAndWait.sArguments) Then .StartInfo.Arguments = tShellAndWait.sArguments
                .Start()


                Dim bWaitForExit As Boolean = True
                ' bTerminated and HasExited are both checked before every wait. With the default
                ' 1000 ms, either is noticed within about one poll round.
                While bWaitForExit
                    If tShellAndWait.bTerminated Then
                        bWaitForExit = False
                        Exit While
                    End If
                    If .HasExited Then
                        bWaitForExit = False
                        Exit While
                    End If
                    .WaitForExit(lMilliseconds)
                End While
            End With
        End With

        tShellAndWait.bShellAndWaitRunning = False
        WriteLogFile(tShellAndWait)

        ' Returns True even after a forced termination, so callers have to read bTerminated to
        ' tell the two cases apart.
        ShellAndWait = True
    End Function

    Public Function ShellAndWaitTerminate(ByRef tShellAndWait As udtShellAndWait) As Boolean
        Try

            If tShellAndWait.bShellAndWaitRunning Then
                ' CloseMainWindow only asks the process to close its main window. Setting
                ' bTerminated afterwards is what ends the poll loop, whether the process has
                ' exited or not.
                tShellAndWait.tProcess.pProcess.CloseMainWindow()

                ' give time to terminate
                ' ************************************
                ' enter a procedure call if necessary
                ' ************************************

                tShellAndWait.bTerminated = True        ' set it here if no error

                tShellAndWait.dTerminated = Now

                WriteLogFileTerminated(tShellAndWait)

                ShellAndWaitTerminate = True

            End If

        Catch
            ' The command text is replaced by the error number and description, so that
            ' WriteLogFile prints them in the command column. The function then returns its
            ' default False.
            Dim sMessage As String = "Forced termination in function ShellAndWaitTerminate. " & Err.Number & ", " & Err.Description
            tShellAndWait.sCommand = sMessage

            tShellAndWait.bTerminated = True
            tShellAndWait.dTerminated = Now
            WriteLogFile(tShellAndWait)

        End Try

    End Function

    Private Function WriteLogFile(ByRef tShellAndWait As udtShellAndWait) As Boolean
        On Error GoTo WriteLogFileError

        tShellAndWait.dFinish = Now

        ' Subtracting OLE Automation dates gives a fraction of a day. For example, 10:00:00 to
        ' 10:01:30 gives 90/86400 days, whose time of day is 00:01:30.
        tShellAndWait.dDiff = DateTime.FromOADate(tShellAndWait.dFinish.ToOADate - _
                                                tShellAndWait.dStart.ToOADate)

        tShellAndWait.lSeconds = DateDiff(DateInterval.Second, tShellAndWait.dStart, tShellAndWait.dFinish)

        ' True only when a line was written. With logging off, or after any error, execution
        ' reaches the label and the default False is returned.
        If tShellAndWait.bLogFile Then

            KillLogFileIfTooBig(tShellAndWait)

            Dim nFile As Integer
            nFile = FreeFile()

            FileOpen(nFile, tShellAndWait.sLogFile, OpenMode.Append)

            ' Each line reads start, finish, duration and command, separated by commas.
            Print(nFile, Format(tShellAndWait.dStart, "general date") & ", ")
            Print(nFile, Format(tShellAndWait.dFinish, "general date") & ", ")
            Print(nFile, Format(tShellAndWait.dDiff, "HH:mm:ss"))
            Print(nFile, ", ")
            PrintLine(nFile, tShellAndWait.sCommand)

            FileClose(nFile)
            Return True
        End If

WriteLogFileError:

    End Function

    Private Function WriteLogFileTerminated(ByRef tShellAndWait As udtShellAndWait) As Boolean
        On Error GoTo WriteLogFileTerminatedError

        ' Calculate Timeout time
        Dim nLenght As Integer
        nLenght = Len(Format(Now, "general date"))

        Dim lenght As Integer
        lenght = nLenght + 2

        ' Write LogFile if needed

        If tShellAndWait.bLogFile Then
            KillLogFileIfTooBig(tShellAndWait)
            Dim nFile As Integer
            nFile = FreeFile()

            FileOpen(nFile, tShellAndWait.sLogFile, OpenMode.Append)

            ' Termination lines hold only the time and a fixed note, with no command or duration.
            Print(nFile, Format(tShellAndWait.dTerminated, "general date"))
            PrintLine(nFile, ", " & "Forced Termination")

            FileClose(nFile)
            Return True
        End If

WriteLogFileTerminatedError:

    End Function

    Private Function KillLogFileIfTooBig(ByRef tShellAndWait As udtShellAndWait) As Boolean
        If tShellAndWait.bLogFile Then
            Dim lSize As Long
            Dim lMax As Long

            ' Example: with lMaxSize 0 and a 150000-byte log, 150000 > 102400, so the file is
            ' deleted and the caller's next Append starts a new one.
            If tShellAndWait.lMaxSize = 0 Then
                lMax = mclMaxDefault
            Else
                lMax = tShellAndWait.lMaxSize
            End If

            On Error GoTo KillLogFileIfTooBigError

            Dim nFile As Integer
            nFile = FreeFile()

            ' Opening a log that does not exist yet fails. The handler then skips deletion, and
            ' the caller's Append creates the file.
            FileOpen(nFile, tShellAndWait.sLogFile, OpenMode.Input)
            lSize = LOF(nFile)
            FileClose(nFile)

            If lSize > lMax Then
                Kill(tShellAndWait.sLogFile)
                KillLogFileIfTooBig = True
            End If
        End If

KillLogFileIfTooBigError:

    End Function
End Module
