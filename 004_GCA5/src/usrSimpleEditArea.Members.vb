' Partial class of a user control that edits one character trait, held in pItem, and its
' modifiers, bonuses, bonus targets and damage modes. Most handlers follow the same sequence:
' write the new value into a tag on pItem or change its modifiers, call Calculate, call
' PushTrickle on the owner where other traits are affected, and then call RefreshDisplay. Dialogs
' are shown modally, and their results are applied only when they are not canceled. The
' constructor wires the applied-modifiers list to the List_ handlers and builds the panel
' collections, and it leaves pItem as Nothing until the caller assigns a trait.
Imports System.ComponentModel
Imports GCA5Engine

Partial Public Class usrSimpleEditArea
    Inherits System.Windows.Forms.UserControl

#Region "Controls"

#End Region

#Region "Events & Delegates"

    ''' <summary>
    ''' ValidData and InvalidData are raised by ContainsBadTagData after every tag check, so
    ''' listeners learn whether any error is still outstanding.
    ''' </summary>
    Public Delegate Sub EnterKeyOwnershipRelinquishedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub EnterKeyOwnershipRequestedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub InvalidDataEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub ItemNameChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub ModsButtonClickedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub ValidDataEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "Private Variables"

    Private LineHeight As Integer = 16
    Private ellipsisWidth As Integer = 0
    Private minColWidth As Integer = 0
    Private numCols As Integer = 0
    ''' <summary>
    ''' Each of the three column arrays is declared with the bound (0), so it starts with exactly
    ''' one element, at index 0.
    ''' </summary>
    Private ColLefts(0) As Integer
    Private ColWidths(0) As Integer
    Private ColAligns(0) As StringAlignment
    Private ItemStillNeeds As String = ""
    Private vSpacer As Integer = 0
    ''' <summary>
    ''' SetDamageModesIndividually exits at once while this is True, so changes the control makes to
    ''' its own checkbox do not loop back into that handler.
    ''' </summary>
    Private Refreshing As Boolean = False
    Private LastTop As Integer = 0
    Private SetModesIndividually As Boolean = False
    Private OldGlobalDamageBasedOn As String = "*"
    Private ShowDRHelp As Boolean = False
    Private nonNumberEntered As Boolean = False

    Private MyColorProfile As New BoxSettingsTraits

#End Region

#Region "Public Properties"


