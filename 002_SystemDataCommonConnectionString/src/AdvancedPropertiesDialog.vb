Imports System.Data.Common

''' <summary>
''' Shows every keyword of a connection string in a property grid. It edits a copy of the builder
''' it is given, so the caller's builder changes only when it takes the result after OK.
''' </summary>
Friend Class AdvancedPropertiesDialog

    Public Property ConnectionProperties() As DbConnectionStringBuilder
        Get
            Return CType(PropertiesGrid.SelectedObject, DbConnectionStringBuilder)
        End Get
        Set(ByVal value As DbConnectionStringBuilder)
            Dim Copy As DbConnectionStringBuilder = CType(Activator.CreateInstance(value.GetType), DbConnectionStringBuilder)
            Copy.ConnectionString = value.ConnectionString
            PropertiesGrid.SelectedObject = Copy
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
