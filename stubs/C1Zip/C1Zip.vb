' Stand-in for the third-party ComponentOne zip library (C1.C1Zip.4.dll), which is not available:
' only the members that the package updater calls, handing the work to System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Namespace C1.C1Zip

    Public Class C1ZipFile
        Private MyArchive As ZipArchive

        Public Sub Open(ByVal FileName As String)
            MyArchive = ZipFile.OpenRead(FileName)
        End Sub

        Public ReadOnly Property Entries As IEnumerable(Of C1ZipEntry)
            Get
                Return MyArchive.Entries.Select(Function(e) New C1ZipEntry(e)).ToList
            End Get
        End Property

        Public Sub Close()
            MyArchive.Dispose()
        End Sub
    End Class

    Public Class C1ZipEntry
        Private MyEntry As ZipArchiveEntry

        Friend Sub New(ByVal Entry As ZipArchiveEntry)
            MyEntry = Entry
        End Sub

        ''' <summary>Path of the entry inside the zip, with / separators.</summary>
        Public ReadOnly Property FileName As String
            Get
                Return MyEntry.FullName
            End Get
        End Property

        ''' <summary>Writes the entry to the given file, replacing it, and creates its folder if needed.</summary>
        Public Sub Extract(ByVal DestFileName As String)
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(DestFileName)))
            MyEntry.ExtractToFile(DestFileName, True)
        End Sub
    End Class

End Namespace
