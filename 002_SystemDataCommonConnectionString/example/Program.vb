Imports System.Data.Common.ConnectionStringDialog

''' <summary>
''' Example: Example.exe ConnectionType [ConnectionString]. Opens the dialog and prints the
''' connection string after OK; after Cancel it prints nothing and exits with 1.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim Dialog As New DBConnectionDialog
        Dialog.ConnectionType = CType([Enum].Parse(GetType(ConnectionType), args(0), True), ConnectionType)
        If args.Length > 1 Then Dialog.ConnectionString = args(1)
        If Dialog.ShowDialog() <> DialogResult.OK Then Return 1
        Console.WriteLine(Dialog.ConnectionString)
        Return 0
    End Function
End Module
