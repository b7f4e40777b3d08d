' Party files (Party → Save, File → Open of the file) and a file that is no character,
' through frmMain's own handlers as the program joins them.
Imports GCA5Engine
Imports Xunit

<Collection("Main window")>
Public Class PartyFileTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        W.Reset()
        Sys = CType(W.Value("Sys"), GCASystem)
    End Sub

    <Fact>
    Public Sub SavedPartyFileReopensWithEachCharactersCardAndHistory()
        Dim Party = W.Folder & "party.gca5party", Console = CType(W.Value("MyConsoleManager"), GMConsoleManager), First As GCACharacter = Nothing
        W.Run(Sub()
                  ' A log entry on a new character's card in the Party view; then a new character
                  ' that the Party view never showed.
                  W.Form.CharacterNew(False)
                  First = Sys.CurChar
                  W.Form.toolbitConsoleMode.PerformClick()
                  Console.Cards.Cast(Of GMConsoleContainer).First(Function(c) c.Character Is First).ApplyAdjustment(New GMConsoleAdjustment With {.HPminus = -3})
                  W.Form.toolbitCompactMode.PerformClick()
                  W.Form.CharacterNew(False)
                  For i = 0 To Sys.Characters.Count - 1
                      If Sys.Characters(i).FileName = "" Then Sys.Characters(i).FileName = W.Folder & "member" & i & ".gca5"
                  Next
                  W.Form.CharacterSaveAll()
              End Sub)
        ' Party → Save: the save dialog is answered with the party file.
        Dim Before = W.DialogAction
        W.DialogAction = Sub(F)
                             Dim All As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
                             All(F).OfType(Of ComboBox).First(Function(c) c.Text = "Unnamed").Text = Party
                             All(F).OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                         End Sub
        W.Run(Sub() W.Form.mnuPartySave.PerformClick())
        W.DialogAction = Before
        ' A file open twice (as an earlier test may leave it) has one card: cards are keyed by file.
        Dim Names = W.Run(Function() Sys.Characters.Cast(Of GCACharacter).Select(Function(c) c.FileName).Distinct.ToList)
        W.Run(Sub() W.Form.CharacterCloseAll())
        W.Call("LoadCharacterFilesNEW", New Collection From {Party}, False, False)
        ' Each character is back with its card; the first new one's card with its entry.
        Dim Cards = W.Run(Function() Console.Cards.Cast(Of GMConsoleContainer).Where(Function(c) c.Character IsNot Nothing).ToList)
        Assert.Equal(Names, Cards.Select(Function(c) c.Character.FileName).ToList)
        Assert.Equal(-3, Cards.Where(Function(c) c.Character.FileName = First.FileName).Single.Adjustments.Cast(Of GMConsoleAdjustment).Single.HPminus)
    End Sub

    <Fact>
    Public Sub TextFileNamedGca5IsReportedOnceAndOpensNoTab()
        Dim File = W.Folder & "x.gca5", Tabs = W.Run(Function() W.Form.tabCharacters.TabPages.Count), Shown = W.Run(Function() W.Dialogs.Count)
        IO.File.WriteAllText(File, "just some text")
        ' A library question would be answered: load it on the current library.
        W.DialogAction = Sub(F)
                             If TypeOf F Is GCA5.frmCharLibNotFound Then CType(F, GCA5.frmCharLibNotFound).btnOK.PerformClick() Else F.DialogResult = DialogResult.Cancel
                         End Sub
        W.Call("LoadCharacterFilesNEW", New Collection From {File}, False, False)
        Assert.Equal(Tabs, W.Run(Function() W.Form.tabCharacters.TabPages.Count))
        Assert.Single(W.Run(Function() W.Dialogs.Skip(Shown).ToList))
    End Sub
End Class
