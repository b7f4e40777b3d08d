' Lays out the column geometry of the modifier and deleted-modifier list boxes, validates the
' campaign number text boxes, and switches which saved book is being edited. A chosen .gdf file is
' wrapped in a temporary library file, loaded through MySystem, and matched against the reference
' library in MyLibrary. Its settings are then copied into MyLibrary, and the two item sets are
' reconciled. Validation failures go to the shared Errors list, which SetErrorsSize reflects in
' pnlErrors. Each failing box is highlighted yellow until LeaveTextBox clears the colour.
Imports System.Text
Imports GCA5Engine

Partial Public Class frmBuildBook
    Inherits System.Windows.Forms.Form

#Region "  ** module level variables  **"

#End Region

#Region "  ** listbox sizing stuff **  "

    ''' <summary>
    ''' Splits the client width of lstBoxMods into three columns and stores them in ModColLefts and
    ''' ModColWidths: a fixed 16-pixel left column, a right column sized to the sample text, and a
    ''' middle column that takes the rest. For example, a client width of 300 and a right column of
    ''' 90 give lefts 0, 16, 210 and widths 16, 194, 90.
    ''' </summary>
    Public Sub ResetModsListSizes()

        Dim g As System.Drawing.Graphics
        Dim rtwColWidth As Integer
        Dim desiredColWidth As Integer = 16
        Dim clientWidth As Integer
        Dim lineSize As System.Drawing.SizeF
        Dim ListItemsTotalHeight As Integer = 0

        g = lstBoxMods.CreateGraphics()
        clientWidth = lstBoxMods.ClientSize.Width

        lineSize = g.MeasureString("...", lstBoxMods.Font)

        ' Rounds the measured width up to the next whole pixel, so 11.3 becomes 12. ellipsisWidth
        ' is shared with ResetDeletedModsListSizes, so it keeps whichever list was sized last.
        ellipsisWidth = CInt(Int(lineSize.Width) + 1)

        ' Sizes the right column from a representative modifier value string, measured with the
        ' client width as its layout limit.
        lineSize = g.MeasureString("+100%/+150%/+", lstBoxMods.Font, clientWidth, System.Drawing.StringFormat.GenericDefault)

        rtwColWidth = CInt(lineSize.Width)

        ModLineHeight = CInt(Int(lineSize.Height) + 1)
        ' Keeps each row at least 16 pixels tall, even with small fonts.
        If (ModLineHeight < 16) Then ModLineHeight = 16

        ListItemsTotalHeight = 2

        ReDim ModColWidths(2)
        ReDim ModColLefts(2)
        ModColLefts(0) = 0
        ModColWidths(0) = desiredColWidth
        ' Anchors the right column against the right edge so the middle column absorbs any change
        ' in the list's width.
        ModColLefts(2) = clientWidth - rtwColWidth
        ModColWidths(2) = rtwColWidth
        ModColLefts(1) = ModColLefts(0) + ModColWidths(0)
        ModColWidths(1) = ModColLefts(2) - ModColLefts(1)

        g.Dispose()
    End Sub

    ''' <summary>
    ''' Applies the same three-column layout as ResetModsListSizes, but to lstDeletedMods, writing
    ''' DeletedModColLefts, DeletedModColWidths and DeletedModLineHeight. It also overwrites the
    ''' shared ellipsisWidth.
    ''' </summary>
    Public Sub ResetDeletedModsListSizes()

        Dim g As System.Drawing.Graphics
        Dim rtwColWidth As Integer
        Dim desiredColWidth As Integer = 16
        Dim clientWidth As Integer
        Dim lineSize As System.Drawing.SizeF
        Dim ListItemsTotalHeight As Integer = 0

        g = lstDeletedMods.CreateGraphics()
        clientWidth = lstDeletedMods.ClientSize.Width

        lineSize = g.MeasureString("...", lstDeletedMods.Font)

        ellipsisWidth = CInt(Int(lineSize.Width) + 1)

        lineSize = g.MeasureString("+100%/+150%/+", lstDeletedMods.Font, clientWidth, System.Drawing.StringFormat.GenericDefault)

        rtwColWidth = CInt(lineSize.Width)

        DeletedModLineHeight = CInt(Int(lineSize.Height) + 1)
        If (DeletedModLineHeight < 16) Then DeletedModLineHeight = 16

        ListItemsTotalHeight = 2

        ReDim DeletedModColWidths(2)
        ReDim DeletedModColLefts(2)
        DeletedModColLefts(0) = 0
        DeletedModColWidths(0) = desiredColWidth
        DeletedModColLefts(2) = clientWidth - rtwColWidth
        DeletedModColWidths(2) = rtwColWidth
        DeletedModColLefts(1) = DeletedModColLefts(0) + DeletedModColWidths(0)
        DeletedModColWidths(1) = DeletedModColLefts(2) - DeletedModColLefts(1)

        g.Dispose()
    End Sub

    Private Sub LeaveTextBox(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        txtDisadLimit.Leave, _
        txtQuirkLimit.Leave, _
        txtRuleOf.Leave, _
        txtBasePoints.Leave, _
        txtTL.Leave

        ' Clears the yellow highlight set by the Valid* functions when focus leaves one of these
        ' boxes. sender is an Object, so the assignment is late bound. Nothing becomes an empty
        ' Color, which lets the box fall back to its default background.
        sender.backcolor = Nothing

    End Sub

#End Region

#Region "  ** error stuff **  "

    Private Sub Errors_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Errors.VisibleChanged

        ' The error panel is recomputed whenever the Errors control's visibility changes.
        SetErrorsSize()

    End Sub

    Private Sub SetErrorsSize()

        ' Shows pnlErrors only while at least one error is recorded, and moves it to the back of
        ' the z-order when it appears.
        If Errors.ErrorsCount() > 0 Then
            pnlErrors.Visible = True
            pnlErrors.SendToBack()
        Else
            pnlErrors.Visible = False
        End If

    End Sub

    Private Function ValidBasePoints() As Boolean

        Dim Parsed As Boolean
        Dim BasePoints As Integer = 0
        Dim sBasePoints As String = ""
        Dim err_BasePointsType As String

        err_BasePointsType = "Base Points must be a valid number."
        Dim TheBox As Control = txtBasePoints
        sBasePoints = TheBox.Text
        ' Parsed is True when the text is not a whole number, because NotValidNumber reports
        ' invalidity.
        Parsed = NotValidNumber(sBasePoints)
        If Parsed Then
            Errors.AddError(err_BasePointsType, TheBox)
            TheBox.BackColor = Color.Yellow
            Return False
        Else
            ' Clears only this box's own message, so errors from other boxes stay listed.
            Errors.ClearError(err_BasePointsType)
        End If
        ' This conversion cannot fail at this point, because NotValidNumber has already accepted
        ' the text.
        BasePoints = CInt(sBasePoints)

        Return True

    End Function

    ''' <summary>
    ''' Runs two checks in order: that the text is a whole number, then that it is zero or negative.
    ''' A failure on the first check returns before the second message is touched. Each check
    ''' records its own message, so the two can be listed or cleared independently.
    ''' </summary>
    Private Function ValidDisadLimit() As Boolean

        Dim Parsed As Boolean
        Dim DisadLimit As Integer = 0
        Dim sDisadLimit As String = ""
        Dim err_DisadLimitType As String
        Dim err_IsDisadLimit As String

        err_DisadLimitType = "Disadvantage Limit must be a valid number less than or equal to 0."
        err_IsDisadLimit = "Disadvantage Limit must be less than or equal to 0."
        Dim TheBox As Control = txtDisadLimit
        sDisadLimit = TheBox.Text
        Parsed = NotValidNumber(sDisadLimit)
        If Parsed Then
            Errors.AddError(err_DisadLimitType, TheBox)
            TheBox.BackColor = Color.Yellow
            Return False
        Else
            Errors.ClearError(err_DisadLimitType)
        End If
        DisadLimit = CInt(sDisadLimit)
        ' Disadvantage limits are expressed as negative point values, so any positive number is
        ' rejected.
        If DisadLimit > 0 Then
            Errors.AddError(err_IsDisadLimit, TheBox)
            TheBox.BackColor = Color.Yellow
            Return False
        Else
            Errors.ClearError(err_IsDisadLimit)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Follows the same two-step rule as ValidDisadLimit, but for txtQuirkLimit: the text must be a
    ''' whole number, and then it must be zero or negative.
    ''' </summary>
    Private Function ValidQuirkLimit() As Boolean

        Dim Parsed As Boolean
        Dim QuirkLimit As Integer = 0
        Dim sQuirkLimit As String = ""
        Dim err_QuirkLimitType As String
        Dim err_IsQuirkLimit As String

        err_QuirkLimitType = "Quirk Limit must be a valid number less than or equal to 0."
        err_IsQuirkLimit = "Quirk Limit must be less than or equal to 0."
        Dim TheBox As Control = txtQuirkLimit
        sQuirkLimit = TheBox.Text
        Parsed = NotValidNumber(sQuirkLimit)
        If Parsed Then
            Errors.AddError(err_QuirkLimitType, TheBox)
            TheBox.BackColor = Color.Yellow
            Return False
        Else
            Errors.ClearError(err_QuirkLimitType)
        End If
        QuirkLimit = CInt(sQuirkLimit)
        If QuirkLimit > 0 Then
            Errors.AddError(err_IsQuirkLimit, TheBox)
            TheBox.BackColor = Color.Yellow
            Return False
        Else
            Errors.ClearError(err_IsQuirkLimit)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns False only when the text is numeric and converts to an integer equal to its Val
    ''' value. For example, "12" is accepted. "12.5" is rejected because CInt rounds it to 12 while
    ''' Val gives 12.5. "abc" is rejected because it is not numeric.
    ''' </summary>
    Private Function NotValidNumber(ByVal NumberText As String) As Boolean

        If IsNumeric(NumberText) Then

            Dim ValAsCInt As Integer

            Try
                ValAsCInt = CInt(NumberText)
            Catch ex As Exception
                ' An overflowing value such as "99999999999" passes IsNumeric but makes CInt
                ' throw. Using 0 here makes the comparison with Val fail, so the text is reported
                ' as invalid.
                ValAsCInt = 0
            End Try

            If ValAsCInt = Val(NumberText) Then
                Return False

            End If

        End If

        Return True

    End Function

    Private Function ValidRuleOf() As Boolean

        Dim Parsed As Boolean
        Dim RuleOf As Integer = 0
        Dim sRuleOf As String = ""
        Dim err_RuleOfType As String

        err_RuleOfType = "Rule Of must be a valid number of 0 or more."
        Dim TheBox As Control = txtRuleOf
        sRuleOf = TheBox.Text
        Parsed = NotValidNumber(sRuleOf)
        If Parsed Then
            Errors.AddError(err_RuleOfType, TheBox)
            TheBox.BackColor = Color.Yellow
            Return False
        ElseIf Val(sRuleOf) < 0 Then
            Errors.AddError(err_RuleOfType, TheBox)
            TheBox.BackColor = Color.Yellow
            Return False
        Else
            Errors.ClearError(err_RuleOfType)
        End If
        RuleOf = CInt(sRuleOf)

        Return True

    End Function

#End Region

#Region "  ** book and library switching **  "

    ''' <summary>
    ''' Lets the user pick a book file, points SavedBookFileName at it, and passes control to
    ''' SwitchBook.
    ''' </summary>
    Private Sub ChangeBook()

        Dim MyOpenFileDialog As New OpenFileDialog
        MyOpenFileDialog.InitialDirectory = MyEngineConfig.UserBookBin
        MyOpenFileDialog.Filter = "GCA Book Files (*.gdf)|*.gdf;|All files (*.*)|*.*"
        MyOpenFileDialog.FilterIndex = 1
        MyOpenFileDialog.Multiselect = False
        MyOpenFileDialog.RestoreDirectory = True
        MyOpenFileDialog.ShowReadOnly = False

        If MyOpenFileDialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' Picking a different book discards the temporary library built for the previous one: the
        ' file is deleted and the library unregistered. Clearing BookAsLibraryFilename makes
        ' SwitchBook build a new one. Re-picking the same file keeps the existing temporary
        ' library.
        If SavedBookFileName <> MyOpenFileDialog.FileName Then
            If BookAsLibraryFilename <> "" Then
                Kill(BookAsLibraryFilename)
                MySystem.RemoveLibrary(BookAsLibraryFilename)
                BookAsLibraryFilename = ""
            End If
        End If

        SavedBookFileName = MyOpenFileDialog.FileName
        lblBookName.Text = SavedBookFileName
        UpdateBookInfo()
        SwitchBook()

    End Sub

    ''' <summary>
    ''' Loads the current book as a library and reconciles it with the reference library. When no
    ''' temporary library exists, it writes a small file whose single files(...) entry names the
    ''' book and loads that. AutoSwitchedLibrary stays True only when an existing temporary library
    ''' is reused. Otherwise the book's reference library is used, or the user is asked for one.
    ''' Settings and the deletion lists are then built against MyLibrary.
    ''' </summary>
    Private Sub SwitchBook()

        Dim F As New frmWorking
        Dim AutoSwitchedLibrary As Boolean = True

        If BookAsLibraryFilename = "" Then
            AutoSwitchedLibrary = False
            BookAsLibraryFilename = UniqueFilename(MyEngineConfig.BaseAppDataFolder, ".tmp")
            Dim TmpFileWriter As New GCA5Engine.FileWriter
            TmpFileWriter.FileOpen(BookAsLibraryFilename, GCA5Engine.FileWriter.WriteMode.OverWrite)
            TmpFileWriter.Write("files(" & SavedBookFileName & ")")
            TmpFileWriter.FileClose()
        End If

        ' The working form is shown only when the library is not already loaded; a reused library
        ' needs no long load.
        If MySystem.Libraries.Contains(BookAsLibraryFilename) Then
            'do nothing
        Else
            Me.Cursor = Cursors.WaitCursor
            F.Font = frmMain.DisplayConfig.DisplayFont
            F.Show(Me)
        End If
        BookAsLibrary = MySystem.AddLibrary_NoFastLoad(BookAsLibraryFilename)
        ' A failed load leaves the form's library state untouched apart from restoring the cursor.
        If BookAsLibrary Is Nothing Then
            F.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If AutoSwitchedLibrary = False Then
            ' An empty ReferenceLibrary means the book does not name the library it was built
            ' from. Without any current library the user must pick one through ChangeLib.
            ' Otherwise the current library is kept, with a warning.
            If BookAsLibrary.ReferenceLibrary = "" Then
                If MyLibrary Is Nothing Then
                    MsgBox("The book you have loaded doesn't have a reference library." & _
                           " Please load a reference library to use." & _
                           " For best results, be sure it contains all the same info," & _
                           " or more, than the library originally used to create your book.", MsgBoxStyle.Exclamation, "No Reference Library")
                    ChangeLib()
                Else
                    MsgBox("The book you have loaded doesn't have a reference library, " & _
                                       "so you may not have all the same data available " & _
                                       "in the currently loaded library.", _
                                       MsgBoxStyle.Exclamation, "No Reference Library")
                End If
            Else
                SwitchLibrary(BookAsLibrary.ReferenceLibrary)
            End If
        End If

        ' Settings can only be copied when a reference library exists to receive them.
        If Not (MyLibrary Is Nothing) Then SwitchSettings()

        F.Close()

        Me.Cursor = Cursors.Default

        If MyLibrary Is Nothing Then
            MsgBox("I can't proceed without a reference library.", MsgBoxStyle.Critical)
        End If

        If Not (MyLibrary Is Nothing) Then
            ' Stores the reference library's name as a shortened path before the deletion lists
            ' are built from it.
            MyLibrary.ReferenceLibrary = _
            ReturnFileNameWithShorterPath(GCA5Engine.DFTypes.Lib, MyLibrary.Name)
            BuildDeletionLists(BookAsLibrary)
        End If

    End Sub

    ''' <summary>
    ''' Replaces MyLibrary's settings with a copy of the book's settings. Any value that differs
    ''' from the engine configuration's default sets IncludeCampaign or IncludeRules. These flags
    ''' are only ever turned on here, never off, so earlier True values persist.
    ''' </summary>
    Private Sub SwitchSettings()

        WorkPrintAndNotify("Updating settings...", GCA5Engine.Priority.High)

        Dim newSettings As New GCA5Engine.LibrarySettings(BookAsLibrary.Settings)

        MyLibrary.Settings = newSettings

        With MyLibrary.Settings
            If .CampaignName <> "" Then
                IncludeCampaign = True
            End If
            If .DefaultTL <> MyEngineConfig.DefaultTL Then
                IncludeCampaign = True
            End If
            If .BasePoints <> MyEngineConfig.BasePoints Then
                IncludeCampaign = True
            End If
            If .DisadLimit <> MyEngineConfig.DisadLimit Then
                IncludeCampaign = True
            End If
            If .QuirkLimit <> MyEngineConfig.QuirkLimit Then
                IncludeCampaign = True
            End If
            If .HasDisadLimit <> MyEngineConfig.HasDisadLimit Then
                IncludeCampaign = True
            End If
            If .HasQuirkLimit <> MyEngineConfig.HasQuirkLimit Then
                IncludeCampaign = True
            End If
            If .RuleOf <> MyEngineConfig.RuleOf Then
                IncludeRules = True
            End If
            If .GlobalRuleOf <> MyEngineConfig.GlobalRuleOf Then
                IncludeRules = True
            End If
            If .UseDiceAddsConversion <> MyEngineConfig.UseDiceAddsConversion Then
                IncludeRules = True
            End If
            If .ModMultPercents <> MyEngineConfig.ModMultPercents Then
                IncludeRules = True
            End If
            If .AllowNonIQOptSpecs <> MyEngineConfig.AllowNonIQOptSpecs Then
                IncludeRules = True
            End If
            If .AllowStackingFortify <> MyEngineConfig.AllowStackingFortify Then
                IncludeRules = True
            End If
            If .AllowStackingDeflect <> MyEngineConfig.AllowStackingDeflect Then
                IncludeRules = True
            End If
            If .NoDefaultLevelDiscount <> MyEngineConfig.NoDefaultLevelDiscount Then
                IncludeRules = True
            End If
        End With

        RefreshSettings()

    End Sub

    ''' <summary>
    ''' Shows the book's shortened path in lblBookName, or a red notice when nothing has been saved
    ''' yet.
    ''' </summary>
    Private Sub UpdateBookInfo()

        If SavedBookFileName = "" Then
            lblBookName.Text = "You haven't saved your book yet."
            lblBookName.ForeColor = Color.Red
        Else
            lblBookName.Text = ReturnFileNameWithShorterPath(GCA5Engine.DFTypes.Lib, SavedBookFileName)
            lblBookName.ForeColor = SystemColors.ControlText
        End If

    End Sub

    ''' <summary>
    ''' Reconciles MyLibrary with the book's temporary library in two passes. Items only in the
    ''' library are removed and kept in DeletedItemsByType under their item type. Items only in the
    ''' book are added to the library with a marker flag and listed for the user. UpdateLibraryList
    ''' then refreshes the display.
    ''' </summary>
    Private Sub BuildDeletionLists(ByVal BookAsTempLib As GCA5Engine.GCALibrary)

        Dim TempCollection As New GCA5Engine.SortedSystemTraitCollection
        Dim trait As GCA5Engine.SystemTrait
        Dim HeaderPrinted As Boolean = False
        Dim ThisTypeNumber As Integer
        Dim sErrorMessage As String
        Dim sbMessage As New StringBuilder()
        Dim frm As frmMessage

        'first, any items in the library, but not in the book
        sErrorMessage = "There were {0} items found in the Campaign Book that were NOT found in the Reference Library."
        sErrorMessage &= vbNewLine & vbNewLine & "These items have all been added to the data available in the Reference Library so that they are not lost. " & _
        "Each such item is marked with a red flag icon on the left side, so that you can easily identify it."
        sErrorMessage &= vbNewLine & vbNewLine & "You can try loading a different reference library, instead, if you think there is another that might be a better match."

        ' Items are collected first and removed afterwards, so MyLibrary.Items is not changed
        ' while it is being enumerated.
        For Each trait In MyLibrary.Items

            If BookAsTempLib.Items.Contains(trait.CollectionKey) Then
                'good
            Else
                TempCollection.Add(trait)
            End If

        Next

        For Each trait In TempCollection
            MyLibrary.RemoveItem(trait.CollectionKey)
            DeletedItemsByType.Item(trait.ItemType).Add(trait)
        Next

        TempCollection = New GCA5Engine.SortedSystemTraitCollection

        'check for any items in the book, but Not in the library
        WorkPrintAndNotify("Checking for traits that are in your book but not in the reference library.", GCA5Engine.Priority.Low)
        sbMessage.AppendLine("The following traits are in your book but not in the reference library:")

        ' Type numbers 1 through 12 are scanned one at a time so the report can group missing
        ' traits under each list's long name.
        For ThisTypeNumber = 1 To 12

            WorkPrintAndNotify("Checking " & ReturnLongListName(ThisTypeNumber), GCA5Engine.Priority.High)

            HeaderPrinted = False

            For Each trait In BookAsTempLib.ItemsByType(ThisTypeNumber)

                If MyLibrary.Items.Contains(trait.CollectionKey) Then
                    'good
                Else
                    TempCollection.Add(trait)
                    ' HeaderPrinted ensures each type's header is written once, and only for types
                    ' that have at least one missing trait.
                    If HeaderPrinted = False Then
                        sbMessage.AppendLine("--------------------")
                        sbMessage.AppendLine(ReturnLongListName(ThisTypeNumber))
                        sbMessage.AppendLine("--------------------")
                    End If
                    HeaderPrinted = True
                    sbMessage.AppendLine(Indent(1) & trait.FullName)
                End If

            Next

        Next

        For Each trait In TempCollection
            ' Sets bit value 2 in Flag while keeping any other bits. The caption text ties these
            ' items to the red flag icon.
            trait.Flag = trait.Flag Or 2
            MyLibrary.AddItem(trait)
        Next

        If TempCollection.Count() > 0 Then
            frm = New frmMessage
            ' The count is formatted with thousands separators, so 1234 appears as "1,234" in the
            ' caption.
            frm.Caption = String.Format(sErrorMessage, Format(TempCollection.Count(), "#,##0"))
            frm.Text = "Missing Traits"
            frm.Message = sbMessage.ToString()
            frm.ShowDialog()
        Else
            'do nothing
        End If

        UpdateLibraryList()

    End Sub

#End Region

End Class
