' Gathers file, path, resource, text and INI helpers into one class whose methods are mostly
' independent wrappers over .NET, Visual Basic runtime and Win32 calls. Writers such as FileSave,
' SaveResource and SaveSerializedObject first remove an existing target through DeleteFile, which
' by default sends it to the Recycle Bin, then write a fresh file. Path helpers chain together:
' SafeFileName builds names from GetPathOnly, GetFileNameOnly and GetFileExtension, and the Win32
' folder calls fill a fixed buffer that StripTerminator cuts at the first null. The only state
' shared between calls is IniData, which each INIReadAllSection call rebuilds, and mWavHandle,
' which keeps the last successfully played sound buffer pinned.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.RegularExpressions

Public Class cls_FileUtilities

    ' File API
    ' Attempts to lock/unlock the passed Window....
    ' Temporarily unlock the specified window
    Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Int32) As Int32

    ' Determines if the Ctrl key is pressed....
    Private Const VK_CONTROL = &H11
    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Int32) As Int16

    ' Used to build complex path/filenames from smaller strings
    Private Const SplitChar As String = "€"
    ''' <summary>
    ''' SplitChar takes the place of the first "=" in a key/value line and also joins section and
    ''' line in INIReadAllSection output, AssignChar restores every later "=", and SelectionStart
    ''' with SelectionEnd mark a section header.
    ''' </summary>
    Private Const AssignChar As String = "="
    Private Const SelectionStart As String = "["
    Private Const SelectionEnd As String = "]"

    ' Member variables
    Private mFilename As String
    ''' <summary>
    ''' Replaced by a new list on every INIReadAllSection call; the returned list is this same
    ''' instance, so a list a caller got earlier is not changed by later calls.
    ''' </summary>
    Private IniData As List(Of String)

    ' Win API to launch a file association
    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Int32, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Int32) As Integer

    ' Win API functions for temp path location, etc.
    Private Declare Function GetTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Int32, ByVal lpTempFilename As String) As Int32

    Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Int32) As Int32

    Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Int32) As Int32

    Private Declare Function GetLongPathName Lib "kernel32" Alias "GetLongPathNameA" (ByVal lpszShortPath As String, ByVal lpszLongPath As String, ByVal cchBuffer As Int32) As Int32

    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Long) As Int32

    ' Win API function for playing a sound from memory.
    Private Declare Function PlaySound Lib "winmm.dll" Alias "PlaySound" (ByVal pszSound As IntPtr, ByVal hMod As IntPtr, ByVal fdwSound As Integer) As Boolean
    ' The sound playing now, pinned until the next one replaces it.
    Private mWavHandle As Runtime.InteropServices.GCHandle

    ' INI file handling



    Public Function OneGulp(mFile As String) As String
        ' Reads the whole file as one string; the reader is closed in Finally whether or not
        ' reading fails, and any error is rethrown unchanged to the caller.
        Dim mStreamReader As IO.StreamReader
        Dim mText As String

        mText = ""

        Try
            mStreamReader = IO.File.OpenText(mFile)
            mText = mStreamReader.ReadToEnd

        Catch ex As Exception
            Throw
        Finally
            If Not (mStreamReader Is Nothing) Then mStreamReader.Close()
        End Try

        Return mText
    End Function ' OneGulp filename

    ''' <summary>
    ''' Writes the bytes as the whole file content. The old file is removed first because
    ''' OpenOrCreate does not truncate, so a shorter new array would otherwise leave the tail of the
    ''' old file in place.
    ''' </summary>
    Public Sub FileSave(mFile As String, mBytes As Byte())
        Dim fs As IO.FileStream
        Dim bw As IO.BinaryWriter

        ' kill the file if it exists
        If FileExists(mFile) Then DeleteFile(mFile)

        fs = New IO.FileStream(mFile, IO.FileMode.OpenOrCreate)
        bw = New IO.BinaryWriter(fs)

        bw.Write(mBytes)

        bw.Close()
        fs.Close()
    End Sub ' FileSave filename, bytes()


    ''' <summary>
    ''' Text form of FileSave: StreamWriter uses its default UTF-8 encoding, and the
    ''' delete-then-OpenOrCreate order keeps old trailing text from surviving after shorter content.
    ''' </summary>
    Public Sub FileSave(mFile As String, mText As String)
        Dim fs As IO.FileStream
        Dim sw As IO.StreamWriter

        ' kill the file if it exists
        If FileExists(mFile) Then DeleteFile(mFile)

        fs = New IO.FileStream(mFile, IO.FileMode.OpenOrCreate)
        sw = New IO.StreamWriter(fs)

        sw.Write(mText)
        sw.Flush()

        sw.Close()
        fs.Close()
    End Sub ' FileSave filename, text


    ''' <summary>
    ''' Appends text to an existing file, or hands a missing file to FileSave so it is created with
    ''' the same encoding.
    ''' </summary>
    Public Sub FileAppend(mFile As String, mText As String)
        Dim fs As IO.FileStream
        Dim sw As IO.StreamWriter

        If Not FileExists(mFile) Then
            FileSave(mFile, mText)
        Else ' append text
            fs = New IO.FileStream(mFile, IO.FileMode.Append)
            sw = New IO.StreamWriter(fs)

            sw.BaseStream.Seek(0, IO.SeekOrigin.End)
            sw.Write(mText)
            sw.Flush()

            sw.Close()
            fs.Close()
        End If
    End Sub ' FileAppend filename, text


    Public Function ReadLine(mfile As String, line As Integer) As String
        Try
            Dim s As String() = My.Computer.FileSystem.ReadAllText(mfile, System.Text.Encoding.Default).Split({vbCrLf}, StringSplitOptions.None)
            If (line > 0) Then
                Return s(line - 1)
            ElseIf line < 0 Then
                Return s(s.Length + line - 1)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Case-sensitive substring test on the whole file text; IndexOf with a string argument uses
    ''' the current culture's comparison.
    ''' </summary>
    Public Function SearchInFile(mFile As String, sSearchText As String) As Boolean
        Dim res As String = System.IO.File.ReadAllText(mFile)
        If (res.IndexOf(sSearchText) >= 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True as soon as any keyword appears inside any line; Filter keeps the lines containing that
    ''' keyword with a case-sensitive match, and an empty keyword array returns False.
    ''' </summary>
    Public Function SearchInFile(mFile As String, ByVal keywords As String()) As Boolean
        Dim lst As String() = System.IO.File.ReadAllLines(mFile)
        Dim filteredList As String()
        For Each tmp As String In keywords
            filteredList = Filter(lst, tmp)
            If filteredList.Count > 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Counts occurrences case-insensitively: Split cuts the text at each match, so the upper bound
    ''' equals the number of matches. Example: "abcABCx" searched for "abc" splits into {"", "",
    ''' "x"}, giving 2.
    ''' </summary>
    Public Function SearchInFileCount(mFile As String, sSearchText As String) As Integer
        Dim res As String = OneGulp(mFile)
        Dim ret As Integer = UBound(Split(res, sSearchText, , CompareMethod.Text))
        If ret >= 0 Then
            Return ret
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Rewrites the file without the line at lineNumber, counted from zero, so 0 removes the first
    ''' line. All lines are read before the StreamWriter opens with append False, because opening it
    ''' truncates the file; a number outside the range rewrites every line unchanged. Output uses
    ''' the writer's default UTF-8 encoding and ends every line, the last included, with a newline.
    ''' </summary>
    Public Sub DeleteLineFromFile(mFile As String, lineNumber As Integer)
        Dim lines As String() = System.IO.File.ReadAllLines(mFile)
        Dim sw As New System.IO.StreamWriter(mFile, False)
        Dim i As Integer = 0

        'Delete a line from the file...
        For i = 0 To lines.Length - 1
            If i <> lineNumber Then
                sw.WriteLine(lines(i))
            End If
        Next

        sw.Close()
        sw.Dispose()
    End Sub

    ''' <summary>
    ''' Same rewrite as the overload above, but every line that contains sEntry anywhere is dropped;
    ''' with no match the file is rewritten with the same lines.
    ''' </summary>
    Public Sub DeleteLineFromFile(mFile As String, sEntry As String)
        Dim lines As String() = System.IO.File.ReadAllLines(mFile)
        Dim sw As New System.IO.StreamWriter(mFile, False)
        Dim i As Integer = 0

        'Delete a line from the file...
        For i = 0 To lines.Length - 1
            If InStr(lines(i), sEntry) = 0 Then
                sw.WriteLine(lines(i))
            End If
        Next

        sw.Close()
        sw.Dispose()
    End Sub


    ''' <summary>
    ''' Reads all lines while letting other processes keep the file open for reading and writing, so
    ''' a file still being written elsewhere can be read. The numbered labels give Err.Erl the last
    ''' label passed, which goes into the error text handed to clsLog.
    ''' </summary>
    Public Function ReadLinesWithoutLocking(ByVal sFileName As String) As System.Collections.Generic.IEnumerable(Of String)
