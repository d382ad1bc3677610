' Shared state for the whole program, held as module-level globals so every module reads and
' writes the same values. Other modules fill most of it at startup: fkt_ReadVersion sets the name
' and path fields, ProcessCommandArgs the command fields and fkt_SerialCheckOK the licence fields.
' Fields with initialisers take their value once, when the module is first used, and keep it until
' code overwrites them. This includes the culture separators and the ini paths.
Option Strict On
Option Explicit On
Option Infer Off

Imports Microsoft.VisualBasic
Imports System.Globalization

Module mod_globalvariable
    ''' <summary>
    ''' ANSI Win32 mutex calls. The SECURITY_ATTRIBUTES structure is passed by reference because the
    ''' API expects a pointer to it.
    ''' </summary>
    Declare Function CreateMutex Lib "kernel32" Alias "CreateMutexA" (lpMutexAttributes As SECURITY_ATTRIBUTES, ByVal bInitialOwner As Integer, ByVal lpName As String) As Integer
    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Integer
    Public Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As Integer
        Public bInheritHandle As Integer
    End Structure
    Public gl_lMutexHandle As Long


    Public gl_iMeasurementcountStart As Integer
    Public gl_iMeasurementcount As Integer
    Public gl_iMathcountStart As Integer
    Public gl_iMathcount As Integer
    Public gl_iExtcountStart As Integer
    Public gl_iExtcount As Integer
    ''' <summary>
    ''' Character sets for checking input text. The letters include German umlauts and ß, and
    ''' cWhiteSpaces holds space, carriage return, line feed and tab.
    ''' </summary>
    Public Const cLetters As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZÄÖÜöäüß"
    Public Const cNumbers As String = "0123456789"
    Public Const cNumbersSigns As String = "-+.,"
    Public Const cSigns As String = "° _%()/*-+.@ "
    Public Const cWhiteSpaces As String = " " & vbCr & vbLf & vbTab
    ''' <summary>
    ''' A single logger shared by all modules. fkt_MainRead sets its application name and event log
    ''' rate before use.
    ''' </summary>
    Public clsLog As New cls_LogEvents

    ''' <summary>
    ''' Values 0 to 4. The log calls shown pass cls_LogEvents.EventFunction, a separate type with
    ''' matching member names.
    ''' </summary>
    Friend Enum EventFunction
        Events0Main = 0
        Events1Middle = 1
        Events2ScanFunction = 2
        Events3ConvertionFunction = 3
        Events4ProgramFunction = 4
    End Enum
    'Licence and demo version function
    Public gl_bDemoVersion As Boolean = True
    ''' <summary>
    ''' Program ids tried in this order by fkt_SerialCheckOK, and a licence valid for any one of
    ''' them is accepted.
    ''' </summary>
    Public gl_sLicenceProgID() As String = {"R", "S", "T", "C"}
    Public gl_sLicenceName As String
    Public gl_sLicenceSerialno As String
    Public gl_sLicenceSerialnoCry As String
    Public gl_sLicenceDate As String
    Public gl_iLicenceOptionen As Integer
    ''' <summary>
    ''' These six flags start True and are overwritten from option bits 0 to 5 on each licence
    ''' check.
    ''' </summary>
    Public gl_bLicence90Days As Boolean = True
    Public gl_bLicenceOneProject As Boolean = True
    Public gl_bLicenceOption3 As Boolean = True
    Public gl_bLicenceOption4 As Boolean = True
    Public gl_bLicenceOption5 As Boolean = True
    Public gl_bLicenceWelbetorOnly As Boolean = True
    Public gl_bOptionOnlyPrintNotSave As Boolean = False
    Public gl_bAdmin As Boolean
    Public gl_bChangeSettings As Boolean
    'Variable Messdatenarry for MatchMethod
    Public dy_messdatetimearray() As String
    Public dy_messdatearray() As String
    Public dy_messtimearray() As String
    Public dy_messtimearrayeasy() As String
    Public dy_messtimearraymsec() As String
    Public dy_messdataarrayChannelmin(,) As Double
    Public dy_messdataarrayChannelmax(,) As Double
    Public gl_sFileInfo(,) As String
    Public dy_ArrayChNo() As String
    Public dy_dateAlarmStatusarray(,) As String
    Public dy_ArrayLinearScaleFlag() As Integer
    Public dy_ArrayChannellogMin() As Integer
    Public dy_ArrayChannellogMax() As Integer
    Public dy_ArrayDisplayMin() As Double
    Public dy_ArrayDisplayMax() As Double
    Public dy_ArrayDisplayLogMin() As Integer
    Public dy_ArrayDisplayLogMax() As Integer
    Public dy_sErrorProzedure As String = ""
    'Kommandozeile
    Public gl_bCommandNoSplash As Boolean
    Public gl_bCommandConfig As Boolean
    Public gl_sCommandSourceFile As String
    Public gl_sCommandSubfolder As String
    Public gl_sCommandTargetFile As String
    Public gl_bCommandDebug As Boolean
    Public gl_bCommandStartsFromService As Boolean
    Public gl_sCommandProject As String
    'Main settings
    Public gl_sExeName As String = ""
    Public gl_sExeVersion As String = ""
    Public gl_sLocalPCName As String = ""
    Public gl_sPathApplication As String = ""
    Public gl_sPathAllUserApplication As String = ""

    'Waveoptions
    Public gl_sTargetpath As String
    Public gl_sTargetpathsourcefile As String
    Public gl_iBinfilemodus As Integer
    Public gl_arFormatfile() As String
    Public gl_sTargetname As String
    Public gl_sTargetnamebinfile As String
    Public gl_sSourceFileExt As String
    Public gl_iTargetformat As Integer
    Public gl_sTargetFileExtension As String
    Public gl_sExcelsourcefile As String
    Public gl_sChannelcsv As String
    Public gl_sArrayChannelcsv() As String
    Public gl_sTimestart As String
    Public gl_sTimestop As String
    Public gl_sPrinter1 As String
    Public gl_sPrinter2 As String
    Public gl_sPrintpage As String
    Public gl_sTargetnameAlEv As String
    Public gl_sExcelsourcefileAlEv As String
    Public gl_sUserdef1 As String
    Public gl_sUserdef2 As String
    Public gl_sUserdef3 As String
    Public gl_sUserdef4 As String
    Public gl_sSourcefiledb As String
    Public gl_iFileFormatNum As Integer
    Public gl_sFileExtStr As String
    Public gl_iExcelVersion As Integer
    Public gl_sDyTargetFile As String
    Public gl_sLanguageFile As String

    '**********************************************
    'languagevariables
    Public gl_sLang As String = "de"
    Public gl_sLastError As String
    Public gl_sLastErrorEventlogMessage As String
    Public gl_iInstanceCounterTotal As Integer
    Public gl_iInstanceCounterActive As Integer

    'language const
    Public ti_O As String = ""
    Public ti_B As String = ""
    Public ti_C As String = ""
    Public ti_C1 As String = ""
    Public ti_C2 As String = ""
    Public ti_C3 As String = ""
    Public ti_L As String = ""
    Public ti_LL As String = ""
    Public ti_LLL As String = ""
    Public ti_LLLL As String = ""
    Public ti_F As String = ""
    Public ti_DD As String = ""
    Public ti_MM As String = ""
    Public ti_YY As String = ""
    Public ti_YYYY As String = ""
    Public ti_HH As String = ""
    Public ti__mm As String = ""
    Public ti_SS As String = ""
    Public ti_S As String = ""

    Public ti_1 As String = ""
    Public ti_2 As String = ""
    Public ti_3 As String = ""
    Public ti_4 As String = ""
    Public ti_5 As String = ""
    Public ti_6 As String = ""
    Public ti_7 As String = ""
    Public ti_8 As String = ""
    Public ti_9 As String = ""
    Public ti_10 As String = ""
    Public ti_11 As String = ""
    Public ti_12 As String = ""
    Public ti_13 As String = ""
    Public ti_14 As String = ""
    Public ti_15 As String = ""
    Public ti_16 As String = ""
    Public ti_17 As String = ""
    Public ti_18 As String = ""
    Public ti_19 As String = ""
    Public ti_20 As String = ""
    Public ti_21 As String = ""
    Public ti_22 As String = ""
    Public ti_23 As String = ""
    Public ti_24 As String = ""
    Public ti_25 As String = ""
    Public ti_26 As String = ""
    Public ti_27 As String = ""
    Public ti_28 As String = ""
    Public ti_29 As String = ""
    Public ti_30 As String = ""
    Public ti_31 As String = ""
    Public ti_32 As String = ""
    Public ti_33 As String = ""
    Public ti_34 As String = ""
    Public ti_35 As String = ""
    Public ti_36 As String = ""

    'Regionalsettings
    Public gl_sCulture As String = System.Globalization.CultureInfo.CurrentCulture.ToString
    ''' <summary>
    ''' Read once from the current culture when the module initialises, so a later culture change
    ''' does not update them. The gl_sSystem decimal and thousands separators come from the currency
    ''' format, while gl_sDecSeparator and gl_sThousSeparator come from the number format. The two
    ''' can differ in some cultures.
    ''' </summary>
    Public gl_sSystemListSeparator As String = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
    Public gl_sSystemDecSeparator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    Public gl_sSystemThousSeparator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyGroupSeparator
    Public gl_sSystemDateSeparator As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
    Public gl_sSystemTimeSeparator As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
    Public gl_sListSeparator As String = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
    Public gl_sDecSeparator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    Public gl_sThousSeparator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
    Public gl_sDateSeparator As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
    Public gl_sTimeSeparator As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator

    'Help
    Public gl_sHelpfile As String = ""
    Public gl_sWebsite As String = "http://www.welbetor.com"

    ''' <summary>
    ''' Delay in milliseconds, so 5000 is five seconds.
    ''' </summary>
    Public gl_iPopupdelaytime As Integer = 5000
    Public gl_sItemDescription As String = ""
    Public gl_sDeviceType As String = ""

    'Channel count
    Public gl_lMeasChannelCount As Integer = 48
    Public gl_lMathChannelCount As Integer = 160
    Public gl_lExtChannelCount As Integer = 320
    Public gl_lMathChannelStart As Integer = 101
    Public gl_lExtChannelStart As Integer = 201
    Public gl_lCtrChannelStart As Integer = 0
    Public gl_lCtrChannelCount As Integer = 0

    'Measuringproperties
    Public gl_sSampleRate As String = ""
    Public gl_sStartDate As String = ""
    Public gl_sStartTimeMsec As String = ""
    Public gl_dontcopySourcefile As Boolean = False

    'clsRegistry for lan or internet access
    Public clsFU As New cls_FileUtilities
    Public clsReg As New cls_NGSRegistry

    'project
    Public gl_sProjectName As String = ""
    Public gl_bProjectActive As Boolean = True
    Public gl_bBinfilemodusMOVEnoconversion As Boolean = False
    Public gl_sFormatfile As String = "*.*"

    'Checkbox waveoptions 
    Public gl_bRunExcelmakro As Boolean = False
    Public gl_bMesurementdata As Boolean = True
    Public gl_btimeselection As Boolean = False
    Public gl_bScaleInfoInclusive As Boolean = False
    Public gl_bAlarm As Boolean = False
    Public gl_bEvents As Boolean = False
    Public gl_bAudittrail As Boolean = False
    Public gl_bSignature As Boolean = False
    Public gl_bControlevents As Boolean = False
    Public gl_bControlPV As Boolean = False
    Public gl_bPrinter1 As Boolean = False
    Public gl_bPrinter2 As Boolean = False
    Public gl_bDelreportfile As Boolean = False
    Public gl_bPrinterorientationLand As Boolean = False
    Public gl_bExcelsourcefileAlEvSeparate As Boolean = False

    'Timeregion
    Public gl_iMinute As Integer = 1
    Public gl_iHour As Integer = 12
    Public gl_iWeekday As Integer = 1
    Public gl_iInterval As Integer = 1
    Public gl_bTimeSettingsChange As Boolean = False
    Public gl_bSettingsChange As Boolean = False

    Public gl_iStartRow As Integer = 1
    Public gl_iStartCol As Integer = 1

    'Inifile
    Public gl_sIniFile As String = gl_sPathAllUserApplication & gl_sPrgName & ".ini"
    Public gl_sFileStatus As String = gl_sPathAllUserApplication & "Status.ini"

    Public gl_bDebug As Boolean = False

    ''' <summary>
    ''' Shared lists, created empty when the module initialises, so code can add to them without a
    ''' Nothing check.
    ''' </summary>
    Public gl_ListScanRoutineData As New List(Of cls_ListScanRoutineData)
    Public gl_ListScanRoutineDataOld As New List(Of cls_ListScanRoutineData)
    ''' <summary>
    ''' Raised by one on each failure in fkt_ReadVersion and included in its error report.
    ''' </summary>
    Public gl_iErrorCounter As Integer = 0
    Public gl_iErrorCounterMAX As Integer = 10
    Public gl_iTerminationTimeMIN As Integer = 5
    ''' <summary>
    ''' Kept as text and handed to clsLog.EventlogRateBit by fkt_MainRead.
    ''' </summary>
    Public gl_sEventlogRate As String = "0"
    Public gl_ListConvertFileStack As New List(Of cls_ListConvertFileStack)
    Public gl_iScanRoutineCounter As Integer = 5
    Public gl_ListScanRoutineActiveRunningCounter As New List(Of cls_ListScanRoutineData)
End Module
