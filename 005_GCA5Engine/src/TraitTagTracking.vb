' Counts how often each tag name is added and records, for each tag, the names of the trait lists
' it appeared in. MyTags is keyed by tag name, so its Visual Basic Collection treats names that
' differ only in case as one tag.
Imports VB6 = Microsoft.VisualBasic

<System.Serializable()> Public Class TagTrackingSystem
    Public Property MyTags() As New VB6.Collection

    Public Sub AddTag(ByVal NewTag As String, ByVal TraitType As Integer)

        Dim tItem As New TagTrackingSystemItem
        Dim ListName As String = ""

        ListName = ReturnListNameNew(TraitType)

        ' A repeated tag increments TagCount and adds the list name only the first time that list
        ' is seen for it.
        If MyTags.Contains(NewTag) Then
            tItem = MyTags(NewTag)
            tItem.TagCount += 1
            If Not tItem.TraitTypes.Contains(ListName) Then
                tItem.TraitTypes.Add(ListName, ListName)
            End If
        Else
            tItem.TagName = NewTag
            tItem.TagCount = 1
            tItem.TraitTypes.Add(ListName, ListName)
            MyTags.Add(tItem, NewTag)
        End If

    End Sub
End Class

<System.Serializable()> Public Class TagTrackingSystemItem
    Public Property TagName() As String = ""
    Public Property TraitTypes() As New SortedStringCollection
    Public Property TagCount() As Integer = 0
End Class
