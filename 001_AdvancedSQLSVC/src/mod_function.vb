' Startup and licence helpers for the service. fkt_MainRead runs fkt_ReadVersion first, because
' that fills in the exe name and the common application data folder, and the ini file, the log
' name and the .crc licence file all depend on them. Password, serial and licence name are kept as
' INI keys in the .crc file and loaded into globals. fkt_SerialCheckOK validates those globals and
' splits them into option flags. ProcessCommandArgs maps switches onto command globals.
Option Strict On

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Reflection
Imports System.Threading
Imports System.IO


Module mod_function
    Public gl_sPrgName As String

    ''' <summary>
    ''' Flags for RemoveMenu. MF_BYPOSITION makes the position argument a zero-based index into the
    ''' menu instead of a command identifier.
    ''' </summary>
    Private Const MF_BYPOSITION As Integer = &H400
    Private Const MF_REMOVE As Integer = &H1000
    Private Const MF_DISABLED As Integer = &H2

    Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As IntPtr
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr
    Private Declare Function GetMenuItemCount Lib "user32" (ByVal hMenu As IntPtr) As Integer
    Private Declare Function DrawMenuBar Lib "user32" (ByVal hwnd As IntPtr) As Boolean

    'service strings
    Public gl_sServiceName As String = "AdvancedSQLSVC"
    Public gl_bPasswordLock As String = CStr(False)

    Public Function OpenDocument(ByVal DocumentFile As String, Optional ByVal ProgramFile As String = "") As Boolean

        'Versucht ein bestimmtes Dokument mit einem bestimmten Programm zu starten.
        'Dieses wird über die assoziierten Programme und das Register geöffnet.

        'Einsprungparameter:
        'DocumentFile:
        '  vollständiger Dateiname des zu öffnenden Dokumentes
        'ProgramFile:
        '  vollständiger Dateiname des zu öffnenden Programmes
        '  Das Programm wird über seinem Dateiname über die Pfadvariable und das Registry gesucht.
        '    (Start --> Ausführen)
        '  Bei ProgramFile = "" wird das Standardprogramm für dieses Dokument gewählt.

        'Return
        '  'True' bei einer erfolgreichen Ausfühung und 'False' bei misslungenem Erfolg
        '  (im Fehlerfall wird auch die Fehlermeldung angezeigt)

        Try

            ' Comparing a String with Nothing using = treats Nothing as an empty string, so the
            ' default "" also takes this branch and the shell picks the program associated with
            ' the document.
            If ProgramFile = Nothing Then

                'Starten des Dokumentes mit dem Standardprogramm
                'Start des Dokumentes mit dem Standardprogramm (default)
                System.Diagnostics.Process.Start(DocumentFile)


            Else

                'Start des Dokumentes mit ProgramFile
                Dim psi As New System.Diagnostics.ProcessStartInfo

                With psi

                    'Laden des Programms Excel mit zu laden-dem Dokument
                    If Not ProgramFile = Nothing Then .FileName = ProgramFile
                    'Wenn der Pfad ein Leerzeichen enthält, muss dieser Pfad in "" stehen, damit er von 
                    'der Shell richtig ausgewertet werden kann.
                    .Arguments = ControlChars.Quote & DocumentFile & ControlChars.Quote

                    .Verb = "open"


                End With

                'Start des Dokumentes
                System.Diagnostics.Process.Start(psi)


            End If

            Return True

        Catch ex As Exception

            ' Any failure to start, such as a missing file or program, is shown in a message box
            ' and returned as False instead of being rethrown.
            MsgBox(ex.Message)
            Return False

        End Try
    End Function


    Public Sub Wait(ByVal PMillseconds As Integer)
        System.Threading.Thread.Sleep(PMillseconds)
    End Sub


    'Serial for program is OK
    Public gl_sPasswordTmp As String
    Public gl_sPassword As String
    ''' <summary>
    ''' The log application name is the exe name up to its first dot, so "AdvancedSQLSVC.exe" gives
    ''' "AdvancedSQLSVC". The value returned is the ini read result, which replaces the one from
    ''' fkt_ReadVersion.
    ''' </summary>
    Public Function fkt_MainRead() As Integer
        fkt_MainRead = fkt_ReadVersion()
        Dim sData() As String = Split(gl_sExeName, ".")
        clsLog.ApplicationName = sData(0)
        clsLog.EventlogRateBit = gl_sEventlogRate
        fkt_MainRead = mod_function_ini.fkt_ReadIniSettings(True)
    End Function


    ''' <summary>
    ''' Builds the folder &lt;common application data&gt;\AdvancedSQLV2\ and creates it when
    ''' missing, and the trailing backslash lets callers append file names directly. Returns 0 on
    ''' success. On any exception it raises gl_iErrorCounter, stores a time-stamped report in
    ''' gl_sLastError, logs it and returns 1. Err.Erl gives the numeric label last passed, which
    ''' places the failing step.
    ''' </summary>
    Public Function fkt_ReadVersion() As Integer
