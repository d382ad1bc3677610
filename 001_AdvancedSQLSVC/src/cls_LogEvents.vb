Imports System.Text

''' <summary>
''' Writes the service's entries to the event log "Application" under the source
''' ApplicationName, which is created when missing. An entry is written only when its
''' EventFunction is not above EventlogRateBit: "0" writes only Events0Main, "4" writes all.
''' </summary>
Public Class cls_LogEvents

    Public Enum EventFunction
        Events0Main = 0
        Events1Middle = 1
        Events2ScanFunction = 2
        Events3ConvertionFunction = 3
        Events4ProgramFunction = 4
    End Enum

    Public Property ApplicationName As String = "AdvancedSQLSVC"
    Public Property EventlogRateBit As String = "0"

    ''' <summary>
    ''' Writes the text of the StringBuilder; the builder is not cleared.
    ''' </summary>
    Public Sub Eventlog(ByVal sbText As StringBuilder, ByVal eFunction As EventFunction, ByVal eType As EventLogEntryType, ByVal bFlag As Boolean)
        WriteEntry(sbText.ToString, eFunction, eType)
    End Sub

    Public Sub Eventlog(ByVal sTitle As String, ByVal sText As String, ByVal eFunction As EventFunction, ByVal eType As EventLogEntryType, ByVal bFlag As Boolean)
        WriteEntry(sTitle & vbNewLine & sText, eFunction, eType)
    End Sub

    Private Sub WriteEntry(ByVal sText As String, ByVal eFunction As EventFunction, ByVal eType As EventLogEntryType)
        If eFunction > CInt(EventlogRateBit) Then Return
        If Not System.Diagnostics.EventLog.SourceExists(ApplicationName) Then
            System.Diagnostics.EventLog.CreateEventSource(ApplicationName, "Application")
        End If
        System.Diagnostics.EventLog.WriteEntry(ApplicationName, sText, eType)
    End Sub

End Class
