' Stand-in for the Windows profile (INI) functions of kernel32 that cls_FileUtilities declared:
' GetPrivateProfileString, WritePrivateProfileString and DeletePrivateProfileSection (which is
' WritePrivateProfileStringA with no key and no value). It reads and writes the ini file itself;
' section and key names are compared without regard to case.
Module mod_PrivateProfile

    Private ReadOnly oProfileLock As New Object

    ''' <summary>
    ''' Gives the value of the key, or lpDefault when the file, section or key is missing, in
    ''' lpReturnedString (at most nSize - 1 characters) and returns the count of characters.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
        Dim sValue As String = lpDefault
        SyncLock oProfileLock
            Dim aLines As List(Of String) = ReadProfile(lpFileName)
            Dim iLine As Integer = FindKey(aLines, FindSection(aLines, lpApplicationName), lpKeyName)
            If iLine >= 0 Then sValue = aLines(iLine).Substring(aLines(iLine).IndexOf("=") + 1).Trim
        End SyncLock
        If sValue.Length > nSize - 1 Then sValue = sValue.Substring(0, nSize - 1)
        lpReturnedString = sValue
        Return sValue.Length
    End Function

    ''' <summary>
    ''' Sets the key, creating file, section and key as needed. A Nothing value deletes the key; a
    ''' Nothing key deletes the whole section.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
        SyncLock oProfileLock
            Dim aLines As List(Of String) = ReadProfile(lpFileName)
            Dim iSection As Integer = FindSection(aLines, lpApplicationName)
            Dim iLine As Integer = FindKey(aLines, iSection, lpKeyName)
            If lpKeyName Is Nothing Then
                If iSection >= 0 Then aLines.RemoveRange(iSection, SectionEnd(aLines, iSection) - iSection)
            ElseIf lpString Is Nothing Then
                If iLine >= 0 Then aLines.RemoveAt(iLine)
            ElseIf iLine >= 0 Then
                aLines(iLine) = lpKeyName & "=" & lpString
            Else
                If iSection < 0 Then
                    aLines.Add("[" & lpApplicationName & "]")
                    iSection = aLines.Count - 1
                End If
                aLines.Insert(SectionEnd(aLines, iSection), lpKeyName & "=" & lpString)
            End If
            IO.File.WriteAllLines(lpFileName, aLines)
        End SyncLock
        Return 1
    End Function

    Public Function DeletePrivateProfileSection(ByVal Section As String, ByVal NoKey As Int32, ByVal NoSetting As Int32, ByVal FileName As String) As Int32
        Return WritePrivateProfileString(Section, Nothing, Nothing, FileName)
    End Function

    Private Function ReadProfile(ByVal sFileName As String) As List(Of String)
        If Not IO.File.Exists(sFileName) Then Return New List(Of String)
        Return New List(Of String)(IO.File.ReadAllLines(sFileName))
    End Function

    Private Function FindSection(ByVal aLines As List(Of String), ByVal sSection As String) As Integer
        Return aLines.FindIndex(Function(sLine) String.Equals(sLine.Trim, "[" & sSection & "]", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Index of the next section header after iSection, or the end of the file.
    ''' </summary>
    Private Function SectionEnd(ByVal aLines As List(Of String), ByVal iSection As Integer) As Integer
        Dim iEnd As Integer = aLines.FindIndex(iSection + 1, Function(sLine) sLine.Trim.StartsWith("["))
        If iEnd < 0 Then iEnd = aLines.Count
        Return iEnd
    End Function

    Private Function FindKey(ByVal aLines As List(Of String), ByVal iSection As Integer, ByVal sKey As String) As Integer
        If iSection < 0 Or sKey Is Nothing Then Return -1
        For iLine As Integer = iSection + 1 To SectionEnd(aLines, iSection) - 1
            Dim iAssign As Integer = aLines(iLine).IndexOf("=")
            If iAssign > 0 AndAlso String.Equals(aLines(iLine).Substring(0, iAssign).Trim, sKey, StringComparison.OrdinalIgnoreCase) Then Return iLine
        Next
        Return -1
    End Function

End Module