#End Region

    ''' <summary>
    ''' Lists only the bonuses in the owner's collection whose Owner.IDKey matches this trait. It
    ''' reuses the existing usrBonusBuilder controls in order, trims or extends them to match that
    ''' count, and then stacks them vertically.
    ''' </summary>
    Public Sub RefreshBonusBuilder()
        ' Refresh the "My Bonuses" box on the BonusBuilder panel.
        ' Each usrBonusBuilder instance contains code to save changes to the in-memory
        ' character object.  So all this routine does is fill in the boxes, adding or removing boxes as needed.

        Dim MyBuilder As usrBonusBuilder
        Dim NextTop As Integer
        Dim ThisBonus As GCA5Engine.Bonus
        Dim MyBonusSet As BonusCollection
        Dim i As Integer
        Dim j As Integer
        Dim pTemp As GCATrait

        ' pItem must already be assigned; the constructor leaves it as Nothing.
        pTemp = pItem

        NextTop = 0

        ' Get my own bonuses.
        MyBonusSet = New BonusCollection
        ' The owner's Bonuses collection is read 1-based, from 1 through Count.
        For i = 1 To pTemp.Owner.Bonuses.Count()
            If pTemp.Owner.Bonuses.Item(i).Owner.IDKey = pTemp.IDKey Then
                ThisBonus = pTemp.Owner.Bonuses.Item(i)
                MyBonusSet.Add(ThisBonus)
            End If
        Next

        ' Show the "No outgoing bonuses" note if applicable.
        If MyBonusSet.Count() = 0 Then
            pnlBBbottom.Visible = True
        Else
            pnlBBbottom.Visible = False
        End If

        ' Remove boxes if need be.
        If MyBonusSet.Count() < pnlBBcontent.Controls.Count Then
            ' Removes from the end backwards, so RemoveAt never shifts an index the loop still has
            ' to visit. With 2 bonuses and 4 boxes, i runs 4 then 3, which removes the controls at
            ' 3 and then 2.
            For i = pnlBBcontent.Controls.Count() To MyBonusSet.Count() + 1 Step -1
                MyBuilder = CType(pnlBBcontent.Controls.Item(i - 1), usrBonusBuilder)
                pnlBBcontent.Controls.RemoveAt(i - 1)
                ' Handlers are detached before Dispose so a removed builder no longer routes
                ' events into this control.
                RemoveHandler MyBuilder.BonusChanged, AddressOf BonusBuilderChanged
                RemoveHandler MyBuilder.DeleteMe, AddressOf BonusBuilderDelete
                MyBuilder.Dispose()
            Next
        End If

        ' Create boxes if need be.
        If MyBonusSet.Count() > pnlBBcontent.Controls.Count Then
            ' New builders are appended after the existing ones. Their Bonus is assigned in the
            ' layout loop below.
            For i = pnlBBcontent.Controls.Count() + 1 To MyBonusSet.Count()
                MyBuilder = New usrBonusBuilder
                pnlBBcontent.Controls.Add(MyBuilder)
                AddHandler MyBuilder.BonusChanged, AddressOf BonusBuilderChanged
                AddHandler MyBuilder.DeleteMe, AddressOf BonusBuilderDelete
            Next
        End If

        ' Show one BonusBuilder for each Bonus.
        For j = 1 To MyBonusSet.Count()
            ThisBonus = MyBonusSet.Item(j)
            ' Controls is indexed from 0 while MyBonusSet is indexed from 1, hence j - 1.
            MyBuilder = CType(pnlBBcontent.Controls.Item(j - 1), usrBonusBuilder)
            MyBuilder.Bonus = ThisBonus
            MyBuilder.Location = New Point(0, NextTop)
            MyBuilder.BorderStyle = BorderStyle.FixedSingle
            ' Boxes are spaced 3 apart. Two builders 50 high are placed at tops 0 and 53, leaving
            ' NextTop at 106.
            NextTop += MyBuilder.Height + 3
        Next
        ' With no bonuses, room is left for the "No outgoing bonuses" note; otherwise the two
        ' bottom margins are added.
        If MyBonusSet.Count() = 0 Then
            NextTop += pnlBBbottom.Height
        Else
            NextTop += pnlBonusBuilder.Margin.Bottom + pnlBBcontent.Margin.Bottom
        End If
        ' Adjust the height of the pnlBonusBuilder.
        pnlBonusBuilder.Height = pnlBBcontent.Top + NextTop

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        pItem = Nothing

        AppliedMods.BorderWidth = 1
        AppliedMods.ShowCaption = False
        AppliedMods.NoHeader = False
        AppliedMods.NoSubheads = True
        AppliedMods.Title = "Applied Modifiers"
        ' Each action on the applied-modifiers list passes its selected modifiers to the matching
        ' List_ handler below.
        AddHandler AppliedMods.Delete, AddressOf List_DeleteMods
        AddHandler AppliedMods.Increment, AddressOf List_IncrementMods
        AddHandler AppliedMods.Decrement, AddressOf List_DecrementMods
        AddHandler AppliedMods.ItemsSelected, AddressOf List_ItemsSelected
        AddHandler AppliedMods.Edit, AddressOf List_EditMods

        InitPanels()

    End Sub

    ''' <summary>
    ''' Trims before testing, so a name made only of spaces counts as blank. It reports the problem
    ''' both through Notify and through a message box, and marks the name box yellow.
    ''' </summary>
    Public Function ValidName() As Boolean

        If Trim(txtName.Text) = "" Then
            ' Name can't be blank!
            modUIAssistance.Notify("You can't have a blank Name.")
            MsgBox("You can't have a blank Name.")
            txtName.BackColor = Color.Yellow
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Builds the full name as "Name (Ext)", so TestName "Sword" with TestExt "Fine" is looked up
    ''' as "Sword (Fine)" among the owner's items of the same type. It returns True only when a
    ''' different item holds that name and the config refuses duplicates for this item type.
    ''' </summary>
    Public Function DupeName(ByVal TestName As String, Optional ByVal TestExt As String = "") As Boolean

        Dim TargetName As String
        Dim DupeKey As Integer

        If TestExt <> "" Then
            TargetName = TestName & " (" & TestExt & ")"
        Else
            TargetName = TestName
        End If
        DupeKey = pItem.Owner.ItemPositionByNameAndExt(TargetName, pItem.ItemType, 0)

        ' A position of 0 means no item has that name.
        If DupeKey > 0 Then
            ' A match on this item's own IDKey is the item being edited, not a duplicate.
            If pItem.Owner.Items.Item(DupeKey).IDKey = pItem.IDKey Then
                ' Fine and dandy: Name in use is by this item.
                Return False
            ElseIf EngineConfig.RefuseDupes(pItem.ItemType) Then
                ' Bad name, and config says refuse duplicates.
                modUIAssistance.Notify("The name '" & TargetName & "' is already in use, and duplicates are not allowed.")
                MsgBox("The name '" & TargetName & "' is already in use, and duplicates are not allowed.")
                txtName.BackColor = Color.Yellow
                ' The extension box is marked only when the extension was part of the tested name.
                If TestExt <> "" Then
                    txtNameExt.BackColor = Color.Yellow
                End If
                Return True
            Else
                ' Bad name, but just move on.
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Stores the combo's trimmed text in the damagebasedon tag. The exact text "&lt;default&gt;"
    ''' is stored as an empty value.
    ''' </summary>
    Private Sub DoDamageBasedOn()

        Dim NewOption As String = ""

        NewOption = Trim(Me.cmbDamageBasedOn.Text)
        If NewOption = "<default>" Then
            NewOption = ""
        End If

        With pItem
            .TagItem("damagebasedon") = NewOption
            .Calculate()
        End With

        ' Force a full refresh.
        Call RefreshDisplay()

    End Sub

    ''' <summary>
    ''' When the checkbox is on and the modes are not yet individual, the single damagebasedon value
    ''' is expanded into one pipe-separated entry per damage mode. Modes beyond the stored values
    ''' repeat the last value, so 4 modes with stored values ST and DX become "ST|DX|DX|DX".
    ''' </summary>
    Private Sub SetDamageModesIndividually()
        ' Code here to allow you to set each Damage mode individually.  It uses the Options
        ' dropdown (in Advanced mode) as its base modes, then allows other options for each mode.

        Dim NumOptions As Integer
        Dim ThisOption As Integer
        Dim ThisValue As String
        Dim NumValues As Integer
        Dim pTemp As GCATrait
        Dim InTheseOptions As String
        Dim FirstValue As String = ""
        Dim OutTheseOptions As String
        Dim TempArray() As String

        ' Avoid reaction to our own changes.
        If Refreshing Then Exit Sub

        If chkSetIndividually.Checked Then
            SetModesIndividually = True
        Else
            SetModesIndividually = False
        End If

        ' If checkbox is marked, but the modes are not yet individual, split the value out per mode.
        If SetModesIndividually Then
            ' The conversion runs only once. After that, the existing per-mode values are left
            ' alone.
            If DamageModesAreIndividual() = False Then
                pTemp = pItem
                ' First, figure out how many Options we have to manage.
                NumOptions = pTemp.DamageModesCount()
                ' Get the "Damage" tag value.
                InTheseOptions = pTemp.TagItem("damagebasedon")

                ' Get the First Option Value.
                FirstValue = ""
                ThisValue = ""
                TempArray = ParseArray(InTheseOptions, "|")
                NumValues = UBound(TempArray)
                If NumValues > 0 Then
                    FirstValue = TempArray(1)
                End If
                ' Unlike DoDamageBasedOn, this comparison ignores case.
                If FirstValue.ToLower = "<default>" Then
                    FirstValue = ""
                End If

                OutTheseOptions = FirstValue

                For ThisOption = 2 To NumOptions
                    If ThisOption <= NumValues Then
                        ThisValue = TempArray(ThisOption)
                        If ThisValue.ToLower = "<default>" Then
                            ThisValue = ""
                        End If
                        ' FirstValue is reused to hold the most recent value, so modes past the
                        ' end of the stored list copy it.
                        FirstValue = ThisValue
                        OutTheseOptions &= "|" & FirstValue
                    Else
                        OutTheseOptions &= "|" & FirstValue
                    End If
                Next ThisOption

                ' Store the new value back to the tag.
                pTemp.TagItem("damagebasedon") = OutTheseOptions
            End If
        End If

        ' The display is refreshed whether or not the tag was changed.
        Call RefreshDisplay()

        Me.pnlEditArea.Invalidate()

    End Sub

    ''' <summary>
    ''' Offers the traits matched by the targetlistincludes tag as targets, with entries already in
    ''' chosentargets preselected. It rewrites that tag from the picks, and then rebuilds this
    ''' trait's taboos and bonuses so that they apply to the new targets.
    ''' </summary>
    Private Sub ChooseBonusTargets()

        Dim OldCatList As String
        Dim NewCatList As String
        Dim pTemp As GCATrait
        Dim PotentialTargets As New Collection 'of QuickPickItem
        Dim Targets As Collection 'of GCATraits
        Dim ThisPut As frmQuickPick.QuickPickItem
        Dim qpTemp As frmQuickPick
        Dim textTemp As String

        OldCatList = pItem.TagItem("chosentargets")

        ' Collect a list of objects to which this trait could target bonuses.
        Targets = modHelperFunctions.SelectedCharacterTraitsByCriteria(pItem.Owner, pItem.TagItem("targetlistincludes"))
        For Each pTemp In Targets
            ThisPut = New frmQuickPick.QuickPickItem
            ' The picker shows FullNameTL, but matching and storage use FullName.
            ThisPut.DisplayText = modHelperFunctions.ReturnListPrefix(pTemp.ItemType) _
              & ":" & pTemp.FullNameTL
            ThisPut.UserData = pTemp
            ' Targets already in the tag start out selected. This compares against the same
            ' prefix:name text that is stored in the tag.
            textTemp = modHelperFunctions.ReturnListPrefix(pTemp.ItemType) & ":" & pTemp.FullName()
            ' A stored entry may appear either bare or wrapped in braces, so both forms are
            ' checked.
            If InCat(textTemp, OldCatList) OrElse InCat("{" & textTemp & "}", OldCatList) Then
                ThisPut.IsSelected = True
            End If
            PotentialTargets.Add(ThisPut)
        Next

        ' Get the new stuff.
        qpTemp = New frmQuickPick
        Me.Cursor = Cursors.WaitCursor
        qpTemp.Hide()
        qpTemp.Font = Me.Font
        qpTemp.ListItems = PotentialTargets
        qpTemp.Caption = "Pick the items below that are meant to receive the bonuses from this item."
        Me.Cursor = Cursors.Default

        qpTemp.ShowDialog()

        ' When the dialog is canceled, the chosentargets tag is left unchanged.
        If Not qpTemp.Canceled Then
            ' User picked one or more items...

            NewCatList = ""
            For Each ThisPut In PotentialTargets
                If ThisPut.IsSelected Then
                    pTemp = CType(ThisPut.UserData, GCATrait)

                    textTemp = ReturnListPrefix(pTemp.ItemType)
                    ' Traits whose type has no list prefix are skipped and never stored.
                    If textTemp <> "" Then
                        textTemp = textTemp & ":" & pTemp.FullName()
                        ' Names containing a comma are wrapped in braces so they stay a single
                        ' entry in the list.
                        If textTemp.Contains(",") Then
                            textTemp = "{" & textTemp & "}"
                        End If
                        InsertItemIntoList(textTemp, NewCatList)
                    End If
                End If
            Next

            ' With nothing selected, the tag is removed rather than stored as empty text.
            If NewCatList = "" Then
                ' Means no items selected; delete the tag.
                pItem.DeleteTag("chosentargets")
            Else
                pItem.TagItem("chosentargets") = NewCatList
            End If
        End If
        qpTemp.Dispose()

        ' Adjust bonuses and push the trickle.
        pItem.Owner.RemoveTaboosFromOwner(pItem)
        pItem.Owner.RemoveBonusesFromOwner(pItem, True)
        pItem.Owner.AddTaboosFromOwner(pItem)
        pItem.Owner.AddBonusesFromOwner(pItem)
        pItem.Calculate()
        pItem.Owner.PushTrickle(pItem)
        pItem.Dirty = True
        Call RefreshDisplay()

    End Sub

    Private Sub btnEditModes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditModes.Click

        EditModes()

    End Sub

