''' <summary>
''' Holds a catalog of UpdateManifest objects and, beside it, a ManifestComparisonData record for
''' each manifest under the same CollectionKey. Lookups, per-package counts and catalog-wide totals
''' are drawn from that pair. The total loops walk positions 1 to MyManifests.Count and read the
''' comparison at the same position, so both collections must be filled in the same order and kept
''' the same size, as AddManifest and ResetComparisonData do. A separate set of keys records which
''' packages are marked for installation. Action items can be gathered across manifests, with
''' optional packages filtered out.
''' </summary>
Public Class Catalog
    Implements IEnumerable

    Private MyManifests As New Collection
    Private MyComparisons As New Collection
    Private ToBeInstalled As New Collection

    ''' <summary>
    ''' Empties both parallel collections together so their positions stay aligned; the set of keys
    ''' marked for installation is left as it was.
    ''' </summary>
    Public Sub ClearData()
        MyManifests.Clear()
        MyComparisons.Clear()
    End Sub
    ''' <summary>
    ''' Rebuilds a blank comparison record for every manifest, in manifest order, after clearing
    ''' each manifest's own processing data. A failed add is swallowed, so the loop always reaches
    ''' the last manifest.
    ''' </summary>
    Public Sub ResetComparisonData()
        MyComparisons.Clear()
        Dim UpdateManifest As UpdateManifest
        For Each UpdateManifest In MyManifests
            UpdateManifest.ClearProcessingData()
            Dim NewData As New ManifestComparisonData
            Try
                MyComparisons.Add(NewData, UpdateManifest.CollectionKey)
            Catch ex As Exception

            End Try
        Next
    End Sub
    Public Function Count() As Integer
        Return MyManifests.Count
    End Function
    ''' <summary>
    ''' The returned names are keyed by CollectionKey, so a caller can look up a display name from a
    ''' key.
    ''' </summary>
    Public Function AllNames() As Collection
        Dim Name As New Collection
        Dim UpdateManifest As UpdateManifest
        For Each UpdateManifest In MyManifests
            Name.Add(UpdateManifest.Name, UpdateManifest.CollectionKey)
        Next
        Return Name
    End Function
    Public Function AllKeys() As Collection
        Dim CatalogKeys As New Collection
        Dim UpdateManifest As UpdateManifest
        For Each UpdateManifest In MyManifests
            CatalogKeys.Add(UpdateManifest.CollectionKey, UpdateManifest.CollectionKey)
        Next
        Return CatalogKeys
    End Function
    Public Function AllOptionalKeys() As Collection
        Dim OptionalKeys As New Collection
        Dim UpdateManifest As UpdateManifest
        For Each UpdateManifest In MyManifests
            If UpdateManifest.IsOptional Then
                OptionalKeys.Add(UpdateManifest.CollectionKey, UpdateManifest.CollectionKey)
            End If
        Next
        Return OptionalKeys
    End Function
    ''' <summary>
    ''' String lookup returns Nothing for an unknown key instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As String) As UpdateManifest
        Get
            If MyManifests.Contains(Index) Then
                Return CType(MyManifests.Item(Index), UpdateManifest)
            End If

            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The underlying Collection is 1-based: index 1 is the first manifest, and 0 or anything above
    ''' Count returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As UpdateManifest
        Get
            If Index <= MyManifests.Count AndAlso Index > 0 Then
                Return CType(MyManifests.Item(Index), UpdateManifest)
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Comparison(ByVal Index As String) As ManifestComparisonData
        Get
            If MyComparisons.Contains(Index) Then
                Return CType(MyComparisons.Item(Index), ManifestComparisonData)
            End If

            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Uses the same 1-based positions as the manifests, which the total methods rely on to pair
    ''' each manifest with its comparison.
    ''' </summary>
    Public ReadOnly Property Comparison(ByVal Index As Integer) As ManifestComparisonData
        Get
            If Index <= MyComparisons.Count AndAlso Index > 0 Then
                Return CType(MyComparisons.Item(Index), ManifestComparisonData)
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Returns False when the name is already present or when either add throws, for example on a
    ''' duplicate CollectionKey. The comparison record is created only after the manifest itself was
    ''' stored.
    ''' </summary>
    Public Function AddManifest(ByVal NewManifest As UpdateManifest) As Boolean
        If MyManifests.Contains(NewManifest.Name) Then
            Return False
        End If

        Try
            MyManifests.Add(NewManifest, NewManifest.CollectionKey)
        Catch ex As Exception
            Return False
        End Try

        Dim NewData As New ManifestComparisonData
        Try
            MyComparisons.Add(NewData, NewManifest.CollectionKey)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Gathers the action items of every manifest into one flat list, in manifest order. An
    ''' optional package is skipped when only required packages are asked for, or when its
    ''' lowercased name is missing from InstalledPackages. For example, an optional "Tools" package
    ''' is kept only if InstalledPackages holds the key "tools".
    ''' </summary>
    Public Function GetActionList(ByVal InstalledPackages As Collection, Optional ByVal RequiredPackagesOnly As Boolean = False) As Collection
        Dim ActionList As New Collection
        Dim UpdateManifest As UpdateManifest
        For Each UpdateManifest In MyManifests
            If RequiredPackagesOnly And UpdateManifest.IsOptional Then
                Notify(UpdateManifest.Name + " is an optional package, so isn't included with this set of action items", Priority.Blue, True)
                Continue For
            End If

            If UpdateManifest.IsOptional AndAlso Not InstalledPackages.Contains(UpdateManifest.Name.ToLower) Then
                Notify(UpdateManifest.Name + " is an optional package, and is not already installed, so isn't included with this set of action items", Priority.Blue, True)
                Continue For
            End If

            For Each ActionItem As ActionItem In UpdateManifest.ActionList
                ' Tags each item with the key of the manifest it came from; the item objects are
                ' the manifest's own, so the tag is set on them directly.
                ActionItem.SourcePackage = UpdateManifest.CollectionKey
                ActionList.Add(ActionItem)
            Next
        Next
        Return ActionList
    End Function
    Public Function GetActionList(Optional ByVal RequiredPackagesOnly As Boolean = False) As Collection
        ' An empty installed list means every optional package is excluded, whatever
        ' RequiredPackagesOnly is.
        Return GetActionList(New Collection, RequiredPackagesOnly)
    End Function
    ''' <summary>
    ''' The per-package counters lowercase the key and expect it to exist; an unknown key makes
    ''' Comparison return Nothing, and reading a member of it then throws.
    ''' </summary>
    Public Function FilesToUpdateCount(ByVal ManifestKey As String) As Integer
        ManifestKey = ManifestKey.ToLower
        Return Comparison(ManifestKey).FilesToUpdate
    End Function
    Public Function FilesInUpdateCount(ByVal ManifestKey As String) As Integer
        ManifestKey = ManifestKey.ToLower
        Return Me.Item(ManifestKey).ActionList.Count
    End Function
    Public Function UpdateFilesAlreadyInstalledCount(ByVal ManifestKey As String) As Integer
        ManifestKey = ManifestKey.ToLower
        Return Comparison(ManifestKey).FilesInstalled
    End Function
    Public Function UpdateFilesNotFoundCount(ByVal ManifestKey As String) As Integer
        ManifestKey = ManifestKey.ToLower
        Return Comparison(ManifestKey).UpdateFilesNotFound
    End Function
    Public Function TotalFilesToUpdateCount() As Integer
        Dim counter As Integer
        Dim Count As Integer = 0
        For counter = 1 To MyManifests.Count
            Count += Comparison(counter).FilesToUpdate
        Next
        Return Count
    End Function
    Public Function ObsoleteFilesToRemoveCount() As Integer
        Dim counter As Integer
        Dim Count As Integer = 0
        For counter = 1 To MyManifests.Count
            Count += Comparison(counter).InstalledFilesNoLongerInManifest.Count
        Next
        Return Count
    End Function
    ''' <summary>
    ''' Counts files only for packages whose comparison is marked WillBeUpdated.
    ''' </summary>
    Public Function TotalFilesThatWillBeUpdated() As Integer
        Dim counter As Integer
        Dim Count As Integer = 0
        For counter = 1 To MyManifests.Count
            If Comparison(counter).WillBeUpdated Then
                Count += Comparison(counter).FilesToUpdate
            End If
        Next
        Return Count
    End Function
    ''' <summary>
    ''' A single-zip package counts as one download, and any other package counts one download per
    ''' file to update. For example, a single-zip package with 5 files plus a package with 3 files
    ''' gives 1 + 3 = 4.
    ''' </summary>
    Public Function TotalZipsThatWillBeDownloaded() As Integer
        Dim counter As Integer
        Dim Count As Integer = 0
        For counter = 1 To MyManifests.Count
            If Comparison(counter).WillBeUpdated Then
                If CType(MyManifests.Item(counter), UpdateManifest).SingleZip Then
                    Count += 1
                Else
                    Count += Comparison(counter).FilesToUpdate
                End If
            End If
        Next
        Return Count
    End Function
    Public Function NeedsUpdate(ByVal ManifestKey As String) As Boolean
        ManifestKey = ManifestKey.ToLower
        Return Comparison(ManifestKey).NeedsUpdate
    End Function
    ''' <summary>
    ''' Counts packages rather than files, and only non-optional packages whose comparison reports
    ''' NeedsUpdate.
    ''' </summary>
    Public Function RequiredUpdatesCount() As Integer
        Dim counter As Integer
        Dim Count As Integer = 0
        For counter = 1 To MyManifests.Count
            If Not Item(counter).IsOptional Then
                If Comparison(counter).NeedsUpdate Then
                    Count += 1
                End If
            End If
        Next
        Return Count
    End Function
    ''' <summary>
    ''' Reading an unknown key throws, because Comparison returns Nothing; writing to an unknown key
    ''' is ignored.
    ''' </summary>
    Public Property WillBeUpdated(ByVal ManifestKey As String) As Boolean
        Get
            ManifestKey = ManifestKey.ToLower
            Return Comparison(ManifestKey).WillBeUpdated
        End Get
        Set(ByVal value As Boolean)
            ManifestKey = ManifestKey.ToLower
            If MyComparisons.Contains(ManifestKey) Then
                Comparison(ManifestKey).WillBeUpdated = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Marks or unmarks a package by its lowercased key. Adding a key that is already marked, or
    ''' removing one that is not, does nothing, so ToBeInstalled never holds a key twice.
    ''' </summary>
    Public Property WillBeInstalled(ByVal ManifestKey As String) As Boolean
        Get
            ManifestKey = ManifestKey.ToLower
            If ToBeInstalled.Contains(ManifestKey) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            ManifestKey = ManifestKey.ToLower
            If value Then
                If ToBeInstalled.Contains(ManifestKey) Then
                Else
                    ToBeInstalled.Add(ManifestKey, ManifestKey)
                End If
            Else
                If ToBeInstalled.Contains(ManifestKey) Then
                    ToBeInstalled.Remove(ManifestKey)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the counters, the key is not lowercased here before the lookup.
    ''' </summary>
    Public Function Contains(ByVal Key As String) As Boolean
        If MyManifests.Contains(Key) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Enumerates the manifests in the order they were added; the comparison records are not
    ''' included.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return MyManifests.GetEnumerator
    End Function


End Class
