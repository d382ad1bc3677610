''' <summary>
''' The public way in: hands its settings to a DBConnectionDialogForm and shows it. After OK,
''' ConnectionString holds the edited string.
''' </summary>
Public Class DBConnectionDialog
    Inherits System.ComponentModel.Component

    Public Property ConnectionType As ConnectionType
    Public Property ConnectionString As String = ""
    Public Property DialogTitle As String
    Public Property CustomConnectionEditor As ConnectionEditorBase
    Public Property UsePreferedsize As Boolean

    Public Function ShowDialog() As DialogResult
        Return ShowDialog(Nothing)
    End Function

    Public Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
        Using dlg As New DBConnectionDialogForm
            ' The custom editor goes first, so that setting the type to Custom picks it up.
            dlg.CustomConnectionEditor = CustomConnectionEditor
            dlg.ConnectionType = ConnectionType
            dlg.ConnectionString = ConnectionString
            dlg.DialogTitle = DialogTitle
            dlg.UsePreferedsize = UsePreferedsize
            Dim Result As DialogResult = dlg.ShowDialog(owner)
            If Result = DialogResult.OK Then ConnectionString = dlg.ConnectionString
            ' Taken off the form, so that disposing the form leaves the custom editor for the next call.
            If CustomConnectionEditor IsNot Nothing Then CustomConnectionEditor.Parent = Nothing
            Return Result
        End Using
    End Function

End Class
