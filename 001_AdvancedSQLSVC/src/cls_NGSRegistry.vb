''' <summary>
''' Declares an empty class with no members and no behaviour.
''' </summary>
Public Class cls_NGSRegistry
End Class
