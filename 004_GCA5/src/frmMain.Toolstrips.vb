' Sets up the main form's three movable toolstrips (file, secondary, display) and the character
' strip: their icon size, button images and the lock state of their drag grips. BuildToolstrips
' picks large or normal icons, and ArrangeToolstrips calls it first and then restores the saved
' strip positions and grip visibility from user settings. LockToolbars runs from the toolbar-lock
' menu item and shows or hides each grip, shifting each strip by its grip width. It then inverts
' UIConfig.LockToolbars and re-lays the info panes. The locate-and-order steps in the two methods
' are identical and must stay in step.
Option Explicit On
Option Strict On

Imports GCA5.modFuncs
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.ComponentModel.Design
Imports GURPSCharacterAutomation.LanguageFunctions
Imports GCA5Engine.Interfaces.SharedLister

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements GCA5Engine.INotify

#Region "Toolstrip Initialization"
    ''' <summary>
    ''' Chooses one of two icon sets from DisplayConfig.InTouchMode: 48x48 images with 22-pixel
    ''' drop-down arrows, or 24x24 images with 11-pixel arrows. The resource names and the four
    ''' ImageScalingSize values in each branch must agree, or the icons are rescaled.
    ''' </summary>
    Private Sub BuildToolstrips()
        If DisplayConfig.InTouchMode Then
            menuViewZoomTouch.Text = "Jumbo Toolbar Icons"
            ' The tick on the zoom menu item shows that touch mode is on. The other branch sets
            ' Image to Nothing to clear it, while Text is the same in both branches.
            menuViewZoomTouch.Image = New Bitmap(My.Resources.alpha_24_tick)
            DisplayToolStrip.ImageScalingSize = New Size(48, 48)
            SecondaryToolStrip.ImageScalingSize = New Size(48, 48)
            FileToolStrip.ImageScalingSize = New Size(48, 48)
            CharacterToolStrip.ImageScalingSize = New Size(48, 48)
            ' Each image is a new Bitmap copied from the resource, so no two buttons hold the same
            ' Bitmap object, even where they share a picture (New/NewDefault, Library/Library2,
            ' ShowHidden/ShowComponents).
            toolbitNew.Image = New Bitmap(My.Resources.alpha_48_new)
            toolbitNewDefault.Image = New Bitmap(My.Resources.alpha_48_new)
            toolbitNewChoose.Image = New Bitmap(My.Resources.alpha_48_document_new)
            toolbitOpen.Image = New Bitmap(My.Resources.alpha_48_open)
            toolbitSave.Image = New Bitmap(My.Resources.alpha_48_save)
            toolbitClose.Image = New Bitmap(My.Resources.alpha_48_close)
            toolbitPrint.Image = New Bitmap(My.Resources.alpha_48_print)
            toolbitPreview.Image = New Bitmap(My.Resources.alpha_48_preview)
            toolbitExport.Image = New Bitmap(My.Resources.alpha_48_export)
            toolbitLibrary.Image = New Bitmap(My.Resources.alpha_48_books)
            toolbitLibrary2.Image = New Bitmap(My.Resources.alpha_48_books)
            toolbitCharLibrary.Image = New Bitmap(My.Resources.alpha_48_user_books)
            toolbitReloadLibrary.Image = New Bitmap(My.Resources.alpha_48_books_resync)
            toolbitOptions.Image = New Bitmap(My.Resources.alpha_48_window_options)
            toolbitSheetOptions.Image = New Bitmap(My.Resources.alpha_48_print_options_page)
            ' Only the five split buttons get a wider drop-down arrow, so it stays in proportion
            ' with the larger icon.
            toolbitNew.DropDownButtonWidth = 22
            toolbitOpen.DropDownButtonWidth = 22
            toolbitPrint.DropDownButtonWidth = 22
            toolbitPreview.DropDownButtonWidth = 22
            toolbitLibrary.DropDownButtonWidth = 22

            toolbitCampaignLog.Image = New Bitmap(My.Resources.alpha_48_calendar)
            toolbitLoadoutManager.Image = New Bitmap(My.Resources.alpha_48_box_open)
            toolbitTransformManager.Image = New Bitmap(My.Resources.alpha_48_multiplicity)
            toolbitProtection.Image = New Bitmap(My.Resources.alpha_48_shield)
            toolbitNotes.Image = New Bitmap(My.Resources.alpha_48_note_edit)
            toolbitPortrait.Image = New Bitmap(My.Resources.alpha_48_picture)
            toolbitAppearance.Image = New Bitmap(My.Resources.alpha_48_contact)
            toolbitCampaignSettings.Image = New Bitmap(My.Resources.alpha_48_globe)
            toolbitSearch.Image = New Bitmap(My.Resources.alpha_48_search)
            toolbitUndelete.Image = New Bitmap(My.Resources.alpha_48_recycle_bin)
            toolbitDisplayPrefs.Image = New Bitmap(My.Resources.alpha_48_spot_color)

            toolbitEdit.Image = New Bitmap(My.Resources.alpha_48_edit)
            toolbitDecrement.Image = New Bitmap(My.Resources.alpha_48_minus)
            toolbitIncrement.Image = New Bitmap(My.Resources.alpha_48_plus)
            toolbitDelete.Image = New Bitmap(My.Resources.alpha_48_delete)
            toolbitModifiers.Image = New Bitmap(My.Resources.alpha_48_tools)
            toolbitVertFlowOverride.Image = New Bitmap(My.Resources.alpha_48_same_width)
            toolbitHorizFlowOverride.Image = New Bitmap(My.Resources.alpha_48_same_height)
            toolbitShowHidden.Image = New Bitmap(My.Resources.alpha_48_checkbox_ticked)
            toolbitShowComponents.Image = New Bitmap(My.Resources.alpha_48_checkbox_ticked)
        Else
            ' The non-touch branch must set every item that the touch branch sets, because
            ' switching mode at run time calls this again and any item left out would keep the
            ' other size's image.
            menuViewZoomTouch.Text = "Jumbo Toolbar Icons"
            menuViewZoomTouch.Image = Nothing
            DisplayToolStrip.ImageScalingSize = New Size(24, 24)
            SecondaryToolStrip.ImageScalingSize = New Size(24, 24)
            FileToolStrip.ImageScalingSize = New Size(24, 24)
            CharacterToolStrip.ImageScalingSize = New Size(24, 24)
            toolbitNew.Image = New Bitmap(My.Resources.alpha_24_new)
            toolbitNewDefault.Image = New Bitmap(My.Resources.alpha_24_new)
            toolbitNewChoose.Image = New Bitmap(My.Resources.alpha_24_document_new)
            toolbitOpen.Image = New Bitmap(My.Resources.alpha_24_open)
            toolbitSave.Image = New Bitmap(My.Resources.alpha_24_save)
            toolbitClose.Image = New Bitmap(My.Resources.alpha_24_close)
            toolbitPrint.Image = New Bitmap(My.Resources.alpha_24_print)
            toolbitPreview.Image = New Bitmap(My.Resources.alpha_24_preview)
            toolbitExport.Image = New Bitmap(My.Resources.alpha_24_export)
            toolbitLibrary.Image = New Bitmap(My.Resources.alpha_24_books)
            toolbitLibrary2.Image = New Bitmap(My.Resources.alpha_24_books)
            toolbitCharLibrary.Image = New Bitmap(My.Resources.alpha_24_user_books)
            toolbitReloadLibrary.Image = New Bitmap(My.Resources.alpha_24_books_resync)
            toolbitOptions.Image = New Bitmap(My.Resources.alpha_24_window_options)
            toolbitSheetOptions.Image = New Bitmap(My.Resources.alpha_24_print_options_page)
            toolbitNew.DropDownButtonWidth = 11
            toolbitOpen.DropDownButtonWidth = 11
            toolbitPrint.DropDownButtonWidth = 11
            toolbitPreview.DropDownButtonWidth = 11
            toolbitLibrary.DropDownButtonWidth = 11

            toolbitCampaignLog.Image = New Bitmap(My.Resources.alpha_24_calendar)
            toolbitLoadoutManager.Image = New Bitmap(My.Resources.alpha_24_box_open)
            toolbitTransformManager.Image = New Bitmap(My.Resources.alpha_24_multiplicity)
            toolbitProtection.Image = New Bitmap(My.Resources.alpha_24_shield)
            toolbitNotes.Image = New Bitmap(My.Resources.alpha_24_note_edit)
            toolbitPortrait.Image = New Bitmap(My.Resources.alpha_24_picture)
            toolbitAppearance.Image = New Bitmap(My.Resources.alpha_24_contact)
            toolbitCampaignSettings.Image = New Bitmap(My.Resources.alpha_24_globe)
            toolbitSearch.Image = New Bitmap(My.Resources.alpha_24_search)
            toolbitUndelete.Image = New Bitmap(My.Resources.alpha_24_recycle_bin)
            toolbitDisplayPrefs.Image = New Bitmap(My.Resources.alpha_24_spot_color)

            toolbitEdit.Image = New Bitmap(My.Resources.alpha_24_edit)
            toolbitDecrement.Image = New Bitmap(My.Resources.alpha_24_minus)
            toolbitIncrement.Image = New Bitmap(My.Resources.alpha_24_plus)
            toolbitDelete.Image = New Bitmap(My.Resources.alpha_24_delete)
            toolbitModifiers.Image = New Bitmap(My.Resources.alpha_24_tools)
            toolbitVertFlowOverride.Image = New Bitmap(My.Resources.alpha_24_same_width)
            toolbitHorizFlowOverride.Image = New Bitmap(My.Resources.alpha_24_same_height)
            toolbitShowHidden.Image = New Bitmap(My.Resources.alpha_24_checkbox_ticked)
            toolbitShowComponents.Image = New Bitmap(My.Resources.alpha_24_checkbox_ticked)
        End If

    End Sub
    ''' <summary>
    ''' Runs when the toolbar-lock menu item is clicked. Each strip's grip is shown or hidden, and
    ''' the strip is shifted by the grip's width. Afterwards the flag is inverted, so
    ''' UIConfig.LockToolbars is read here as the state before the click.
    ''' </summary>
    Private Sub LockToolbars() Handles menuToolsToolbarLock.Click
        ' Paired arrays: slot i of sngXPosCalc holds a strip's location and slot i of Locks holds
        ' that strip's tag. Each swap below moves both, so the pairs stay together.
        Dim sngXPosCalc(0 To 2) As Point
        Dim Locks(0 To 2) As String
        sngXPosCalc(0) = FileToolStrip.Location
        sngXPosCalc(1) = SecondaryToolStrip.Location
        sngXPosCalc(2) = DisplayToolStrip.Location
        Locks(0) = "file"
        Locks(1) = "secondary"
        Locks(2) = "display"
        Dim sngTemp As Point = New Point
        Dim strTemp As String = ""
        Dim sngWidth As Integer = 0

        ' A file strip at (0, 0) that is not yet laid out ends the call before anything moves, so
        ' the lock flag is not flipped either. (Mono's ToolStripPanel lays the first strip of a row
        ' at x 0, without the RowMargin that puts it at x 3 on Windows.)
        If sngXPosCalc(0) = New Point(0, 0) AndAlso Not FileToolStrip.Created Then Exit Sub
        ' A single pass of adjacent swaps, ordering by Y and then by X within a row. Example: file
        ' (3,0), secondary (3,25), display (200,0). Step 0 keeps file before secondary, since 0 <
        ' 25. Step 1 swaps secondary and display, since 25 > 0. The result is file, display,
        ' secondary. One pass always moves the lowest, right-most strip to the last slot.
        For IntCount As Integer = 0 To UBound(sngXPosCalc) - 1
            If sngXPosCalc(IntCount).Y > sngXPosCalc(IntCount + 1).Y Then
                sngTemp = sngXPosCalc(IntCount + 1)
                sngXPosCalc(IntCount + 1) = sngXPosCalc(IntCount)
                sngXPosCalc(IntCount) = sngTemp
                strTemp = Locks(IntCount + 1)
                Locks(IntCount + 1) = Locks(IntCount)
                Locks(IntCount) = strTemp
            ElseIf sngXPosCalc(IntCount).Y = sngXPosCalc(IntCount + 1).Y Then
                If sngXPosCalc(IntCount).X > sngXPosCalc(IntCount + 1).X Then
                    sngTemp = sngXPosCalc(IntCount + 1)
                    sngXPosCalc(IntCount + 1) = sngXPosCalc(IntCount)
                    sngXPosCalc(IntCount) = sngTemp
                    strTemp = Locks(IntCount + 1)
                    Locks(IntCount + 1) = Locks(IntCount)
                    Locks(IntCount) = strTemp
                End If
            End If
        Next

        ' Works backwards, so the strip that ended in the last slot after the ordering pass is
        ' moved first and the first slot is moved last.
        For IntCount As Integer = 2 To 0 Step -1
            strTemp = Locks(IntCount)
            sngTemp = sngXPosCalc(IntCount)
            ' When the flag is set, the strips are locked with grips hidden (this matches
            ' ArrangeToolstrips), so this branch unlocks them. It shows the grip and moves the
            ' strip left by the grip's width. Example: a strip at (10,0) whose grip is 4 wide
            ' moves to (6,0).
            If UIConfig.LockToolbars Then
                Select Case strTemp
                    Case Is = "file"
                        FileToolStrip.GripStyle = ToolStripGripStyle.Visible
                        ' The width is read after the grip is made visible, so it is the width of
                        ' a shown grip.
                        sngWidth = FileToolStrip.GripRectangle.Width
                    Case Is = "secondary"
                        SecondaryToolStrip.GripStyle = ToolStripGripStyle.Visible
                        sngWidth = SecondaryToolStrip.GripRectangle.Width
                    Case Is = "display"
                        DisplayToolStrip.GripStyle = ToolStripGripStyle.Visible
                        sngWidth = DisplayToolStrip.GripRectangle.Width
                End Select
                ' Point is a value type, so this changes only the local copy. The strip moves only
                ' when the location is assigned below.
                sngTemp.X = sngTemp.X - sngWidth
                Select Case strTemp
                    Case Is = "file"
                        FileToolStrip.Location = sngTemp
                    Case Is = "secondary"
                        SecondaryToolStrip.Location = sngTemp
                    Case Is = "display"
                        DisplayToolStrip.Location = sngTemp
                End Select
            Else
                ' Locking branch: the grip width is read before the grip is hidden, so the same
                ' visible-grip width is used as in the unlocking branch. The strip then moves
                ' right by that amount, which reverses the unlocking shift.
                Select Case strTemp
                    Case Is = "file"
                        sngWidth = FileToolStrip.GripRectangle.Width
                    Case Is = "secondary"
                        sngWidth = SecondaryToolStrip.GripRectangle.Width
                    Case Is = "display"
                        sngWidth = DisplayToolStrip.GripRectangle.Width
                End Select
                sngTemp.X = sngTemp.X + sngWidth
                Select Case strTemp
                    Case Is = "file"
                        FileToolStrip.GripStyle = ToolStripGripStyle.Hidden
                        FileToolStrip.Location = sngTemp
                    Case Is = "secondary"
                        SecondaryToolStrip.GripStyle = ToolStripGripStyle.Hidden
                        SecondaryToolStrip.Location = sngTemp
                    Case Is = "display"
                        DisplayToolStrip.GripStyle = ToolStripGripStyle.Hidden
                        DisplayToolStrip.Location = sngTemp
                End Select
            End If
        Next
        ' Inverted only after every strip has moved, so the branch above always acts on the state
        ' before the click.
        UIConfig.LockToolbars = Not UIConfig.LockToolbars
        ' Strip positions and grip widths have changed, so the info panes are re-laid against the
        ' new toolbar layout.
        ArrangeInfoPanes()
    End Sub
    ''' <summary>
    ''' Restores toolbar appearance and position at load: icons first, then grip visibility from the
    ''' lock flag, then saved locations.
    ''' </summary>
    Private Sub ArrangeToolstrips()
        BuildToolstrips()

        Dim sngXPosCalc(0 To 2) As Point
        Dim Locks(0 To 2) As String
        ' Saved locations are read from the DisplayConfig section of the user settings under one
        ' key per strip.
        sngXPosCalc(0) = MyUserSettings.PointValue("DisplayConfig", "FileToolStripLocation")
        sngXPosCalc(1) = MyUserSettings.PointValue("DisplayConfig", "SecondaryToolStripLocation")
        sngXPosCalc(2) = MyUserSettings.PointValue("DisplayConfig", "DisplayToolStripLocation")
        Locks(0) = "file"
        Locks(1) = "secondary"
        Locks(2) = "display"

        ' Grip visibility is set before the (0,0) check below, so it still applies when no saved
        ' layout exists.
        If UIConfig.LockToolbars Then
            FileToolStrip.GripStyle = ToolStripGripStyle.Hidden
            SecondaryToolStrip.GripStyle = ToolStripGripStyle.Hidden
            DisplayToolStrip.GripStyle = ToolStripGripStyle.Hidden
        Else
            FileToolStrip.GripStyle = ToolStripGripStyle.Visible
            SecondaryToolStrip.GripStyle = ToolStripGripStyle.Visible
            DisplayToolStrip.GripStyle = ToolStripGripStyle.Visible
        End If

        Dim sngTemp As Point = New Point
        Dim strTemp As String = ""
        ' A saved file-strip location of (0,0) ends the call here, so the strips keep their
        ' designer positions. The icons and grips set above stay in effect.
        If sngXPosCalc(0) = New Point(0, 0) Then Exit Sub
        ' The same single ordering pass as in LockToolbars. Here it only fixes the order in which
        ' strips are placed, since the sorted points are not used afterwards.
        For IntCount As Integer = 0 To UBound(sngXPosCalc) - 1
            If sngXPosCalc(IntCount).Y > sngXPosCalc(IntCount + 1).Y Then
                sngTemp = sngXPosCalc(IntCount + 1)
                sngXPosCalc(IntCount + 1) = sngXPosCalc(IntCount)
                sngXPosCalc(IntCount) = sngTemp
                strTemp = Locks(IntCount + 1)
                Locks(IntCount + 1) = Locks(IntCount)
                Locks(IntCount) = strTemp
            ElseIf sngXPosCalc(IntCount).Y = sngXPosCalc(IntCount + 1).Y Then
                If sngXPosCalc(IntCount).X > sngXPosCalc(IntCount + 1).X Then
                    sngTemp = sngXPosCalc(IntCount + 1)
                    sngXPosCalc(IntCount + 1) = sngXPosCalc(IntCount)
                    sngXPosCalc(IntCount) = sngTemp
                    strTemp = Locks(IntCount + 1)
                    Locks(IntCount + 1) = Locks(IntCount)
                    Locks(IntCount) = strTemp
                End If
            End If
        Next

        ' Strips are placed in the order the pass produced. Each location is read again from
        ' settings, so every strip gets its own saved point whatever slot it ended in.
        For Each lock As String In Locks
            Select Case lock
                Case Is = "file"
                    FileToolStrip.Location = MyUserSettings.PointValue("DisplayConfig", "FileToolStripLocation")
                Case Is = "secondary"
                    SecondaryToolStrip.Location = MyUserSettings.PointValue("DisplayConfig", "SecondaryToolStripLocation")
                Case Is = "display"
                    DisplayToolStrip.Location = MyUserSettings.PointValue("DisplayConfig", "DisplayToolStripLocation")
            End Select
        Next lock
    End Sub
#End Region


End Class
