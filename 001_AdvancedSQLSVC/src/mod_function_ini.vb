' Loads the service's global settings and licence state at start-up, reloads one scan project's
' settings from the shared INI file when a toggle key asks for it, and writes per-project status
' text to a separate status INI file. fkt_ReadIniSettings has to run first, because it sets
' gl_sIniFile and gl_sFileStatus, the paths the other functions read and write. Each function
' returns 0 on success and 1 after logging the exception. Err.Erl in that log reports the last
' numeric line label passed.
Imports System.Text


Module mod_function_ini
    '*******************************************************************************************************************
    '* Procedure: fkt_ReadIniSettings
    '* Input:     -
    '* Output:    -
    '* Descrip.:  Read the IniSettings
    '* Date:      23.06.2011
    '*******************************************************************************************************************
    Public Function fkt_ReadIniSettings(Optional ByVal bInit As Boolean = False) As Integer
        ' The error text names the function and its arguments before any work starts, so the log
        ' entry carries them whichever step fails.
        Dim sbError As New StringBuilder
        sbError.Append("mod_function.fkt_ReadIniSettings").AppendLine()
        sbError.Append("bInit:" & bInit.ToString).AppendLine()
10:
        Try
20:
30:         Dim objFileUtilities As New cls_FileUtilities
40:
60:         fkt_SerialRead()

            'Lizenz prüfen
70:         Dim iLp As Integer
            ' Each licence program ID is tried in turn. The first one for which checklic returns 0
            ' clears the demo flag and ends the loop. With no match, or an empty ID array,
            ' gl_bDemoVersion keeps its earlier value. After the loop, the serial is saved only
            ' for a non-demo copy whose plain and encrypted serials differ.
            Dim objLic As New yadvlic.cls_mainLic
80:         For iLp = 0 To gl_sLicenceProgID.Length - 1
90:             If objLic.checklic(gl_sLicenceName, gl_sLicenceProgID(iLp), gl_sLicenceSerialno, gl_sLicenceSerialnoCry, gl_iLicenceOptionen, gl_sLicenceDate) = 0 Then
                    gl_bDemoVersion = False
                    Exit For
                End If
100:        Next
110:        If gl_sLicenceSerialno <> gl_sLicenceSerialnoCry And gl_bDemoVersion = False Then
120:            fkt_SerialSave(gl_sLicenceSerialnoCry, gl_sLicenceName)
130:        End If

140:        gl_sIniFile = gl_sPathAllUserApplication & "AdvancedSQLV2.ini"
145:        gl_sFileStatus = gl_sPathAllUserApplication & "Status.ini"

150:        gl_sLanguageFile = objFileUtilities.INIRead(gl_sIniFile, "Settings", "Lang.File", gl_sPathApplication & "english.lng")

