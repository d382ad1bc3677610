' Runs the program as a Windows service whose startup is split in two steps. OnStart calls
' fkt_main and, only when it returns zero or less, logs the start and arms a repeating 20-second
' timer. The timer's handler logs, calls sub_ThreadingStart and then stops the timer, so the real
' work begins about 20 seconds after OnStart has returned to the service manager. OnStop halts a
' still-pending timer and calls fkt_ThreadingStop. Each method tracks its progress in an iERR
' marker and collects text in a StringBuilder, which it sends to clsLog.Eventlog.
Option Strict On

Imports System.ServiceProcess
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AdvancedSQLSVC
    Inherits System.ServiceProcess.ServiceBase

    Dim tm_StartScan As Timers.Timer
    ''' <summary>
    ''' Created anew by each successful OnStart; OnStop and the timer handler only stop it and never
    ''' dispose it.
    ''' </summary>
    Dim tm_StartRedundance As Timers.Timer

    Protected Overrides Sub OnStart(ByVal args() As String)
        Dim s As New System.Text.StringBuilder
        Dim iERR As Integer = 10
        iERR = 20 : s.Append("AdvancedSQLSVC.OnStart").AppendLine
        iERR = 30 : s.Append("args()" & args.ToString).AppendLine
        iERR = 40
        Try
            iERR = 50
            Dim sSubroutine As String = ""

            iERR = 70
            ' A result above zero counts as failure. The timer is then never created, and the code
            ' falls through to the error entry that names fkt_main.
            If fkt_main() > 0 Then
                sSubroutine = "fkt_main"
            Else

                s.Append("Service started").AppendLine

                iERR = 60 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Information, True)


                iERR = 80 : sSubroutine = "tm_StartRedundance"
                ' 20000 ms means the first attempt runs 20 s after OnStart. Because AutoReset is
                ' True, the timer keeps firing every 20 s until the handler reaches its Stop call.
                iERR = 90 : tm_StartRedundance = New System.Timers.Timer(20000)
                iERR = 100 : AddHandler tm_StartRedundance.Elapsed, AddressOf Me.TimerFiredStartRedundance
                iERR = 110 : With tm_StartRedundance
                    iERR = 120 : .AutoReset = True
                    iERR = 130 : .Enabled = True
                    iERR = 140 : .Start()
                    iERR = 150
                End With
                ' Leaving here on success keeps the error entry below for the failure path only.
                iERR = 160 : Exit Sub
            End If

            iERR = 180 : s.Append("Get Fault from from subroutine " & sSubroutine).AppendLine
            iERR = 190 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)

            iERR = 200
        Catch ex As Exception
            iERR = 210 : s.Append("Error line: " & Err.Erl).AppendLine
            iERR = 220 : s.Append("Error line: " & Err.Erl).AppendLine
            iERR = 230 : s.Append(ex.ToString).AppendLine
            iERR = 240 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            iERR = 250
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        Dim s As New System.Text.StringBuilder
        Dim iERR As Integer = 10
        iERR = 20 : s.Append("AdvancedSQLSVC.OnStop").AppendLine

        iERR = 30
        Try
            ' --- Beenden aller Instanz Klassen
            ' A start still waiting on its timer is called off; OnStart makes a new timer.
            iERR = 35 : If tm_StartRedundance IsNot Nothing Then tm_StartRedundance.Stop()
            ' The timer is stopped before this call, so no new Elapsed event is raised while
            ' threading is being shut down.
            iERR = 40 : fkt_ThreadingStop()

            iERR = 50
        Catch ex As Exception
            iERR = 60 : s.Append("Error line: " & Err.Erl).AppendLine
            iERR = 70 : s.Append(ex.ToString).AppendLine
            iERR = 80 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            iERR = 90
        End Try
    End Sub

    ''' <summary>
    ''' tm_StartRedundance
    ''' </summary>
    Private Sub TimerFiredStartRedundance(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        Dim s As New System.Text.StringBuilder
        Dim iERR As Integer = 10
        iERR = 20 : s.Append("AdvancedSQLSVC.TimerFiredStartRedundance").AppendLine
        iERR = 30
        Try

            ' --- Sub Tread starten
            iERR = 40 : s.Append("  Start Scan Routine ...").AppendLine
            iERR = 50 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Information, True)
            ' If sub_ThreadingStart throws, the Stop below is skipped and the error is logged. The
            ' auto-resetting timer then retries the start 20 s later.
            iERR = 60 : sub_ThreadingStart()
            iERR = 70 : tm_StartRedundance.Stop()

            iERR = 80
        Catch ex As Exception
            iERR = 90 : s.Append("Error line: " & Err.Erl).AppendLine
            iERR = 100 : s.Append(ex.ToString).AppendLine
            iERR = 110 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            iERR = 120
        End Try
    End Sub

#Region " Component Designer "
    Private components As System.ComponentModel.IContainer


    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The designer components are released only on an explicit Dispose. When disposing is
            ' False, only the base class is cleaned up.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New AdvancedSQLSVC}
        ' Blocks until every service in the array has stopped. The single AdvancedSQLSVC instance
        ' receives its OnStart and OnStop calls through this loop.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EventLog1 = New System.Diagnostics.EventLog()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'AdvancedSQLSVC
        '
        Me.ServiceName = "AdvancedSQLSVC"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog

#End Region

End Class
