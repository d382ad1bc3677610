' Mirrors a source folder tree into a destination folder. The string overload of sync checks that
' both folders exist and hands over to the DirectoryInfo overload. That overload copies new or
' changed files, recurses into each subfolder and, when bCopySync is True, deletes destination
' entries without a source counterpart, using delTree for leftover folders. A file counts as
' changed by last-write times with a tolerance of NB_SECOND_SLACK seconds. A failure on one file
' is logged through clsLog.Eventlog and skipped, so the rest of the folder is still processed.
Imports System.IO
Module mod_Sync
    ''' <summary>
    ''' A destination file up to 15 s newer than its source counts as unchanged. One that is older
    ''' by any amount, or newer by more than 15 s, is copied again.
    ''' </summary>
    Const NB_SECOND_SLACK As Integer = 15

    ''' <summary>
    ''' Returns False, rather than throwing, both when the folder is missing and when the path
    ''' cannot be turned into a DirectoryInfo, such as a malformed path.
    ''' </summary>
    Public Function fkt_Pathexist(src As String) As Boolean
        Dim s As String
        Dim iERR As Integer = 10
        iERR = 20
        Try

            iERR = 30 : Dim srcDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(src)
            iERR = 40 : fkt_Pathexist = srcDir.Exists
        Catch ex As Exception
            iERR = 60 : s = ""
            iERR = 70 : s = s & vbNewLine & "Error line: " & Err.Erl
            iERR = 90 : fkt_Pathexist = False
        End Try

    End Function

    ''' <summary>
    ''' copy folder with structure 
    ''' </summary>
    ''' <param name="src">folder source</param>
    ''' <param name="dst">folder destination</param>
    Public Sub sync(src As String, dst As String, Optional bCopySync As Boolean = True, Optional bOnlyIfDifDate As Boolean = True)
        Dim s As New System.Text.StringBuilder
        Dim iERR As Integer = 10
        iERR = 20 : s.Append("mod_Sync.sync").AppendLine
        iERR = 30 : s.Append(src).AppendLine
        iERR = 40 : s.Append(dst).AppendLine
        iERR = 50
        Try

            iERR = 60 : Dim srcDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(src)
            iERR = 70 : Dim dstDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(dst)
            iERR = 80 : If (Not srcDir.Exists) Then
                iERR = 90 : s.Append("Source directory does not exist:" & srcDir.ToString).AppendLine
                iERR = 100 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events1Middle, EventLogEntryType.Error, True)
                iERR = 110
            ElseIf (Not dstDir.Exists) Then
                iERR = 120 : s.Append("Destination directory does not exist:" & dstDir.ToString).AppendLine
                iERR = 130 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events1Middle, EventLogEntryType.Information, True)
                iERR = 140
            Else
                iERR = 150 : sync(srcDir, dstDir, bCopySync, bOnlyIfDifDate)
                iERR = 160
            End If
            iERR = 170
        Catch ex As Exception
            iERR = 180 : s.Append("Error line: " & Err.Erl).AppendLine
            iERR = 190 : s.Append(ex.ToString).AppendLine
            iERR = 200 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            iERR = 210
        End Try
    End Sub

    ''' <summary>
    ''' Handles one folder level and recurses for subfolders. With bOnlyIfDifDate False every source
    ''' file is copied regardless of time, and with bCopySync True destination entries absent from
    ''' the source are removed. Files are matched by name only, never by size or content.
    ''' </summary>
    Public Sub sync(srcDir As System.IO.DirectoryInfo, dstdir As System.IO.DirectoryInfo, Optional bCopySync As Boolean = True, Optional bOnlyIfDifDate As Boolean = True)
        Dim s As New System.Text.StringBuilder
        Dim iERR As Integer = 10
        iERR = 20 : s.Append("mod_Sync.sync").AppendLine
        iERR = 30 : s.Append(srcDir).AppendLine
        iERR = 40 : s.Append(dstdir).AppendLine
        iERR = 50
        Try
            iERR = 60 : Dim dst As String = dstdir.FullName
            iERR = 70 : Console.WriteLine("[" + dst + "]")
            iERR = 80 : If (Not dstdir.Exists) Then
                ' --- if the destination directory doesn't exist, create it
                iERR = 90 : dstdir.Create()
                iERR = 100
            End If

            ' Both listings are taken once, before anything is copied. Files that the copies below
            ' create in the destination are therefore not in dstfiles and cannot be taken for
            ' leftovers.
            iERR = 110 : Dim files As System.IO.FileSystemInfo() = srcDir.GetFileSystemInfos()
            iERR = 120 : Dim dstfiles As System.IO.FileSystemInfo() = dstdir.GetFileSystemInfos()
            ' --- join the source and destination File lists together into a Dictionary
            iERR = 130 : Dim joinedfiles As IDictionary = _
            New System.Collections.Specialized.HybridDictionary(IO.Path.DirectorySeparatorChar = "\"c)
            ' Starts with every destination entry. Each name that also exists in the source is
            ' removed, so whatever is left over exists only in the destination. On Windows names
            ' are matched without regard to case, as its file system does.
            iERR = 140 : For Each u As System.IO.FileSystemInfo In dstfiles
                iERR = 150 : joinedfiles(u.Name) = u
                iERR = 160
            Next

            iERR = 170 : For Each y As System.IO.FileSystemInfo In files
                iERR = 180 : If TypeOf y Is System.IO.FileInfo Then
                    iERR = 190

                    Dim dstexist As Boolean = False
                    iERR = 200
                    Dim bCopy As Boolean = False

                    iERR = 210
                    Dim fidst As System.IO.FileSystemInfo
                    iERR = 220

                    If joinedfiles.Contains(y.Name) Then
                        iERR = 230 : dstexist = True
                        iERR = 240 : fidst = joinedfiles.Item(y.Name)
                        iERR = 250
                        ' diff is the destination time minus the source time, in seconds. Example:
                        ' with the source written at t, a destination at t+10 gives 10, which is
                        ' inside the slack, so there is no copy. A destination at t-1 gives -1 and
                        ' one at t+20 gives 20, and both are copied.
                        Dim diff As Double = fidst.LastWriteTimeUtc.Subtract(y.LastWriteTimeUtc).TotalSeconds
                        iERR = 260 : If (diff < 0 Or diff > NB_SECOND_SLACK) Then
                            iERR = 270 : bCopy = True
                            iERR = 280
                        End If
                        ' Removing the name marks it as matched, so the deletion pass below leaves
                        ' it alone.
                        iERR = 290 : joinedfiles.Remove(y.Name)
                        iERR = 300
                    End If
                    ' With bOnlyIfDifDate False the time comparison is overridden and every
                    ' existing file is copied. Files missing from the destination are copied in
                    ' any case through dstexist.
                    iERR = 310 : bCopy = CBool(IIf(bOnlyIfDifDate = False, True, bCopy))
                    iERR = 320 : s.Append(" [srcDir:" & srcDir.ToString & "]").AppendLine
                    iERR = 330
                    If dstexist = False Or bCopy = True Then
                        iERR = 340
                        Try
                            iERR = 350 : s.Append("copy " & y.Name).AppendLine
                            iERR = 360 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events1Middle, EventLogEntryType.Information, True)


                            iERR = 370
                            If dstexist = True Then ' --- bei lesechutz fehler erhalter
                                ' Overwriting a read-only target with CopyTo throws, so the flag
                                ' is cleared on the destination file first.
                                If (fidst.Attributes And FileAttributes.ReadOnly) <> 0 Then
                                    iERR = 380 : fidst.Attributes = fidst.Attributes And (Not System.IO.FileAttributes.ReadOnly) ' --- remove read only
                                    iERR = 390
                                End If
                            End If
                            ' Overwriting is allowed. The copy keeps the source's last-write time,
                            ' so the next run sees a diff of 0 and skips the file.
                            iERR = 400 : CType(y, System.IO.FileInfo).CopyTo(dst + "\" + y.Name, True)
                            iERR = 410

                        Catch ex As Exception
                            iERR = 420 : s.Append("Error line: " & Err.Erl).AppendLine
                            iERR = 430 : s.Append(">> Error [copy]: " + ex.Message).AppendLine
                            ' An error on one file is logged, and the loop continues with the next
                            ' entry.
                            iERR = 440 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
                            iERR = 450
                        End Try
                        iERR = 460
                    Else
                        iERR = 470
                    End If
                    iERR = 480
                ElseIf TypeOf y Is System.IO.DirectoryInfo Then
                    ' Subdirectories and files with same names are considered
                    ' to be the same object...
                    iERR = 490 : sync(y, New System.IO.DirectoryInfo(dst + "\" + y.Name), bCopySync, bOnlyIfDifDate)
                    iERR = 500
                    ' The subfolder's name is removed after the recursive call, so the deletion
                    ' pass does not delTree the folder that was just synced.
                    joinedfiles.Remove(y.Name)
                    iERR = 510
                End If
                iERR = 520
            Next
            iERR = 530
            ' At this point joinedfiles holds only destination entries that no source name
            ' matched.
            If bCopySync = True Then
                ' now remove any other files/dirs in the destination
                iERR = 540 : For Each pair As DictionaryEntry In joinedfiles
                    iERR = 550 : s.Append(" [srcDir:" & srcDir.ToString & "]").AppendLine
                    iERR = 560
                    If TypeOf pair.Value Is System.IO.FileInfo Then
                        iERR = 570
                        Dim fi As System.IO.FileInfo = CType(pair.Value, System.IO.FileInfo)
                        iERR = 580
                        Try
                            iERR = 590 : s.Append("delete " & fi.Name).AppendLine
                            iERR = 600 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events1Middle, EventLogEntryType.Information, True)

                            iERR = 610
                            ' The read-only flag is cleared first because FileInfo.Delete fails on
                            ' read-only files.
                            If (fi.Attributes And FileAttributes.ReadOnly) <> 0 Then
                                iERR = 620 : fi.Attributes = fi.Attributes And (Not System.IO.FileAttributes.ReadOnly) ' --- remove read only
                                iERR = 630
                            End If
                            iERR = 640 : fi.Delete()
                            iERR = 650

                        Catch ex As Exception
                            iERR = 660 : s.Append("Error line: " & Err.Erl).AppendLine
                            iERR = 670 : s.Append(">> Error [delete]: " + ex.Message).AppendLine
                            iERR = 680 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
                            iERR = 690
                        End Try
                        iERR = 700
                    ElseIf TypeOf pair.Value Is System.IO.DirectoryInfo Then
                        iERR = 710
                        Dim di As System.IO.DirectoryInfo = CType(pair.Value, System.IO.DirectoryInfo)
                        ' Exists is checked again because the folder may have vanished since the
                        ' listing was taken.
                        iERR = 720 : If (di.Exists) Then
                            iERR = 730 : delTree(di)
                            iERR = 740
                        End If
                        iERR = 750
                    End If
                    iERR = 760
                Next
                iERR = 770
            End If
            iERR = 780
        Catch ex As Exception
            iERR = 790 : s.Append("Error line: " & Err.Erl).AppendLine
            iERR = 800 : s.Append(ex.ToString).AppendLine
            iERR = 810 : clsLog.Eventlog(s, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            iERR = 820
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a folder depth first: files with read-only cleared, then subfolders recursively,
    ''' then the folder itself. Errors go only to the console. A file that cannot be deleted leaves
    ''' its folder non-empty, so the non-recursive Delete of that folder and of each parent fails
    ''' and is caught at that level.
    ''' </summary>
    Private Sub delTree(dstDir As System.IO.DirectoryInfo)
        Try
            ' Delete every file in the folder
            For Each u As System.IO.FileSystemInfo In dstDir.GetFileSystemInfos()
                If TypeOf u Is System.IO.FileInfo Then
                    Try
                        Console.WriteLine("delete " + u.Name)
                        u.Attributes = u.Attributes And (Not System.IO.FileAttributes.ReadOnly) ' --- remove read only
                        CType(u, System.IO.FileInfo).Delete()
                    Catch ex As Exception
                        Console.WriteLine(">> Error " + ex.Message)
                    End Try
                ElseIf TypeOf u Is System.IO.DirectoryInfo Then
                    delTree(CType(u, System.IO.DirectoryInfo))
                End If
            Next
            'And then the folder itself
            Console.WriteLine("delete [" + dstDir.Name + "]")
            dstDir.Delete()
        Catch ex As Exception
            Console.WriteLine(">> Error " + ex.Message)
        End Try
    End Sub

End Module
