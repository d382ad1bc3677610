' Startup entry for the service: a named mutex keeps the program to a single running instance,
' then fkt_MainRead loads version, paths and ini settings, and the stored licence is checked
' against today's date. Only a licensed run goes on to load the scan settings, and a demo run logs
' the warning and returns 1.
Option Strict On

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Reflection
Imports System.Threading
Module mod_Main
    Public gl_bSystemErrorStatus As Boolean = False
    Public gl_bServiceIsServer As Boolean
    ' Held here for the life of the service, so the mutex is not collected and released.
    Private appMutex As Mutex

    Public Function fkt_main() As Integer

        'Check for other application-----------------------
        Dim mainName As String = "AdvancedSQLSVCMutex"
        ' The mutex is created without initial ownership. WaitOne with a zero timeout tries to
        ' take it at once, and a failure means another process holds the name, so this process
        ' ends.
        appMutex = New Mutex(False, mainName)
        If (appMutex.WaitOne(0, False) = False) Then
            appMutex.Close()
            appMutex = Nothing
            End
        End If

        'ReadIniFile
        fkt_main = mod_function.fkt_MainRead()

        ' No serial is passed, so the check reads the stored serial and name itself.
        gl_bDemoVersion = Not (fkt_SerialCheckOK(Now.Date))
        'Start acquire measdata and system monitoring data routine
        If gl_bDemoVersion = False Then
            If fkt_scanloadSettings(True) = 0 Then
                clsLog.Eventlog("fkt_main()", "Error reading Projects... ", cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, False)
            End If
        Else
            clsLog.Eventlog("DEMOVERSION", " --> NO WINDOWS SERVICE FUNCTION IN DEMO VERSION!!! CHECK SERIALNO.", cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, False)
            clsLog.Eventlog("DEMOVERSION", " --> NO WINDOWS SERVICE FUNCTION IN DEMO VERSION!!! CHECK SERIALNO.", cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, False)
            clsLog.Eventlog("DEMOVERSION", " --> NO WINDOWS SERVICE FUNCTION IN DEMO VERSION!!! CHECK SERIALNO.", cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, False)
            Return 1
        End If

    End Function

End Module
