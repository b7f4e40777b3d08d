''' <summary>
''' Holds counts from comparing the installed files with an update manifest, plus the installed
''' files that the manifest no longer lists; NeedsUpdate decides from these whether an update is
''' due.
''' </summary>
Public Class ManifestComparisonData

    Public Property FilesInstalled As Integer = 0
    Public Property FilesInUpdate As Integer = 0

    Public Property UpdateFilesNotFound As Integer = 0

    Public Property FilesToUpdate As Integer = 0
    Public Property InstalledFilesNoLongerInManifest As New Microsoft.VisualBasic.Collection


    Public Property WillBeUpdated As Boolean = False

    Public Sub ClearData()
        FilesInstalled = 0
        FilesInUpdate = 0
        UpdateFilesNotFound = 0
        FilesToUpdate = 0
        WillBeUpdated = False
        ' A new collection replaces the old one, so references taken earlier keep their old
        ' entries.
        InstalledFilesNoLongerInManifest = New Microsoft.VisualBasic.Collection
    End Sub

    Public Function NeedsUpdate() As Boolean
        If FilesToUpdate > 0 Then
            Return True
        End If
        ' Removed files alone are enough to need an update, even when FilesToUpdate is zero.
        If InstalledFilesNoLongerInManifest.Count > 0 Then
            Return True
        End If
        Return False
    End Function
End Class
