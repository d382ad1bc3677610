' Checks the cls_FileUtilities helpers, reached through clsFU, against temporary files and small
' byte arrays. Each test stands alone.
Imports Xunit

''' <summary>
''' The file helpers of cls_FileUtilities that the service's jobs stand on.
''' </summary>
Public Class FileUtilitiesTests

    <Fact>
    Public Sub ReadsAndDeletesLinesOfAFile()
        Dim sFile As String = NewFolder() & "lines.txt"
        IO.File.WriteAllText(sFile, "one" & vbCrLf & "two" & vbCrLf & "three")
        Assert.Equal("two", clsFU.ReadLine(sFile, 2))

        IO.File.WriteAllLines(sFile, {"a", "b1", "", "b"})
        clsFU.DeleteLineFromFile(sFile, "b")
        ' "b1" goes as well as "b", so the match is not on whole lines only, and the empty line is
        ' kept.
        Assert.Equal({"a", ""}, IO.File.ReadAllLines(sFile))
    End Sub

    <Fact>
    Public Sub SplitsPathsIntoFolderAndExtension()
        ' The folder keeps its forward slashes but gets a backslash appended. The extension comes
        ' without its dot, and a name with none gives "".
        Assert.Equal("/srv/a\", clsFU.FolderNameOnly("/srv/a/b.txt"))
        Assert.Equal("csv", clsFU.GetFileExtension("/srv/a/b.csv"))
        Assert.Equal("", clsFU.GetFileExtension("/srv/a/noext"))
    End Sub

    <Fact>
    Public Sub ComparesHashesByEveryByte()
        ' These hashes differ only in their first byte.
        Assert.False(clsFU.CompareHashes(New Byte() {200, 1}, New Byte() {201, 1}))
        Assert.True(clsFU.CompareHashes(clsFU.GetHash(New Byte() {1, 2, 3}), clsFU.GetHash(New Byte() {1, 2, 3})))
    End Sub

    <Fact>
    Public Sub RandomNumberStaysInItsRange()
        For i As Integer = 1 To 2000
            ' The maximum comes first and the minimum second; 2000 draws must all fall in 1 to 6,
            ' both ends included.
            Dim iNumber As Integer = clsFU.RandomNumber(6, 1)
            Assert.InRange(iNumber, 1, 6)
        Next
    End Sub

    <Fact>
    Public Sub FailedSaveKeepsTheOldFileAndReportsTheError()
        Dim sFile As String = NewFolder() & "state.bin"
        clsFU.SaveSerializedObject(sFile, "old")
        ' A failed save must throw and leave the earlier file loadable.
        Assert.ThrowsAny(Of Runtime.Serialization.SerializationException)(Sub() clsFU.SaveSerializedObject(sFile, New NotSerializable))
        Assert.Equal("old", clsFU.LoadSerializedObject(sFile))
    End Sub

    Private Class NotSerializable
    End Class

End Class
