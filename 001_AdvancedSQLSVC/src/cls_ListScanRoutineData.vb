''' <summary>
''' One project's schedule, read from its section of the ini file by fkt_scanloadSettings.
''' </summary>
Public Class cls_ListScanRoutineData
    Public sProjectName As String = ""
    Public bProjectActive As Boolean
    Public sSourcepath As String = ""
    Public iIntervalIndex As Integer
    Public iWeekday As Integer
    Public iHour As Integer
    Public iMinute As Integer
    Public sFormatfile As String = ""
    Public iBinfilemodus As Integer
    Public iScanOnlyLastXHour As Integer
    ''' <summary>
    ''' Index into ThreadsFileScanner; -1 while the project has no scanner thread.
    ''' </summary>
    Public iThreadID As Integer = -1
End Class
