' Base for connection editors. Each overridable member returns a neutral default for derived
' editors to replace: an empty title and connection string, a setter that ignores assignments,
' False from TestConnection, no builder, and no-op advanced properties. A protected helper shows
' the advanced properties dialog over a connection string builder.
Imports System.Data.Common
Imports System.Drawing
Imports System.Windows.Forms

Public Class ConnectionEditorBase

    <System.ComponentModel.Browsable(False)> _
    Public Overridable ReadOnly Property DefaultTitle() As String
        Get
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property PreferedSize() As Size
        Get
            Return Me.DefaultSize
        End Get
    End Property

    Public Overridable Property ConnectionString() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overridable Sub ShowAdvancedProperties()

    End Sub

    Protected Function ShowAdvancedPropertiesDialog(ByRef CSB As DbConnectionStringBuilder) As DialogResult
        Using dlg As New AdvancedPropertiesDialog
            dlg.ConnectionProperties = CSB
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                ' Only an OK result writes the dialog's string back into the caller's builder; any
                ' other result leaves it as passed and is reported as Cancel.
                CSB.ConnectionString = dlg.ConnectionProperties.ConnectionString
                Return DialogResult.OK
            Else
                Return DialogResult.Cancel
            End If
        End Using
    End Function

    Public Overridable Function TestConnection() As Boolean
        Return False
    End Function

    Public Overridable ReadOnly Property ConnectionProperties() As DbConnectionStringBuilder
        Get
            Return Nothing
        End Get
    End Property

End Class