10:     Dim sError As New System.Text.StringBuilder
20:     sError.Append("mod_function.fkt_ReadVersion").AppendLine()
30:     Try
40:         Dim ExeFileVersion As New clsThisApp
50:         gl_sPathApplication = ExeFileVersion.AppPath
60:         gl_sExeName = ExeFileVersion.ExeName
70:         gl_sPrgName = "AdvancedSQLV2"
80:         gl_sExeVersion = ExeFileVersion.ExeVersion
90:         gl_sLocalPCName = ExeFileVersion.LocalPCName
100:        gl_sPathAllUserApplication = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
110:        gl_sPathAllUserApplication = gl_sPathAllUserApplication & "\" & gl_sPrgName & "\"
120:        If (Not System.IO.Directory.Exists(gl_sPathAllUserApplication)) Then
130:            System.IO.Directory.CreateDirectory(gl_sPathAllUserApplication)
140:
            End If
150:
        Catch ex As Exception
160:        gl_iErrorCounter = gl_iErrorCounter + 1
170:        sError.Append("Error Counter: " & CStr(gl_iErrorCounter)).AppendLine()
180:        sError.Append("Error line: " & Err.Erl).AppendLine()
190:        sError.Append(ex.ToString).AppendLine()
200:        gl_sLastError = Now.ToString
210:        gl_sLastError = gl_sLastError & sError.ToString
220:        clsLog.Eventlog(sError, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
230:        Return 1
        End Try
250:    Return 0
    End Function



    ''' <summary>
    ''' Removes the last system-menu entry, then the one before it, by position. Taking the last
    ''' first keeps the second index valid: with 7 entries, positions 6 and then 5 go. DrawMenuBar
    ''' repaints the menu.
    ''' </summary>
    Public Sub DisableCloseButton(ByVal hwnd As IntPtr)
        Dim nbrEntries As Integer
        Dim hMenu As IntPtr

        hMenu = GetSystemMenu(hwnd, False)
        nbrEntries = GetMenuItemCount(hMenu)
        'disable the X (close) and entry in sys menu (sysmenu is not working)
        'click sys menu and press alt+f4 to close, valid solution!!!
        RemoveMenu(hMenu, nbrEntries - 1, MF_BYPOSITION Or MF_DISABLED) 'clean
        RemoveMenu(hMenu, nbrEntries - 2, MF_BYPOSITION Or MF_DISABLED) 'clean
        DrawMenuBar(hwnd)
    End Sub

    'lock or unlock FormControlBox disable or enable the whole control strip
    Public Sub EnableCloseButton(ByVal hwnd As IntPtr)
        Dim nbrEntries As Integer
        Dim hMenu As IntPtr

        ' Passing True resets the system menu to its default entries, restoring those removed by
        ' DisableCloseButton.
        hMenu = GetSystemMenu(hwnd, True)
        nbrEntries = GetMenuItemCount(hMenu)
        'reset close button
        RemoveMenu(hMenu, nbrEntries - 1, MF_BYPOSITION) 'reset
        DrawMenuBar(hwnd)
    End Sub

    Public Function fkt_PasswortSave(ByVal dy_sPassword As String) As Boolean

        ' The .crc file is an INI file in section "crypt": c1 holds the password, c2 the serial
        ' and c3 the licence name. The path is only complete after fkt_ReadVersion has set the
        ' folder and program name.
        Dim sCRCFile As String = gl_sPathAllUserApplication & gl_sPrgName & ".crc"

        clsFU.INIWrite(sCRCFile, "crypt", "c1", dy_sPassword)
        Return True
    End Function


    Public Function fkt_SerialSave(ByVal dy_sSerial As String, ByVal dy_sName As String) As Boolean
        Dim sCRCFile As String = gl_sPathAllUserApplication & gl_sPrgName & ".crc"
        clsFU.INIWrite(sCRCFile, "crypt", "c2", dy_sSerial)
        clsFU.INIWrite(sCRCFile, "crypt", "c3", dy_sName)
        Return (True)
    End Function


    Public Function fkt_PasswortRead() As Boolean
        fkt_PasswortRead = False
        Dim sCRCFile As String
        sCRCFile = gl_sPathAllUserApplication & gl_sPrgName & ".crc"
        gl_sPassword = clsFU.INIRead(sCRCFile, "crypt", "c1", "")
        ' Returns True only when the stored password has at least one character.
        If gl_sPassword.Length > 0 Then fkt_PasswortRead = True
    End Function


    Public Function fkt_SerialRead() As Boolean
        fkt_SerialRead = False
        Dim sCRCFile As String
        sCRCFile = gl_sPathAllUserApplication & gl_sPrgName & ".crc"
        gl_sLicenceSerialno = clsFU.INIRead(sCRCFile, "crypt", "c2", "")
        gl_sLicenceName = clsFU.INIRead(sCRCFile, "crypt", "c3", "")
        ' Success depends only on the serial, so an empty licence name still returns True.
        If gl_sLicenceSerialno.Length > 0 Then fkt_SerialRead = True
    End Function


    ''' <summary>
    ''' The given serial and name are copied to the globals first. If either is empty, both are
    ''' reloaded from the .crc file, and with no stored serial the result is False before the
    ''' checker is called.
    ''' </summary>
    Public Function fkt_SerialCheckOK(ByVal dDate As Date, Optional ByVal sSerial As String = "", Optional ByVal sName As String = "") As Boolean
        fkt_SerialCheckOK = False
        Dim iProgr As Integer
        gl_sLicenceSerialno = sSerial
        gl_sLicenceName = sName

        If sSerial.Length = 0 Or sName.Length = 0 Then
            If fkt_SerialRead() = False Then
                Return False
            End If
        End If

        Dim clsmylic As New yadvlic.cls_mainLic
        Dim bLicBasis As BitArray
        ' The licence is accepted when checklic returns 0 for any program id in gl_sLicenceProgID.
        ' Other return codes leave the result unchanged.
        For iProgr = 0 To (gl_sLicenceProgID.Length - 1)
            Select Case clsmylic.checklic(gl_sLicenceName, gl_sLicenceProgID(iProgr), gl_sLicenceSerialno, gl_sLicenceSerialnoCry, gl_iLicenceOptionen, gl_sLicenceDate)
                Case 0 : fkt_SerialCheckOK = True
            End Select
        Next

        ' The option integer becomes a 32-element BitArray, lowest bit first, and bits 0 to 5 set
        ' the six flags while higher bits are ignored. For options 3, bits 0 and 1 are set, so the
        ' 90-day and one-project flags become True and the other four False.
        bLicBasis = New BitArray(New Integer() {gl_iLicenceOptionen})

        For iProgr = 0 To (bLicBasis.Count - 1)
            Select Case iProgr
                Case 0 : gl_bLicence90Days = bLicBasis(iProgr)
                Case 1 : gl_bLicenceOneProject = bLicBasis(iProgr)
                Case 2 : gl_bLicenceOption3 = bLicBasis(iProgr)
                Case 3 : gl_bLicenceOption4 = bLicBasis(iProgr)
                Case 4 : gl_bLicenceOption5 = bLicBasis(iProgr)
                Case 5 : gl_bLicenceWelbetorOnly = bLicBasis(iProgr)
            End Select
        Next

        If gl_bLicence90Days = True Then
            ' The first six characters are read as two-digit year, month and day, with "20" put
            ' before the year.
            Dim dLicenceData As Date = CDate(String.Format(CStr(CDate("20" & gl_sLicenceDate.Substring(0, 2) & "/" & gl_sLicenceDate.Substring(2, 2) & "/" & gl_sLicenceDate.Substring(4, 2))), "short date"))
            ' DateDiff counts days from dDate to the licence date, so the licence holds up to and
            ' including that day. The same day gives 0 and True, and one day later gives -1 and
            ' False. This outcome replaces the one from the program id loop.
            If DateDiff(DateInterval.Day, dDate, dLicenceData) > -1 Then
                fkt_SerialCheckOK = True
            Else
                fkt_SerialCheckOK = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True after mapping all arguments, False for a Nothing array or after a logged
    ''' exception. Switches match case-insensitively by prefix, so "/debugmode" still sets the debug
    ''' flag. Flags are only ever set here, never cleared.
    ''' </summary>
    Friend Function ProcessCommandArgs(ByVal cmdArgs As String()) As Boolean
10:     Dim sError As New System.Text.StringBuilder
20:     sError.Append("mod_function.ProcessCommandArgs").AppendLine()
30:     Try
40:
50:         If IsNothing(cmdArgs) Then
60:             Return False
            End If
80:         Dim iZaehler As Integer
            For iZaehler = 0 To UBound(cmdArgs)
90:             Select Case True
                    ' Select Case True runs only the first case whose test is true, so each
                    ' argument sets at most one value.
                    Case Mid(Trim(cmdArgs(iZaehler).ToUpper), 1, 18) = "/STARTSFROMSERVICE"
                        gl_bCommandStartsFromService = True
100:
                    Case Mid(Trim(cmdArgs(iZaehler).ToUpper), 1, 6) = "/DEBUG"
                        gl_bCommandDebug = True
110:
                    Case Mid(Trim(cmdArgs(iZaehler).ToUpper), 1, 14) = "/CONFIGURATION"
                        gl_bCommandConfig = True
120:
                    Case Mid(Trim(cmdArgs(iZaehler).ToUpper), 1, 9) = "/NOSPLASH"
                        gl_bCommandNoSplash = True
130:
                    Case Mid(Trim(cmdArgs(iZaehler).ToUpper), 1, 8) = "/SOURCE:"
                        ' The value comes from the original argument with its case kept:
                        ' "/source:C:\Data\a.txt" gives "C:\Data\a.txt", which is character 9
                        ' onward, trimmed.
                        gl_sCommandSourceFile = Trim(Mid(cmdArgs(iZaehler), 9))
140:
                    Case Mid(Trim(cmdArgs(iZaehler).ToUpper), 1, 8) = "/TARGET:"
                        gl_sCommandTargetFile = Trim(Mid(cmdArgs(iZaehler), 9))
150:
                    Case Mid(Trim(cmdArgs(iZaehler).ToUpper), 1, 11) = "/SUBFOLDER:"
                        gl_sCommandSubfolder = Trim(Mid(cmdArgs(iZaehler), 12))
160:
                    Case Mid(Trim(cmdArgs(iZaehler).ToUpper), 1, 9) = "/PROJECT:"
                        gl_sCommandProject = Trim(Mid(cmdArgs(iZaehler), 10))
170:
                    ' An argument matching no switch becomes the source file only if that file
                    ' exists, and a later existing file replaces an earlier one.
                    Case Else
180:                    If clsFU.FileExists(cmdArgs(iZaehler)) = True Then
                            gl_sCommandSourceFile = cmdArgs(iZaehler)
                        End If
190:
                End Select
            Next
200:        Return True
        Catch ex As Exception
220:        sError.Append("Error line: " & Err.Erl).AppendLine()
230:        sError.Append(ex.ToString).AppendLine()
240:        clsLog.Eventlog(sError, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
250:        Return False
        End Try
    End Function

End Module
