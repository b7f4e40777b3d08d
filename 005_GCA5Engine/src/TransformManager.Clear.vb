Partial Public Class TransformManager
    ''' <summary>
    ''' Removes every transform.
    ''' </summary>
    Public Sub Clear()
        MyTransformsByName.Clear()
        MyTransformsBySafeName.Clear()
    End Sub
End Class
