' Stand-in for the maker's licence library yadvlic. It knows no serial: every check is refused,
' so the service stays in demo mode.
Public Class cls_mainLic
    ''' <summary>
    ''' Returns 1 (refused) for every serial and leaves the ByRef values as they are.
    ''' </summary>
    Public Function checklic(ByVal sName As String, ByVal sProgID As String, ByVal sSerial As String, ByRef sSerialCry As String, ByRef iOptions As Integer, ByRef sLicenceDate As String) As Integer
        Return 1
    End Function
End Class