#Region "List Events"

    ''' <summary>
    ''' Deletes every selected modifier first and then recalculates once, rather than once per
    ''' modifier.
    ''' </summary>
    Private Sub List_DeleteMods(ByVal SelectedMods As Collection, ByVal sender As Object)

        Dim ModToKill As GCAModifier

        For Each ModToKill In SelectedMods
            List_DeleteMod(ModToKill)
        Next

        pItem.Calculate()
        Call RefreshDisplay()

    End Sub

    ''' <summary>
    ''' Recurses depth-first, so every nested modifier is removed through the root character before
    ''' its parent is removed.
    ''' </summary>
    Private Sub List_DeleteMod(ByVal DeleteMod As GCAModifier)

        Dim pChar As GCACharacter
        Dim pMod As GCAModifier

        pChar = RootOwnerChar(DeleteMod)

        ' Kill submods first.
        If DeleteMod.Mods.Count() > 0 Then
            For Each pMod In DeleteMod.Mods
                List_DeleteMod(pMod)
            Next
        End If

        ' Kill selected mod.
        pChar.RemoveMod(DeleteMod.Owner, DeleteMod.CollectionKey)

    End Sub

    ''' <summary>
    ''' Steps each selected modifier up once and then recalculates a single time.
    ''' </summary>
    Private Sub List_IncrementMods(ByVal SelectedMods As Collection, ByVal sender As Object)

        Dim IncMod As GCAModifier

        For Each IncMod In SelectedMods
            IncMod.Increment()
        Next

        pItem.Calculate()
        Call RefreshDisplay()

    End Sub

    ''' <summary>
    ''' Steps each selected modifier down once and then recalculates a single time.
    ''' </summary>
    Private Sub List_DecrementMods(ByVal SelectedMods As Collection, ByVal sender As Object)

        Dim DecMod As GCAModifier

        For Each DecMod In SelectedMods
            DecMod.Decrement()
        Next

        pItem.Calculate()
        Call RefreshDisplay()

    End Sub

    Private Sub List_ItemsSelected(ByVal SelectedMods As Collection, ByVal sender As Object)

        ' For now, just pass the buck to InfoPrint.
        frmMain.InfoPrint(SelectedMods)

    End Sub

    ''' <summary>
    ''' Opens the advanced editor on the selected modifiers. A Nothing selection disposes the dialog
    ''' and restores the cursor without showing anything.
    ''' </summary>
    Private Sub List_EditMods(ByVal SelectedMods As Collection, ByVal sender As Object)

        Dim f As frmEditItemsAdvanced

        ' Instantiate dialog.
        f = New frmEditItemsAdvanced
        Me.Cursor = Cursors.WaitCursor

        If SelectedMods Is Nothing Then
            Me.Cursor = Cursors.Default
            f.Dispose()
            Exit Sub
        End If

        f.Hide()
        f.Items = SelectedMods
        f.Font = Me.Font
        Me.Cursor = Cursors.Default
        f.ShowDialog(frmMain)
        ' A canceled edit skips the recalculation and refresh.
        If Not f.Canceled Then
            ' Make sure nothing else changed in memory.
            pItem.Calculate()
            ' Update the display with any changes.
            Call RefreshDisplay()
        End If
        f.Dispose()

    End Sub

