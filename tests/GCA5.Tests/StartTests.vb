Imports GCA5Engine
Imports Xunit

''' <summary>
''' xUnit runs the classes of the "Main window" collection one at a time, so these tests never drive
''' the window at the same moment as another class's tests.
''' </summary>
<Collection("Main window")>
Public Class StartTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    ''' <summary>
    ''' xUnit builds this class anew for each Fact, so W.Reset runs before every test, and Sys is
    ''' fetched after the reset.
    ''' </summary>
    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        W.Reset()
        Sys = CType(W.Value("Sys"), GCASystem)
    End Sub

    <Fact>
    Public Sub StartCreatesFoldersCopiesLibraryAndOpensNewCharacter()
        Assert.True(W.Run(Function() W.Form.Visible))
        Assert.True(IO.Directory.Exists(W.Folder & "docs/characters"))
        Assert.True(IO.File.Exists(W.Folder & "docs/libraries/default.gds"))
        Assert.True(W.Run(Function() Sys.Characters.Count) >= 1)
        ' The library path uses backslashes while the folder checks above use forward slashes;
        ' Contains matches the tail whatever folder prefix the name carries.
        Assert.Contains("docs\libraries\default.gds", W.Run(Function() Sys.Characters(0).Library.Name))
    End Sub

    ''' <summary>
    ''' Writes the first character to Folder &amp; Name &amp; ".gca5" and returns that path, giving
    ''' the open tests a real file to load.
    ''' </summary>
    Private Function SavedCharacter(ByVal Name As String) As String
        Dim File = W.Folder & Name & ".gca5"
        W.Run(Sub() Sys.Characters(0).FileWriteGCA5(File, False))
        Return File
    End Function

    ''' <summary>
    ''' The open tests assert that a file they open ends up as the last character in the list.
    ''' </summary>
    Private Function LastFileName() As String
        Return W.Run(Function() Sys.Characters(Sys.Characters.Count - 1).FileName)
    End Function

    <Fact>
    Public Sub CommandLineFileOpens()
        Dim File = SavedCharacter("cmdline")
        ' Called by name with the path, as the program handles a file given on its command line.
        W.Call("HandleCommandLineItem", File)
        Assert.Equal(File, LastFileName())
    End Sub

    <Fact>
    Public Sub DroppedFileOpens()
        Dim File = SavedCharacter("dropped")
        ' Also after File → Save as Template was cancelled.
        W.Run(Sub() W.Form.menuFileSaveAsTemplate.PerformClick())
        ' FileDrop data holds an array of paths, which is how a file dropped from the shell
        ' arrives.
        Dim Drop As New DataObject(DataFormats.FileDrop, New String() {File})
        W.Call("frmMain_DragDrop", W.Form, New DragEventArgs(Drop, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal(File, LastFileName())
    End Sub

    <Fact>
    Public Sub DisplayToolbarSwitchesTheFourViews()
        Dim F = W.Form
        W.Run(Sub() F.toolbitCompactMode.PerformClick())
        ' Compact view is tab 0, Classic 1, Sheet 2 and Console 3, as the asserts below check in
        ' turn.
        Assert.Equal(0, W.Run(Function() F.tabUserView.SelectedIndex))
        ' Counts distinct box types, so two boxes of one type count once: eight different kinds
        ' must be shown.
        Assert.Equal(8, W.Run(Function() F.flowUnified.Controls.OfType(Of GCA5.Interfaces.IUnifiedViewBox)().Select(Function(b) b.GetType()).Distinct().Count()))
        ' With a library category the character lacks, the classic lists show a warning strip; its
        ' docked labels take its height (they once reset it without end: the window hung).
        Dim Cats = Sys.CurChar.Cats
        ' An empty category collection leaves every library category missing from the character;
        ' InitCombinedCatList rebuilds the combined list from it, and the originals are put back
        ' further down.
        W.Run(Sub()
                  Sys.CurChar.Cats = New SortedCatCollection
                  Sys.CurChar.InitCombinedCatList()
                  F.toolbitClassicMode.PerformClick()
              End Sub)
        Assert.Equal(1, W.Run(Function() F.tabUserView.SelectedIndex))
        Assert.True(W.Run(Function() F.usrTraits.Parent Is F.tabTraits.SelectedTab), "classic lists")
        Dim Strip = F.usrTraits.pnlWarning
        ' Once the window has handled its pending events (under load the labels' own heights show until then).
        Assert.True(W.Run(Function()
                              Application.DoEvents()
                              ' All is True on an empty Controls collection, so a strip with no
                              ' labels passes on Visible alone.
                              Return Strip.Visible AndAlso Strip.Controls.Cast(Of Control).All(Function(l) l.Height = Strip.Height)
                          End Function), "warning strip")
        W.Run(Sub()
                  Sys.CurChar.Cats = Cats
                  Sys.CurChar.InitCombinedCatList()
              End Sub)
        W.Run(Sub() F.toolbitSheetMode.PerformClick())
        Assert.Equal(2, W.Run(Function() F.tabUserView.SelectedIndex))
        ' The pane shows the document the shipped print-sheet plugin drew.
        Dim Doc = CType(W.Value("ActivePrintDocument"), C1.C1Preview.C1PrintDocument)
        Assert.True(W.Run(Function() F.SheetViewPane.Visible AndAlso F.SheetViewPane.Document Is Doc), "sheet pane")
        Assert.NotEmpty(W.Run(Function() Doc.Pages))
        W.Run(Sub() F.toolbitConsoleMode.PerformClick())
        Assert.Equal(3, W.Run(Function() F.tabUserView.SelectedIndex))
        ' One card a character.
        Assert.Equal(W.Run(Function() Sys.Characters.Count), W.Run(Function() Cards(F.partyDisplay)))
        ' Returns to Compact view, where the test began.
        W.Run(Sub() F.toolbitCompactMode.PerformClick())
    End Sub

    <Fact>
    Public Sub ProtectionBoxShowsItsNoArmorRowAndTakesTheMouseWithNoCharacter()
        ' A new character wears nothing: the armor list holds the row that says so, a row high.
        Dim Shown = W.Run(Function()
                              W.Form.CharacterNew(False)
                              Dim L = W.Form.flowUnified.Controls.OfType(Of GCA5.BoxProtectionShell_Plugin).First.usrProtectionBox.lstArmor
                              ' Count and height are packed into one string so a failing assert
                              ' shows both.
                              Return L.Items.Count & " row, " & (L.ClientSize.Height > 0)
                          End Function)
        Assert.Equal("1 row, True", Shown)
        ' With no character, as before one is opened, the mouse moves over the box.
        W.Run(Sub() GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(New GCA5.BoxProtection, {New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0)}))
    End Sub

    <Fact>
    Public Sub HiddenSystemColorsExplainerIsSavedAndReadBack()
        ' Read is a separate ConfigUI and the shared flag is set False before reading, so a True
        ' can only have come back through the saved settings.
        Dim Prefs = CType(W.Value("MyUserSettings"), SettingsManager), Read As New GCA5.ConfigUI
        W.Run(Sub()
                  GCA5.UIConfig.HideSystemColorsExplainer = True
                  GCA5.UIConfig.SaveSettings("DisplayConfig", Prefs)
                  GCA5.UIConfig.HideSystemColorsExplainer = False
                  Read.ReadSettings("DisplayConfig", Prefs)
              End Sub)
        Assert.True(Read.HideSystemColorsExplainer)
    End Sub

    Private Function All(ByVal C As Control) As IEnumerable(Of Control)
        ' Yields every descendant, each control just before its own children.
        Return C.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(All(k)))
    End Function

    Private Function Cards(ByVal Parent As Control) As Integer
        ' A character block counts 1 and is not searched further; any other control counts the
        ' blocks beneath it, and a leaf counts 0.
        Return Parent.Controls.Cast(Of Control)().Sum(Function(c) If(TypeOf c Is GCA5.PartyConsoleCharacterBlock, 1, Cards(c)))
    End Function

    <Fact>
    Public Sub LibraryAddAndLevelEditUpdateStatusPoints()
        Dim F = W.Form
        Dim Pane = F.usrCompactViewLibraryList
        W.Run(Sub()
                  F.toolbitCompactMode.PerformClick()
                  Pane.TraitList = TraitTypes.Advantages
                  ' Clearing the selection first makes Keen Eye the only trait the Add button
                  ' takes.
                  Pane.lstBox.SelectedItems.Clear()
                  Pane.lstBox.SelectedItem = Pane.lstBox.Items.Cast(Of SystemTrait)().First(Function(t) t.Name = "Keen Eye")
              End Sub)
        Dim Before = W.Run(Function() F.statusTotal.Text)
        W.Run(Sub() Pane.btnAddTraits.PerformClick())
        ' The Total text minus its prefix is added to 5 as a number: "Total: 100" expects "Total:
        ' 105" once Keen Eye is added.
        Assert.Equal(Before.Replace("Total: ", "") + 5, CInt(W.Run(Function() F.statusTotal.Text).Replace("Total: ", "")))
        ' Its row selected in the trait list, the character toolbar's increment raises its level.
        W.Run(Sub()
                  Dim T = Sys.CurChar.ItemsByName("Keen Eye", TraitTypes.Advantages)(1)
                  ' Finds whichever list box, in any view, shows a row for this trait.
                  Dim Box = All(F).OfType(Of ListBox).First(Function(l) l.Items.OfType(Of RefField).Any(Function(r) r.Data Is T))
                  Box.ClearSelected()
                  Box.SelectedItem = Box.Items.OfType(Of RefField).First(Function(r) r.Data Is T)
                  F.toolbitIncrement.PerformClick()
              End Sub)
        ' Errors recorded by the fixture would mean the increment failed even if the total
        ' happened to match.
        Assert.Empty(W.Errors)
        ' One increment adds another 5, so 100 before now expects 110.
        Assert.Equal(Before.Replace("Total: ", "") + 10, CInt(W.Run(Function() F.statusTotal.Text).Replace("Total: ", "")))
    End Sub

    <Fact>
    Public Sub ClosingSavesSettingsAndSession()
        Dim AppData = modConstants.EngineConfig.BaseAppDataFolder
        ' Both files are deleted so the asserts at the end can only see what this close attempt
        ' wrote.
        IO.File.Delete(AppData & "gca5.prefs")
        IO.File.Delete(AppData & "session.gca5party")
        ' A changed character asks to be saved; Cancel (the fixture's answer) keeps the window open.
        W.Run(Sub() Sys.CurChar.Dirty(TraitTypes.Advantages) = True)
        Dim ErrorCount = W.Errors.Count
        W.Run(Sub()
                  ' The close is tried from Console view; the Compact click after the cancelled
                  ' close shows the window still answers.
                  W.Form.toolbitConsoleMode.PerformClick()
                  W.Form.Close()
                  W.Form.toolbitCompactMode.PerformClick()
              End Sub)
        ' W.Dialogs records each prompt's text; the last must be the save question.
        Assert.Equal("Save changes?", W.Dialogs.Last())
        Assert.Equal(ErrorCount, W.Errors.Count)
        Assert.True(W.Run(Function() W.Form.Visible))
        ' The prefs file names the session file, which must exist too.
        Assert.Contains("session.gca5party", IO.File.ReadAllText(AppData & "gca5.prefs"))
        Assert.True(IO.File.Exists(AppData & "session.gca5party"))
    End Sub
End Class
