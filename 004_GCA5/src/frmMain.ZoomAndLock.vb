' Keeps the main form's toolbars, font zoom and enabled state in step with the configuration
' objects and the current character, and opens the modifier editor for selected traits.
' UpdateToolStrips reads UIConfig, EngineConfig and DisplayConfig and sets check marks, icons and
' the flow-direction button to match. The zoom handlers change the form and menu fonts and rebuild
' through UpdateUI, and the touch and tablet toggles change the flags that UpdateToolStrips and
' EditMods read. LockUI and UnlockUI act as a pair around having a character loaded. EditMods
' takes a selection stored by its public overload and sends only unlocked traits to frmMods.
Imports GCA5Engine
Imports GCA5.Config
Imports GCA5.Interfaces
Imports GCA5.Interfaces.RefreshEnum
Imports C1.Win.C1Command
Imports GCA5.CharacterSheet
Imports System.Xml.XPath
Imports GCA5.modErrorHandler
Imports GCA5.modDebug

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form
  Implements INotify

  ''' <summary>
  ''' Mirrors the current settings onto the toolbar items. In touch mode every checkbox-style item
  ''' gets a 48-pixel image, otherwise a 24-pixel one, so it has to run again after
  ''' DisplayConfig.InTouchMode changes.
  ''' </summary>
  Public Sub UpdateToolStrips()
    If DisplayConfig.InTouchMode Then
      If UIConfig.ShowAllComponents Then
        toolbitShowComponents.Image = New Bitmap(My.Resources.alpha_48_checkbox_ticked)
        toolbitShowComponents.Checked = True
      Else
        toolbitShowComponents.Image = New Bitmap(My.Resources.alpha_48_checkbox_clear)
        toolbitShowComponents.Checked = False
      End If

      If UIConfig.ShowAllHidden Then
        toolbitShowHidden.Image = New Bitmap(My.Resources.alpha_48_checkbox_ticked)
        toolbitShowHidden.Checked = True
      Else
        toolbitShowHidden.Image = New Bitmap(My.Resources.alpha_48_checkbox_clear)
        toolbitShowHidden.Checked = False
      End If

      If UIConfig.UseEasyDragging Then
        toolbitEasyDrag.Image = New Bitmap(My.Resources.alpha_48_checkbox_ticked)
        toolbitEasyDrag.Checked = True
      Else
        toolbitEasyDrag.Image = New Bitmap(My.Resources.alpha_48_checkbox_clear)
        toolbitEasyDrag.Checked = False
      End If

      ' Both branches load the same image, so only Checked shows whether ShowMeDirty is on.
      If EngineConfig.ShowMeDirty Then
        toolbitShowDirty.Image = New Bitmap(My.Resources.alpha_48_event_view)
        toolbitShowDirty.Checked = True
      Else
        toolbitShowDirty.Image = New Bitmap(My.Resources.alpha_48_event_view)
        toolbitShowDirty.Checked = False
      End If
    Else
      If UIConfig.ShowAllComponents Then
        toolbitShowComponents.Image = New Bitmap(My.Resources.alpha_24_checkbox_ticked)
        toolbitShowComponents.Checked = True
      Else
        toolbitShowComponents.Image = New Bitmap(My.Resources.alpha_24_checkbox_clear)
        toolbitShowComponents.Checked = False
      End If

      If UIConfig.ShowAllHidden Then
        toolbitShowHidden.Image = New Bitmap(My.Resources.alpha_24_checkbox_ticked)
        toolbitShowHidden.Checked = True
      Else
        toolbitShowHidden.Image = New Bitmap(My.Resources.alpha_24_checkbox_clear)
        toolbitShowHidden.Checked = False
      End If

      If UIConfig.UseEasyDragging Then
        toolbitEasyDrag.Image = New Bitmap(My.Resources.alpha_24_checkbox_ticked)
        toolbitEasyDrag.Checked = True
      Else
        toolbitEasyDrag.Image = New Bitmap(My.Resources.alpha_24_checkbox_clear)
        toolbitEasyDrag.Checked = False
      End If

      If EngineConfig.ShowMeDirty Then
        toolbitShowDirty.Image = New Bitmap(My.Resources.alpha_24_event_view)
        toolbitShowDirty.Checked = True
      Else
        toolbitShowDirty.Image = New Bitmap(My.Resources.alpha_24_event_view)
        toolbitShowDirty.Checked = False
      End If
    End If

    ' Both flow overrides are copied straight to their toggles. If either is on, the manual
    ' flow-direction button is disabled because an override decides the flow.
    If DisplayConfig.VerticalFlowOverride Then
      toolbitVertFlowOverride.Checked = True
    Else
      toolbitVertFlowOverride.Checked = False
    End If
    If DisplayConfig.HorizontalFlowOverride Then
      toolbitHorizFlowOverride.Checked = True
    Else
      toolbitHorizFlowOverride.Checked = False
    End If

    If DisplayConfig.VerticalFlowOverride OrElse DisplayConfig.HorizontalFlowOverride Then
      toolbuttonFlowDirection.Enabled = False
    Else
      toolbuttonFlowDirection.Enabled = True
    End If

    ' Loading is set for the length of the flow-direction image and text change and cleared
    ' afterwards, so other code that tests this shared flag can tell the change comes from here.
    Loading = True
    Select Case DisplayConfig.FlowDirection
      Case FlowDirection.LeftToRight
        If DisplayConfig.FlowWrap Then
          toolbuttonFlowDirection.Image = New Bitmap(My.Resources.alpha_24_flow_left_to_right_breaks)
          toolbuttonFlowDirection.Text = "Left to Right"
        Else
          toolbuttonFlowDirection.Image = New Bitmap(My.Resources.alpha_24_flow_left_to_right_nowrap)
          toolbuttonFlowDirection.Text = "Left to Right - No Wrap"
        End If
      ' Any direction other than LeftToRight is shown as top to bottom, and FlowWrap picks between
      ' the icon with breaks and the no-wrap icon.
      Case Else
        If DisplayConfig.FlowWrap Then
          toolbuttonFlowDirection.Image = New Bitmap(My.Resources.alpha_24_flow_top_to_bottom_breaks)
          toolbuttonFlowDirection.Text = "Top to Bottom"
        Else
          toolbuttonFlowDirection.Image = New Bitmap(My.Resources.alpha_24_flow_top_to_bottom_nowrap)
          toolbuttonFlowDirection.Text = "Top to Bottom - No Wrap"
        End If
    End Select
    Loading = False

    ' Exactly one of the four mode items is checked, with a round ticked image sized by touch
    ' mode. DisplayModes.Party is shown on the Console item. If UserDisplayMode is none of these
    ' four values, the mode items keep their previous state.
    Select Case DisplayConfig.UserDisplayMode
      Case DisplayModes.Compact
        toolbitCompactMode.Checked = True
        toolbitClassicMode.Checked = False
        toolbitSheetMode.Checked = False
        toolbitConsoleMode.Checked = False
        If DisplayConfig.InTouchMode Then
          toolbitCompactMode.Image = New Bitmap(My.Resources.alpha_48_checkround_ticked)
          toolbitClassicMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
          toolbitSheetMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
          toolbitConsoleMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
        Else
          toolbitCompactMode.Image = New Bitmap(My.Resources.alpha_24_checkround_ticked)
          toolbitClassicMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
          toolbitSheetMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
          toolbitConsoleMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
        End If

      Case DisplayModes.Classic
        toolbitCompactMode.Checked = False
        toolbitClassicMode.Checked = True
        toolbitSheetMode.Checked = False
        toolbitConsoleMode.Checked = False
        If DisplayConfig.InTouchMode Then
          toolbitClassicMode.Image = New Bitmap(My.Resources.alpha_48_checkround_ticked)
          toolbitSheetMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
          toolbitCompactMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
          toolbitConsoleMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
        Else
          toolbitClassicMode.Image = New Bitmap(My.Resources.alpha_24_checkround_ticked)
          toolbitSheetMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
          toolbitCompactMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
          toolbitConsoleMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
        End If

      Case DisplayModes.Sheet
        toolbitCompactMode.Checked = False
        toolbitClassicMode.Checked = False
        toolbitSheetMode.Checked = True
        toolbitConsoleMode.Checked = False
        If DisplayConfig.InTouchMode Then
          toolbitSheetMode.Image = New Bitmap(My.Resources.alpha_48_checkround_ticked)
          toolbitClassicMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
          toolbitCompactMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
          toolbitConsoleMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
        Else
          toolbitSheetMode.Image = New Bitmap(My.Resources.alpha_24_checkround_ticked)
          toolbitClassicMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
          toolbitCompactMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
          toolbitConsoleMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
        End If

      Case DisplayModes.Party
        toolbitCompactMode.Checked = False
        toolbitClassicMode.Checked = False
        toolbitSheetMode.Checked = False
        toolbitConsoleMode.Checked = True
        If DisplayConfig.InTouchMode Then
          toolbitConsoleMode.Image = New Bitmap(My.Resources.alpha_48_checkround_ticked)
          toolbitSheetMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
          toolbitClassicMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
          toolbitCompactMode.Image = New Bitmap(My.Resources.alpha_48_checkround_clear)
        Else
          toolbitConsoleMode.Image = New Bitmap(My.Resources.alpha_24_checkround_ticked)
          toolbitSheetMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
          toolbitClassicMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
          toolbitCompactMode.Image = New Bitmap(My.Resources.alpha_24_checkround_clear)
        End If

    End Select

  End Sub

  ''' <summary>
  ''' Normal zoom uses 8.25 pt for the form and 9 pt for the menus and toolstrips. The two larger
  ''' zooms use 10/11 and 12/13, so menus stay about one point above the body text. The tick image
  ''' marks the chosen size among the three menu items.
  ''' </summary>
  Public Sub ZoomFormNormal() Handles menuViewZoomNormal.Click  ' Change font to Normal size
    menuViewZoomMedium.Image = Nothing
    menuViewZoomNormal.Image = New Bitmap(My.Resources.alpha_24_tick)
    menuViewZoomLarge.Image = Nothing
    ' The split container is hidden while the font changes and UpdateUI runs, and shown again only
    ' after the rebuild.
    splitUIandLog.Visible = False
    Me.Font = New Font(Me.Font.FontFamily, 8.25F)
    ' The form font is stored in DisplayConfig.DisplayFont, which EditMods later assigns to the
    ' modifier dialog, so dialogs follow the zoom level.
    DisplayConfig.DisplayFont = Me.Font
    Dim menufont As New Font(MenuStripMain.Font.FontFamily, 9)
    MenuStripMain.Font = menufont
    popupTraitBoxes.Font = menufont
    popupTabTraits.Font = menufont
    DisplayToolStrip.Font = menufont
    SecondaryToolStrip.Font = menufont
    FileToolStrip.Font = menufont
    CharacterToolStrip.Font = menufont

    ' floater may not exist yet, so its font is only set when it has been created.
    If floater IsNot Nothing Then
      floater.Font = Me.Font
    End If

    UpdateUI()
    splitUIandLog.Visible = True
  End Sub

  ''' <summary>
  ''' Medium zoom: the form uses 10 pt and the menus 11 pt. Otherwise the same steps as
  ''' ZoomFormNormal.
  ''' </summary>
  Public Sub ZoomFormLarger() Handles menuViewZoomMedium.Click
    menuViewZoomMedium.Image = New Bitmap(My.Resources.alpha_24_tick)
    menuViewZoomNormal.Image = Nothing
    menuViewZoomLarge.Image = Nothing
    splitUIandLog.Visible = False
    Me.Font = New Font(Me.Font.FontFamily, 10)
    DisplayConfig.DisplayFont = Me.Font
    Dim menufont As New Font(MenuStripMain.Font.FontFamily, 11)
    MenuStripMain.Font = menufont
    popupTraitBoxes.Font = menufont
    popupTabTraits.Font = menufont
    DisplayToolStrip.Font = menufont
    SecondaryToolStrip.Font = menufont
    FileToolStrip.Font = menufont
    CharacterToolStrip.Font = menufont

    If floater IsNot Nothing Then
      floater.Font = Me.Font
    End If

    UpdateUI()
    splitUIandLog.Visible = True
  End Sub

  ''' <summary>
  ''' Largest zoom: the form uses 12 pt and the menus 13 pt. Otherwise the same steps as
  ''' ZoomFormNormal.
  ''' </summary>
  Public Sub ZoomFormLargest() Handles menuViewZoomLarge.Click
    menuViewZoomMedium.Image = Nothing
    menuViewZoomNormal.Image = Nothing
    menuViewZoomLarge.Image = New Bitmap(My.Resources.alpha_24_tick)
    splitUIandLog.Visible = False
    Me.Font = New Font(Me.Font.FontFamily, 12)
    DisplayConfig.DisplayFont = Me.Font
    Dim menufont As New Font(MenuStripMain.Font.FontFamily, 13)
    MenuStripMain.Font = menufont
    popupTraitBoxes.Font = menufont
    popupTabTraits.Font = menufont
    DisplayToolStrip.Font = menufont
    SecondaryToolStrip.Font = menufont
    FileToolStrip.Font = menufont
    CharacterToolStrip.Font = menufont

    If floater IsNot Nothing Then
      floater.Font = Me.Font
    End If

    UpdateUI()
    splitUIandLog.Visible = True
  End Sub

  ''' <summary>
  ''' The toggle is decided by UIConfig.ForceTabletMode, and DisplayConfig.InTabletMode is then set
  ''' to the same value. The log message reads the resulting DisplayConfig state. Tablet mode later
  ''' stops EditMods from offering a maximize box on frmMods.
  ''' </summary>
  Private Sub SetTabletMode() Handles menuViewZoomTabletMode.Click
    If UIConfig.ForceTabletMode Then
      ' turn Tablet Mode off
      UIConfig.ForceTabletMode = False
      DisplayConfig.InTabletMode = False
      menuViewZoomTabletMode.Image = Nothing
    Else
      ' turn Tablet Mode on
      UIConfig.ForceTabletMode = True
      DisplayConfig.InTabletMode = True
      menuViewZoomTabletMode.Image = New Bitmap(My.Resources.alpha_24_tick)
    End If
    If DisplayConfig.InTabletMode Then
      LogPrint("Entered Tablet Mode", Priority.Info)
    Else
      LogPrint("Exited Tablet Mode", Priority.Info)
    End If
  End Sub

  ''' <summary>
  ''' Flips touch mode and rebuilds the toolstrips so the 48-pixel or 24-pixel images chosen in
  ''' UpdateToolStrips take effect.
  ''' </summary>
  Private Sub ZoomTouch() Handles menuViewZoomTouch.Click
    If DisplayConfig.InTouchMode Then
      DisplayConfig.InTouchMode = False
    Else
      DisplayConfig.InTouchMode = True
    End If
    BuildToolstrips()
  End Sub

  ''' <summary>
  ''' Disables editing controls and character menus. With a character loaded, the whole
  ''' trait/character split container is disabled. Without one, only its first panel and each plugin
  ''' control are disabled.
  ''' </summary>
  Private Sub LockUI()
    DisplayToolStrip.Enabled = False
    SecondaryToolStrip.Enabled = False
    tabTraits.Enabled = False
    toolbitUndelete.Enabled = False
    toolbitCharLibrary.Enabled = False
    toolbitReloadLibrary.Enabled = False
    toolbitSave.Enabled = False
    toolbitClose.Enabled = False
    splitSheetView.Panel1.Enabled = False
    If Sys.CurChar IsNot Nothing Then
      splitSysTraitsAndCharView.Enabled = False
    Else
      splitSysTraitsAndCharView.Panel1.Enabled = False
      ' Any failure while walking the plugin controls is shown in a message box and also sent to
      ' Notify at Critical priority with the stack trace, and locking then goes on with the menus.
      Try
        If ActiveControlPlugins IsNot Nothing Then
          For Each o As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
            Dim p As ActivePluginControl = o.Value
            Dim ctl As Control = p.Instance
            Dim v As IUnifiedViewBox = ctl
            ctl.Enabled = False
          Next
        End If
      Catch ex As Exception
        MsgBox("LockUI: " & Err.Number & ": " & ex.Message & vbNewLine & _
                        "Stack Trace: " & vbNewLine & ex.StackTrace)
        Notify("LockUI: " & Err.Number & ": " & ex.Message & vbNewLine & _
                        "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Critical)
      End Try
    End If

    menuCharacter.Enabled = False
    menuTraits.Enabled = False
    menuViewGroups.Enabled = False
    menuFileSave.Enabled = False
    menuFileSaveAll.Enabled = False
    menuFileSaveAs.Enabled = False
    menuFileSaveAsTemplate.Enabled = False
    menuFileClose.Enabled = False
    menuFileCloseAll.Enabled = False
    menuFileExport.Enabled = False
    menuToolsRandomCharacter.Enabled = False
    menuToolsSearch.Enabled = False
    menuToolsUndelete.Enabled = False
  End Sub

  ''' <summary>
  ''' Does nothing when no character is loaded, so anything LockUI disabled stays disabled until a
  ''' character exists. It re-enables both the split container and its first panel, which undoes
  ''' either branch LockUI took.
  ''' </summary>
  Friend Sub UnlockUI()
    If Sys.CurChar IsNot Nothing Then
      DisplayToolStrip.Enabled = True
      SecondaryToolStrip.Enabled = True
      tabTraits.Enabled = True
      toolbitCharLibrary.Enabled = True
      toolbitReloadLibrary.Enabled = True
      toolbitSave.Enabled = True
      toolbitClose.Enabled = True
      splitSheetView.Panel1.Enabled = True
      splitSysTraitsAndCharView.Enabled = True
      splitSysTraitsAndCharView.Panel1.Enabled = True
      Try
        If ActiveControlPlugins IsNot Nothing Then
          For Each o As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
            Dim p As ActivePluginControl = o.Value
            Dim ctl As Control = p.Instance
            Dim v As IUnifiedViewBox = ctl
            ctl.Enabled = True
          Next
        End If
      Catch ex As Exception
        MsgBox("UnlockUI: " & Err.Number & ": " & ex.Message & vbNewLine & _
                      "Stack Trace: " & vbNewLine & ex.StackTrace)
        Notify("UnlockUI: " & Err.Number & ": " & ex.Message & vbNewLine & _
                     "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.Critical)
      End Try

      menuCharacter.Enabled = True
      menuTraits.Enabled = True
      menuViewGroups.Enabled = True
      menuFileSave.Enabled = True
      menuFileSaveAll.Enabled = True
      menuFileSaveAs.Enabled = True
      menuFileSaveAsTemplate.Enabled = True
      menuFileClose.Enabled = True
      menuFileCloseAll.Enabled = True
      menuFileExport.Enabled = True
      menuToolsRandomCharacter.Enabled = True
      menuToolsSearch.Enabled = True
      menuToolsUndelete.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Delegates to Sys.SaveTempCharBackups. EditMods calls it before opening the modifier dialog, so
  ''' a backup exists before any edit.
  ''' </summary>
  Public Sub SaveTempBackups()
    Sys.SaveTempCharBackups()
  End Sub

  ''' <summary>
  ''' The selected tab page's Tag holds the list type as an integer. Tag 1 shows the attribute view,
  ''' and any other value is passed to usrTraits as ItemType. For example, Tag "3" becomes ItemType
  ''' 3. A Tag of Nothing converts to 0 and also goes to usrTraits. An index outside TabPages
  ''' throws. The chosen type is kept in MyCurrentListType.
  ''' </summary>
  Private Sub RebuildClassicTraitView(ByVal SelectedTabIndex As Integer)
    Dim t As Integer
    DisplayConfig.CurrentClassicViewTraitTab = SelectedTabIndex
    t = CInt(tabTraits.TabPages(DisplayConfig.CurrentClassicViewTraitTab).Tag)
    If t = 1 Then
      usrTraits.Visible = False
      usrTraitAttributes.BorderWidths = DisplayConfig.BorderWidths
      usrTraitAttributes.Character = Sys.CurChar
      usrTraitAttributes.Rebuild()
      usrTraitAttributes.Visible = True
    Else
      usrTraitAttributes.Visible = False
      usrTraits.BorderWidths = DisplayConfig.BorderWidths
      usrTraits.ItemType = t
      usrTraits.Character = Sys.CurChar
      usrTraits.IsEasyDrag = UIConfig.UseEasyDragging
      usrTraits.Rebuild()
      usrTraits.Visible = True
    End If
    MyCurrentListType = t
  End Sub

  ''' <summary>
  ''' Entry point for other code. A Nothing selection returns without replacing the stored
  ''' selection. Otherwise the items are stored in MyCurrentlySelectedItems for the parameterless
  ''' handler, which the menu, right-click and toolbar clicks also use.
  ''' </summary>
  Public Sub EditMods(ByVal SelectedItems As SortedTraitCollection)
    If SelectedItems Is Nothing Then Exit Sub
    MyCurrentlySelectedItems = SelectedItems
    EditMods()
  End Sub

  ''' <summary>
  ''' Works on the stored selection, so it does nothing until the public overload has set
  ''' MyCurrentlySelectedItems.
  ''' </summary>
  Private Sub EditMods() Handles mnuTraitsModifiers.Click, mnurightclickModifiers.Click, toolbitModifiers.Click
    If MyCurrentlySelectedItems Is Nothing Then Exit Sub
    SaveTempBackups()
    Dim ct As GCATrait
    Dim LockExceptionCoction As Collection = New Collection
    Dim NewMods As New frmMods

    If DisplayConfig.InTabletMode Then
      NewMods.MaximizeBox = False
    End If

    ' A trait whose "locked" tag is non-empty only gets a warning. Each other trait is collected
    ' and marked IsEditing. For example, with three selected traits of which one is locked, there
    ' is one warning and the dialog opens with two.
    For Each ct In MyCurrentlySelectedItems
      If ct.TagItem("locked") <> "" Then
        Notify(ct.FullNameTL & " is locked and can't be edited.", Priority.Warning)
      Else
        LockExceptionCoction.Add(ct)
        ct.IsEditing = True
      End If
    Next

    ' With no unlocked traits, the dialog is not shown and nothing is refreshed.
    If LockExceptionCoction.Count > 0 Then
      Me.Cursor = Cursors.WaitCursor
      NewMods.Items = LockExceptionCoction
      NewMods.Font = DisplayConfig.DisplayFont
      Me.Cursor = Cursors.Default
      ' ShowDialog is modal, so the loop below runs only after the user closes frmMods.
      NewMods.ShowDialog(Me)
      ' For each edited trait, its owner's list for that trait's type is flagged for refresh, the
      ' editing mark is cleared and its viewports are updated. The character display is then
      ' refreshed once for the whole batch.
      For Each ct In LockExceptionCoction
        ct.Owner.RefreshList(ct.ItemType) = True
        ct.IsEditing = False
        ct.Owner.Viewports.UpdateItemViewports(ct)
      Next
      RefreshCharDisplay()
    End If
  End Sub

End Class
