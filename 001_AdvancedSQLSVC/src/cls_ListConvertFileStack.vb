''' <summary>
''' One file queued by fkt_scanproject for the converter program.
''' </summary>
Public Class cls_ListConvertFileStack
    Public sProjectName As String = ""
    Public sFilename As String = ""
    Public sFilenameAndPath As String = ""
    Public sExeFile As String = ""
    Public sExeParameter As String = ""
    Public iThreadID As Integer = -1
    Public iErrorCount As Integer
End Class
