' Tools → Plugins, Sheet Options, Manage Your Library and Export through frmMain as the
' program made it; each dialog is answered (through the fixture's DialogAction) as a user would.
Imports GCA5
Imports GCA5Engine
Imports Xunit

<Collection("Main window")>
Public Class PluginTests
    Private ReadOnly W As MainWindow
    Private ReadOnly Sys As GCASystem

    Public Sub New(ByVal W As MainWindow)
        Me.W = W
        W.Reset()
        Sys = CType(W.Value("Sys"), GCASystem)
    End Sub

    ''' <summary>
    ''' Reads one of frmMain's plugin lists by name; the CType throws if the field holds something
    ''' other than a Collection.
    ''' </summary>
    Private Function Plugins(ByVal Name As String) As Collection
        Return CType(W.Value(Name), Collection)
    End Function

    ''' <summary>The controls of the form and of all its children.</summary>
    Private Function All(ByVal C As Control) As IEnumerable(Of Control)
        ' Yields each child followed by all of its descendants, depth first, so nested controls
        ' are searched as well.
        Return C.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(All(k)))
    End Function

    ''' <summary>The plugin list loaded again as the start loads it (InitPlugins less the built-ins,
    ''' which within one process would take in the plugin dlls already loaded): [DisabledPlugins],
    ''' then the system plugin folders.</summary>
    Private Sub LoadPluginsAgain()
        ' Saving first writes the DisabledPlugins list as the test left it, so
        ' ReadDisabledPluginInfo reads that list back.
        W.Call("SaveDisabledPluginInfo")
        W.Run(Sub()
                  For Each Name In {"Plugins", "SheetPlugins", "ExportPlugins", "ControlPlugins"}
                      ' The four lists start empty, so only the folder walk below fills them.
                      SetField(Name, New Collection)
                  Next
              End Sub)
        W.Call("ReadDisabledPluginInfo")
        ' Only the system plugin folder is walked, tagged "system".
        W.Call("WalkThisPathForPlugins", CType(W.Value("EngineConfig"), ConfigEngine).SystemPluginBin, "system")
    End Sub

    Private Sub SetField(ByVal Name As String, ByVal Value As Object)
        ' GetField returns Nothing for a name that frmMain does not declare as a non-public
        ' instance field, and SetValue on Nothing then throws.
        GetType(frmMain).GetField(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(W.Form, Value)
    End Sub

    <Fact>
    Public Sub DisabledPluginStaysDisabledWhenThePluginsLoadAgain()
        Const Export = "SimpleSheet.SimpleExport"
        ' The window's own lists are put back afterwards.
        Dim Kept = {"Plugins", "SheetPlugins", "ExportPlugins", "ControlPlugins"}.ToDictionary(Function(n) n, Function(n) W.Value(n))
        Try
            ' As Tools → Plugins keeps an unchecked plugin.
            W.Run(Sub() Plugins("DisabledPlugins").Add(Plugins("ExportPlugins")(Export), Export))
            LoadPluginsAgain()
            Assert.True(W.Run(Function() Plugins("DisabledPlugins").Contains(Export)), "listed as disabled")
            Assert.False(W.Run(Function() Plugins("ExportPlugins").Contains(Export)), "not loaded")
            ' Only the named export is held back; the sheet entry is still loaded.
            Assert.True(W.Run(Function() Plugins("SheetPlugins").Contains("SimpleSheet.SimpleSheet")), "the sheet still loads")
            ' Enabled again, it is back.
            W.Run(Sub() Plugins("DisabledPlugins").Clear())
            LoadPluginsAgain()
            Assert.True(W.Run(Function() Plugins("ExportPlugins").Contains(Export)), "loaded again")
        Finally
            W.Run(Sub()
                      ' Clearing and saving keeps the stored disabled list from carrying into
                      ' later tests or runs before the original lists are put back.
                      Plugins("DisabledPlugins").Clear()
                      W.Call("SaveDisabledPluginInfo")
                      For Each K In Kept
                          SetField(K.Key, K.Value)
                      Next
                  End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub MissingPluginFolderIsReportedAndTheStartGoesOn()
        Dim Count = W.Run(Function() Plugins("Plugins").Count), Shown = W.Run(Function() W.Dialogs.Count)
        ' The test never creates this folder under W.Folder.
        W.Call("WalkThisPathForPlugins", W.Folder & "no plugins/", "user")
        Assert.Equal(Count, W.Run(Function() Plugins("Plugins").Count))
        ' Exactly one dialog reports the folder, and the plugin count stays unchanged.
        Assert.Equal(Shown + 1, W.Run(Function() W.Dialogs.Count))
    End Sub

    <Fact>
    Public Sub SheetOptionSetInSheetOptionsChangesTheSheetText()
        Dim SetPoints = Sub(Show As Boolean)
                            W.DialogAction = Sub(f)
                                                 Dim O = TryCast(f, frmSheetOptions)
                                                 ' Any dialog other than Sheet Options is cancelled.
                                                 If O Is Nothing Then f.DialogResult = DialogResult.Cancel : Exit Sub
                                                 O.cmbProfiles.SelectedItem = "Simple Text Sheet"
                                                 ' Single throws unless the profile shows exactly one
                                                 ' true/false option.
                                                 Dim TF = All(O).OfType(Of usrSheetOptionTrueFalse).Single
                                                 If Show Then TF.radYes.Checked = True Else TF.radNo.Checked = True
                                                 O.btnOK.PerformClick()
                                             End Sub
                            W.Run(Sub() W.Form.menuToolsSheetOptions.PerformClick())
                        End Sub
        Dim SheetText = Function() W.Run(Function()
                                              W.Form.toolbitSheetMode.PerformClick()
                                              Dim Doc = CType(W.Value("ActivePrintDocument"), C1.C1Preview.C1PrintDocument)
                                              ' Joins the text of every fragment on every page
                                              ' with line feeds. The CType throws on a fragment
                                              ' whose render object is no RenderText.
                                              Return String.Join(vbLf, Doc.Pages.Cast(Of C1.C1Preview.Page).SelectMany(Function(p) p.Fragments.Cast(Of C1.C1Preview.RenderFragment)).Select(Function(r) CType(r.RenderObject, C1.C1Preview.RenderText).Text))
                                          End Function)
        W.Run(Sub() W.Form.menuFileNew.PerformClick())
        SetPoints(False)
        Dim Without = SheetText()
        SetPoints(True)
        Dim WithPoints = SheetText()
        ' With the option on, the ST line carries "[0]"; with it off, "[0]" appears nowhere on the
        ' sheet.
        Assert.Contains("  ST 10 [0]", WithPoints)
        Assert.DoesNotContain("[0]", Without)
        Assert.Contains("  ST 10", Without)
    End Sub

    <Fact>
    Public Sub ShippedBookIsNotFlaggedMissingInManageYourLibrary()
        Dim Books As String() = Nothing
        W.DialogAction = Sub(f)
                             Dim L = TryCast(f, frmManageLibrary)
                             If L IsNot Nothing Then
                                 ' Single throws unless exactly one library is named
                                 ' "default.gds". Books is read only after it is selected.
                                 L.lvLibraries.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "default.gds").Selected = True
                                 ' Image 3: a book named with its folder, found (0 and 2: missing).
                                 Books = L.lvBooks.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ":" & i.ImageIndex).ToArray
                             End If
                             ' Every dialog, Manage Your Library included, is cancelled once it
                             ' has been read.
                             f.DialogResult = DialogResult.Cancel
                         End Sub
        W.Run(Sub() W.Form.ShowLibrary())
        Assert.Equal({"basic.gdf:3"}, Books)
    End Sub

    <Fact>
    Public Sub ExportOffersTheCharactersNameAndKeepsTheFolder()
        Dim Offered = "", Folder = W.Folder & "exported/"
        IO.Directory.CreateDirectory(Folder)
        W.Run(Sub()
                  W.Form.menuFileNew.PerformClick()
                  ' From "kara.gca5" the export dialog is expected to offer "kara export" as the
                  ' file name.
                  Sys.CurChar.FileName = W.Folder & "chars/kara.gca5"
              End Sub)
        W.DialogAction = Sub(f)
                             ' The file dialog's name box; the plugin choice is accepted as it is.
                             Dim Name = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                             If Name IsNot Nothing Then
                                 Offered = Name.Text
                                 ' For example, this gives Folder & "kara export.txt", the file
                                 ' asserted below.
                                 Name.Text = Folder & Offered & ".txt"
                             End If
                             CType(f.AcceptButton, Button).PerformClick()
                         End Sub
        ' The export is expected to set MyExportFolder to Folder, so the earlier value is put back
        ' in Finally.
        Dim Before = W.Form.MyExportFolder
        Try
            W.Run(Sub() W.Form.menuFileExport.PerformClick())
            Assert.Equal("kara export", Offered)
            Assert.True(IO.File.Exists(Folder & "kara export.txt"))
            Assert.Equal(Folder, W.Form.MyExportFolder)
        Finally
            W.Form.MyExportFolder = Before
        End Try
    End Sub
End Class
