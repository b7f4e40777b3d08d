' Implements the main form's INotify callbacks along with the status bar, info pane and log
' display that they drive. UpdateUIUnifiedView first detaches the character from every plugin view
' box. It then lays out the flow panel according to the display config, hands the current
' character back to each box and sets each box's visibility. ShowPointsBar and HidePointsBar swap
' the status strip between per-category point labels and a caption/text pair, and WorkingStart and
' WorkingEnd use that swap to bracket long jobs with a progress bar. InfoPrint builds RTF in an
' off-screen RichTextBox, fills placeholder keys with each item's description and notes, and
' copies the result into rtfViewInfo; InfoLogPrint also writes to that control, appending colored
' lines. Log writes go through LogPrintSafe, which moves them onto the UI thread.
Imports GCA5.Interfaces
Imports GCA5Engine
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements GCA5Engine.INotify

    ' *********************
    ' User Interface - part 2
    ' *********************

    ' UI Functions


    Sub UpdateUIUnifiedView()
        Dim I As Integer, x As Integer
        ' flowUnified stays hidden while boxes are detached, resized and reattached, and the
        ' method makes it visible again at its end.
        Me.Cursor = Cursors.WaitCursor
        flowUnified.Visible = False
        ' Every box loses its character here; boxes get CurChar back further down, but only when a
        ' character is loaded.
        ClearUIBoxes()
        ClearUI()

        ' There are three layout modes: a vertical override (fixed width, no wrap), a horizontal
        ' override (fixed height, no wrap), or the configured direction and wrap with sizes set by
        ' UpdateUIUnifiedBoxSizes.
        If DisplayConfig.VerticalFlowOverride Then
            'Width will be near fixed
            flowUnified.FlowDirection = FlowDirection.TopDown
            flowUnified.WrapContents = False
            ' Each box gets the panel's client width minus the panel's right margin, its right
            ' padding and 6 more pixels. For example, a client width of 400, a margin of 3 and a
            ' padding of 0 give a width of 391.
            x = flowUnified.ClientSize.Width - flowUnified.Margin.Right - flowUnified.Padding.Right - 6 'extra margin
            If ActiveControlPlugins IsNot Nothing Then
                For Each kvpair As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
                    Dim ActiveControlPlugin As ActivePluginControl = kvpair.Value
                    Dim fullSizeControl As Control = ActiveControlPlugin.Instance
                    ' Plugins whose Instance has not been created are skipped; the cast on the
                    ' next line expects each created Instance to also implement IUnifiedViewBox.
                    If fullSizeControl Is Nothing Then Continue For
                    Dim fullSizeViewBox As IUnifiedViewBox = fullSizeControl
                    fullSizeControl.Width = x
                    ' ColumnSpan is still passed on, so the box receives its configured column
                    ' count even though its width has been set directly.
                    fullSizeViewBox.ColumnSpan = ActiveControlPlugin.Settings.Columns
                Next
            End If

        ElseIf DisplayConfig.HorizontalFlowOverride Then
            'Height will be near fixed
            flowUnified.FlowDirection = FlowDirection.LeftToRight
            flowUnified.WrapContents = False
            I = flowUnified.ClientSize.Height - flowUnified.Margin.Bottom - flowUnified.Padding.Bottom - 6 'extra margin
            If ActiveControlPlugins IsNot Nothing Then
                For Each kvpair As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
                    Dim ActiveControlPlugin As ActivePluginControl = kvpair.Value
                    Dim fullSizeAsControl As Control = ActiveControlPlugin.Instance
                    If fullSizeAsControl Is Nothing Then Continue For
                    Dim fullSizeViewBox As IUnifiedViewBox = fullSizeAsControl

                    ' Width covers Columns column widths plus the margin gaps between neighbouring
                    ' columns. For example, 2 columns, ColumnWidths of 250 and margins of 3 left
                    ' and 3 right give 2*250 + 1*6 = 506.
                    fullSizeAsControl.Width = (ActiveControlPlugin.Settings.Columns * DisplayConfig.ColumnWidths) + ((ActiveControlPlugin.Settings.Columns - 1) * (fullSizeAsControl.Margin.Right + fullSizeAsControl.Margin.Left))
                    fullSizeAsControl.Height = I
                    fullSizeViewBox.ColumnSpan = ActiveControlPlugin.Settings.Columns
                Next
            End If
        Else
            ' In the normal mode, box sizing is delegated to UpdateUIUnifiedBoxSizes; this branch
            ' sets only the wrap and the flow direction.
            UpdateUIUnifiedBoxSizes()

            flowUnified.WrapContents = DisplayConfig.FlowWrap

            'For some reason, the first basic layout we do is in the wrong layout scheme.
            'Running it through each layout forces it to configure properly
            flowUnified.FlowDirection = FlowDirection.RightToLeft
            flowUnified.Refresh()
            flowUnified.FlowDirection = FlowDirection.BottomUp
            flowUnified.Refresh()
            ' After cycling through the two other directions, the configured direction is applied
            ' and PerformLayout forces the final arrangement.
            flowUnified.FlowDirection = DisplayConfig.FlowDirection
            flowUnified.PerformLayout()
        End If

        ' With no character loaded, the boxes stay detached as ClearUIBoxes left them, and the
        ' NewbieBox is shown instead.
        If CurChar IsNot Nothing Then
            UpdateUnifiedBackground()
            UpdateLibraryList()
            ShowPointsBar()
            ' SuspendLayout batches the layout work while every box receives the character and its
            ' visibility. The Catch does not rethrow, so ResumeLayout still runs after an error.
            flowUnified.SuspendLayout()
            Try
                If ActiveControlPlugins IsNot Nothing Then
                    For Each kvpair As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
                        Dim ActiveControlPlugin As ActivePluginControl = kvpair.Value
                        Dim FullSizeControl As Control = ActiveControlPlugin.Instance
                        If FullSizeControl Is Nothing Then Continue For
                        Dim fullSizeBox As IUnifiedViewBox = FullSizeControl
                        fullSizeBox.Character = CurChar
                        If ActiveControlPlugin.Settings.Visible Then
                            FullSizeControl.Visible = True
                        Else
                            FullSizeControl.Visible = False
                        End If
                    Next
                End If
            Catch ex As Exception
                ' An exception in one box ends the loop for the boxes after it. The error goes to
                ' a message box and is also sent through Notify at Informational priority.
                MsgBox("UpdateUIUnifiedView: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
                Me.Notify("UpdateUIUnifiedView: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, GCA5Engine.Priority.Informational)
            End Try
            NewbieBox.Hide()
            flowUnified.ResumeLayout()
        Else
            NewbieBox.Show()
        End If
        flowUnified.Visible = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds the Preview, Print and Export toolbar drop-downs from the current character's
    ''' sheets. Entry 0 is the main sheet, followed by a separator, then the alternates numbered
    ''' from 1. Each item's Tag holds its sheet index and its Name encodes both the drop-down and
    ''' the index, and every item is wired to MenuAndToolHandler.
    ''' </summary>
    Private Sub UpdateCharQuickButtons()
        If CurChar Is Nothing Then Exit Sub
        Dim I As Integer
        Dim limit As Integer = 20
        toolbitPreview.DropDownItems.Clear()
        toolbitPrint.DropDownItems.Clear()
        ' The drop-downs are disabled once cleared, and are enabled again below once they hold
        ' items.
        toolbitPreview.DropDown.Enabled = False
        toolbitPrint.DropDown.Enabled = False
        toolbitExport.DropDownItems.Clear()
        toolbitExport.DropDown.Enabled = False
        Dim MenuItem As New ToolStripMenuItem
        MenuItem.Name = "toolbitPreviewDropdown_" & 0
        MenuItem.Text = CurChar.PrintSheet
        MenuItem.Tag = 0
        AddHandler MenuItem.Click, AddressOf MenuAndToolHandler
        toolbitPreview.DropDownItems.Add(MenuItem)
        toolbitPreview.DropDownItems.Add(New ToolStripSeparator)
        MenuItem = New ToolStripMenuItem
        MenuItem.Name = "toolbitPrintDropdown_" & 0
        MenuItem.Text = CurChar.PrintSheet
        MenuItem.Tag = 0
        AddHandler MenuItem.Click, AddressOf MenuAndToolHandler
        toolbitPrint.DropDownItems.Add(MenuItem)
        toolbitPrint.DropDownItems.Add(New ToolStripSeparator)
        'Add export menu
        MenuItem = New ToolStripMenuItem
        MenuItem.Name = "toolbitExportDropdown_" & 0
        MenuItem.Text = CurChar.ExportSheet
        MenuItem.Tag = 0
        AddHandler MenuItem.Click, AddressOf MenuAndToolHandler
        toolbitExport.DropDownItems.Add(MenuItem)
        toolbitExport.DropDownItems.Add(New ToolStripSeparator)
        'Do the rest
        For I = 1 To CurChar.AltPrintSheetsCount
            MenuItem = New ToolStripMenuItem
            MenuItem.Name = "toolbitPreviewDropdown_" & I
            MenuItem.Text = CurChar.AltPrintSheet(I)
            MenuItem.Tag = I
            AddHandler MenuItem.Click, AddressOf MenuAndToolHandler
            toolbitPreview.DropDownItems.Add(MenuItem)

            MenuItem = New ToolStripMenuItem
            MenuItem.Name = "toolbitPrintDropdown_" & I
            MenuItem.Text = CurChar.AltPrintSheet(I)
            MenuItem.Tag = I
            AddHandler MenuItem.Click, AddressOf MenuAndToolHandler
            toolbitPrint.DropDownItems.Add(MenuItem)
        Next
        ' The count here already includes the main-sheet entry and the separator added above, so
        ' the drop-down is enabled even when there are no alternates.
        If toolbitPreview.DropDownItems.Count > 0 Then
            toolbitPreview.DropDown.Enabled = True
        End If
        If toolbitPrint.DropDownItems.Count > 0 Then
            toolbitPrint.DropDown.Enabled = True
        End If
        ' Export alternates have their own count and their own 1-based index, separate from the
        ' print sheets.
        For I = 1 To CurChar.AltExportSheetsCount
            MenuItem = New ToolStripMenuItem
            MenuItem.Name = "toolbitExportDropdown_" & I
            MenuItem.Text = CurChar.AltExportSheet(I)
            MenuItem.Tag = I
            AddHandler MenuItem.Click, AddressOf MenuAndToolHandler
            toolbitExport.DropDownItems.Add(MenuItem)
        Next

        If toolbitExport.DropDownItems.Count > 0 Then
            toolbitExport.DropDown.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills each status label with the character's point cost for its category, shows the labels
    ''' and hides the caption and text used during work. Colors are first reset to ControlText, so a
    ''' red flag persists only while its condition still holds. With no character loaded, the method
    ''' stops after that reset and leaves the labels' text unchanged.
    ''' </summary>
    Public Sub ShowPointsBar() Implements GCA5Engine.INotify.ShowPointsBar
        Dim I As Integer
        Dim TotalMoney As Double = 0
        ' Undelete starts disabled and is enabled only when the character has deleted items.
        toolbitUndelete.Enabled = False

        statusDisads.ForeColor = SystemColors.ControlText
        statusQuirks.ForeColor = SystemColors.ControlText
        statusTotal.ForeColor = SystemColors.ControlText
        statusEquipment.ForeColor = SystemColors.ControlText
        statusMoney.ForeColor = SystemColors.ControlText
        If CurChar Is Nothing Then Exit Sub
        statusStats.Text = "Attributes: " & CurChar.Cost(GCAModifier.modSources.Stats)
        statusLanguages.Text = "Languages: " & CurChar.Cost(GCAModifier.modSources.Languages)
        statusCultures.Text = "Cultural Familiarities: " & CurChar.Cost(GCAModifier.modSources.Cultures)
        statusAds.Text = "Advantages: " & CurChar.Cost(GCAModifier.modSources.Ads)
        statusPerks.Text = "Perks: " & CurChar.Cost(GCAModifier.modSources.Perks)
        If CurChar.Campaign.HasDisadLimit Then
            ' Shows the cost followed by AgainstDisadLimit in parentheses. The label turns red
            ' when AgainstDisadLimit is below Campaign.DisadLimit; for example, a limit of -50 and
            ' a value of -60 turn it red.
            statusDisads.Text = "Disadvantages: " & CurChar.Cost(GCAModifier.modSources.Disads) & " (" & CurChar.AgainstDisadLimit & ")"
            If CurChar.AgainstDisadLimit < CurChar.Campaign.DisadLimit Then
                statusDisads.ForeColor = Color.Red
            End If
        Else
            statusDisads.Text = "Disadvantages: " & CurChar.Cost(GCAModifier.modSources.Disads)
        End If
        statusQuirks.Text = "Quirks: " & CurChar.Cost(GCAModifier.modSources.Quirks)
        ' The quirk label follows the same less-than rule, but compares the quirk cost itself
        ' against QuirkLimit, and only when the campaign has a quirk limit.
        If CurChar.Campaign.HasQuirkLimit AndAlso CurChar.Cost(GCAModifier.modSources.Quirks) < CurChar.Campaign.QuirkLimit Then
            statusQuirks.ForeColor = Color.Red
        End If
        statusSkills.Text = "Skills: " & CurChar.Cost(GCAModifier.modSources.Skills)
        statusSpells.Text = "Spells: " & CurChar.Cost(GCAModifier.modSources.Spells)
        statusTotal.Text = "Total: " & CurChar.TotalCost
        ' The total turns red when it exceeds BasePoints plus TotalPoints; for example, a base of
        ' 100, a total of 50 and a cost of 160 give red.
        If CurChar.TotalCost > CurChar.Campaign.BasePoints + CurChar.Campaign.TotalPoints Then
            statusTotal.ForeColor = Color.Red
        Else
            statusTotal.ForeColor = SystemColors.ControlText
        End If
        statusUnspent.Text = "Unspent: " & CurChar.UnspentPoints
        statusEquipment.Text = "Equipment: $" & Format(CurChar.Cost(GCAModifier.modSources.DollarCost), MoneyFormat)

        TotalMoney = 0
        ' Looks up the item named "Remaining Funds". A position of 0 or less means it was not
        ' found, so TotalMoney stays 0 and no red flag is possible.
        I = CurChar.ItemPositionByNameAndExt("Remaining Funds", 1, 0)
        If I > 0 Then
            With CurChar.Items(I)
                ' If the item's basevalue mentions char::campaigntotalmoney (the match ignores
                ' case), only its Score is used and the campaign money is not added. Otherwise the
                ' campaign TotalMoney is added; for example, 1000 plus a Score of -200 gives 800.
                If InStr(.TagItem("basevalue").ToLower, "char::campaigntotalmoney") > 0 Then
                    TotalMoney = 0
                Else
                    TotalMoney = CurChar.Campaign.TotalMoney
                End If
                TotalMoney += .Score
            End With
        End If
        ' A negative remaining-funds value turns the equipment label red only while the character
        ' is not in play.
        If CurChar.InPlay Then
        Else
            If TotalMoney < 0 Then
                statusEquipment.ForeColor = Color.Red
            End If
        End If

        ' The "Money" item uses the same computation. Its result feeds the Money label and turns
        ' it red when negative, whatever the play state.
        TotalMoney = 0
        I = CurChar.ItemPositionByNameAndExt("Money", 1, 0)
        If I > 0 Then
            With CurChar.Items(I)
                If InStr(.TagItem("basevalue").ToLower, "char::campaigntotalmoney") > 0 Then
                    TotalMoney = 0
                Else
                    TotalMoney = CurChar.Campaign.TotalMoney
                End If
                TotalMoney += .Score
            End With
        End If
        statusMoney.Text = "Money: $" & Format(TotalMoney, MoneyFormat)
        If TotalMoney < 0 Then
            statusMoney.ForeColor = Color.Red
        End If
        statusStats.Visible = True
        statusAds.Visible = True
        statusLanguages.Visible = True
        statusCultures.Visible = True
        statusPerks.Visible = True
        statusDisads.Visible = True
        statusQuirks.Visible = True
        statusSkills.Visible = True
        statusSpells.Visible = True
        statusTotal.Visible = True
        ' Unspent is made visible only when it is non-zero; otherwise it keeps the visibility it
        ' already had, such as hidden after HidePointsBar.
        If CurChar.UnspentPoints <> 0 Then statusUnspent.Visible = True
        statusEquipment.Visible = True
        statusMoney.Visible = True

        statusCaption.Visible = False
        statusText.Visible = False

        If CurChar.DeletedItems.Count > 0 Then
            toolbitUndelete.Enabled = True
        End If
        ' Each call creates a new Bitmap from a resource, so the previous image is held here and
        ' disposed once it has been replaced.
        Dim oldUndeleteImage As System.Drawing.Image = toolbitUndelete.Image
        ' Touch mode uses the alpha_48 resources, and other modes use the alpha_24 ones. Within
        ' each, the full-bin or empty-bin variant is chosen by whether any deleted items exist.
        If DisplayConfig.InTouchMode Then
            If CurChar.DeletedItems.Count > 0 Then
                toolbitUndelete.Image = New System.Drawing.Bitmap(My.Resources.alpha_48_recycle_bin_full2)
            Else
                toolbitUndelete.Image = New System.Drawing.Bitmap(My.Resources.alpha_48_recycle_bin)
            End If
        Else
            If CurChar.DeletedItems.Count > 0 Then
                toolbitUndelete.Image = New System.Drawing.Bitmap(My.Resources.alpha_24_recycle_bin_full2)
            Else
                toolbitUndelete.Image = New System.Drawing.Bitmap(My.Resources.alpha_24_recycle_bin)
            End If
        End If
        If oldUndeleteImage IsNot Nothing Then oldUndeleteImage.Dispose()
    End Sub

    ''' <summary>
    ''' Reverses ShowPointsBar by showing the caption and text and hiding every point label;
    ''' WorkingStart calls it to make room for the progress display.
    ''' </summary>
    Public Sub HidePointsBar() Implements GCA5Engine.INotify.HidePointsBar
        statusCaption.Visible = True
        statusText.Visible = True

        statusStats.Visible = False
        statusLanguages.Visible = False
        statusCultures.Visible = False
        statusAds.Visible = False
        statusPerks.Visible = False
        statusDisads.Visible = False
        statusQuirks.Visible = False
        statusSkills.Visible = False
        statusSpells.Visible = False
        statusTotal.Visible = False
        statusUnspent.Visible = False
        statusEquipment.Visible = False
        statusMoney.Visible = False
    End Sub

    ''' <summary>
    ''' Detaches the character from each created plugin box and shows the NewbieBox when no
    ''' character is loaded.
    ''' </summary>
    Public Sub ClearUIBoxes()
        If CurChar Is Nothing Then
            NewbieBox.Show()
        End If
        If ActiveControlPlugins IsNot Nothing Then
            For Each kvpair As KeyValuePair(Of String, ActivePluginControl) In ActiveControlPlugins
                Dim ControlPluginX As ActivePluginControl = kvpair.Value
                Dim FullsizeControl As Control = ControlPluginX.Instance
                If FullsizeControl Is Nothing Then Continue For
                Dim fullsizeBox As IUnifiedViewBox = FullsizeControl
                fullsizeBox.Character = Nothing
            Next
        End If

    End Sub

    ''' <summary>
    ''' Clears the library selections and detaches the character from both library list views,
    ''' leaving the plugin boxes to ClearUIBoxes.
    ''' </summary>
    Public Sub ClearUI() Implements GCA5Engine.INotify.ClearUI

        ClearMySelections() ' Clear Library Memory

        ' Now clear View Our Character Library Colllection
        usrCompactViewLibraryList.Character = Nothing
        usrSheetViewLibraryList.Character = Nothing

    End Sub

    ''' <summary>
    ''' Text reaches the info pane only while its panel is expanded; while the panel is collapsed,
    ''' the text is dropped rather than held back.
    ''' </summary>
    Public Sub PrintToInfoPanel(ByVal TextToPrint As String) Implements GCA5Engine.INotify.PrintToInfoPanel
        If splitUIandViewInfo.Panel2Collapsed Then Return

        Me.InfoLogPrint(TextToPrint)

    End Sub

    ''' <summary>
    ''' Replaces the whole content of rtfViewInfo instead of appending to it, and is skipped while
    ''' the panel is collapsed.
    ''' </summary>
    Public Sub PrintRTFToInfoPanel(ByVal RTFToPrint As String) Implements GCA5Engine.INotify.PrintRTFToInfoPanel
        If splitUIandViewInfo.Panel2Collapsed Then Return

        rtfViewInfo.Rtf = RTFToPrint
    End Sub

    ''' <summary>
    ''' Print the items in the Rich Text Box by converting the description to rtf tags and printing it
    ''' rtf to the text box-- side effect is we wipe the view box clean every time you call this
    ''' </summary>

    Public Sub InfoPrint(ByVal SelectedItems As Microsoft.VisualBasic.Collection) Implements GCA5Engine.INotify.InfoPrint
        ' Works in two passes. ViewInfoRTFHeader and ReturnViewInfoText first produce RTF that
        ' contains placeholder keys, and then the keys are replaced by each item's real
        ' description and user notes. Items are read late-bound with CallByName, but only
        ' GCATrait, GCAModifier and SystemTrait items get keys and therefore substitution.
        Dim oObj As Object
        Dim sKey As String
        Dim bIsRTF As Boolean

        'verify that we should even bother looking
        If UIConfig.InfoPaneClosed Then Exit Sub

        'verify that we have a valid instance
        If SelectedItems.Count = 0 Then Exit Sub

        'setup our temporary objects
        Dim x As New System.Text.StringBuilder
        ' This scratch RichTextBox is never shown; its Find and selection properties are what
        ' perform the key substitution.
        Dim rtf As New RichTextBox
        Dim n As Integer

        'setup our rich text box
        rtf.ReadOnly = False

        'insert our header
        x.Append(ViewInfoRTFHeader(SelectedItems(1)))

        'insert the rest of the items
        For Each oObj In SelectedItems
            ' The header is built from the first item (a Collection indexes from 1), and one text
            ' block per item follows it.
            x.Append(ReturnViewInfoText(oObj))
        Next

        'close the document
        x.Append("}")

        'insert into the box
        rtf.Rtf = x.ToString

        'fill in all the results
        'do descriptions first
        For Each oObj In SelectedItems
            bIsRTF = False

            'see if RTF or Normal Text
            Dim sData As String = CallByName(oObj, "tagItem", CallType.Get, "description")
            ' A value starting with {\rtf1 (the check ignores case) is inserted as RTF and keeps
            ' its formatting; any other value is inserted as plain text.
            If sData.ToLower.StartsWith("{\rtf1") Then bIsRTF = True

            'replace all instances of keys
            sKey = ""
            If TypeOf (oObj) Is GCATrait Then
                ' The key is ~description~ plus the CollectionKey plus ~~; for example, a key of
                ' k12 gives ~description~k12~~.
                sKey = "~description~" & DirectCast(oObj, GCATrait).CollectionKey & "~~"
            ElseIf TypeOf (oObj) Is GCAModifier Then
                sKey = "~description~" & DirectCast(oObj, GCAModifier).CollectionKey & "~~"
            ElseIf TypeOf (oObj) Is SystemTrait Then
                sKey = "~description~" & DirectCast(oObj, SystemTrait).CollectionKey & "~~"
            End If

            If Not sKey = "" Then

                'find the key
                n = rtf.Find(sKey)
                ' Each match is replaced, and the search then resumes one position past it with
                ' MatchCase. This repeats until Find reports no further match.
                Do While (n > 0)
                    'found it-select it
                    rtf.SelectionStart = n
                    rtf.SelectionLength = Len(sKey)
                    If bIsRTF Then
                        rtf.SelectedRtf = sData
                    Else
                        rtf.SelectedText = sData
                    End If
                    n = rtf.Find(sKey, n + 1, System.Windows.Forms.RichTextBoxFinds.MatchCase)
                Loop
            End If

            'see if RTF or Normal Text
            bIsRTF = False
            ' User notes go through the same substitution using the ~usernotes~ prefix, after all
            ' of that item's description keys have been replaced.
            Dim sNotes As String = CallByName(oObj, "tagItem", CallType.Get, "usernotes")
            If sNotes.ToLower.StartsWith("{\rtf1") Then bIsRTF = True

            'replace all instances of keys
            sKey = ""
            If TypeOf (oObj) Is GCATrait Then
                sKey = "~usernotes~" & DirectCast(oObj, GCATrait).CollectionKey & "~~"
            ElseIf TypeOf (oObj) Is GCAModifier Then
                sKey = "~usernotes~" & DirectCast(oObj, GCAModifier).CollectionKey & "~~"
            ElseIf TypeOf (oObj) Is SystemTrait Then
                sKey = "~usernotes~" & DirectCast(oObj, SystemTrait).CollectionKey & "~~"
            End If

            If Not sKey = "" Then

                'find the key
                n = rtf.Find(sKey)
                Do While (n > 0)
                    'found it-select it
                    rtf.SelectionStart = n
                    rtf.SelectionLength = Len(sKey)
                    If bIsRTF Then
                        rtf.SelectedRtf = sNotes
                    Else
                        rtf.SelectedText = sNotes
                    End If
                    n = rtf.Find(sKey, n + 1, System.Windows.Forms.RichTextBoxFinds.MatchCase)
                Loop
            End If

        Next

        'send their rtf to our rich text control
        rtfViewInfo.Rtf = rtf.Rtf

    End Sub

    ''' <summary>
    ''' A typed overload for a SortedTraitCollection that runs the same two-pass process. Its items
    ''' are GCATrait, so TagItem and CollectionKey are read directly and every item gets its keys.
    ''' It does not implement INotify.
    ''' </summary>
    Public Sub InfoPrint(ByVal SelectedItems As GCA5Engine.SortedTraitCollection)
        Dim oObj As GCATrait
        Dim sKey As String
        Dim bIsRTF As Boolean

        'verify that we should even bother looking
        If UIConfig.InfoPaneClosed Then Exit Sub

        'verify that we have a valid instance
        If SelectedItems.Count = 0 Then Exit Sub

        'setup our temporary objects
        Dim x As New System.Text.StringBuilder
        Dim rtf As New RichTextBox
        Dim n As Integer

        'setup our rich text box
        rtf.ReadOnly = False

        'insert our header
        x.Append(ViewInfoRTFHeader(SelectedItems(1)))

        'insert the rest of the items
        For Each oObj In SelectedItems
            x.Append(ReturnViewInfoText(oObj))
        Next

        'close the document
        x.Append("}")

        'insert into the box
        rtf.Rtf = x.ToString

        'fill in all the results
        'do descriptions first
        For Each oObj In SelectedItems
            bIsRTF = False

            'see if RTF or Normal Text
            Dim sData As String = oObj.TagItem("description")
            If sData.ToLower.StartsWith("{\rtf1") Then bIsRTF = True

            'replace all instances of keys
            sKey = "~description~" & oObj.CollectionKey & "~~"
            If Not sKey = "" Then

                'find the key
                n = rtf.Find(sKey)
                Do While (n > 0)
                    'found it-select it
                    rtf.SelectionStart = n
                    rtf.SelectionLength = Len(sKey)
                    If bIsRTF Then
                        rtf.SelectedRtf = sData
                    Else
                        rtf.SelectedText = sData
                    End If
                    n = rtf.Find(sKey, n + 1, System.Windows.Forms.RichTextBoxFinds.MatchCase)
                Loop
            End If

            'see if RTF or Normal Text
            bIsRTF = False
            Dim sNotes As String = oObj.TagItem("usernotes")
            If sNotes.ToLower.StartsWith("{\rtf1") Then bIsRTF = True

            'replace all instances of keys
            sKey = "~usernotes~" & oObj.CollectionKey & "~~"
            If Not sKey = "" Then

                'find the key
                n = rtf.Find(sKey)
                Do While (n > 0)
                    'found it-select it
                    rtf.SelectionStart = n
                    rtf.SelectionLength = Len(sKey)
                    If bIsRTF Then
                        rtf.SelectedRtf = sNotes
                    Else
                        rtf.SelectedText = sNotes
                    End If
                    n = rtf.Find(sKey, n + 1, System.Windows.Forms.RichTextBoxFinds.MatchCase)
                Loop
            End If

        Next

        'send their rtf to our rich text control
        rtfViewInfo.Rtf = rtf.Rtf

    End Sub


    ' Unified Logging Functions
    Public Sub LogPrintSafe(ByVal LogText As String, Optional ByVal Priority As Priority = GCA5Engine.Priority.Informational)
        'Thread safe version logging, to opt-out of a thread crash, etc
        If usrLogPanel.InvokeRequired Then
            ' BeginInvoke queues the delegate without waiting, as the UI thread may be waiting on
            ' this thread (the library fast load). The delegate targets LogPrint, which re-enters
            ' LogPrintSafe on the UI thread, where InvokeRequired is false, so the write reaches
            ' usrLogPanel exactly once.
            Dim MthDelegate As New SafeLogPrintDelegate(AddressOf LogPrint)
            usrLogPanel.BeginInvoke(MthDelegate, New Object() {LogText, Priority})
        Else
            ' On the UI thread, the text goes straight to the log panel's own LogPrint.
            usrLogPanel.LogPrint(LogText, Priority)
        End If

    End Sub

    ''' <summary>
    ''' This is the INotify entry point for engine logging, and it routes through LogPrintSafe so
    ''' that callers on any thread are marshalled.
    ''' </summary>
    Public Sub LogPrint(ByVal LogText As String, Optional ByVal Priority As Priority = GCA5Engine.Priority.Informational) Implements GCA5Engine.INotify.LogPrint
        'Implicit implementation of LogPrintSafe
        LogPrintSafe(LogText, Priority)
    End Sub


    Public Sub LogClear() Implements GCA5Engine.INotify.LogClear
        usrLogPanel.LogClear()
    End Sub

    ''' <summary>
    ''' Copies the whole info pane to the clipboard and leaves all of its text selected.
    ''' </summary>
    Public Sub InfoCopy() Implements GCA5Engine.INotify.InfoCopy

        'do the copy
        rtfViewInfo.SelectAll()
        rtfViewInfo.Copy()

    End Sub

    ''' <summary>
    ''' Appends one entry to rtfViewInfo in a color set by Priority. A newline is added first only
    ''' when the box already holds text.
    ''' </summary>
    Public Sub InfoLogPrint(ByVal LogText As String, Optional ByVal Priority As Priority = GCA5Engine.Priority.Informational) Implements GCA5Engine.INotify.InfoLogPrint
        Dim beginningPoint As Integer = 0
        Dim textLength As Integer = 0
        If rtfViewInfo.TextLength > 0 Then rtfViewInfo.AppendText(vbNewLine)
        rtfViewInfo.SelectionStart = rtfViewInfo.TextLength
        ' beginningPoint and textLength mark the appended span so that only that span is
        ' recolored. For example, with 20 characters already present, the text Done spans
        ' positions 20 to 23.
        beginningPoint = rtfViewInfo.TextLength
        textLength = LogText.Length
        rtfViewInfo.AppendText(LogText)
        rtfViewInfo.SelectionStart = beginningPoint
        rtfViewInfo.SelectionLength = textLength
        ' Message is red, Success green, Others blue and Instructions orange; any other priority,
        ' Informational included, is black.
        Select Case Priority
            Case GCA5Engine.Priority.Message
                rtfViewInfo.SelectionColor = System.Drawing.Color.Red
            Case GCA5Engine.Priority.Success
                rtfViewInfo.SelectionColor = System.Drawing.Color.Green
            Case GCA5Engine.Priority.Others
                rtfViewInfo.SelectionColor = System.Drawing.Color.Blue
            Case GCA5Engine.Priority.Instructions
                rtfViewInfo.SelectionColor = System.Drawing.Color.Orange
            Case Else
                rtfViewInfo.SelectionColor = System.Drawing.Color.Black
        End Select
        'Reset color for future entries (can cause color to "spill over")
        rtfViewInfo.SelectionStart = rtfViewInfo.TextLength
        rtfViewInfo.SelectionLength = 0
        rtfViewInfo.SelectionColor = System.Drawing.Color.Black
        ' Scrolls to the caret, which sits at the end after the color reset, so the newest entry
        ' stays in view.
        rtfViewInfo.ScrollToCaret()
    End Sub

    Public Sub InfoLogClear() Implements GCA5Engine.INotify.InfoLogClear

        rtfViewInfo.Clear()

    End Sub

    ''' <summary>
    ''' Sends the text both to the engine's WorkPrint and to this form's Notify at the same
    ''' priority.
    ''' </summary>
    Public Sub WorkPrintAndNotify(ByVal LogText As String, Optional ByVal Priority As Priority = GCA5Engine.Priority.Informational) Implements GCA5Engine.INotify.WorkPrintAndNotify
        Global.GCA5Engine.WorkPrint(LogText, Priority)
        Me.Notify(LogText, Priority)

    End Sub
#Region "GUI-generated Workprint"

    ''' <summary>
    ''' Deletes debug.run in the app data folder so that DebugRunPrint starts a new file. A failed
    ''' delete is reported through Notify rather than raised.
    ''' </summary>
    Sub DebugRunInit()
        ' The path is built by plain concatenation, so BaseAppDataFolder has to end with a path
        ' separator.
        Dim sFile As String = EngineConfig.BaseAppDataFolder & "debug.run"

        'delete our log file so its always new
        If FileExists(sFile) Then
            Try
                My.Computer.FileSystem.DeleteFile(sFile)
            Catch ex As Exception
                Me.Notify("Can't delete debug.run file at " & sFile, GCA5Engine.Priority.Message)
            End Try
        End If

    End Sub

    Sub DebugRunPrint(ByVal LogText As String)
        Dim sFile As String = EngineConfig.BaseAppDataFolder & "debug.run"
        Try
            ' The writer opens in append mode and creates the file if it is absent, so each call
            ' adds one line after the earlier ones.
            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sFile, True)
            sw.WriteLine(LogText)
            sw.Flush()
            sw.Close()
            sw.Dispose()
        Catch ex As Exception
            ' A write failure is reported through Notify at Message priority and the line is lost;
            ' nothing is raised to the caller.
            Me.Notify("Can't write to debug.run file at " & sFile, GCA5Engine.Priority.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Advances the bar by its Step, which WorkingStart sets to 1.
    ''' </summary>
    Public Sub WorkingNextStep() Implements GCA5Engine.INotify.WorkingNextStep
        statusProgressBar.PerformStep()
    End Sub

    ''' <summary>
    ''' Begins a long job. Maximum is NumberOfSteps, so that many WorkingNextStep calls fill the
    ''' bar, and WorkingEnd has to follow to restore the status strip and the cursor.
    ''' </summary>
    Public Sub WorkingStart(ByVal NumberOfSteps As Integer, ByVal Caption As String) Implements GCA5Engine.INotify.WorkingStart
        HidePointsBar() ' We hide the points bar to minimize the # of spaces 
        statusProgressBar.Value = 0
        statusProgressBar.Step = 1
        statusProgressBar.Minimum = 0
        statusProgressBar.Maximum = NumberOfSteps
        statusProgressBar.Enabled = True
        statusProgressBar.Visible = True

        statusText.Text = Caption
        Me.Cursor = Cursors.WaitCursor


        ' Refreshes the strip now so the caption and progress bar appear before the work begins.
        StatusStrip1.Refresh()
    End Sub

    ''' <summary>
    ''' Hides the bar, restores the cursor and puts a fixed notice into statusText. It then calls
    ''' ShowPointsBar, which hides statusText again whenever a character is loaded.
    ''' </summary>
    Public Sub WorkingEnd() Implements GCA5Engine.INotify.WorkingEnd
        statusProgressBar.Enabled = False
        statusProgressBar.Visible = False
        Me.Cursor = Cursors.Default

        statusText.Text = "Copyright © Jane Doe and Example Publishing Ltd. All rights reserved."
        ShowPointsBar() ' Show the points bar again
    End Sub

#End Region

End Class
