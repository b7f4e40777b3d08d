Imports GCA5Engine
Imports Xunit

' One test per menu and toolbar of frmMain: each clicks the items (PerformClick) on the window as the
' program made it and checks what they did. The fixture ends each modal dialog they open; a message
' filter notes the caption of each window that appears, so an item whose job is a dialog is checked
' by its caption.
<Collection("Main window")>
Public Class MenuTests
    Implements IMessageFilter
    ''' <summary>
    ''' The shared fixture; every read or change of the form, its engine objects or the W.Dialogs
    ''' list goes through W.Run, so it happens on the window's thread.
    ''' </summary>
    Private ReadOnly W As MainWindow
    ''' <summary>
    ''' Seen collects captions as "|a|b|", so a test can match a whole caption by looking for "|"
    ''' &amp; caption. Before is the list of forms open before an action, so that only windows the
    ''' action brings up are noted. PreFilterMessage and Act share both fields, and both use them on
    ''' the window's thread.
    ''' </summary>
    Private Seen As String, Before As List(Of Form)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the Reset below runs before every test in this
    ''' class.
    ''' </summary>
    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        W.Reset()
        ' The floater stays closed, as if the user had closed it: while it shows, the edit dialog
        ' doesn't come up under Mono.
        W.Form.WindowsConfig.FloaterClosed = True
        ' The ?. skips the Hide when no floater exists yet. The Hide runs on the window's thread.
        W.Run(Sub() W.Form.floater?.Hide())
    End Sub

    ''' <summary>
    ''' Registered only while Act runs its action. It sees each message the thread dispatches,
    ''' including messages pumped by a modal dialog's own loop, so a dialog that opens and is
    ''' answered before the action returns still gets its caption noted. Returning False lets every
    ''' message go on as usual.
    ''' </summary>
    Private Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements IMessageFilter.PreFilterMessage
        ' TopLevelControl turns a child control into its form. A handle that belongs to no control
        ' gives Nothing from FromHandle, so F stays Nothing.
        Dim F = TryCast(Control.FromHandle(m.HWnd)?.TopLevelControl, Form)
        ' Each caption is added once and only for new forms. For example, with Seen "|Edit|",
        ' another message from the Edit dialog adds nothing, while a form captioned "Ed" is still
        ' added because "|Ed|" is not in Seen.
        If F IsNot Nothing AndAlso Not Before.Contains(F) AndAlso Not Seen.Contains("|" & F.Text & "|") Then Seen &= F.Text & "|"
        Return False
    End Function

    ''' <summary>Clicks the items; returns "|caption|...|" of the windows they showed.</summary>
    Private Function Click(ParamArray Names() As String) As String
        ' The items are looked up through W.Value (any field of frmMain) before the click. All of
        ' them are then clicked in one W.Run, in the order given.
        Dim Items = Names.Select(Function(n) CType(W.Value(n), ToolStripItem)).ToArray
        Return Act(Sub() Array.ForEach(Items, Sub(I) I.PerformClick()))
    End Function

    ''' <summary>Runs the action on the window; the fixture ends each modal dialog it opens. Returns "|caption|...|" of the windows shown.</summary>
    Private Function Act(ByVal Action As Action) As String
        ' Cleared here, so the result covers only this action.
        Seen = "|"
        ' The number of modal dialogs the fixture had noted so far. The Skip below keeps only the
        ' ones it answered during this action.
        Dim Closed = W.Run(Function() W.Dialogs.Count)
        W.Run(Sub()
                  Before = Application.OpenForms.Cast(Of Form).ToList
                  ' The filter is registered only for the action, so messages from other tests'
                  ' steps are not noted.
                  Application.AddMessageFilter(Me)
                  Action()
                  Application.RemoveMessageFilter(Me)
                  ' Windows that are still visible afterwards (modeless ones such as Groups) are
                  ' added as well. A caption may then appear twice, which the Contains checks
                  ' allow.
                  For Each F In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso Not Before.Contains(x))
                      Seen &= F.Text & "|"
                  Next
              End Sub)
        ' The result joins both sources. For example, Seen "|Options|" plus one new dialog "Save
        ' As" gives "|Options|Save As|".
        Return Seen & String.Join("", W.Run(Function() W.Dialogs.Skip(Closed).ToArray).Select(Function(c) c & "|"))
    End Function

    ''' <summary>Checks that each item opens the window with that caption.</summary>
    Private Sub Opens(ByVal ParamArray ItemsAndCaptions() As String)
        ' The arguments come in pairs: an item name, then the caption it must show. An even count
        ' is needed.
        For i = 0 To ItemsAndCaptions.Length - 1 Step 2
            Dim Got = Click(ItemsAndCaptions(i))
            ' Only a "|" is put before the caption, so a window whose caption begins with the
            ' expected text also passes.
            Assert.True(Got.Contains("|" & ItemsAndCaptions(i + 1)), ItemsAndCaptions(i) & " showed " & Got)
        Next
    End Sub

    Private ReadOnly Property Sys As GCASystem
        Get
            ' Read again on each use, through W.Value on the window's thread; tests then use its
            ' members inside W.Run.
            Return CType(W.Value("Sys"), GCASystem)
        End Get
    End Property

    ''' <summary>Adds a trait of the shipped library as the library pane does and selects it.</summary>
    Private Function AddAndSelect(ByVal Name As String, ByVal Type As TraitTypes) As GCATrait
        ' Set inside Act's lambda on the window's thread and read after Act returns.
        Dim T As GCATrait = Nothing
        Act(Sub()
                Dim L = Sys.CurChar.Library
                ' The item is looked up in the character's library by name and trait type and
                ' added through the form's own method inside Act, so any dialog it raises is
                ' answered.
                T = W.Form.AddLibraryItemsToCharacter(New Collection From {L.Items(L.ItemPositionByNameAndExt(Name, Type, 0))})(1)
            End Sub)
        ' Selected so that the menu clicks that follow act on this trait.
        Pick(T)
        Return T
    End Function

    ''' <summary>Selects the trait's row in its trait list box, as a click on it does.</summary>
    Private Sub Pick(ByVal T As GCATrait)
        ' Set on the window's thread by the search and checked once W.Run returns.
        Dim Found = False
        W.Run(Sub()
                  ' A depth-first search of every control. In each ListBox, any row whose RefField
                  ' has T itself (reference equality) as its Data is selected, after
                  ' ClearSelected, so T is the only selected row in that box.
                  Dim Look As Action(Of Control) = Sub(c)
                                                       For Each k As Control In c.Controls
                                                           Dim L = TryCast(k, ListBox)
                                                           If L IsNot Nothing Then
                                                               For i = 0 To L.Items.Count - 1
                                                                   If TypeOf L.Items(i) Is RefField AndAlso CType(L.Items(i), RefField).Data Is T Then L.ClearSelected() : L.SetSelected(i, True) : Found = True
                                                               Next
                                                           End If
                                                           ' Recurses into every child, so lists nested at any
                                                           ' depth in panes or tabs are found.
                                                           Look(k)
                                                       Next
                                                   End Sub
                  Look(W.Form)
              End Sub)
        ' Fails when no list shows the trait, for example when the view has not listed it.
        Assert.True(Found, "no row shows " & T.Name)
    End Sub

    Private Function Tag(ByVal T As GCATrait, ByVal Name As String) As String
        ' The tag is read on the window's thread; the tests treat "" as an unset tag.
        Return W.Run(Function() T.TagItem(Name))
    End Function

    <Fact>
    Public Sub FileMenuNewSaveCloseOpen()
        ' The count before the test; each Close brings the count back to it, so later tests find
        ' the same number of characters.
        Dim Count = W.Run(Function() Sys.Characters.Count)
        Click("menuFileNew")
        Assert.Equal(Count + 1, W.Run(Function() Sys.Characters.Count))
        Dim File = W.Folder & "menu.gca5"
        W.Run(Sub()
                  Sys.CurChar.Name = "Menu Hero"
                  Sys.CurChar.FileName = File
              End Sub)
        Click("menuFileSave")
        Assert.True(IO.File.Exists(File))
        ' Deleting the saved file shows that Save All writes it again.
        IO.File.Delete(File)
        Click("menuFileSaveAll")
        Assert.True(IO.File.Exists(File))
        ' The default DialogAction answers each of these dialogs Cancel, so Save As and Open
        ' change nothing.
        Opens("menuFileSaveAs", "Save As", "menuFileOpen", "Open", "menuFileSaveAsTemplate", "Template Options", "mnuFileNewChoose", "Manage Your Library")
        Click("menuFileClose")
        Assert.Equal(Count, W.Run(Function() Sys.Characters.Count))
        ' Called through reflection with the file in a VB Collection; the loaded character must
        ' carry the saved name.
        W.Call("LoadCharacterFilesNEW", New Collection From {File}, False, False)
        Assert.Equal("Menu Hero", W.Run(Function() Sys.CurChar.Name))
        Assert.Equal(Count + 1, W.Run(Function() Sys.Characters.Count))
        ' Closed so the count returns to the baseline.
        Click("menuFileClose")
    End Sub

    <Fact>
    Public Sub FileMenuPrintPreviewExportExit()
        ' With the default sheet set (as Options' OK sets it), Print and Preview take it. With no printer
        ' here, each print (File, Preview's Print, the Sheet view's) writes the sheet's pages to PNG files;
        ' Export writes the party to the text file chosen.
        Dim Png = W.Folder & "print.png", Answered As New HashSet(Of Form)
        ' The fixture's timer calls this on the window's thread for every modal dialog it finds,
        ' possibly more than once while a nested dialog runs, which the Answered set guards
        ' against.
        W.DialogAction = Sub(f)
                             ' A dialog is seen again while a dialog it opens runs: each is answered once.
                             If Not Answered.Add(f) Then Exit Sub
                             ' The editable (DropDown-style) combo takes the file path, so the
                             ' print lands in Png.
                             If f.Text = "Print to File" Then f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Png
                             If f.Text.StartsWith("Print Preview") Then
                                 ' Clicks the first Button in the preview's second child control,
                                 ' then closes the preview with Cancel.
                                 f.Controls(1).Controls.OfType(Of Button).First.PerformClick()
                                 f.DialogResult = DialogResult.Cancel
                             Else
                                 ' Any other dialog is accepted. If AcceptButton is not a Button,
                                 ' the cast throws; the fixture then notes the exception and
                                 ' cancels the dialog.
                                 CType(f.AcceptButton, Button).PerformClick()
                             End If
                         End Sub
        ' The new character's name is later looked for in the export file's name and text.
        Click("menuFileNew")
        W.Run(Sub() Sys.CurChar.Name = "Printed")
        W.Run(Sub() CType(W.Value("EngineConfig"), ConfigEngine).DefaultPrintSheet = "Simple Text Sheet")
        ' Each entry holds one or more items separated by "|". The third switches to the Sheet
        ' view, prints from its preview and goes back to the Compact view.
        For Each Items In {"menuFilePrint", "menuFilePreview", "toolbitSheetMode|toolbitPreviewPrint|toolbitCompactMode"}
            Click(Items.Split("|"c))
            ' The Using releases the file before the Delete below.
            Using B As New Bitmap(Png)
                ' For i from 0 to 5999, x = 75 + 3 * (i Mod 100) runs over 75..372 and y = 75 + i
                ' \ 100 over 75..134. For example, i = 250 gives the pixel (225, 77). Any pixel
                ' with red below 128 counts as printed.
                Assert.True(Enumerable.Range(0, 6000).Any(Function(i) B.GetPixel(75 + 3 * (i Mod 100), 75 + i \ 100).R < 128), Items & " printed a blank page")
            End Using
            ' Deleted so the next entry must write its own file.
            IO.File.Delete(Png)
        Next
        Click("menuFileExport")
        Assert.Contains("Printed", IO.File.ReadAllText(W.Folder & "docs/Printed export.txt"))
        ' Set back to Cancel, so Exit's question is cancelled and the window stays.
        W.DialogAction = Sub(f) f.DialogResult = DialogResult.Cancel
        ' Adding a trait changes the character, which makes Exit ask.
        AddAndSelect("Alertness", TraitTypes.Advantage)
        ' Exit asks once about the changed character; the dialog's Cancel keeps the window and the character.
        Dim Count = W.Run(Function() Sys.Characters.Count), Asked = W.Run(Function() W.Dialogs.Count)
        Assert.Contains("|Save changes?|", Click("menuFileExit"))
        ' Exactly one dialog was answered since Asked.
        Assert.Single(W.Run(Function() W.Dialogs.Skip(Asked).ToList))
        Assert.True(W.Run(Function() W.Form.Visible))
        Assert.Equal(Count, W.Run(Function() Sys.Characters.Count))
    End Sub

    <Fact>
    Public Sub EditMenuActsOnFocusedTextBox()
        ' Finds the first enabled, editable TextBox in depth-first order, puts "Zed" in it and
        ' makes it the active control, so the Edit items act on it.
        Dim Box = W.Run(Function()
                            Dim Found As TextBox = Nothing
                            Dim Look As Action(Of Control) = Sub(c)
                                                                 For Each k As Control In c.Controls
                                                                     If Found Is Nothing AndAlso TypeOf k Is TextBox AndAlso k.Enabled AndAlso Not CType(k, TextBox).ReadOnly Then Found = k
                                                                     Look(k)
                                                                 Next
                                                             End Sub
                            Look(W.Form)
                            Found.Text = "Zed"
                            W.Form.ActiveControl = Found
                            Return Found
                        End Function)
        Click("SelectAllToolStripMenuItem")
        ' 3 is the length of "Zed".
        Assert.Equal(3, W.Run(Function() Box.SelectionLength))
        Click("menuEditCut")
        Assert.Equal("", W.Run(Function() Box.Text))
        ' Cut put "Zed" on the clipboard, so two pastes give "ZedZed".
        Click("menuEditPaste", "menuEditPaste")
        Assert.Equal("ZedZed", W.Run(Function() Box.Text))
        W.Run(Sub() Box.Select(0, 2))
        Click("menuEditCopy")
        ' The clipboard is read on the window's thread, which runs in the STA.
        Assert.Equal("Ze", W.Run(Function() Clipboard.GetText))
    End Sub

    ''' <summary>
    ''' Runs twice, once for the Traits menu and once for the right-click menu. The shared item
    ''' names are built by appending a suffix to Menu, for example "mnuTraits" &amp;
    ''' "HighlightYellow"; Modifiers and Delete are passed whole.
    ''' </summary>
    <Theory>
    <InlineData("Stubborn", "mnuTraits", "mnuTraitsModifiers", "mnuTraitsDelete")>
    <InlineData("Bad Temper", "mnuRightClick", "mnurightclickModifiers", "mnurightclickDelete")>
    Public Sub TraitsAndRightClickMenusActOnSelectedTraits(ByVal Name As String, ByVal Menu As String, ByVal Modifiers As String, ByVal Delete As String)
        Dim T = AddAndSelect(Name, TraitTypes.Disadvantage)
        Click(Menu & "HighlightYellow", Menu & "GMSheetOn", Menu & "ParentAddFlag", Menu & "BonusesOff")
        ' The three tags are joined with "|" so one assert checks them all.
        Assert.Equal("yellow|yes|yes", Tag(T, "highlight") & "|" & Tag(T, "gms") & "|" & Tag(T, "isparent"))
        ' Only the presence of the inactive tag is checked, not its value.
        Assert.NotEqual("", Tag(T, "inactive"))
        ' Selected again before each group of clicks, so they act on T whatever the earlier clicks
        ' did to the list.
        Pick(T)
        Click(Menu & "HighlightOff", Menu & "GMSheetOff", Menu & "ParentRemoveFlag", Menu & "BonusesOn")
        ' All four tags are cleared, giving "|||".
        Assert.Equal("|||", Tag(T, "highlight") & "|" & Tag(T, "gms") & "|" & Tag(T, "isparent") & "|" & Tag(T, "inactive"))
        Pick(T)
        Opens(Menu & "Edit", "Edit", Modifiers, "Modifiers")
        Pick(T)
        Dim Count = W.Run(Function() Sys.CurChar.Items.Count)
        ' Copy and Delete run in the same W.Run. The count drops by one, and the Paste below
        ' restores it.
        Click(Menu & "CopyTraits", Delete)
        Assert.Equal(Count - 1, W.Run(Function() Sys.CurChar.Items.Count))
        Click(Menu & "Paste")
        Assert.Equal(Count, W.Run(Function() Sys.CurChar.Items.Count))
    End Sub

    <Fact>
    Public Sub TraitsMenuDisablesComponentsAndConvertsTemplates()
        Dim Scout = AddAndSelect("Scout", TraitTypes.Templates)
        ' The component is found as the first trait whose "keep" tag equals the template's IDKey
        ' as a string.
        Dim Part = W.Run(Function() Sys.CurChar.Items.Cast(Of GCATrait).First(Function(t) t.TagItem("keep") = CStr(Scout.IDKey)))
        Pick(Part)
        Click("mnuRightClickComponentDisable")
        Assert.Equal("yes", Tag(Part, "disabled"))
        Pick(Part)
        Click("mnuRightClickComponentEnable")
        Assert.Equal("", Tag(Part, "disabled"))
        Pick(Scout)
        ' The Traits menu is clicked before its Convert item.
        Click("menuTraits", "mnuTraitsConvertTemplate")
        ' After conversion, the component's ParentKey is the template's CollectionKey.
        Assert.Equal(Scout.CollectionKey, W.Run(Function() Part.ParentKey))
    End Sub

    <Fact>
    Public Sub CharacterMenuOpensItsDialogs()
        ' Notes and Description both open the window captioned "Description & Notes".
        Opens("menuCharacterTags", "Character Tags", "menuViewMessages", "Character Messages", "menuViewAppearance", "Appearance",
              "menuViewCampaignLog", "Campaign Log", "menuViewCampaignSettings", "Campaign Settings", "menuViewDescription", "Description & Notes",
              "menuViewNotes", "Description & Notes", "menuViewLoadouts", "Loadout Manager", "menuViewPortrait", "Portrait",
"menuViewTransform", "Transform Manager", "menuCharacterLibrary", "Manage Your Library",
              "menuCharacterResync", "Resynchronize", "menuViewGroups", "Groups")
        ' Groups stays open as a modeless window, so it is closed here and later tests start
        ' without it.
        W.Run(Sub() Application.OpenForms.OfType(Of GCA5.frmGroups).ToList.ForEach(Sub(f) f.Close()))
        Dim Dodge = W.Run(Function() Sys.CurChar.Items.Cast(Of GCATrait).First(Function(t) t.Name = "Dodge"))
        ' The score is spoiled by hand; Recalculate All must compute it again.
        W.Run(Sub() Dodge.Score = 99)
        Click("menuToolsRecalcAll")
        Assert.Equal(8, W.Run(Function() Dodge.Score))
    End Sub

    <Fact>
    Public Sub PartyMenu()
        Opens("mnuPartySave", "Save Party Members", "mnuPartyLog", "Party Log Entry")
    End Sub

    <Fact>
    Public Sub ViewMenuTogglesPanesToolbarsAndZoom()
        ' Five Booleans joined, for example "TrueFalseFalseFalseFalse".
        Dim Before = W.Run(Function() GCA5.UIConfig.ShowFileToolbar & GCA5.UIConfig.InfoPaneClosed & GCA5.UIConfig.LogPaneClosed & W.Form.DisplayConfig.InTabletMode & W.Form.DisplayConfig.InTouchMode)
        Click("menuToolsToolbarFile", "menuToolsTraitInfoPane", "menuToolsLoggingPane", "menuViewZoomTabletMode", "menuViewZoomTouch")
        ' The Replace chain swaps True and False: "TrueFalse" becomes "xFalse", then "xTrue", then
        ' "FalseTrue". So each item must flip its own setting.
        Assert.Equal(Before.Replace("True", "x").Replace("False", "True").Replace("x", "False"), W.Run(Function() GCA5.UIConfig.ShowFileToolbar & GCA5.UIConfig.InfoPaneClosed & GCA5.UIConfig.LogPaneClosed & W.Form.DisplayConfig.InTabletMode & W.Form.DisplayConfig.InTouchMode))
        ' The same five are clicked again to put them back, then the log pane is moved to the
        ' right.
        Click("menuToolsToolbarFile", "menuToolsTraitInfoPane", "menuToolsLoggingPane", "menuViewZoomTabletMode", "menuViewZoomTouch", "menuViewLoggingRight")
        Assert.Equal(GCA5.LoggingPanePosition.FormRight, W.Run(Function() GCA5.UIConfig.LoggingPaneMode))
        Click("menuViewLoggingBottom", "menuViewZoomLarge")
        Assert.Equal(GCA5.LoggingPanePosition.FormBottom, W.Run(Function() GCA5.UIConfig.LoggingPaneMode))
        Dim Size = W.Run(Function() W.Form.DisplayConfig.DisplayFont.Size)
        Click("menuViewZoomNormal")
        ' Normal zoom must give a smaller font than Large.
        Assert.True(W.Run(Function() W.Form.DisplayConfig.DisplayFont.Size) < Size)
        Dim Floater = CType(W.Value("floater"), Form)
        Dim Shown = W.Run(Function() Floater.Visible)
        Click("menuToolsFloater")
        Assert.NotEqual(Shown, W.Run(Function() Floater.Visible))
        ' Clicked again so the floater is back as it was.
        Click("menuToolsFloater")
    End Sub

    <Fact>
    Public Sub ToolsMenuOpensItsDialogs()
        Opens("menuToolsPlugins", "Plugins", "menuToolsRandomCharacter", "Randomized Template", "menuToolsNewRandomCharacter", "Randomized Template",
              "menuToolsSearch", "Find Traits", "menuToolsSheetOptions", "Character Sheet Options", "menuToolsBuildBook", "Build Campaign Book",
              "menuToolsOptions", "Options")
        ' Build Book stays open, so it is closed here.
        W.Run(Sub() Application.OpenForms.OfType(Of GCA5.frmBuildBook).ToList.ForEach(Sub(f) f.Close()))
        AddAndSelect("Night Vision", TraitTypes.Advantage)
        ' Deleting a trait fills the recycle bin that Undelete then shows.
        Click("mnuTraitsDelete")
        Opens("menuToolsUndelete", "Recycle Bin")
    End Sub

    <Fact>
    Public Sub HelpMenu()
        Opens("menuHelpAbout", "About", "menuHelpGuide", "User Guide")
        ' Updates start the updater (002) from the program folder; from an empty one the user is told it
        ' is missing, after the check was noted as done today. Saved characters aren't asked about.
        Dim Config = CType(W.Value("EngineConfig"), ConfigEngine)
        ' Kept so the Finally can put the program folder back.
        Dim Program = Config.BaseProgramFolder
        W.Run(Sub()
                  For Each C As GCACharacter In Sys.Characters
                      C.FileWriteGCA5(W.Folder & "update.gca5", True)
                  Next
                  Config.BaseProgramFolder = W.Folder
                  ' An old value, so the check below that it becomes Today shows the update check
                  ' ran.
                  Config.LastUpdateCheck = New Date(2000, 1, 1)
              End Sub)
        ' A guide there is handed to the desktop's opener (a stand-in on the PATH notes the file).
        Dim Path = Environment.GetEnvironmentVariable("PATH"), Guide = W.Folder & "User Guide.pdf", Opened = W.Folder & "opened"
        ' An empty guide file in the test folder, which now serves as the program folder.
        IO.File.WriteAllText(Guide, "")
        ' A shell script named xdg-open writes its first argument into the Opened file.
        IO.File.WriteAllText(W.Folder & "xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" > '" & Opened & "'" & vbLf)
        ' Made executable and waited for, so it is ready before the guide item runs.
        Process.Start("chmod", "+x """ & W.Folder & "xdg-open""").WaitForExit()
        ' The test folder goes first on PATH, so this script is the one found.
        Environment.SetEnvironmentVariable("PATH", W.Folder & ":" & Path)
        Try
            Opens("menuHelpUpdate", "GCA5")
            Assert.Equal(Today, Config.LastUpdateCheck)
            ' "|" means the guide opened no window.
            Assert.Equal("|", Click("menuHelpGuide"))
            ' The opener runs as a separate process, so the test waits up to ten seconds for its
            ' file to be written.
            Assert.True(Threading.SpinWait.SpinUntil(Function() IO.File.Exists(Opened) AndAlso IO.File.ReadAllText(Opened) <> "", 10000), "the guide was not opened")
            ' Trim drops the newline that echo adds.
            Assert.Equal(Guide, IO.File.ReadAllText(Opened).Trim)
        Finally
            ' PATH and the program folder are put back even when an assert fails.
            Environment.SetEnvironmentVariable("PATH", Path)
            Config.BaseProgramFolder = Program
        End Try
        ' Found, the updater starts (the program then ends, so the step is called here) from a copy in a
        ' work folder, here in portable mode (app data = program folder), and asks the host the setting names.
        Dim Host As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Host.Start()
        Dim AppData = Config.BaseAppDataFolder
        W.Run(Sub()
                  ' The updater's host setting is pointed at this listener.
                  CType(W.Value("MyUserSettings"), SettingsManager).StringValue("EngineConfig", "UpdaterRemoteHost", "") = "http://127.0.0.1:" & CType(Host.LocalEndpoint, Net.IPEndPoint).Port & "/"
                  Config.BaseAppDataFolder = Program
              End Sub)
        Try
            ' Called through reflection with True; it must report that the updater started.
            Assert.True(CBool(W.Call("UpdaterNEW_DoUpdater", True)))
            Dim Asked = Host.AcceptTcpClientAsync()
            Assert.True(Asked.Wait(60000), "the updater asked nothing")
            ' Only the first request line is read; it must begin with "GET /folders.php".
            Assert.StartsWith("GET /folders.php", New IO.StreamReader(Asked.Result.GetStream()).ReadLine())
        Finally
            ' Ends every process whose /proc cmdline names the updater in the test output folder.
            ' Processes that cannot be read, or that have already ended, are skipped.
            For Each P In Process.GetProcesses()
                Try
                    If IO.File.ReadAllText("/proc/" & P.Id & "/cmdline").Contains(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "updater")) Then P.Kill()
                Catch
                End Try
            Next
            Host.Stop()
            ' Called through reflection on the window's thread before the app data folder is put
            ' back.
            W.Call("CleanUpUpdaterFiles")
            Config.BaseAppDataFolder = AppData
        End Try
    End Sub
    <Fact>
    Public Sub FileToolbar()
        Dim Count = W.Run(Function() Sys.Characters.Count)
        Click("toolbitNewDefault")
        Assert.Equal(Count + 1, W.Run(Function() Sys.Characters.Count))
        Dim File = W.Folder & "toolbar.gca5"
        W.Run(Sub() Sys.CurChar.FileName = File)
        ' Both items are clicked in one W.Run; the reload fills the log and the library checked
        ' below.
        Click("toolbitSave", "toolbitReloadLibrary")
        Assert.True(IO.File.Exists(File))
        ' The engine's work log, from the fast load's threads too, reaches the logging pane.
        Assert.Contains("traits read.", W.Run(Function() W.Form.usrLogPanel.rtfLog.Text))
        Assert.True(W.Run(Function() Sys.CurChar.Library.Items.Count) > 0)
        Click("toolbitClose")
        Assert.Equal(Count, W.Run(Function() Sys.Characters.Count))
        ' Three items open the same "Manage Your Library" window.
        Opens("toolbitNewChoose", "Manage Your Library", "toolbitLibrary2", "Manage Your Library", "toolbitCharLibrary", "Manage Your Library",
              "toolbitSheetOptions", "Character Sheet Options", "toolbitDisplayPrefs", "System Colors")
    End Sub

    <Fact>
    Public Sub SecondaryToolbarOpensItsDialogs()
        Opens("toolbitCampaignLog", "Campaign Log", "toolbitCampaignSettings", "Campaign Settings", "toolbitLoadoutManager", "Loadout Manager",
              "toolbitTransformManager", "Transform Manager", "toolbitAppearance", "Appearance", "toolbitPortrait", "Portrait",
              "toolbitNotes", "Description & Notes", "toolbitSearch", "Find Traits")
        AddAndSelect("Impulsive", TraitTypes.Disadvantage)
        Click("mnuTraitsDelete")
        Opens("toolbitUndelete", "Recycle Bin")
    End Sub

    <Fact>
    Public Sub DisplayToolbarSwitchesOptionsAndViews()
        ' Reads the four settings again on each call, on the window's thread.
        Dim State As Func(Of String) = Function() W.Run(Function() GCA5.UIConfig.ShowAllHidden & GCA5.UIConfig.ShowAllComponents & GCA5.UIConfig.UseEasyDragging & CType(W.Value("EngineConfig"), ConfigEngine).ShowMeDirty)
        Dim Before = State()
        Click("toolbitShowHidden", "toolbitShowComponents", "toolbitEasyDrag", "toolbitShowDirty")
        ' Each of the four settings must flip; the swap works as in the View menu test.
        Assert.Equal(Before.Replace("True", "x").Replace("False", "True").Replace("x", "False"), State())
        Click("toolbitShowHidden", "toolbitShowComponents", "toolbitEasyDrag", "toolbitShowDirty")
        Dim View = CType(W.Value("tabUserView"), C1.Win.C1Command.C1DockingTab)
        For Each Mode In {"toolbitClassicMode", "toolbitSheetMode", "toolbitCompactMode"}
            Click(Mode)
            ' The tab index must equal the number of the display mode the click chose. The loop
            ' ends in Compact mode.
            Assert.Equal(CInt(W.Form.DisplayConfig.UserDisplayMode), W.Run(Function() View.SelectedIndex))
        Next
        Assert.Equal(GCA5.DisplayModes.Compact, W.Form.DisplayConfig.UserDisplayMode)
    End Sub

    <Fact>
    Public Sub CharacterToolbarActsOnSelectedTraits()
        Dim Split = CType(W.Value("splitSysTraitsAndCharView"), SplitContainer)
        Dim Collapsed = W.Run(Function() Split.Panel1Collapsed)
        Click("toolbuttonLibraryPane")
        ' The click must toggle the library pane's collapse; the next click puts it back.
        Assert.NotEqual(Collapsed, W.Run(Function() Split.Panel1Collapsed))
        Click("toolbuttonLibraryPane", "toolbitVertFlowOverride")
        Assert.True(W.Form.DisplayConfig.VerticalFlowOverride)
        Click("toolbitHorizFlowOverride")
        ' Choosing horizontal flow clears the vertical override.
        Assert.True(W.Form.DisplayConfig.HorizontalFlowOverride AndAlso Not W.Form.DisplayConfig.VerticalFlowOverride)
        Click("toolbitHorizFlowOverride")
        Dim T = AddAndSelect("Frail", TraitTypes.Disadvantage)
        ' Both increments run in one W.Run; with the decrement below, each click changes Level by
        ' one.
        Click("toolbitIncrement", "toolbitIncrement")
        Assert.Equal(3, W.Run(Function() T.Level))
        Pick(T)
        Click("toolbitDecrement")
        Assert.Equal(2, W.Run(Function() T.Level))
        Pick(T)
        Click("toolbitDelete")
        ' The deleted trait object is no longer among the character's items.
        Assert.False(W.Run(Function() Sys.CurChar.Items.Cast(Of GCATrait).Contains(T)))
        AddAndSelect("Poor Sight", TraitTypes.Disadvantage)
        Opens("toolbitEdit", "Edit", "toolbitModifiers", "Modifiers")
    End Sub

    <Fact>
    Public Sub PreviewToolbarTogglesPanes()
        ' Each entry is "button:split", for example "toolbitPreviewThumbsPane:splitPreview",
        ' naming the item to click and the SplitContainer whose first panel it toggles.
        For Each Pane In {"toolbitPreviewLibraryPane:splitSheetView", "toolbitPreviewThumbsPane:splitPreview"}
            Dim Split = CType(W.Value(Pane.Split(":"c)(1)), SplitContainer)
            Dim Collapsed = W.Run(Function() Split.Panel1Collapsed)
            Click(Pane.Split(":"c)(0))
            Assert.NotEqual(Collapsed, W.Run(Function() Split.Panel1Collapsed))
            ' Clicked again so the pane is back as it was.
            Click(Pane.Split(":"c)(0))
        Next
    End Sub
End Class
