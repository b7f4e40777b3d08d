Imports Xunit
Imports GCA5Engine

Public Class JobTests
    <Fact>
    Public Sub LibraryLoadsAndListsTraitsByType()
        Dim L As GCALibrary = Sys().AddLibrary(Folder & "libraries\default.gds")
        Assert.Equal(0, L.ErrorState)
        Dim Names As New List(Of String)
        For Each T As SystemTrait In L.ItemsByType(TraitTypes.Skills)
            Names.Add(T.Name)
        Next
        Assert.Contains("Bow", Names)
        Assert.Contains("Dodge", L.ItemsByType(TraitTypes.Stats).Cast(Of SystemTrait).Select(Function(t) t.Name))
        For Each Type As TraitTypes In {TraitTypes.Ads, TraitTypes.Perks, TraitTypes.Disads, TraitTypes.Quirks, TraitTypes.Spells, TraitTypes.Equipment, TraitTypes.Packages}
            Assert.True(L.ItemsByType(Type).Count > 0, Type.ToString)
        Next
    End Sub
End Class