#End Region

    ''' <summary>
    ''' Checks the text for balanced parentheses and an even number of double quotes. It returns
    ''' True if either check fails, so "(a(b)" with 2 opening and 1 closing parenthesis fails.
    ''' </summary>
    Private Function ContainsBadTagData(ByVal control As Control, ByVal text As String, ByVal tag As String) As Boolean

        Dim Mess As String = ""

        ContainsBadTagData = False

        ' Each error is keyed by its message, which includes the tag name, so one tag's errors can
        ' be cleared without clearing another's.
        Mess = tag & ": has mismatched parentheses."
        If InCount(text, "(") <> InCount(text, ")") Then
            ' Add an error about mismatched parens.
            Errors.AddError(Mess, control)
            ContainsBadTagData = True
        Else
            ' Clear any errors to the contrary.
            Errors.ClearError(Mess)
        End If

        Mess = tag & ": has unmatched quotes."
        ' An odd count means a quote is left open; three quotes give 3 Mod 2 = 1.
        If InCount(text, """") Mod 2 <> 0 Then
            Errors.AddError(Mess, control)
            ContainsBadTagData = True
        Else
            Errors.ClearError(Mess)
        End If

        ' The event depends on the total error count, which can include errors left by other tags,
        ' not only on the checks in this call.
        If Errors.ErrorsCount = 0 Then
            Errors.Visible = False
            RaiseEvent ValidData(Me, New EventArgs())
        Else
            Errors.Visible = True
            RaiseEvent InvalidData(Me, New EventArgs())
        End If

    End Function


    ''' <summary>
    ''' Rebuilds the bonuses this trait grants from the Gives text box. It removes the old bonuses,
    ''' rewrites or deletes the gives tag, and re-adds the bonuses from the new tag, all between
    ''' WorkingStart and WorkingEnd.
    ''' </summary>
    Private Sub ForceGivesUpdate()

        Dim newVal As String = ""

        EngineConfig.WorkingStart("Gives", 1, "Adjusting bonuses granted...")

        ' Clear all bonuses.
        pItem.Owner.RemoveBonusesFromOwner(pItem, True)
        ' Rewrite values.
        newVal = Trim(txtGivesEdit.Text)
        ' Trimmed again after CleanUpText, so that blank-only text leads to the tag being deleted.
        newVal = CleanUpText(newVal).Trim
        If newVal = "" Then
            pItem.DeleteTag("gives")
        Else
            pItem.TagItem("gives") = newVal
        End If
        ' Replace bonuses.
        pItem.Owner.AddBonusesFromOwner(pItem)

        pItem.Calculate()
        pItem.Owner.PushTrickle(pItem)

        EngineConfig.WorkingEnd()

    End Sub

    ''' <summary>
    ''' Adds a placeholder bonus, "+1 from something", for the user to edit afterwards.
    ''' </summary>
    Private Sub AddBonus()

        Dim bTemp As GCA5Engine.Bonus = New GCA5Engine.Bonus
        Dim BonusText As String = "+1 from something"
        Dim BonusSuccess As Boolean
        Dim OldVal As String

        ' Add bonus to pItem.
        bTemp.Owner = pItem
        BonusSuccess = bTemp.CreateBonusFromText(BonusText)
        ' The bonus object is added only if the text parses, but the text is appended to the gives
        ' tag either way.
        If BonusSuccess Then
            pItem.Owner.Bonuses.Add(bTemp)
        End If

        ' Add text equivalent to pItem's "Gives" tag.
        OldVal = pItem.TagItem("gives")
        If OldVal = "" Then
            OldVal = BonusText
        Else
            ' Entries in the gives tag are joined with ", ".
            OldVal = OldVal & ", " & BonusText
        End If
        pItem.TagItem("gives") = OldVal

        Call RefreshDisplay()

    End Sub

    ''' <summary>
    ''' Opens the modes editor on pItem. If it is accepted, the method recalculates, pushes the
    ''' changes to affected traits and refreshes.
    ''' </summary>
    Private Sub EditModes()

        Dim mods As frmEditModes

        mods = New frmEditModes
        ' In tablet mode, the dialog cannot be maximized.
        If frmMain.DisplayConfig.InTabletMode Then
            mods.MaximizeBox = False
        End If
        Me.Cursor = Cursors.WaitCursor
        mods.Hide()
        mods.Item = pItem
        mods.Font = Me.Font
        Me.Cursor = Cursors.Default
        mods.ShowDialog(frmMain)
        If Not mods.Canceled Then
            ' Update the display with any changes.
            pItem.Calculate()
            ' Push any changes down to affected traits.
            pItem.Owner.PushTrickle(pItem)
            ' Force a complete update.
            Call RefreshDisplay()
        End If

    End Sub

    ''' <summary>
    ''' Recalculates after an armor change and pushes the result to the rest of the character before
    ''' redisplaying.
    ''' </summary>
    Private Sub DoArmor()

        ' Rebuilt base traits.
        pItem.Calculate()

        ' Push changes down to the rest of the character.
        pItem.Owner.PushTrickle(pItem)

        ' Re-display.
        Call RefreshDisplay()

    End Sub

    ''' <summary>
    ''' Registers every panel name, uses that registration order as the default display order, and
    ''' creates one SimpleEditPanelData per name. Each Collection.Add keys the entry by its own
    ''' name, so a repeated name would fail.
    ''' </summary>
    Private Sub InitPanels()

        Dim ThisPanel As SimpleEditPanelData
        Dim PanelName As String

        KnownPanels = New Collection
        PanelOrder = New Collection
        PanelData = New Dictionary(Of String, SimpleEditPanelData)

        KnownPanels.Add("NameCostTL", "NameCostTL")
        KnownPanels.Add("AttributeDisplay", "AttributeDisplay")
        KnownPanels.Add("Modifiers", "Modifiers")
        KnownPanels.Add("Where", "Where")
        KnownPanels.Add("UserNotes", "UserNotes")
        KnownPanels.Add("Familiarities", "Familiarities")
        KnownPanels.Add("Description", "Description")
        KnownPanels.Add("Page", "Page")
        KnownPanels.Add("VTTNotes", "VTTNotes")
        KnownPanels.Add("Default", "Default")
        KnownPanels.Add("DefaultedFrom", "DefaultedFrom")
        KnownPanels.Add("Needs", "Needs")
        KnownPanels.Add("StillNeeded", "StillNeeded")
        KnownPanels.Add("Taboo", "Taboo")
        KnownPanels.Add("CurrentTaboos", "CurrentTaboos")
        KnownPanels.Add("Gives", "Gives")
        KnownPanels.Add("BonusesGenerated", "BonusesGenerated")
        KnownPanels.Add("BonusBuilder", "BonusBuilder")
        KnownPanels.Add("Conditional", "Conditional")
        KnownPanels.Add("ConditionalBonusesGenerated", "ConditionalBonusesGenerated")
        KnownPanels.Add("BonusesList", "BonusesList")
        KnownPanels.Add("ConditionalsList", "ConditionalsList")
        KnownPanels.Add("Links", "Links")
        KnownPanels.Add("Armor", "Armor")
        KnownPanels.Add("ArmorCurrent", "ArmorCurrent")
        KnownPanels.Add("Options", "Options")
        KnownPanels.Add("AttackModes", "AttackModes")
        KnownPanels.Add("Uses", "Uses")

        ' Default order is the known order.
        For Each PanelName In KnownPanels
            PanelOrder.Add(PanelName, PanelName)
        Next

        ' Build the data for each panel.
        For Each PanelName In PanelOrder
            ThisPanel = New SimpleEditPanelData
            ThisPanel.Name = PanelName
            PanelData.Add(PanelName, ThisPanel)
        Next

    End Sub

End Class

''' <summary>
''' Display settings for one panel: its name, height, whether it is excluded, and its background,
''' which defaults to the system window color.
''' </summary>
Public Class SimpleEditPanelData
    Public Sub New()
        Name = ""
        Height = 0
        Exclude = False
        BackColor = SystemColors.Window
    End Sub

    Public Property Name As String
    Public Property Height As Integer
    Public Property Exclude As Boolean
    Public Property BackColor As Color
End Class
