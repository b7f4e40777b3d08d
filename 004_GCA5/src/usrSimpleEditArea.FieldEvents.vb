' Event handlers for a user control that edits one GCATrait held in pItem. Assigning EditItem
' stores the trait, picks its colour profile and builds the child list and the display. After
' that, each field's Validating handler trims and cleans its text, writes it into a tag on pItem
' (deleting the tag when the text is empty), and often recalculates the trait or its owner before
' calling RefreshDisplay. The check box handlers exit while the shared Refreshing flag is set, so
' values loaded into controls during a display refresh are not written back into the trait. The
' child list is owner-drawn, with column positions and widths taken from the ColLefts and
' ColWidths arrays.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports GCA5.modEnums
Imports GCA5Engine
Imports GCA5Engine.modConstants
Imports GCA5Engine.modEnums
Imports GCA5Engine.modHelperFunctions

Partial Public Class usrSimpleEditArea
    Inherits System.Windows.Forms.UserControl

    Public Event ModsButtonClicked As ModsButtonClickedEventHandler
    Public Event InvalidData As InvalidDataEventHandler
    Public Event ValidData As ValidDataEventHandler
    ''' <summary>
    ''' The rich text editors raise this pair of events on Enter and Leave, so the host learns when
    ''' one of them wants the Enter key and when it gives it back.
    ''' </summary>
    Public Event EnterKeyOwnershipRequested As EnterKeyOwnershipRequestedEventHandler
    Public Event EnterKeyOwnershipRelinquished As EnterKeyOwnershipRelinquishedEventHandler

    Public Property EditItem() As GCATrait
        Get
            Return pItem
        End Get
        Set(ByVal value As GCATrait)
            ' A Nothing value is ignored and the previous item stays loaded.
            If value Is Nothing Then
                Exit Property
            End If
            pItem = value
            ' The colour profile is set before the list and display are built because
            ' lstChildren_DrawItem reads MyColorProfile for every row it paints.
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterTraitColors(pItem.ItemType)
            BuildChildrenListBox()
            BuildDisplay()
        End Set
    End Property

    Public Property ShowAllFields() As Boolean
        Get
            Return _ShowAllFields
        End Get
        Set(ByVal value As Boolean)
            ' Only the flag is stored here; setting it does not rebuild the display.
            _ShowAllFields = value
        End Set
    End Property

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' SaveItemsToDataFile takes a collection, so the single edited trait is wrapped in a new
        ' one.
        Dim tempCol As New Collection
        tempCol.Add(pItem)
        frmMain.SaveItemsToDataFile(tempCol)
    End Sub

    Private Sub btnTargets_Click(sender As Object, e As EventArgs) Handles btnTargets.Click
        ChooseBonusTargets()
    End Sub

    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles txtMods.KeyDown,
        txtNotes.KeyDown, txtGives.KeyDown, txtConditionals.KeyDown, txtBonuses.KeyDown,
        txtNeeds.KeyDown, txtGivesEdit.KeyDown, txtNeedsEdit.KeyDown, txtConditionalsEdit.KeyDown,
        txtGivesConditionals.KeyDown
        ' Shared by the listed text boxes so that Ctrl+A selects their whole text.
        Dim box As TextBox = DirectCast(sender, TextBox)
        If e.KeyCode = Keys.A AndAlso e.Control Then
            box.SelectionStart = 0
            box.SelectionLength = box.Text.Length
        End If
    End Sub

    Private Sub chkSetIndividually_CheckedChanged(sender As Object, e As EventArgs) Handles chkSetIndividually.CheckedChanged
        SetDamageModesIndividually()
    End Sub

    Private Sub usrUses_SizeChanged(sender As Object, e As EventArgs) Handles usrUses.SizeChanged
        ' Keeps the panel's client height equal to the height of usrUses while leaving the width
        ' unchanged.
        pnlUses.ClientSize = New Size(pnlUses.ClientSize.Width, usrUses.Height)
    End Sub

    Private Sub usrMeleeWeaponModes_ValuesChanged(sender As Object, e As EventArgs) Handles usrMeleeWeaponModes.ValuesChanged
        ' A change in melee mode values recalculates the trait before the display is refreshed, so
        ' the display shows the new results.
        pItem.Calculate()
        RefreshDisplay()
    End Sub

    Private Sub usrRangedWeaponModes_ValuesChanged(sender As Object, e As EventArgs) Handles usrRangedWeaponModes.ValuesChanged
        pItem.Calculate()
        RefreshDisplay()
    End Sub

    Private Sub lstChildren_ClientSizeChanged(sender As Object, e As EventArgs) Handles lstChildren.ClientSizeChanged
        ' ResetChildDisplay runs on every client size change of the child list.
        ResetChildDisplay()
    End Sub

    Private Sub lstChildren_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lstChildren.DrawItem
        ' A negative index means there is no item to draw, for example when the list is empty.
        If e.Index < 0 Then Exit Sub
        Dim ChildItem As GCATrait = DirectCast(lstChildren.Items(e.Index), GCATrait)
        Dim itemLeft As Integer = e.Bounds.Left
        Dim itemTop As Integer = e.Bounds.Top
        Dim itemWidth As Integer = e.Bounds.Width
        Dim itemHeight As Integer = e.Bounds.Height
        Dim columnLeft As Integer = 0
        Dim columnWidth As Integer = 0
        Dim toPrint As String = ""
        Dim numCols As Integer
        Dim j As Integer
        Dim ColText() As String

        Dim sf As New StringFormat
        Dim sfLeft As New StringFormat

        sfLeft.Alignment = StringAlignment.Near
        sfLeft.LineAlignment = StringAlignment.Center
        sfLeft.FormatFlags = StringFormatFlags.NoWrap

        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        ' ColLefts and ColWidths are read from index 1 upward, so their upper bound is the number
        ' of columns and element 0 is not drawn.
        numCols = UBound(ColLefts)

        Dim g As Graphics
        g = e.Graphics
        Dim tSize As SizeF

        Dim bmpPortrait As Bitmap = Nothing


        e.DrawBackground()

        Dim myPen As Pen
        Dim myForeBrush As Brush
        Dim myBackBrush As Brush

        ' Default row colours; they are disposed and replaced below when the row is selected or
        ' has an odd index.
        myForeBrush = New SolidBrush(MyColorProfile.TraitForeColor)
        myBackBrush = New SolidBrush(MyColorProfile.TraitBackColor)
        myPen = New Pen(MyColorProfile.TraitBorderColor)

        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            myForeBrush.Dispose()
            myBackBrush.Dispose()
            myPen.Dispose()
            myForeBrush = New SolidBrush(MyColorProfile.SelectedTraitForeColor)
            myBackBrush = New SolidBrush(MyColorProfile.SelectedTraitBackColor)
            myPen = New Pen(MyColorProfile.SelectedTraitBorderColor)
        ElseIf e.Index / 2 <> e.Index \ 2 Then
            myForeBrush.Dispose()
            myBackBrush.Dispose()
            myPen.Dispose()
            myForeBrush = New SolidBrush(MyColorProfile.AltTraitForeColor)
            myBackBrush = New SolidBrush(MyColorProfile.AltTraitBackColor)
            myPen = New Pen(MyColorProfile.AltTraitBorderColor)
        End If

        ' The background starts at x = 0 rather than at e.Bounds.Left, and it spans the full item
        ' width.
        Dim pt As New Point(0, itemTop)
        Dim tsize2 As New SizeF(itemWidth, itemHeight)
        Dim b As New RectangleF(CType(pt, PointF), tsize2)

        g.FillRectangle(myBackBrush, b)

        ' The pen width is subtracted so the right and bottom border lines fall inside the filled
        ' rectangle.
        g.DrawRectangle(myPen, pt.X, pt.Y, tsize2.Width - myPen.Width, tsize2.Height - myPen.Width)

        ReDim ColText(numCols)


        ' One column shows only the name, two columns add points with a " pts" suffix, and three
        ' or more show name, score and relative level. Any entries past index 3 stay Nothing.
        Select Case numCols
            Case 1
                ColText(1) = ChildItem.DisplayName
            Case 2
                ColText(1) = ChildItem.DisplayName
                ColText(2) = ChildItem.Points & " pts"
            Case Else
                ColText(1) = ChildItem.DisplayName
                ColText(2) = ChildItem.DisplayScore
                ColText(3) = ChildItem.RelativeLevel
        End Select

        For j = 1 To numCols
            ' The first column is left-aligned and the others are right-aligned. sfLeft is reused,
            ' so its alignment is set again on every pass.
            Select Case j
                Case 1
                    sfLeft.Alignment = StringAlignment.Near
                Case Else
                    sfLeft.Alignment = StringAlignment.Far
            End Select
            toPrint = ColText(j)
            columnLeft = ColLefts(j)
            columnWidth = ColWidths(j)
            ' A non-empty "indentme" tag shifts only the name column 16 pixels to the right.
            If j = 1 AndAlso ChildItem.TagItem("indentme") <> "" Then
                columnLeft += 16
            End If
            pt = New Point(columnLeft, itemTop)
            tsize2 = New SizeF(columnWidth, itemHeight)
            tSize = g.MeasureString(toPrint, sender.Font)

            ' When the text is too wide, it is measured again within the column width less
            ' ellipsisWidth, and "..." is drawn just after it. Example: a 100 px column,
            ' ellipsisWidth 12 and 140 px of text give a fitted width of about 88, so the ellipsis
            ' starts near columnLeft + 88.
            If tSize.Width > columnWidth Then
                tSize = g.MeasureString(toPrint, sender.Font, columnWidth - ellipsisWidth, sfLeft)
                tsize2 = New SizeF(tSize.Width, itemHeight)
                g.DrawString("...", sender.Font, myForeBrush, New RectangleF(New Point(CInt(columnLeft + tsize2.Width), itemTop), New SizeF(ellipsisWidth, itemHeight)), sf)
            End If
            Dim fittedSize As New RectangleF(pt, tsize2)
            ' now assign the value to the cell
            g.DrawString(toPrint, sender.Font, myForeBrush, fittedSize, sfLeft)
        Next

        e.DrawFocusRectangle()
        ' Every brush, pen and StringFormat created in this handler is disposed here, including
        ' the replacements chosen above.
        myForeBrush.Dispose()
        myBackBrush.Dispose()
        myPen.Dispose()
        sf.Dispose()
        sfLeft.Dispose()
    End Sub


    Private Sub chkOptSpec_CheckedChanged(sender As Object, e As EventArgs) Handles chkOptSpec.CheckedChanged
        ' Skipped while Refreshing is set, so a check state loaded from the trait during a refresh
        ' does not write back to it.
        If Refreshing Then Exit Sub
        If chkOptSpec.CheckState = CheckState.Checked Then
            pItem.SetOptionalSpecialtyStatus(True)
        Else
            pItem.SetOptionalSpecialtyStatus(False)
        End If
        RefreshDisplay()
    End Sub

    Private Sub chkNoDisads_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoDisads.CheckedChanged
        If Refreshing Then Exit Sub
        If chkNoDisads.CheckState = CheckState.Checked Then
            ' The "ndl" tag is set to 1 when checked and removed when cleared. The whole owner is
            ' then recalculated, not just this trait.
            pItem.TagItem("ndl") = 1
        Else
            pItem.DeleteTag("ndl")
        End If
        pItem.Owner.Calculate()
        RefreshDisplay()
    End Sub

    Private Sub chkGMSheet_CheckedChanged(sender As Object, e As EventArgs) Handles chkGMSheet.CheckedChanged
        If Refreshing Then Exit Sub
        If chkGMSheet.CheckState = CheckState.Checked Then
            ' When checked, the "gms" tag holds "yes"; when unchecked, the tag is removed.
            pItem.TagItem("gms") = "yes"
        Else
            pItem.DeleteTag("gms")
        End If
        RefreshDisplay()
    End Sub

    Private Sub chkAltAttack_CheckedChanged(sender As Object, e As EventArgs) Handles chkAltAttack.CheckedChanged
        If Refreshing Then Exit Sub
        If chkAltAttack.CheckState = CheckState.Checked Then
            ' This check box and chkParentModsToChildMods share the "childprofile" tag, with "1"
            ' here and "2" there. Clearing either one deletes the tag whatever value it held, and
            ' PushTrickle then passes the change on through the owner.
            pItem.TagItem("childprofile") = "1"
        Else
            pItem.DeleteTag("childprofile")
        End If
        pItem.Owner.PushTrickle(pItem)
        RefreshDisplay()
    End Sub

    Private Sub chkParentModsToChildMods_CheckedChanged(sender As Object, e As EventArgs) Handles chkParentModsToChildMods.CheckedChanged
        If Refreshing Then Exit Sub
        If chkParentModsToChildMods.CheckState = CheckState.Checked Then
            pItem.TagItem("childprofile") = "2"
        Else
            pItem.DeleteTag("childprofile")
        End If
        pItem.Owner.PushTrickle(pItem)
        RefreshDisplay()
    End Sub

    Private Sub txtAltSlots_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAltSlots.KeyDown
        ' KeyDown decides whether the key is a digit from either the top row or the keypad, and
        ' KeyPress then suppresses the character when nonNumberEntered is set. Backspace is
        ' allowed. Any key pressed with Shift counts as a non-number, which blocks the symbols on
        ' the digit keys.
        nonNumberEntered = False
        If (e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9) AndAlso (e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9) Then
            If e.KeyCode <> Keys.Back Then
                nonNumberEntered = True
            End If
        End If
        If Control.ModifierKeys = Keys.Shift Then
            nonNumberEntered = True
        End If
    End Sub

    Private Sub txtAltSlots_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAltSlots.KeyPress
        If nonNumberEntered = True Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtAltSlots_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtAltSlots.Validating
        Dim newAltSlots As String = Trim(txtAltSlots.Text)
        ' A blank entry and "1" both delete the "altabilityslots" tag; any other text is stored as
        ' typed. PushTrickle runs before Calculate.
        If newAltSlots = "" OrElse newAltSlots = "1" Then
            pItem.DeleteTag("altabilityslots")
        Else
            pItem.TagItem("altabilityslots") = newAltSlots
        End If
        pItem.Owner.PushTrickle(pItem)
        pItem.Calculate()
    End Sub

    Private Sub txtLevel_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtLevel.Validating
        ' Read-only level boxes are not applied.
        If txtLevel.ReadOnly Then Exit Sub
        Dim OK As Boolean
        Dim myString As String
        Dim newLevel As Double

        myString = txtLevel.Text
        ' Non-numeric input becomes 0; for example, "abc" on a level 3 trait calls SetScoreTo(0).
        If Not IsNumeric(myString) Then
            myString = "0"
        End If
        newLevel = CDbl(myString)
        ' Attributes compare the entry with Score and other traits compare it with Level. Both
        ' apply the change through SetScoreTo, and the display refreshes only when the value
        ' differs.
        Select Case pItem.ItemType
            Case TraitTypes.Attributes
                If newLevel <> pItem.Score Then
                    OK = pItem.SetScoreTo(newLevel)
                    RefreshDisplay()
                End If
            Case Else
                If newLevel <> pItem.Level Then
                    OK = pItem.SetScoreTo(newLevel)
                    RefreshDisplay()
                End If
        End Select
    End Sub


    Private Sub txtCount_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtCount.Validating
        ' Same flow as txtLevel_Validating without the attribute case: non-numeric text becomes 0
        ' and is compared with Level before SetScoreTo.
        If txtCount.ReadOnly Then Exit Sub
        Dim OK As Boolean
        Dim myString As String
        Dim newLevel As Double

        myString = txtCount.Text
        If Not IsNumeric(myString) Then
            myString = "0"
        End If
        newLevel = CDbl(myString)

        If newLevel <> pItem.Level Then
            OK = pItem.SetScoreTo(newLevel)
            RefreshDisplay()
        End If
    End Sub

    Private Sub txtPoints_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtPoints.Validating
        If txtPoints.ReadOnly Then Exit Sub
        Dim myString As String
        Dim newPoints As Double

        myString = txtPoints.Text
        ' Non-numeric text becomes 0 and negative values are clamped to 0, so "-5" stores 0.
        If Not IsNumeric(myString) Then
            myString = "0"
        End If
        newPoints = CDbl(myString)
        If newPoints < 0 Then newPoints = 0
        ' The entry is compared with the calculated Points but written to BasePoints, and
        ' Calculate then derives Points again.
        If newPoints <> pItem.Points Then
            pItem.BasePoints = newPoints
            pItem.Calculate()
            RefreshDisplay()
        End If
    End Sub

    Private Sub txtName_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
        ' Both name boxes are reset to the normal window colour, or to the control colour when
        ' read-only.
        txtName.BackColor = SystemColors.Window
        txtNameExt.BackColor = SystemColors.Window
        If txtName.ReadOnly Then txtName.BackColor = SystemColors.Control
        If txtNameExt.ReadOnly Then txtNameExt.BackColor = SystemColors.Control
        Dim box As TextBox
        ' When ValidName fails, e.Cancel keeps focus in the box, but the bad-tag check at the end
        ' still runs.
        If Not ValidName() Then
            e.Cancel = True
        Else
            Dim testName As String
            Dim testNameExt As String
            Dim currentName As String = pItem.Name
            Dim currentNameExt As String = pItem.NameExt
            testName = Trim(txtName.Text)
            testNameExt = Trim(txtNameExt.Text)
            ' The trimmed text is compared with the stored name before cleaning, so an unchanged
            ' base name leaves without renaming.
            If testName = currentName Then Exit Sub
            testName = CleanUpText(testName).Trim()
            testNameExt = CleanUpText(testNameExt).Trim()
            ' A name and extension pair that DupeName reports cancels the focus change, so nothing
            ' is renamed.
            If DupeName(testName, testNameExt) Then
                e.Cancel = True
                Exit Sub
            End If
            ' The rename goes through the owner, with a wait cursor shown around it, and
            ' ItemNameChanged is raised afterwards.
            Cursor = Cursors.WaitCursor
            pItem.Owner.RenameItem(pItem, testName, testNameExt, False, False)
            RefreshDisplay()
            Cursor = Cursors.Default
            RaiseEvent ItemNameChanged(Me, New System.EventArgs)
        End If
        box = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "name") Then Exit Sub
    End Sub


    Private Sub txtNameExt_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtNameExt.Validating
        ' Unlike txtName_Validating, there is no ValidName check; only the extension is compared
        ' with the stored value before both parts go to RenameItem.
        txtName.BackColor = SystemColors.Window
        txtNameExt.BackColor = SystemColors.Window
        If txtName.ReadOnly Then txtName.BackColor = SystemColors.Control
        If txtNameExt.ReadOnly Then txtNameExt.BackColor = SystemColors.Control
        Dim testName As String
        Dim testNameExt As String
        Dim currentName As String = pItem.Name
        Dim currentNameExt As String = pItem.NameExt
        testName = Trim(txtName.Text)
        testNameExt = Trim(txtNameExt.Text)
        If testNameExt = currentNameExt Then Exit Sub
        testName = CleanUpText(testName).Trim()
        testNameExt = CleanUpText(testNameExt).Trim()
        If DupeName(testName, testNameExt) Then
            e.Cancel = True
            Exit Sub
        End If
        pItem.Owner.RenameItem(pItem, testName, testNameExt, False, False)
        RefreshDisplay()
        RaiseEvent ItemNameChanged(Me, New System.EventArgs)
        Dim box As TextBox = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "nameext") Then Exit Sub
    End Sub

    Private Sub txtTL_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtTL.Validating
        Dim box As TextBox
        Dim myString As String = Trim(txtTL.Text)
        ' The text is trimmed, passed through CleanUpText and trimmed again, the same pattern the
        ' other text field handlers below use.
        myString = CleanUpText(myString).Trim()
        If myString = "" Then ' A legit "0" tag is desirable in some cases.
            pItem.DeleteTag("tl")
        Else
            pItem.TagItem("tl") = myString
        End If
        box = DirectCast(sender, TextBox)
        ' The back colour returns to Window only when ContainsBadTagData reports nothing;
        ' otherwise the box keeps its current colour. The same pattern ends the handlers below.
        If ContainsBadTagData(box, box.Text, "tl") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtWhereEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtWhereEdit.Validating
        ' The "where" tag is written only while the editor is visible, but the bad-tag check and
        ' colour reset run either way.
        If txtWhereEdit.Visible Then
            Dim myString As String = Trim(txtWhereEdit.Text)
            myString = CleanUpText(myString).Trim()
            If myString = "" Then
                pItem.DeleteTag("where")
            Else
                pItem.TagItem("where") = myString
            End If
        End If
        Dim box As TextBox = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "where") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtPage_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtPage.Validating
        Dim box As TextBox
        Dim myString As String = Trim(txtPage.Text)
        myString = CleanUpText(myString).Trim()
        ' An empty page entry removes the "page" tag instead of storing an empty value.
        If myString = "" Then
            pItem.DeleteTag("page")
        Else
            pItem.TagItem("page") = myString
        End If
        box = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "page") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtNotes_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtNotes.Validating
        Dim box As TextBox
        Dim myString As String = Trim(txtNotes.Text)
        myString = CleanUpText(myString).Trim()
        ' The notes box text goes to the "vttnotes" tag.
        If myString = "" Then
            pItem.DeleteTag("vttnotes")
        Else
            pItem.TagItem("vttnotes") = myString
        End If
        box = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "vttnotes") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Raised on entry to the user notes editor; the Leave handler below gives the key back.
    ''' </summary>
    Private Sub rtfUserNotes_Enter(sender As Object, e As EventArgs) Handles rtfUserNotes.Enter
        RaiseEvent EnterKeyOwnershipRequested(Me, New System.EventArgs)
    End Sub

    Private Sub rtfUserNotes_Leave(sender As Object, e As EventArgs) Handles rtfUserNotes.Leave
        RaiseEvent EnterKeyOwnershipRelinquished(Me, New System.EventArgs)
    End Sub

    Private Sub rtfUserNotes_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles rtfUserNotes.Validating
        Dim box As MiserSimpleRTFEditor
        ' The RTF markup is what gets stored, but emptiness is judged on the plain text, so a box
        ' holding only formatting with no text deletes the "usernotes" tag.
        Dim myString As String = Trim(rtfUserNotes.RTF)
        Dim myPureText As String = Trim(rtfUserNotes.Text)
        myString = CleanUpText(myString).Trim()
        myPureText = CleanUpText(myPureText).Trim()
        If myPureText = "" Then
            pItem.DeleteTag("usernotes")
        Else
            pItem.TagItem("usernotes") = myString
        End If
        box = DirectCast(sender, MiserSimpleRTFEditor)
        If ContainsBadTagData(box, box.Text, "usernotes") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub rtfDescription_Enter(sender As Object, e As EventArgs) Handles rtfDescription.Enter
        RaiseEvent EnterKeyOwnershipRequested(Me, New System.EventArgs)
    End Sub

    Private Sub rtfDescription_Leave(sender As Object, e As EventArgs) Handles rtfDescription.Leave
        RaiseEvent EnterKeyOwnershipRelinquished(Me, New System.EventArgs)
    End Sub

    Private Sub rtfDescription_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles rtfDescription.Validating
        Dim box As MiserSimpleRTFEditor
        ' As with user notes, the stored "description" value is the RTF markup, while the plain
        ' text decides whether the tag is deleted.
        Dim myString As String = Trim(rtfDescription.RTF)
        Dim myPureText As String = Trim(rtfDescription.Text)
        myString = CleanUpText(myString).Trim()
        myPureText = CleanUpText(myPureText).Trim()
        If myPureText = "" Then
            pItem.DeleteTag("description")
        Else
            pItem.TagItem("description") = myString
        End If
        box = DirectCast(sender, MiserSimpleRTFEditor)
        If ContainsBadTagData(box, box.Text, "description") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtFamiliarities_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtFamiliarities.Validating
        Dim box As TextBox
        Dim myString As String = Trim(txtFamiliarities.Text)
        myString = CleanUpText(myString).Trim()
        ' An empty entry removes the "familiarities" tag; any other text is stored as cleaned.
        If myString = "" Then
            pItem.DeleteTag("familiarities")
        Else
            pItem.TagItem("familiarities") = myString
        End If
        box = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "familiarities") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtDefaultEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDefaultEdit.Validating
        ' The tag is written only while the editor is visible, but Calculate and RefreshDisplay
        ' run even when it is hidden.
        If txtDefaultEdit.Visible Then
            Dim myString As String = Trim(txtDefaultEdit.Text)
            myString = CleanUpText(myString).Trim()
            If myString = "" Then
                pItem.DeleteTag("default")
            Else
                pItem.TagItem("default") = myString
            End If
        End If
        pItem.Calculate()
        RefreshDisplay()
        Dim box As TextBox = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "default") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtNeedsEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtNeedsEdit.Validating
        ' Same as the default editor: the "needs" tag is written only when visible, and the
        ' recalculation runs in every case.
        If txtNeedsEdit.Visible Then
            Dim myString As String = Trim(txtNeedsEdit.Text)
            myString = CleanUpText(myString).Trim()
            If myString = "" Then
                pItem.DeleteTag("needs")
            Else
                pItem.TagItem("needs") = myString
            End If
        End If
        pItem.Calculate()
        RefreshDisplay()
        Dim box As TextBox = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "needs") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtTabooEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtTabooEdit.Validating
        If txtTabooEdit.Visible Then
            Dim myString As String = Trim(txtTabooEdit.Text)
            myString = CleanUpText(myString).Trim()
            If myString = "" Then
                pItem.DeleteTag("taboo")
            Else
                pItem.TagItem("taboo") = myString
            End If
            ' Taboos from this trait are removed from the owner and then added back, so the
            ' owner's taboos match the new tag rather than mixing old and new entries.
            pItem.Owner.RemoveTaboosFromOwner(pItem)
            pItem.Owner.AddTaboosFromOwner(pItem)
        End If
        pItem.Calculate()
        RefreshDisplay()
        Dim box As TextBox = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "taboo") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtGivesEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtGivesEdit.Validating
        If txtGivesEdit.Visible Then
            ' The gives update runs only while the editor is visible; the display refresh and
            ' bad-tag check run regardless.
            ForceGivesUpdate()
        End If
        RefreshDisplay()
        Dim box As TextBox = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "gives") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub txtConditionalsEdit_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtConditionalsEdit.Validating
        If txtConditionalsEdit.Visible Then
            ' WorkingStart and WorkingEnd bracket the update. The old conditionals are removed
            ' before the tag changes and added back from the new tag afterwards, followed by
            ' Calculate and PushTrickle.
            EngineConfig.WorkingStart("Conditional", 1, "Adjusting conditionals granted...")
            pItem.Owner.RemoveConditionalsFromOwner(pItem, True)
            Dim myString As String = Trim(txtConditionalsEdit.Text)
            myString = CleanUpText(myString).Trim()
            If myString = "" Then
                pItem.DeleteTag("conditional")
            Else
                pItem.TagItem("conditional") = myString
            End If
            pItem.Owner.AddConditionalsFromOwner(pItem)
            pItem.Calculate()
            pItem.Owner.PushTrickle(pItem)
            EngineConfig.WorkingEnd()
        End If
        RefreshDisplay()
        Dim box As TextBox = DirectCast(sender, TextBox)
        If ContainsBadTagData(box, box.Text, "conditional") Then Exit Sub
        box.BackColor = SystemColors.Window
    End Sub

    Private Sub cmbDamageBasedOn_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmbDamageBasedOn.Validating
        ' DoDamageBasedOn runs only when the cleaned combo text differs from
        ' OldGlobalDamageBasedOn, and never during a refresh.
        If Refreshing Then Exit Sub
        Dim myString As String = cmbDamageBasedOn.Text
        myString = CleanUpText(myString).Trim()
        If OldGlobalDamageBasedOn = myString Then Exit Sub
        DoDamageBasedOn()
    End Sub

End Class
