''' <summary>
''' Pairs a TabooItem string with an untyped Owner, both empty when constructed.
''' </summary>
<System.Serializable()> Public Class Taboo

    Public Sub New()
        Me.TabooItem = ""
        Me.Owner = Nothing
    End Sub

    Public Property TabooItem() As String
    Public Property Owner() As Object
End Class
