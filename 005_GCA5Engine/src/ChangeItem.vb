''' <summary>
''' Serializable record pairing an operation string, target and source numbers and a tag with old
''' and new string values.
''' </summary>
<System.Serializable()> Public Class ChangeItem


    Public Property Op As String = ""
    Public Property Target As Long = 0
    Public Property Source As Long = 0
    Public Property Tag As String = ""
    Public Property OldValue As String = ""
    Public Property NewValue As String = ""

End Class