241:        gl_sEventlogRate = objFileUtilities.INIRead(gl_sIniFile, "Settings", "EventlogRateBit", "0")
242:        clsLog.EventlogRateBit = gl_sEventlogRate
160:
        Catch ex As Exception
            ' Err.Erl gives the last label reached, so a failure reading the language file at
            ' label 150 is logged as "Error line: 150".
            sbError.Append("Error line: " & Err.Erl).AppendLine()
            sbError.Append(ex.ToString).AppendLine()
            clsLog.Eventlog(sbError, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            ' Settings assigned before the failing step keep their new values. Only the return
            ' code tells the caller that loading stopped part-way.
            Return 1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Reloads a project's values only when its savetogglesvc key is "1". It then writes "0" back,
    ''' so each change is picked up once. With any other value it returns 0 and leaves the item
    ''' unchanged. Values go through Convert.ToInt32, so a non-numeric entry, or an empty
    ''' ProjectActive, throws and returns 1. In that case the fields read so far are already
    ''' changed, and the key stays "1", so the reload is tried again on the next call.
    ''' </summary>
    Public Function fkt_readsettings(ByRef dy_ItemScanRoutineData As cls_ListScanRoutineData) As Integer
        Dim sbError As New StringBuilder
        sbError.Append("mod_multithreading.fkt_readsettings").AppendLine()
        Try
            With dy_ItemScanRoutineData

                Dim sProjectName As String = .sProjectName

                'Savetogglesvc
550:            If clsFU.INIRead(gl_sIniFile, sProjectName, "savetogglesvc", "") = "1" Then

570:                .bProjectActive = Convert.ToBoolean(Convert.ToInt32(clsFU.INIRead(gl_sIniFile, sProjectName, "ProjectActive", "")))

580:                .sSourcepath = clsFU.INIRead(gl_sIniFile, sProjectName, "sourcepath", "")
590:                .iIntervalIndex = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, sProjectName, "intervalindex", "0"))
600:                .iWeekday = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, sProjectName, "weekday", "0"))
610:                .iHour = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, sProjectName, "hour", "8"))
620:                .iMinute = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, sProjectName, "minute", "0"))
630:                .sFormatfile = clsFU.INIRead(gl_sIniFile, sProjectName, "formatfile", "*")
640:                .iBinfilemodus = Convert.ToInt32(clsFU.INIRead(gl_sIniFile, sProjectName, "binfilemodus", "0"))

700:                clsFU.INIWrite(gl_sIniFile, sProjectName, "savetogglesvc", "0")
660:
                    sbError.Append(" >" & sProjectName & "<" & vbNewLine).AppendLine()
                    clsLog.Eventlog(sbError, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Information, True)

                    ' A project switched off stops its scanner thread. The loop spins until the
                    ' thread is Aborted and calls Abort as soon as the thread is not in
                    ' WaitSleepJoin, so a sleeping thread is waited out rather than aborted.
                    ' Because Not binds looser than =, each test reads Not (state = value), an
                    ' exact match on that state.
                    If Not .bProjectActive Then
                        While Not ThreadsFileScanner(.iThreadID).ThreadState = Threading.ThreadState.Aborted

190:                        If Not ThreadsFileScanner(.iThreadID).ThreadState = Threading.ThreadState.WaitSleepJoin Then
200:                            ThreadsFileScanner(.iThreadID).Abort()
210:                            Exit While
                            End If

230:                    End While
                        .iThreadID = 0
                    End If
680:            End If

                ' Reached whether the toggle was set or not, so 0 only means that no exception
                ' occurred.
                Return 0
            End With
        Catch ex As Exception

            sbError.Append("Error line: " & Err.Erl).AppendLine()
            sbError.Append(ex.ToString).AppendLine()

            clsLog.Eventlog(sbError, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Records the text under section Status in the status file, with the project name as key.
    ''' Items with the same project name therefore share one entry.
    ''' </summary>
    Public Function fkt_setstatus(ByRef dy_ItemScanRoutineData As cls_ListScanRoutineData, ByVal sStatusText As String) As Integer
        Dim sbError As New StringBuilder
        sbError.Append("mod_function_ini.fkt_setstatus").AppendLine()
        sbError.Append("sProjectName: " & dy_ItemScanRoutineData.sProjectName).AppendLine()
        sbError.Append("sStatusText: " & sStatusText).AppendLine()
        Try
            With dy_ItemScanRoutineData

                Dim sProjectName As String = .sProjectName

700:            clsFU.INIWrite(gl_sFileStatus, "Status", sProjectName, sStatusText)

                Return 0
            End With
        Catch ex As Exception

            sbError.Append("Error line: " & Err.Erl).AppendLine()
            sbError.Append(ex.ToString).AppendLine()

            clsLog.Eventlog(sbError, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Same write as the overload above, taking the project name from a convert-file-stack item.
    ''' Both depend on gl_sFileStatus, which fkt_ReadIniSettings sets.
    ''' </summary>
    Public Function fkt_setstatus(ByRef dy_ListConvertFileStackItem As cls_ListConvertFileStack, ByVal sStatusText As String) As Integer
        Dim sbError As New StringBuilder
        sbError.Append("mod_function_ini.fkt_setstatus").AppendLine()
        sbError.Append("sProjectName: " & dy_ListConvertFileStackItem.sProjectName).AppendLine()
        sbError.Append("sStatusText: " & sStatusText).AppendLine()
        Try
            With dy_ListConvertFileStackItem

                Dim sProjectName As String = .sProjectName

700:            clsFU.INIWrite(gl_sFileStatus, "Status", sProjectName, sStatusText)

                Return 0
            End With
        Catch ex As Exception

            sbError.Append("Error line: " & Err.Erl).AppendLine()
            sbError.Append(ex.ToString).AppendLine()

            clsLog.Eventlog(sbError, cls_LogEvents.EventFunction.Events0Main, EventLogEntryType.Error, True)
            Return 1
        End Try
    End Function

End Module
