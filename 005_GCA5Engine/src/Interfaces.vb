''' <summary>
''' Holds no members; constructing it has no effect.
''' </summary>
Public Class Interfaces

    Public Sub New()
    End Sub

End Class
