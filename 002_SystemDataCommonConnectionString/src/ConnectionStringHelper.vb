''' <summary>
''' Reads the Windows registry to list OLE DB providers, ODBC drivers and ODBC data sources as
''' DataTables, and wraps the ODBC driver manager so a user can edit an ODBC connection string
''' through the driver's own prompt. GetOleDbProviders walks every CLSID under HKEY_CLASSES_ROOT and
''' relies on SearchKeys to pick out classes that carry an "OLE DB Provider" subkey.
''' GetODBCDataSources merges per-user and machine-wide entries into one table, tagged by Type.
''' EditODBCConnection passes through to the nested ODBCDriver, which allocates handles, prompts,
''' frees the handles, and returns the completed string, or an empty string on failure.
''' </summary>
Friend Module ConnectionStringHelper

    Public Function GetOleDbProviders() As DataTable

        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("Name", GetType(String)))
        dt.Columns.Add(New DataColumn("ProgID", GetType(String)))

        Dim ClassKey, NameKey As Microsoft.Win32.RegistryKey
        Dim nRow As Integer

        ' Keys are opened read-only; each per-class key is closed as soon as SearchKeys has read
        ' it.
        ClassKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("CLSID", False)

        Dim subkeyCLSIDs() As String = ClassKey.GetSubKeyNames
        Dim de As DictionaryEntry

        Dim dr As DataRow

        For nRow = 0 To subkeyCLSIDs.Length - 1
            NameKey = ClassKey.OpenSubKey(subkeyCLSIDs(nRow), False)

            de = SearchKeys(NameKey)
            NameKey.Close()

            ' SearchKeys returns a default entry whose Key is Nothing when the class has no "OLE
            ' DB Provider" subkey or no ProgID subkey, so only classes with both produce a row.
            If de.Key IsNot Nothing Then
                dr = dt.NewRow
                dr.Item("ProgID") = de.Key
                dr.Item("Name") = de.Value
                dt.Rows.Add(dr)
            End If
        Next
        ClassKey.Close()

        Return dt

    End Function

    ''' <summary>
    ''' Falls off the end for classes without the provider subkey, returning an empty
    ''' DictionaryEntry. Key is read from the ProgID subkey under the first value name found in the
    ''' provider subkey, and Value is that provider subkey's first value.
    ''' </summary>
    Private Function SearchKeys(ByVal key As Microsoft.Win32.RegistryKey) As DictionaryEntry

        Dim OleDbProviders As Microsoft.Win32.RegistryKey

        OleDbProviders = key.OpenSubKey("OLE DB Provider")
        If OleDbProviders IsNot Nothing Then
            Dim de As New DictionaryEntry
            Dim valueNames As String() = OleDbProviders.GetValueNames
            Dim ProgIDKey As Microsoft.Win32.RegistryKey = key.OpenSubKey("ProgID", False)
            ' A class without a ProgID subkey keeps a Nothing key and is passed over.
            If ProgIDKey IsNot Nothing Then
                de.Key = ProgIDKey.GetValue(valueNames(0))
                ProgIDKey.Close()
            End If
            valueNames = OleDbProviders.GetValueNames
            ' This value becomes the Name column, so the table pairs a provider's display value
            ' with its ProgID.
            de.Value = OleDbProviders.GetValue(valueNames(0))
            OleDbProviders.Close()
            Return de
        End If

    End Function

    'Returns DataTable containing the ODBC Drivers installed
    Public Function GetODBCDrivers() As DataTable
        Dim Regkey As Microsoft.Win32.RegistryKey
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("DriverName", GetType(String)))
        ' One row per value name under the ODBC Drivers key; only the names are kept, the value
        ' data is not read.
        Regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers")
        For Each sKey As String In Regkey.GetValueNames()
            Dim dr As DataRow
            dr = dt.NewRow
            dr.Item("DriverName") = sKey
            dt.Rows.Add(dr)
        Next
        Regkey.Close()
        Return dt
    End Function

    'Returns DATATABLE containing the ODBCDataSources Names, Driver and type (User or System DSN)
    Public Function GetODBCDataSources() As DataTable

        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("Name", GetType(String)))
        dt.Columns.Add(New DataColumn("Driver", GetType(String)))
        dt.Columns.Add(New DataColumn("Type", GetType(String)))

        ' User DSNs are read first, so they precede the system DSNs in the table; the Driver
        ' column holds each value's data as text.
        Dim RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ODBC\ODBC.INI\ODBC Data Sources")

        ' A user without user data sources has no such key.
        If RegKey IsNot Nothing Then
            For Each sKey As String In RegKey.GetValueNames
                Dim dr As DataRow
                dr = dt.NewRow
                dr.Item("Name") = sKey
                dr.Item("Driver") = RegKey.GetValue(sKey).ToString
                dr.Item("Type") = "User DSN"
                dt.Rows.Add(dr)
            Next
            RegKey.Close()
        End If

        ' System DSNs from HKEY_LOCAL_MACHINE are appended after the user rows, with the Type
        ' column telling them apart.
        RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources")

        For Each sKey As String In RegKey.GetValueNames
            Dim dr As DataRow
            dr = dt.NewRow
            dr.Item("Name") = sKey
            dr.Item("Driver") = RegKey.GetValue(sKey).ToString
            dr.Item("Type") = "System DSN"
            dt.Rows.Add(dr)
        Next
        RegKey.Close()

        Return dt

    End Function

    ''' <summary>
    ''' ParentHandle owns the driver's dialog. A cancelled prompt returns SQL_NO_DATA, which
    ''' Succeded rejects, so the caller gets an empty string.
    ''' </summary>
    Public Function EditODBCConnection(ByVal ConnectionString As String, ByVal ParentHandle As IntPtr) As String
        Return ODBCDriver.EditConnectionString(ConnectionString, ParentHandle)
    End Function


    Private Class ODBCDriver

        ''' <summary>
        ''' ANSI marshalling; the driver writes the completed connection string into szConnStrOut,
        ''' up to cbConnStrOutMax characters.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("odbc32.dll", EntryPoint:="SQLDriverConnect", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
        Public Shared Function SQLDriverConnect(ByVal hdbc As IntPtr, ByVal hwnd As IntPtr, ByVal szConnStrIn As [String], ByVal cbConnStrIn As Short, ByVal szConnStrOut As System.Text.StringBuilder, ByVal cbConnStrOutMax As Short, ByRef pcbConnStrOut As Short, ByVal fDriverCompletion As UShort) As Short
        End Function

        <System.Runtime.InteropServices.DllImport("odbc32.dll", EntryPoint:="SQLError", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
        Private Shared Function SQLError(ByVal EnvironmentHandle As IntPtr, ByVal ConnectionHandle As IntPtr, ByVal StatementHandle As IntPtr, ByVal Sqlstate As System.Text.StringBuilder, ByRef NativeError As Integer, ByVal MessageText As System.Text.StringBuilder, ByVal BufferLength As Short, ByRef TextLength As Short) As Short
        End Function

        <System.Runtime.InteropServices.DllImport("odbc32.dll", EntryPoint:="SQLAllocConnect")> _
        Private Shared Function SQLAllocConnect(ByVal EnvironmentHandle As IntPtr, ByRef ConnectionHandle As IntPtr) As Short
        End Function

        <System.Runtime.InteropServices.DllImport("odbc32.dll", EntryPoint:="SQLAllocEnv")> _
        Private Shared Function SQLAllocEnv(ByRef EnvironmentHandle As IntPtr) As Short
        End Function

        <System.Runtime.InteropServices.DllImport("odbc32.dll", EntryPoint:="SQLFreeConnect", CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
        Private Shared Function SQLFreeConnect(ByVal ConnectionHandle As IntPtr) As Short
        End Function

        <Runtime.InteropServices.DllImport("odbc32.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
        Public Shared Function SQLDisconnect(ByVal connectionHandle As IntPtr) As Short
        End Function

        <Runtime.InteropServices.DllImport("odbc32.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
        Public Shared Function SQLFreeEnv(ByVal Handle As IntPtr) As Short
        End Function

        ''' <summary>
        ''' These match the ODBC SQL_DRIVER_* completion constants; only Prompt is used, which
        ''' always shows the driver dialog.
        ''' </summary>
        Private Enum CompletionModes As UShort
            NoPrompt = 0
            Complete = 1
            Prompt = 2
            CompleteRequired = 3
        End Enum

        ''' <summary>
        ''' These match the ODBC SQL_* return codes that Succeded checks.
        ''' </summary>
        Private Enum ReturnValues As Short
            Success = 0
            SuccessWithInfo = 1
            StillExecuting = 2
            NeedData = 99
            NoData = 100
            [Error] = -1
            InvalidHandle = -2
        End Enum

        Public Shared Function EditConnectionString(ByVal ConnectionString As String, ByVal ParentFormHandle As IntPtr) As String

            ' bInitialized is local and starts False, so both handles are allocated afresh on
            ' every call.
            Dim bInitialized As Boolean
            ' This one value is both the StringBuilder capacity and the output limit passed to the
            ' driver, so the two must stay equal.
            Dim Buffer As Short = 1024
            Dim OutConnectionString As New System.Text.StringBuilder(Buffer)
            Dim OutputLength As Short = 0
            Dim hDbc As IntPtr = IntPtr.Zero
            Dim hEnv As IntPtr = IntPtr.Zero

            Dim s As String

            If bInitialized = False Then
                ' The environment must exist first because SQLAllocConnect takes its handle;
                ' either failure throws before any prompt appears.
                If Not Succeded(SQLAllocEnv(hEnv)) Then Throw New Exception("Failed to allocate environment handle.")
                If Not Succeded(SQLAllocConnect(hEnv, hDbc)) Then Throw New Exception("Failed to allocate connection handle.")
                bInitialized = True
            End If

            ' The Length is narrowed to Short, so a Nothing string throws NullReferenceException
            ' and a string longer than 32767 characters throws OverflowException.
            If Succeded(SQLDriverConnect(hDbc, ParentFormHandle, ConnectionString, ConnectionString.Length, OutConnectionString, Buffer, OutputLength, CompletionModes.Prompt)) Then
                s = OutConnectionString.ToString
            Else
                s = ""
            End If

            Try
                ' Teardown runs in reverse order of setup: disconnect, free the connection, then
                ' free the environment. Return codes are ignored and exceptions swallowed, so
                ' cleanup never replaces the result already in s.
                If hDbc <> IntPtr.Zero Then SQLDisconnect(hDbc)
                If hDbc <> IntPtr.Zero Then
                    SQLFreeConnect(hDbc)
                    hDbc = IntPtr.Zero
                End If

                If hEnv <> IntPtr.Zero Then
                    SQLFreeEnv(hEnv)
                    hEnv = IntPtr.Zero
                End If

                bInitialized = False
            Catch ex As Exception
            End Try

            Return s

        End Function

        ''' <summary>
        ''' Only Success and SuccessWithInfo count as success; NoData, NeedData, StillExecuting,
        ''' Error and InvalidHandle all give False. Callers pass a raw Short, which is converted to
        ''' this enum.
        ''' </summary>
        Private Shared Function Succeded(ByVal ret As ReturnValues) As Boolean
            Select Case ret
                Case ReturnValues.Success, ReturnValues.SuccessWithInfo
                    Return True
                Case Else
                    Return False
            End Select
        End Function

    End Class

End Module
