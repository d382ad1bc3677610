' Runs the built service under mono-service and reads the entries it writes.
' MONO_EVENTLOG_TYPE=local:<folder> makes Mono write each event log entry as a file under
' <folder>/Application. The service is then stopped with SIGTERM.
Imports Xunit

Public Class ServiceTests

    <Fact>
    Public Sub StartsInDemoModeUnderMonoServiceAndStopsOnSigterm()
        Dim sLogFolder As String = NewFolder()
        Dim oStart As New ProcessStartInfo("mono-service", "--debug -l:" & sLogFolder & "svc.lock " & New clsThisApp().AppPath & "/AdvancedSQLSVC.exe")
        oStart.UseShellExecute = False
        oStart.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & sLogFolder
        Dim sEntries As String = ""
        Using oService As Process = Process.Start(oStart)
            WaitFor(Function()
                        If IO.Directory.Exists(sLogFolder & "Application") Then
                            sEntries = String.Join(vbLf, IO.Directory.GetFiles(sLogFolder & "Application").Select(Function(f) IO.File.ReadAllText(f)))
                        End If
                        Return sEntries.Contains("Get Fault from from subroutine fkt_main")
                    End Function, 60)
            ' The demo notice must appear exactly three times before the fkt_main fault entry
            ' shows up.
            Assert.Equal(3, sEntries.Split({"NO WINDOWS SERVICE FUNCTION IN DEMO VERSION"}, StringSplitOptions.None).Length - 1)
            Assert.Contains("Source: AdvancedSQLSVC", sEntries)

            ' The process must end within 30 s of receiving SIGTERM.
            Process.Start("kill", "-TERM " & oService.Id).WaitForExit()
            Assert.True(oService.WaitForExit(30000))
        End Using
    End Sub

End Class
