''' <summary>
''' Connection kinds the dialog can edit; Custom uses a caller-supplied editor.
''' </summary>
Public Enum ConnectionType
    MicrosoftSQLServer
    MicrosoftAccess
    Oracle
    OleDB
    ODBC
    Custom = -1
End Enum
