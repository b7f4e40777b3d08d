' Maintains a filtered view of one trait type for a character: the library traits and the
' character's own traits that pass a TraitViewportDefinition's criteria, plus the categories those
' traits use. Setting Parent or Definition, or a CriteriaChanged event from the definition,
' fetches the base lists by trait type and rebuilds both views. The library view is rebuilt first,
' so the combined category set is reset before character categories are merged into it. Add and
' Remove then adjust the character view and its categories in place and raise change events for
' listeners.
Option Strict On
Option Explicit On
Option Compare Binary

<Serializable()> _
Public Class TraitViewport

    '' Event raised when the category list of base type has changed
    Public Event LibraryViewportChanged(ByVal sender As TraitViewport)

    Public Event CharacterViewportChanged(ByVal sender As TraitViewport)

    Public Event LibraryCategoriesChanged(ByVal sender As TraitViewport)

    Public Event CharacterCategoriesChanged(ByVal sender As TraitViewport)

    Public Event CombinedCategoriesChanged(ByVal sender As TraitViewport)

    ''' <summary>
    ''' Declared WithEvents so a criteria change on the assigned definition rebuilds the lists
    ''' through MyDefinitionCriteriaChanged; reassigning the field moves that handler to the new
    ''' definition.
    ''' </summary>
    Private WithEvents MyDefinition As TraitViewportDefinition

    Private MyDisplay As TraitViewportDisplay

    Private MyParent As GCACharacter


    ''' <summary>
    ''' Unfiltered traits of the definition's type, fetched by SetLists; the filtered lists and
    ''' category sets below are rebuilt from these.
    ''' </summary>
    Private MyBaseSystemList As SortedSystemTraitCollection
    Private MySystemList As SortedSystemTraitCollection

    Private MyBaseCharacterList As SortedTraitCollection
    Private MyCharacterList As SortedTraitCollection

    ''' <summary>
    ''' Category sets are keyed by the item type's text followed by the lowercased category name, as
    ''' built in the rebuild methods.
    ''' </summary>
    Private MySystemCats As SortedCatCollection
    Private MyCharacterCats As SortedCatCollection

    '' collection of all categories used by either system or character traits.
    Private MyCombinedCats As SortedCatCollection


    Public Property Definition() As TraitViewportDefinition
        Get
            Return MyDefinition
        End Get
        Set(ByVal value As TraitViewportDefinition)
            MyDefinition = value
            ' Assigning the field raises no CriteriaChanged, so the handler is called directly to
            ' rebuild for the new definition.
            MyDefinitionCriteriaChanged()
        End Set
    End Property

    Public Property Display() As TraitViewportDisplay
        Get
            Return MyDisplay
        End Get
        Set(ByVal value As TraitViewportDisplay)
            MyDisplay = value
        End Set
    End Property


    Public Property Parent() As GCACharacter
        Get
            Return MyParent
        End Get
        Set(ByVal value As GCACharacter)
            MyParent = value
            ' Both Parent and Definition must be set before anything is built; SetLists returns
            ' quietly until then, whichever is assigned first.
            SetLists()
        End Set
    End Property


    Public ReadOnly Property CharacterList() As SortedTraitCollection
        Get
            Return MyCharacterList
        End Get
    End Property

    '' Return the master system list.
    Public ReadOnly Property SystemList() As SortedSystemTraitCollection
        Get
            Return MySystemList
        End Get
    End Property


    Public ReadOnly Property CharacterCats() As SortedCatCollection
        Get
            Return MyCharacterCats
        End Get
    End Property

    Public ReadOnly Property SystemCats() As SortedCatCollection
        Get
            Return MySystemCats
        End Get
    End Property

    Public ReadOnly Property CombinedCats() As SortedCatCollection
        Get
            Return MyCombinedCats
        End Get
    End Property

    Public ReadOnly Property CollectionKey() As String
        Get
            If MyDefinition Is Nothing Then Return Nothing
            Return MyDefinition.CollectionKey
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            If MyDefinition Is Nothing Then Return Nothing
            Return MyDefinition.Name
        End Get
    End Property

    Private Sub MyDefinitionCriteriaChanged() Handles MyDefinition.CriteriaChanged
        SetLists()
    End Sub


    ''' <summary>
    ''' Returns Nothing while no definition is assigned.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    Private Sub SetLists()
        ' Returns without touching any list if parent or definition is missing or the type is
        ' Other, so lists from an earlier build stay in place.
        If MyParent Is Nothing Then Exit Sub
        If MyDefinition Is Nothing Then Exit Sub
        If MyDefinition.TraitType = GCA5Engine.TraitTypes.Other Then Exit Sub

        ' Both base lists are fetched by the definition's trait type, one from the parent's
        ' library and one from the parent itself.
        MyBaseSystemList = MyParent.Library.ItemsByType(CInt(MyDefinition.TraitType))
        MyBaseCharacterList = MyParent.ItemsByType(CInt(MyDefinition.TraitType))

        RebuildLists()

    End Sub

    Public Sub RebuildLists()
        ' The library rebuild must run first: it creates a fresh combined category set, and the
        ' character rebuild only adds to that set.
        RebuildLibraryList()
        RebuildCharacterList()
    End Sub

    '' Rebuild the system list of the container
    Public Sub RebuildLibraryList()
        Dim CatsArray() As String

        Dim CatKey As String
        Dim Cat As Category
        Dim s As SystemTrait

        Dim i As Integer

        ' Relies on MyBaseSystemList having been set by SetLists.
        If MyDefinition Is Nothing Then Exit Sub
        If MyParent Is Nothing Then Exit Sub

        MySystemList = New SortedSystemTraitCollection
        MySystemCats = New SortedCatCollection
        ' The combined set is reset only here, so calling RebuildCharacterList on its own keeps
        ' merging into the existing combined set.
        MyCombinedCats = New SortedCatCollection


        For Each s In MyBaseSystemList
            'If item meets outer criteria
            If MyDefinition.CriteriaMet(s) Then

                MySystemList.Add(s)

                ' Category names come from the trait's comma-separated Category text; each becomes
                ' a key of item type text plus lowercased name, so Combat becomes the type text
                ' followed by combat, which is looked up in the library's categories.
                CatsArray = ParseArray(s.Category, ",", ParserMatch.None)
                For i = 1 To UBound(CatsArray)
                    'get the category key
                    CatKey = s.ItemType & CatsArray(i).ToLower

                    Cat = MyParent.Library.Cats.Item(CatKey)
                    ' Names with no matching library category are skipped; the Contains checks
                    ' keep each category once in each set.
                    If Not Cat Is Nothing Then
                        If Not MySystemCats.Contains(Cat.CollectionKey) Then
                            MySystemCats.Add(Cat)
                        End If

                        If Not MyCombinedCats.Contains(Cat.CollectionKey) Then
                            MyCombinedCats.Add(Cat)
                        End If
                    End If
                Next
            End If
        Next

        ' Only the viewport event is raised here; the category events are not.
        RaiseEvent LibraryViewportChanged(Me)

    End Sub

    Public Sub RebuildCharacterList()
        Dim CatsArray() As String

        Dim CatKey As String
        Dim Cat As Category

        Dim t As GCATrait

        Dim i As Integer

        If MyDefinition Is Nothing Then Exit Sub
        If MyParent Is Nothing Then Exit Sub

        MyCharacterList = New SortedTraitCollection

        MyCharacterCats = New SortedCatCollection

        For Each t In MyBaseCharacterList
            'If item meets outer criteria
            If MyDefinition.CriteriaMet(t) Then
                MyCharacterList.Add(t)

                ' Character traits take their categories from the cat tag rather than a Category
                ' property, but are still resolved through the library's category table.
                CatsArray = ParseArray(t.TagItem("cat"), ",", ParserMatch.None)
                For i = 1 To UBound(CatsArray)
                    'get the category key
                    CatKey = CStr(t.ItemType) & CatsArray(i).ToLower

                    Cat = MyParent.Library.Cats.Item(CatKey)
                    If Not Cat Is Nothing Then
                        If Not MyCharacterCats.Contains(Cat.CollectionKey) Then
                            MyCharacterCats.Add(Cat)
                        End If

                        If Not MyCombinedCats.Contains(Cat.CollectionKey) Then
                            MyCombinedCats.Add(Cat)
                        End If
                    End If
                Next
            End If
        Next

        RaiseEvent CharacterViewportChanged(Me)

    End Sub

    Public Function Contains(ByVal Trait As GCATrait) As Boolean
        ' Checks only the character view, by collection key; the list exists only after a rebuild
        ' has run.
        Return MyCharacterList.Contains(Trait.CollectionKey)
    End Function

    ''' <summary>
    ''' Adds a trait to the character view without testing the definition's criteria, and ignores a
    ''' trait whose key is already present. The list event fires before categories are merged, so
    ''' handlers see the new trait but not yet its categories.
    ''' </summary>
    Public Sub Add(ByVal Trait As GCATrait)
        Dim CatsArray() As String
        Dim CatKey As String
        Dim Cat As Category

        Dim SystemCatAdded As Boolean = False
        Dim CharacterCatAdded As Boolean = False


        If MyCharacterList.Contains(Trait.CollectionKey) Then Exit Sub

        MyCharacterList.Add(Trait)

        RaiseEvent CharacterViewportChanged(Me)

        CatsArray = ParseArray(Trait.TagItem("cat"), ",", ParserMatch.None)
        For i As Integer = 1 To UBound(CatsArray)
            'get the category key
            CatKey = CStr(Trait.ItemType) & CatsArray(i).ToLower

            Cat = MyParent.Library.Cats.Item(CatKey)
            If Not Cat Is Nothing Then
                If Not MyCharacterCats.Contains(Cat.CollectionKey) Then
                    MyCharacterCats.Add(Cat)
                    ' SystemCatAdded records a new character category and CharacterCatAdded a new
                    ' combined category, so each category event fires at most once per call.
                    SystemCatAdded = True
                End If

                If Not MyCombinedCats.Contains(Cat.CollectionKey) Then
                    MyCombinedCats.Add(Cat)
                    CharacterCatAdded = True
                End If

            End If
        Next

        If SystemCatAdded Then
            RaiseEvent CharacterCategoriesChanged(Me)
        End If

        If CharacterCatAdded Then
            RaiseEvent CombinedCategoriesChanged(Me)
        End If

    End Sub

    ''' <summary>
    ''' Removes a trait from the character view and drops any of its categories that no remaining
    ''' character trait still uses.
    ''' </summary>
    Public Sub Remove(ByVal Trait As GCATrait)
        Dim CatsArray() As String
        Dim CatKey As String

        Dim TestItem As GCATrait

        Dim AtLeastOneMatch As Boolean

        Dim SystemCatRemoved As Boolean = False
        Dim CharacterCatRemoved As Boolean = False

        If Not MyCharacterList.Contains(Trait.CollectionKey) Then Exit Sub

        MyCharacterList.Remove(Trait.CollectionKey)

        RaiseEvent CharacterViewportChanged(Me)


        'We need to look at all the categories of the removed item
        CatsArray = ParseArray(Trait.TagItem("cat"), ",", ParserMatch.None)
        For i As Integer = 1 To UBound(CatsArray)
            ' Here the key is the bare lowercased name, because InCat tests it against the other
            ' traits' cat tags; the item type is prefixed only once the category is to be removed.
            CatKey = CatsArray(i).ToLower

            If CatKey <> "" Then
                'search for at least some item with this category
                AtLeastOneMatch = False
                For Each TestItem In MyCharacterList
                    If InCat(CatKey, TestItem.TagItem("cat")) Then
                        AtLeastOneMatch = True
                        Exit For
                    End If
                Next

                'If there are no matches
                If AtLeastOneMatch = False Then
                    'Remove the category
                    CatKey = Trait.ItemType & CatKey
                    If MyCharacterCats.Contains(CatKey) Then
                        MyCharacterCats.Remove(CatKey)
                        SystemCatRemoved = True
                    End If
                    ' A category still used by library traits stays in the combined set, since
                    ' that set holds the categories of both views.
                    If Not MySystemCats.Contains(CatKey) AndAlso MyCombinedCats.Contains(CatKey) Then
                        MyCombinedCats.Remove(CatKey)
                        CharacterCatRemoved = True
                    End If
                End If
            End If
        Next

        If SystemCatRemoved Then
            RaiseEvent CharacterCategoriesChanged(Me)
        End If

        If CharacterCatRemoved Then
            RaiseEvent CombinedCategoriesChanged(Me)
        End If

    End Sub


    '' Duplicate this trait field controller, creating a copy for external
    '' use.
    Public Function Duplicate() As TraitViewport
        ' Parent is set before Definition, so the first assignment exits SetLists early and the
        ' lists are built once, when the copied definition is assigned.
        Dim Output As New TraitViewport

        Output.Parent = Parent

        'Create a copy of the definition
        Dim d As New TraitViewportDefinition
        ' A new definition receives this one's settings, so later criteria changes on the
        ' duplicate rebuild only the duplicate.
        Definition.CopyTo(d)
        Output.Definition = d

        'Create a copy of the display
        Dim w As New TraitViewportDisplay
        Display.CopyTo(w)
        Output.Display = w

        Return Output

    End Function

End Class
