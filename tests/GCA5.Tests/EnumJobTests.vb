' Jobs that run through the enum values of 004's Enums.vb and the engine's Enums.vb, through the program's own code.
Imports GCA5
Imports GCA5Engine
Imports Xunit

<Collection("Main window")>
Public Class EnumJobTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        W.Reset()
        Sys = CType(W.Value("Sys"), GCASystem)
    End Sub

    <Fact>
    Public Sub PartyCardAttackModesListRangedWeaponsUnderRangedAttacks()
        Dim Console = CType(W.Value("MyConsoleManager"), GMConsoleManager)
        Dim Before = W.DialogAction
        ' The card designer (card options → Open Card Designer): include the attack modes, OK.
        W.DialogAction = Sub(F)
                             Dim D = TryCast(F, frmPartyConsoleBlockDesigner)
                             If D Is Nothing Then Before(F) : Exit Sub
                             D.chkAttackModes.Checked = True
                             D.btnOK.PerformClick()
                         End Sub
        Dim Listed = W.Run(Function()
                               W.Form.CharacterNew(False)
                               Dim L = Sys.CurChar.Library
                               W.Form.AddLibraryItemsToCharacter(New Collection From {L.Items(L.ItemPositionByNameAndExt("Hunting Knife", TraitTypes.Equipment, 0)), L.Items(L.ItemPositionByNameAndExt("Short Bow", TraitTypes.Equipment, 0))})
                               W.Form.toolbitConsoleMode.PerformClick()
                               Dim Card = CType(Console.Cards.Cast(Of GMConsoleContainer).First(Function(c) c.Character Is Sys.CurChar).CurrentControl, PartyConsoleCharacterBlock)
                               Card.OpenCardDesignerToolStripMenuItem.PerformClick()
                               ' The names a list holds, and whether the list shows in its box on the card, not off it.
                               Dim Names = Function(B As BoxAttackModes_Plugin) String.Join(",", B.lstBox.Items.Cast(Of Object).Select(Function(f) CType(CType(f, DisplayFieldCompound).Data, GCATrait).Name).Distinct) & If(B.lstBox.PointToScreen(Point.Empty) = B.pnlSurface.PointToScreen(B.lstBox.Location), "", " (off the card)")
                               Return Names(Card.AttacksBlock.boxMeleeAttacks) & "/" & Names(Card.AttacksBlock.boxRangedAttacks)
                           End Function)
        W.DialogAction = Before
        Assert.Equal("Hunting Knife/Short Bow", Listed)
    End Sub
End Class
