''' <summary>
''' Pairs a file's hash text with its size in bytes, defaulting to empty and zero.
''' </summary>
Public Class clsHashAndSize
    Public Property Hash As String = ""
    Public Property Size As Integer = 0
End Class
