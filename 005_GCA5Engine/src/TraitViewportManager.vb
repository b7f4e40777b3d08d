''' <summary>
''' The trait viewports of a character, one per viewport definition of its library. Traits are
''' added to, kept in and removed from each viewport whose criteria they meet.
''' </summary>
<Serializable()> Public Class TraitViewportManager

    Private MyOwner As GCACharacter
    Private MyViewports As New Collection

    Public Sub New(ByVal Owner As GCACharacter)
        MyOwner = Owner
    End Sub

    ''' <summary>
    ''' Builds a viewport for each library definition not yet present; without KeepExisting the
    ''' current viewports are dropped first.
    ''' </summary>
    Public Sub InitActiveTraitViewports(ByVal KeepExisting As Boolean)
        Dim NewViewport As TraitViewport
        Dim NewDefinition As TraitViewportDefinition

        If Not KeepExisting Then MyViewports = New Collection
        If MyOwner.Library Is Nothing OrElse MyOwner.Library.ViewportDefinitions Is Nothing Then Exit Sub
        For Each Definition As TraitViewportDefinition In MyOwner.Library.ViewportDefinitions
            If MyViewports.Contains(Definition.CollectionKey) Then Continue For
            NewViewport = New TraitViewport
            NewViewport.Parent = MyOwner
            NewViewport.Display = New TraitViewportDisplay
            NewDefinition = New TraitViewportDefinition
            Definition.CopyTo(NewDefinition)
            NewViewport.Definition = NewDefinition
            MyViewports.Add(NewViewport, Definition.CollectionKey)
        Next
    End Sub

    Public Sub AddItemToViewports(ByVal Trait As GCATrait)
        For Each Viewport As TraitViewport In MyViewports
            If Viewport.CharacterList Is Nothing Then Continue For
            If Viewport.Definition.CriteriaMet(Trait) Then Viewport.Add(Trait)
        Next
    End Sub

    ''' <summary>
    ''' After a trait changes: it joins the viewports whose criteria it now meets and leaves the
    ''' others.
    ''' </summary>
    Public Sub UpdateItemViewports(ByVal Trait As GCATrait)
        For Each Viewport As TraitViewport In MyViewports
            If Viewport.CharacterList Is Nothing Then Continue For
            If Viewport.Definition.CriteriaMet(Trait) Then
                Viewport.Add(Trait)
            Else
                Viewport.Remove(Trait)
            End If
        Next
    End Sub

    Public Sub RemoveItemFromViewports(ByVal Trait As GCATrait)
        For Each Viewport As TraitViewport In MyViewports
            If Viewport.CharacterList Is Nothing Then Continue For
            Viewport.Remove(Trait)
        Next
    End Sub

End Class
