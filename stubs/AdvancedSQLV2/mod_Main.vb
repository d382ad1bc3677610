' Stand-in for AdvancedSQLV2.exe, the converter program that the service starts for each queued
' file. It converts nothing: it appends its command line to AdvancedSQLV2.log beside itself and
' exits 0 when the /SOURCE file exists, 1 when it doesn't.
Module mod_Main
    Function Main(ByVal args() As String) As Integer
        Dim sExePath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetDirectoryName(sExePath), "AdvancedSQLV2.log"), String.Join(" ", args) & vbNewLine)
        For Each sArg As String In args
            If sArg.ToUpper.StartsWith("/SOURCE:") Then
                If IO.File.Exists(sArg.Substring(8)) Then Return 0
            End If
        Next
        Return 1
    End Function
End Module
