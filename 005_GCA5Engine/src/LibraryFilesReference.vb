''' <summary>
''' Pairs a library name with a collection of its file names.
''' </summary>
<System.Serializable()> Public Class LibraryFilesReference
    Public Property LibraryName As String = ""
    Public Property LibraryFileNames As New Collection
End Class
