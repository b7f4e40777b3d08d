''' <summary>
''' Pairs a hash string with a size held as a Long.
''' </summary>
<System.Serializable()> Public Class clsHashAndSize
    Public Property Hash As String
    Public Property Size As Long
End Class
