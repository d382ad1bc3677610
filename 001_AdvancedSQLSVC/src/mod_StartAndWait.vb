''' <summary>
''' Starts an external program or document and, when asked, waits a bounded time for it, turning the
''' outcome into an integer result. A file whose extension is not "exe" is opened through the shell.
''' On timeout the process is asked to close its main window and is killed if that request cannot be
''' sent. After a further pause, wmic deletes every process with the same file name.
''' </summary>
Module mod_StartAndWait

    ''' <summary>
    ''' Returns the exit code when the program ends within iWaitforExitMSec, and 1 on timeout or
    ''' exception. It returns 0 when iWaitforExitMSec is 0 or less, because it then does not wait at
    ''' all. With 5000, a program that exits with code 3 after 2 s gives 3, and one still running
    ''' after 5 s gives 1.
    ''' </summary>
    Public Function fkt_startandwait(sFilename As String, Optional sArguments As String = "", Optional iWaitforExitMSec As Integer = 0) As Integer
        Dim s As New System.Text.StringBuilder
        ' Converter threads call this at the same time, so each call has a Process of its own.
        Dim dy_oExterneAnwendung As New Process
        Dim iERR As Integer = 10
        iERR = 20 : s.Append("mod_StartAndWait.fkt_startandwait").AppendLine
        iERR = 30 : s.Append(sFilename).AppendLine

        iERR = 40

        iERR = 50
        Try


            iERR = 60 : dy_oExterneAnwendung.StartInfo.FileName = sFilename
            iERR = 70 : dy_oExterneAnwendung.StartInfo.Arguments = sArguments
            iERR = 80
            ' Executables keep the Process default for UseShellExecute; any other extension
            ' returned by clsFU.GetFileExtension is opened through the shell.
            If clsFU.GetFileExtension(sFilename) = "exe" Then
            Else
                iERR = 90 : dy_oExterneAnwendung.StartInfo.UseShellExecute = True
                iERR = 100
            End If

            iERR = 110 : dy_oExterneAnwendung.Start()

            iERR = 120 : If iWaitforExitMSec > 0 Then
                iERR = 130 : If dy_oExterneAnwendung.WaitForExit(iWaitforExitMSec) = True Then
                    iERR = 140 : fkt_startandwait = dy_oExterneAnwendung.ExitCode
                    iERR = 150
                Else
                    iERR = 160 : If dy_oExterneAnwendung.HasExited = False Then
                        ' CloseMainWindow returns False when no close message could be sent, for
                        ' example to a process without a window. Only then is Kill used.
                        iERR = 170 : If dy_oExterneAnwendung.CloseMainWindow() = False Then
                            iERR = 180 : dy_oExterneAnwendung.Kill()
                            iERR = 190
                        End If
                        iERR = 200
                    End If

                    iERR = 210 : Wait(2000)

                    iERR = 220 : If dy_oExterneAnwendung.HasExited = False Then
                        iERR = 230 : Dim z As New Process
                        iERR = 240
                        iERR = 250
                        Dim sexe As String = "wmic"
                        Dim sargs As String
                        Dim sFilenameonly As String = clsFU.GetFileNameOnly(sFilename, True)
                        ' Builds a WQL filter in which backslashes are doubled and single quotes
                        ' are escaped, so the name stays inside the quoted literal. The delete
                        ' ends every process with that image name, not only the one started here.
                        iERR = 260 : sargs = "process where name='" & Replace(Replace(sFilenameonly, "\", "\\"), "'", "\'") & "' delete"

                        iERR = 270 : z.StartInfo.FileName = sexe
                        iERR = 280 : z.StartInfo.Arguments = sargs
                        iERR = 290 : z.Start()
                        ' z is disposed right after Start, so this call neither waits for wmic nor
                        ' checks its result.
                        iERR = 300 : z.Dispose()
                    End If
                    ' A timeout yields 1 whether or not the process was finally ended.
                    iERR = 310 : fkt_startandwait = 1
                    iERR = 320
                End If
                iERR = 330
            End If

            iERR = 340
        Catch ex As Exception
            iERR = 350 : s.Append("Error line: " & Err.Erl).AppendLine
            iERR = 360 : s.Append(ex.ToString).AppendLine
            iERR = 370 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            iERR = 380 : fkt_startandwait = 1
            iERR = 390
        End Try
        ' Reached after both the normal path and the Catch, since the Catch does not rethrow.
        iERR = 400 : dy_oExterneAnwendung.Dispose()
    End Function


End Module