10:     Dim errors As New System.Text.StringBuilder()
20:     errors.Append("mod_function_sxml.fkt_ReadLinesWithoutLocking").AppendLine()
30:     errors.Append(sFileName).AppendLine()
40:     Dim mystring As String = ""
50:     Dim returnArray As New List(Of String)
60:
        ' On any failure the error is logged and the lines read up to that point are returned, so
        ' a missing file yields an empty list rather than an exception.
        Try
70:         Dim fs As New IO.FileStream(sFileName,
                                        IO.FileMode.Open,
                                        IO.FileAccess.Read,
                                        IO.FileShare.ReadWrite, 4096,
                                        IO.FileOptions.SequentialScan)
80:         Dim sr As New IO.StreamReader(fs)
90:         mystring = sr.ReadLine
100:
            ' ReadLine returns Nothing only at the end of the stream, so empty lines in the file
            ' are kept as empty strings.
            While mystring IsNot Nothing
110:            returnArray.Add(mystring)
120:            mystring = sr.ReadLine
130:
            End While
140:        sr.Close()
150:        sr = Nothing
160:        fs.Close()
170:        fs = Nothing
180:
        Catch ex As Exception
190:        errors.Append("Error line: " & Err.Erl).AppendLine()
200:        errors.Append(ex.ToString()).AppendLine()
210:        clsLog.Eventlog(errors, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
220:
        End Try
230:    Return returnArray
    End Function

    ''' <summary>
    ''' Tests whether the file can be opened with an exclusive read/write lock; if another process
    ''' holds it, opening fails and the result is False. The Finally closes the file number in both
    ''' cases, and a file that does not exist counts as not in use.
    ''' </summary>
    Public Function FileNotInUse(sfilename As String) As Boolean
        If IO.File.Exists(sfilename) = True Then
            ' FreeFile supplies an unused file number for the legacy FileOpen and FileClose calls.
            Dim fNum As Short = FreeFile()
            Try
                'try to open and lock the file
                FileOpen(fNum, sfilename, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
            Catch ex As Exception
                Return False
            Finally
                FileClose(fNum)
            End Try

            'File was successfully locked and closed
            Return True
            'File doesn't exist return true that we can safely move it
        Else
            Return True
        End If
    End Function

    Public Function FileExists(mPath As String) As Boolean
        Return IO.File.Exists(mPath)
    End Function


    ''' <summary>
    ''' Only the text after the last dot is returned, so "a.tar.gz" gives "gz", and a name with no
    ''' extension gives an empty string.
    ''' </summary>
    Public Function GetFileExtension(mPath As String) As String
        Dim mInfo As IO.FileInfo
        mInfo = My.Computer.FileSystem.GetFileInfo(mPath)

        ' .DOC becomes DOC
        Return mInfo.Extension.TrimStart("."c)
    End Function


    Public Function FolderExists(mPath As String) As Boolean
        Return IO.Directory.Exists(mPath)
    End Function


    ' Create a path....
    Public Function CreatePath(mPath As String) As Boolean
        ' CreateDirectory also creates any missing parent folders; the result is a fresh existence
        ' check, so it is True when the folder was already there.
        If Not IO.Directory.Exists(mPath) Then
            IO.Directory.CreateDirectory(mPath)
        End If

        Return IO.Directory.Exists(mPath)
    End Function


    ''' <summary>
    ''' Returns mPath unchanged when nothing exists there; otherwise it appends a counter in
    ''' parentheses and raises it until the name is free. Example: if "C:\Out\report.txt" and
    ''' "C:\Out\report(1).txt" exist, the result is "C:\Out\report(2).txt". The name is only
    ''' computed, no file is created.
    ''' </summary>
    Public Function SafeFileName(mPath As String) As String
        Dim mLeftPath As String
        Dim mExt As String
        Dim mFile As String

        If FileExists(mPath) Then
            mLeftPath = AddBackSlash(GetPathOnly(mPath))
            mExt = GetFileExtension(mPath)
            mFile = GetFileNameOnly(mPath, False)
            Dim mCounter As Integer = 1

            Dim nPath As String = mLeftPath & mFile & "(" & mCounter & ")." & mExt
            Do
                If FileExists(nPath) Then
                    mCounter += 1
                    nPath = mLeftPath & mFile & "(" & mCounter & ")." & mExt
                Else
                    Exit Do
                End If
            Loop
            Return nPath
        Else
            Return mPath
        End If
    End Function ' SafeFileName (mPath)


    ''' <summary>
    ''' Folder counterpart of SafeFileName, with a space before the counter: an existing
    ''' "C:\Out\Data" becomes "C:\Out\Data (1)", then "Data (2)" if that is taken too.
    ''' </summary>
    Public Function SafeFolderName(mPath As String) As String
        Dim mLeftPath As String
        Dim mFile As String

        If FolderExists(mPath) Then
            mLeftPath = AddBackSlash(GetPathOnly(mPath))
            mFile = GetFileNameOnly(mPath, False)
            Dim mCounter As Integer = 1

            Dim nPath As String = mLeftPath & mFile & " (" & mCounter & ")"
            Do
                If FolderExists(nPath) Then
                    mCounter += 1
                    nPath = mLeftPath & mFile & " (" & mCounter & ")"
                Else
                    Exit Do
                End If
            Loop
            Return nPath
        Else
            Return mPath
        End If
    End Function ' SafeFolderName (mPath)


    Public Function GetSpecialFolder(mFolder As System.Environment.SpecialFolder) As String
        Return Environment.GetFolderPath(mFolder)
    End Function ' GetSpecialFolder (SpecialFolder.ApplicationData)


    ''' <summary>
    ''' The API writes the path and a terminating null into the 200-space buffer; StripTerminator
    ''' cuts at that null and RemoveBackSlash drops any trailing backslash. With LongPath set, the
    ''' result also passes through GetLongPath to expand 8.3 short names.
    ''' </summary>
    Public Function GetWindowsFolder(Optional LongPath As Boolean = False) As String
        Dim wRet As String

        wRet = New String(" ", 200)
        GetWindowsDirectory(wRet, 200)

        If LongPath Then
            Return RemoveBackSlash(GetLongPath(StripTerminator(wRet)))
        Else
            Return RemoveBackSlash(StripTerminator(wRet))
        End If
    End Function ' GetWindowsFolder ([LongPath])


    ''' <summary>
    ''' Same buffer handling as GetWindowsFolder, applied to the system directory.
    ''' </summary>
    Public Function GetSystemFolder(Optional LongPath As Boolean = False) As String
        Dim wRet As String

        wRet = New String(" ", 200)
        GetSystemDirectory(wRet, 200)

        If LongPath Then
            Return RemoveBackSlash(GetLongPath(StripTerminator(wRet)))
        Else
            Return RemoveBackSlash(StripTerminator(wRet))
        End If
    End Function ' GetSystemFolder ([LongPath])


    ''' <summary>
    ''' GetTempPath ends with a backslash, which RemoveBackSlash removes so callers get a folder
    ''' name without one.
    ''' </summary>
    Public Function GetTempFolder(Optional LongPath As Boolean = False) As String
        If LongPath Then
            Return RemoveBackSlash(GetLongPath(IO.Path.GetTempPath()))
        Else
            Return RemoveBackSlash(IO.Path.GetTempPath())
        End If
    End Function ' GetTempFolder ([LongPath])


    ''' <summary>
    ''' GetTempFileName with a unique value of 0 creates an empty file under a generated unique name
    ''' in the folder and writes its full path into the buffer; only the first three characters of
    ''' the prefix are used. When no AlternateTempPath is given, the user's temp folder is used.
    ''' </summary>
    Public Function GetTempFile(Optional mPrefix As String = "bb", Optional AlternateTempPath As String = "") As String
        Dim wRet As String

        wRet = New String(" ", 255)

        If AlternateTempPath = "" Then AlternateTempPath = GetTempFolder()

        GetTempFileName(AlternateTempPath, mPrefix, 0, wRet)

        Return StripTerminator(wRet)
    End Function ' GetTempFile ([mPrefix], [ALternateTempPath])


    ''' <summary>
    ''' The buffer is filled with nulls and sized to the long path plus one for the terminator;
    ''' StripTerminator cuts the result at the first null.
    ''' </summary>
    Public Function GetShortPath(LongPath As String) As String
        Dim mLongLen As Integer
        Dim mShortPath As String

        mLongLen = LongPath.Length + 1
        mShortPath = New String(Chr(0), LongPath.Length + 1)
        GetShortPathName(LongPath, mShortPath, LongPath.Length + 1)

        Return StripTerminator(mShortPath)
    End Function


    ''' <summary>
    ''' The API writes the long form and a null into the 1024-character buffer; StripTerminator
    ''' removes the null and the padding after it.
    ''' </summary>
    Public Function GetLongPath(sShortFilename As String) As String
        Dim sLongFilename As String
        Dim iLength As Integer

        ' Initialize the buffer (must use Space$, *NOT* String$!)
        sLongFilename = New String(" ", 1024)
        iLength = GetLongPathName(sShortFilename, sLongFilename, sLongFilename.Length)

        Return StripTerminator(sLongFilename)
    End Function


    ''' <summary>
    ''' Returns the last path part with or without its extension: "C:\a\b.txt" gives "b.txt" or "b".
    ''' </summary>
    Public Function GetFileNameOnly(mPath As String, Optional WithExtension As Boolean = True) As String
        Dim mRet As String = mPath
        If WithExtension Then
            mRet = IO.Path.GetFileName(mPath)
        Else
            mRet = IO.Path.GetFileNameWithoutExtension(mPath)
        End If
        Return mRet
    End Function 'GetFileNameOnly (mPath)


    ''' <summary>
    ''' Returns the directory part with a trailing backslash by default, or without one when
    ''' WithBackslash is False: "C:\a\b.txt" gives "C:\a\" or "C:\a".
    ''' </summary>
    Public Function GetPathOnly(mPath As String, Optional WithBackslash As Boolean = True) As String
        Dim mRet As String = mPath
        If WithBackslash Then
            mRet = AddBackSlash(IO.Path.GetDirectoryName(mPath))
        Else
            mRet = RemoveBackSlash(IO.Path.GetDirectoryName(mPath))
        End If
        Return mRet
    End Function 'GetPathOnly (mPath)


    ''' <summary>
    ''' Same as GetPathOnly with its default, so the result keeps the trailing backslash.
    ''' </summary>
    Public Function FolderNameOnly(mPath As String) As String
        Return GetPathOnly(mPath)
    End Function 'FolderNameOnly (mPath)


    ''' <summary>
    ''' Adds a backslash only when the path doesn't already end with one, so "C:\a" and "C:\a\" both
    ''' give "C:\a\" and repeated calls change nothing.
    ''' </summary>
    Public Function AddBackSlash(mPath As String) As String
        Dim mRet As String

        mRet = mPath
        If Not mPath.EndsWith("\") Then
            mRet = mPath & "\"
        End If
        Return mRet
    End Function 'AddBackslash (mPath)


    ''' <summary>
    ''' Removes one trailing backslash, and one leading backslash too when bAlsoIfStarts is set:
    ''' "\dir\" with True gives "dir". Only a single character is taken from each end.
    ''' </summary>
    Public Function RemoveBackSlash(mPath As String, Optional bAlsoIfStarts As Boolean = False) As String
        Dim mRet As String

        mRet = mPath
        If mRet.StartsWith("\") And bAlsoIfStarts Then mRet = mRet.Remove(0, 1)
        If mRet.EndsWith("\") Then
            mRet = mRet.Remove(mRet.Length - 1, 1)
        End If
        Return mRet
    End Function 'RemoveBackSlash (mPath)


    Public Function ChangeExt(mPath As String, Optional NewExt As String = "") As String
        ' IO.Path.ChangeExtension replaces the text from the last dot on: "a.txt" with "csv" gives
        ' "a.csv".
        Return IO.Path.ChangeExtension(mPath, NewExt)
    End Function


    ''' <summary>
    ''' Replaces characters not allowed in file names, and also "^", with sChar. With bIsPath set,
    ''' only the file name part loses backslash and colon; the folder part keeps them so the drive
    ''' and separators survive, for example "C:\in\a*b.txt" with "_" gives "C:\in\a_b.txt".
    ''' </summary>
    Public Function CleanFilename(sFilename As String, Optional sChar As String = "", Optional bIsPath As Boolean = False) As String
        Dim sRet As String
        sRet = sFilename

        If bIsPath Then
            sRet = GetFileNameOnly(sFilename)
            sRet = System.Text.RegularExpressions.Regex.Replace(sRet, "[\\/:?*^""<>|]", sChar)
            Dim ePath As String = GetPathOnly(sFilename)
            ePath = System.Text.RegularExpressions.Regex.Replace(ePath, "[/?*^""<>|]", sChar)
            Return ePath & sRet
        Else

            sRet = System.Text.RegularExpressions.Regex.Replace(sRet, "[\\/:?*^""<>|]", sChar)
            Return sRet
        End If
    End Function


    ''' <summary>
    ''' Copies without overwriting, so an existing dest makes it return False; every other failure
    ''' also maps to False with the exception discarded.
    ''' </summary>
    Public Function CopyFile(source As String, dest As String) As Boolean
        Try
            My.Computer.FileSystem.CopyFile(source, dest, False)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same False-on-any-error rule as CopyFile; an existing destination is not overwritten.
    ''' </summary>
    Public Function MoveFile(source As String, dest As String) As Boolean
        Try
            My.Computer.FileSystem.MoveFile(source, dest, False)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' My.Computer.FileSystem.RenameFile takes a bare new name, not a path, for dest; any failure
    ''' returns False.
    ''' </summary>
    Public Function RenameFile(source As String, dest As String) As Boolean
        Try
            My.Computer.FileSystem.RenameFile(source, dest)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' By default the file goes to the Recycle Bin rather than being removed for good, which is how
    ''' the save methods above clear old files. OnlyErrorDialogs may show a dialog when deletion
    ''' fails; a missing file, a failure or a cancel all return False.
    ''' </summary>
    Public Function DeleteFile(source As String, Optional bSendToRecycleBin As Boolean = True) As Boolean
        Try
            If bSendToRecycleBin Then
                My.Computer.FileSystem.DeleteFile(source,
                  Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                 Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin,
                      Microsoft.VisualBasic.FileIO.UICancelOption.ThrowException)
            Else
                My.Computer.FileSystem.DeleteFile(source,
                  Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                        Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently,
                  Microsoft.VisualBasic.FileIO.UICancelOption.ThrowException)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Resources are looked up under the assembly name, a dot and ResFileName, so "Query.sql" in
    ''' assembly "MyApp" becomes "MyApp.Query.sql". A missing resource leaves mStream as Nothing,
    ''' the StreamReader constructor then throws, and the result is an empty string.
    ''' </summary>
    Public Function StringFromResource(ResFileName As String) As String
        ' Load a String from a resource...
        Try
            Dim asm As Reflection.Assembly
            Dim mStream As IO.Stream

            asm = Reflection.Assembly.GetExecutingAssembly
            ResFileName = asm.GetName.Name & "." & ResFileName
            mStream = asm.GetManifestResourceStream(ResFileName)

            Dim mStreamReader As New IO.StreamReader(mStream)

            StringFromResource = mStreamReader.ReadToEnd
            mStreamReader.Close()
            mStream.Close()

        Catch ex As Exception
            StringFromResource = ""
        End Try
    End Function ' StringFromResource (filename)


    ''' <summary>
    ''' Same name lookup as StringFromResource but without a Try, so a missing resource raises an
    ''' error to the caller. The array is sized from the stream length and filled by one Read call.
    ''' </summary>
    Public Function BytesFromResource(ResFileName As String) As Byte()
        ' Load a Byte array from a resource...
        Dim asm As Reflection.Assembly
        Dim mStream As IO.Stream
        Dim mBytes As Byte()

        asm = Reflection.Assembly.GetExecutingAssembly
        ResFileName = asm.GetName.Name & "." & ResFileName
        mStream = asm.GetManifestResourceStream(ResFileName)

        ReDim mBytes(CInt(mStream.Length - 1))
        mStream.Read(mBytes, 0, CInt(mStream.Length))
        mStream.Close()

        Return mBytes
    End Function ' BytesFromResource (filename)


    ''' <summary>
    ''' Loads a WAV from resources and plays it from memory. The bytes are pinned so the garbage
    ''' collector cannot move them while PlaySound uses their address; after a successful start the
    ''' previous pinned buffer is freed and the new one kept in mWavHandle, and when PlaySound fails
    ''' the new buffer is released at once.
    ''' </summary>
    Public Sub PlayResourceWav(ResFileName As String)
        Dim asm As Reflection.Assembly
        Dim mStream As IO.Stream
        Dim mBytes As Byte()

        asm = Reflection.Assembly.GetExecutingAssembly
        ResFileName = asm.GetName.Name & "." & ResFileName
        mStream = asm.GetManifestResourceStream(ResFileName)

        ReDim mBytes(CInt(mStream.Length - 1))
        mStream.Read(mBytes, 0, CInt(mStream.Length))

        Dim mPinned As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(mBytes, Runtime.InteropServices.GCHandleType.Pinned)
        If PlaySound(mPinned.AddrOfPinnedObject, IntPtr.Zero, &H2017) Then
            If mWavHandle.IsAllocated Then mWavHandle.Free()
            mWavHandle = mPinned
        Else
            mPinned.Free()
        End If

        mStream.Close()
    End Sub ' PlayResourceWav (filename)


    ''' <summary>
    ''' Copies an embedded resource to a file through FileSave after removing any existing target;
    ''' the function returns no value.
    ''' </summary>
    Public Function SaveResource(ResFileName As String, filename As String)
        If FileExists(filename) Then DeleteFile(filename)

        Dim asm As Reflection.Assembly
        Dim mStream As IO.Stream
        Dim mBytes As Byte()

        asm = Reflection.Assembly.GetExecutingAssembly
        ResFileName = asm.GetName.Name & "." & ResFileName
        mStream = asm.GetManifestResourceStream(ResFileName)

        ReDim mBytes(CInt(mStream.Length - 1))
        mStream.Read(mBytes, 0, CInt(mStream.Length))
        mStream.Close()

        FileSave((filename), mBytes)
    End Function


    ''' <summary>
    ''' ASCII encoding turns every character above 127 into "?", so "café" becomes the bytes of
    ''' "caf?".
    ''' </summary>
    Public Function StringToBytes(Data As String) As Byte()
        Dim obj As System.Text.Encoding = System.Text.Encoding.ASCII
        Return obj.GetBytes(Data)
    End Function ' StringToBytes (string)


    ''' <summary>
    ''' Bytes above 127 decode to "?".
    ''' </summary>
    Public Function BytesToString(mBytes As Byte()) As String
        Dim obj As System.Text.Encoding = System.Text.Encoding.ASCII
        Return obj.GetString(mBytes)
    End Function ' BytesToString (bytes())


    ''' <summary>
    ''' Decodes UTF-16 little-endian bytes and cuts the result at the first null character, as with
    ''' a fixed-size API buffer.
    ''' </summary>
    Public Function UnicodeBytesToString(mBytes As Byte()) As String
        Dim obj As System.Text.Encoding = System.Text.Encoding.Unicode
        Return StripTerminator(obj.GetString(mBytes))
    End Function ' UnicodeBytesToString (bytes())


    ''' <summary>
    ''' Returns the 16-byte MD5 digest of the data.
    ''' </summary>
    Public Function GetHash(mBytes As Byte()) As Byte()
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Return md5.ComputeHash(mBytes)
    End Function ' GetHash (bytes())


    Public Function CompareHashes(mHash1 As Byte(), mHash2 As Byte()) As Boolean
        ' Latin-1 maps each byte to its own character, so different hashes never read alike.
        Dim obj As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)
        Return obj.GetString(mHash1).Equals(obj.GetString(mHash2))
    End Function


    ''' <summary>
    ''' Base64 of the ASCII bytes, so characters above 127 are turned into "?" first; "Hi" gives
    ''' "SGk=".
    ''' </summary>
    Public Function MakeBase64(Text As String) As String
        Dim obj As System.Text.Encoding = System.Text.Encoding.ASCII
        Dim mBytes As Byte()

        mBytes = obj.GetBytes(Text)
        Return Convert.ToBase64String(mBytes)
    End Function


    Public Function IsControlPressed() As Boolean
        ' Returns True if the Control key was pressed
        ' during the current DoEvents iteration....
        ' High-bit is set, so we know the key is down...
        Return (GetKeyState(VK_CONTROL) < 0)
    End Function 'IsControlPressed


    ''' <summary>
    ''' Picks the unit by thresholds of 1024: 1536 gives "1.50 KB" and 5242880 gives "5.00 MB". GB
    ''' is used only above 1024 MB, so exactly 1073741824 shows as "1024.00 MB"; because zLen is an
    ''' Integer, the largest size it can take is just under 2 GB.
    ''' </summary>
    Public Function GetFileSizeString(zLen As Integer) As String
        Dim bRet As String

        If zLen < 1024 Then
            ' 600 bytes
            bRet = Format(zLen, "") & " bytes"
        ElseIf zLen < (1024 * 1024) Then
            ' 450.25 KB
            bRet = Format(zLen / 1024, "0.00") & " KB"
        Else
            If zLen / (1024 * 1024) > 1024 Then
                ' 1.19 GB
                bRet = Format(zLen / (1024 * 1024 * 1024), "0.00") & " GB"
            Else
                ' 750.75 MB
                bRet = Format(zLen / (1024 * 1024), "0.00") & " MB"
            End If
        End If

        GetFileSizeString = bRet
    End Function ' GetFileSizeString (fsize)


    ' Checks if email address is valid.
    Public Function IsValidEmail(ByVal strIn As String) As Boolean
        ' The pattern accepts word characters, hyphens and dots before the @, then either dotted
        ' domain labels or a bracketed numeric address prefix, and ends with 2 to 4 letters or 1
        ' to 3 digits plus an optional closing bracket; a six-letter top-level name does not
        ' match.
        Return Regex.IsMatch(strIn, _
            "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$")

    End Function

    ''' <summary>
    ''' Formats a numeric string to two decimals by truncating, not rounding: "12.345" gives
    ''' "12.34", "7" gives "7.00", "007.5" gives "7.50" and ".5" gives "0.50". A non-numeric input
    ''' returns Nothing.
    ''' </summary>
    Public Function CleanCash(Cash As String) As String
        If Not IsNumeric(Cash) Then Exit Function

        Dim mStr As String = ""
        If Cash.IndexOf(".") = -1 Then
            mStr = Cash & ".00"
        Else
            Dim mArr As String() = Split(Cash, ".")
            If mArr(1).Length > 2 Then mArr(1) = mArr(1).Remove(2, mArr(1).Length - 2)
            If mArr(1).Length = 1 Then mArr(1) = mArr(1) & "0"
            If mArr(1).Length = 0 Then mArr(1) = "00"
            mStr = Join(mArr, ".")
        End If
        mStr = mStr.TrimStart("0")
        If mStr.StartsWith(".") Then mStr = "0" & mStr
        CleanCash = mStr
    End Function
    ''' <summary>
    ''' Pads or truncates to DecPlaces decimals, and with DecPlaces 0 drops the fraction without
    ''' rounding: "3.14159" with 2 gives "3.14", "5" with 3 gives "5.000", "0012.7" with 0 gives
    ''' "12". Leading zeros are trimmed, and a value that trims to nothing, such as "0", comes back
    ''' as "0".
    ''' </summary>
    Public Function CleanNumber(Num As String, Optional DecPlaces As Integer = 0) As String
        If Not IsNumeric(Num) Then Exit Function

        Dim mStr As String = ""

        If DecPlaces > 0 Then
            If Num.IndexOf(".") > -1 Then
                Dim mArr As String() = Split(Num, ".")
                If mArr(1).Length > DecPlaces Then
                    mArr(1) = Left(mArr(1), DecPlaces)
                ElseIf mArr(1).Length < DecPlaces Then
                    mArr(1) = mArr(1).PadRight(DecPlaces, "0")
                End If
                mStr = Join(mArr, ".")
            Else
                ' The padded width is the digits, the dot and DecPlaces zeros, so "5" with 3 pads
                ' to five characters.
                mStr = (Num & ".").PadRight(Num.Length + 1 + DecPlaces, "0")
            End If
        Else
            If Num.IndexOf(".") > -1 Then
                Dim mArr As String() = Split(Num, ".")
                mStr = mArr(0)
            Else
                mStr = Num
            End If
        End If

        mStr = mStr.TrimStart("0")
        If mStr.Trim.Length = 0 Then mStr = "0"
        If mStr.StartsWith(".") Then mStr = "0" & mStr
        CleanNumber = mStr
    End Function

    ' SQLString
    ' This function modiefies the standard input string.
    Public Function SQLString(ByVal InPutString As String) As String
        ' Doubling each single quote lets the text stand inside a quoted SQL literal: "it's"
        ' becomes "it''s".
        Return Replace(InPutString, "'", "''")
    End Function

    Public Function AreStringArraysIdentical(Array1() As String, Array2() As String) As Boolean
        ' Compares the arrays by their space-joined text, so element order matters.
        Return Join(Array1, " ") = Join(Array2, " ")
    End Function


    ''' <summary>
    ''' Builds "major.minor.build.private" from the file version resource of the assembly's file on
    ''' disk, which can differ from the assembly version.
    ''' </summary>
    Public Function VersionString() As String
        Dim mInfo As System.Diagnostics.FileVersionInfo

        mInfo = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location)

        With mInfo
            Return .FileMajorPart & "." &
            .FileMinorPart & "." &
            .FileBuildPart & "." &
            .FilePrivatePart
        End With
    End Function


    Public Sub INIWrite(ByVal FileName As String, ByVal Section As String, ByVal Key As String, ByVal Text As String)
        ' Passes the arguments on to WritePrivateProfileString, whose order differs from this
        ' method's, with the file name last.
        WritePrivateProfileString(Section, Key, Text, FileName)
    End Sub


    ''' <summary>
    ''' The 255-space buffer caps a value at 254 characters; Result is the count the API copied, so
    ''' Left keeps just the value. A missing key and a key with an empty value both return
    ''' DefaultValue.
    ''' </summary>
    Public Function INIRead(ByVal FileName As String, ByVal Section As String, ByVal Key As String, Optional ByVal DefaultValue As String = "") As String
        Dim TmpRes As String = Space(255)
        Dim Result As Long, OutStr As String

        Result = GetPrivateProfileString(Section, Key, "", TmpRes, Len(TmpRes), FileName)
        OutStr = Left(TmpRes, CInt(Result))

        If OutStr.Length = 0 Then OutStr = DefaultValue

        Return OutStr
    End Function


    Public Sub INIDeleteSection(ByVal FileName As String, ByVal Section As String)
        DeletePrivateProfileSection(Section, 0, 0, FileName)
    End Sub

    Public Sub INIDeleteKey(ByVal FileName As String, ByVal Section As String, ByVal Key As String)
        ' Passing vbNullString as the value makes WritePrivateProfileString remove the key rather
        ' than write an empty one.
        WritePrivateProfileString(Section, Key, vbNullString, FileName)
    End Sub


    ''' <summary>
    ''' Reads an INI file line by line into IniData. With a Section given, matched
    ''' case-insensitively, only that section's non-header lines are kept and each becomes key,
    ''' SplitChar, value, so "host = a=b" gives "host € a=b". With no Section every non-blank line,
    ''' headers included, becomes the upper-cased current section, SplitChar and the line, so "[db]"
    ''' then "port=1" yield "DB€[db]" and "DB€port=1"; lines before any header get no section text
    ''' before SplitChar.
    ''' </summary>
    Public Function INIReadAllSection(ByVal FileName As String, Optional ByVal Section As String = "") As List(Of String)
        Dim TmpLine As String  ' text line in INI file
        Dim TmpSection As String = ""  ' section indicator
        Dim TmpData As String ' Composed data
        Dim WriteOut As Boolean = True  ' write line of data yes/no
        Dim FileReader As System.IO.StreamReader

        IniData = New List(Of String)

        FileReader = New System.IO.StreamReader(FileName)
        While Not FileReader.EndOfStream
            TmpLine = FileReader.ReadLine.Trim ' trim leading/trailing spaces

            ' if anything there
            If TmpLine.Length And IsSelection(TmpLine) = True Then
                ' The test above is a bitwise And of the length with -1 or 0, so it is true for
                ' any header line; RemoveBrackets gets at least two characters here because a
                ' header must start with "[" and end with "]".
                TmpSection = RemoveBrackets(TmpLine)

                ' section specified, check for it
                If Section.Length > 0 And TmpSection.ToUpper <> Section.ToUpper Then
                    ' WriteOut stays False for every following line until a header matching
                    ' Section turns it back on.
                    WriteOut = False
                Else
                    WriteOut = True
                End If
            End If

            ' Header lines also reach this point; the Section branch skips them, the all-sections
            ' branch writes them out.
            If TmpLine.Length And WriteOut = True Then

                ' record data must be in SECTION, Key = Data format
                If Section.Length > 0 Then
                    If IsSelection(TmpLine) = False Then
                        ' Splitting on every "=" and rejoining the rest with AssignChar turns only
                        ' the first "=" into SplitChar, so values containing "=" survive; spaces
                        ' around key and value are kept.
                        Dim TmpMultiLine() As String = TmpLine.Split("=")
                        TmpData = TmpMultiLine(0) & SplitChar
                        If TmpMultiLine.Length > 1 Then
                            TmpData = TmpData & TmpMultiLine(1)
                            Dim Ctr As Integer
                            For Ctr = 2 To TmpMultiLine.Length - 1
                                TmpData = TmpData & AssignChar & TmpMultiLine(Ctr)
                            Next
                        End If

                        ' composed directive created for searching
                        IniData.Add(TmpData)
                    End If
                Else
                    ' data writeout .. needs section + data line
                    IniData.Add(TmpSection.ToUpper & SplitChar & TmpLine)
                End If
            End If
        End While
        FileReader.Close()

        Return IniData
    End Function

    ''' <summary>
    ''' Returns the part of an IniData entry before SplitChar, its key or section; an entry starting
    ''' with SplitChar gives an empty string.
    ''' </summary>
    Private Function GetSelection(ByVal TmpLine As String) As String
        Dim TmpPos As Int32

        TmpPos = TmpLine.IndexOf(SplitChar)
        If TmpPos = 0 Then
            GetSelection = ""
        Else
            GetSelection = TmpLine.Substring(0, TmpPos)
        End If

    End Function

    Private Function IsMatch(ByVal Source As String, ByVal FindStr As String) As Boolean
        ' Case-insensitive whole-string equality through text comparison.
        IsMatch = StrComp(Source, FindStr, CompareMethod.Text) = 0
    End Function

    Private Function IsSelection(ByVal TempLine As String) As Boolean
        ' A header must both start with "[" and end with "]"; And evaluates both sides.
        Return TempLine.StartsWith(SelectionStart) And TempLine.EndsWith(SelectionEnd)

    End Function

    Private Function RemoveBrackets(ByVal TempLine As String) As String
        ' Drops the first and last character; callers pass only lines that IsSelection accepted.
        Return TempLine.Substring(1, TempLine.Length - 2)
    End Function

    ''' <summary>
    ''' Returns Nothing when the file is missing, empty, or cannot be deserialized, the exception
    ''' being discarded; an opened stream is closed in every case.
    ''' </summary>
    Public Function LoadSerializedObject(mPath As String) As Object
        Dim mRet As Object = Nothing

        If IO.File.Exists(mPath) Then
            Dim formatter = New BinaryFormatter()
            Dim stream = New IO.FileStream(mPath, IO.FileMode.Open, IO.FileAccess.Read)
            If stream.Length > 0 Then
                Try
                    mRet = formatter.Deserialize(stream)
                Catch ex As Exception
                End Try
            End If
            stream.Close()
        End If
        Return mRet
    End Function

    Public Sub SaveSerializedObject(mPath As String, obj As Object)
        ' Serialized in memory first, so an object that can't be saved leaves the old file and
        ' reaches the caller as an error.
        Dim formatter = New BinaryFormatter()
        Dim buffer As New IO.MemoryStream
        formatter.Serialize(buffer, obj)

        ' DeleteFile sends the previous file to the Recycle Bin before FileMode.Create writes the
        ' new one.
        If IO.File.Exists(mPath) Then DeleteFile(mPath)

        Dim stream = New IO.FileStream(mPath, IO.FileMode.Create, IO.FileAccess.ReadWrite)
        Try
            buffer.WriteTo(stream)
        Finally
            stream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Cuts at the first null character, dropping it and anything after: "abc" &amp; Chr(0) &amp;
    ''' "xyz" gives "abc"; a string with no null is returned whole.
    ''' </summary>
    Public Function StripTerminator(mString As String) As String
        Dim mNull As Integer = mString.IndexOf(Chr(0))
        If mNull > -1 Then
            Return mString.Remove(mNull, mString.Length - mNull)
        Else
            Return mString
        End If
    End Function ' StripTerminator (string)

    ''' <summary>
    ''' Returns a whole number from min to Max inclusive, boxed as an Object: with Max 6 and min 1,
    ''' Rnd in [0,1) gives 6*r+1 in [1,7), and Int maps that to 1 through 6. Randomize reseeds from
    ''' the system timer on each call.
    ''' </summary>
    Public Function RandomNumber(Max As Double, min As Double)

        Dim Klick As Integer
        Dim RandomZahl As Double
        Randomize()
        RandomZahl = Rnd()
        Klick = CInt(Int((Max - min + 1) * RandomZahl + min))
        RandomNumber = Klick

    End Function

    ''' <summary>
    ''' XORs each character with the matching character of a repeating key; where the XOR would give
    ''' character 0, the input character is kept. For single-byte text with no null characters,
    ''' calling it twice with the same key returns the original, since a kept character equals its
    ''' key character and is kept again on the second pass.
    ''' </summary>
    Public Function PlainBoboIt(ToBobo As String) As String

        ' Declare variables
        Dim intCount As Long ' A counter
        Dim intCounter As Long ' Second counter
        Dim strKey2 As String ' The key
        Dim strDummy As String ' Dummy variable
        strKey2 = "XOR_KEY_PLACEHOLDER"
        strDummy = Space(Len(ToBobo))

        intCounter = 1
        For intCount = 1 To Len(ToBobo)
            ' If start of the key, start there again
            If (intCounter) > Len(strKey2) Then intCounter = 1
            ' Bobo it
            Mid$(strDummy, intCount, 1) = Chr(Asc(Mid$(ToBobo, intCount, 1)) _
           Xor Asc(Mid$(strKey2, intCounter, 1)))
            ' characters that should not be used
            If Asc(Mid$(strDummy, intCount, 1)) = 0 Then
                Mid$(strDummy, intCount, 1) = Mid$(ToBobo, intCount, 1)
            End If
            ' increment the key
            intCounter = intCounter + 1
        Next intCount
        PlainBoboIt = strDummy
    End Function

    ''' <summary>
    ''' Counts the network as available when a fixed host name resolves to at least one address
    ''' through DNS; no HTTP request is sent, the request object only supplies the host name. A
    ''' lookup failure, or an empty address list, makes GetValue throw and the result False.
    ''' </summary>
    Public Function IsNetAvailable() As Boolean

        ' Create a request for the URL.
        Dim request As Net.HttpWebRequest = Net.HttpWebRequest.Create("http://www.welbetor.com")
        ' Resolve the host
        Dim targetServer As String = request.Address.Host
        Try
            Dim hostInfo As System.Net.IPHostEntry = Net.Dns.GetHostByName(targetServer)
            Dim targetAddress As String = hostInfo.AddressList.GetValue(0).ToString
            Return True
        Catch
        End Try
        Return False

    End Function

    Public Function isAdministrator() As Boolean
        ' My.User reflects the current principal; the result is True only for an authenticated
        ' user in the "Administrators" role.
        If My.User.IsAuthenticated Then
            If My.User.IsInRole("Administrators") Then Return True
        End If
        Return False
    End Function
End Class
