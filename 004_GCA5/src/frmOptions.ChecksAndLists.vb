' Validates the numeric option text boxes, fills the sheet combos and checked lists, and manages
' the PDF, folder, launcher and trait-grouping settings of the options form. Each validator
' reports a failure to Errors against the offending control and clears the same message once the
' value is acceptable. PDF settings are edited through the working copies MyPDFBin and MyBooks,
' which the subdialogs replace and SavePDFStuff writes back to EngineConfig, BookCodes and
' bookcodes.xml. Trait-grouping edits are saved under the current grouping before it changes, then
' the editor is reloaded. Two numeric boxes filter keystrokes through a flag that KeyDown sets and
' KeyPress reads.
Imports GCA5Engine
Partial Public Class frmOptions
	Inherits System.Windows.Forms.Form

#Region "Our Character-Specific Options holder"
	Partial Private Class CharacterOptions
	End Class
#End Region

#Region "TextBox Checker Functions for numeric input"
	''' <summary>
	''' Returns True for text that is not numeric or not a whole number. "2.5" passes IsNumeric, but
	''' CInt gives 2 while Val gives 2.5, so it is rejected. Text too large for Integer makes CInt
	''' throw, which leaves 0 to compare against a nonzero Val, so it is rejected too.
	''' </summary>
	Private Function NotValidNumber(NumberText As String) As Boolean
		If IsNumeric(NumberText) Then
			Dim TestNumber As Integer
			Try
				TestNumber = CInt(NumberText)
			Catch ex As Exception
				TestNumber = 0
			End Try
			If TestNumber = Val(NumberText) Then
				Return False
			End If
		End If
		Return True
	End Function

	''' <summary>
	''' Every check runs, with no early exit, so each failing box registers its own error in a
	''' single pass.
	''' </summary>
	Private Function ValidFormData() As Boolean
		Dim ValidData As Boolean = True
		If Not ValidBasePoints() Then ValidData = False
		If Not ValidDisadLimit() Then ValidData = False
		If Not ValidQuirkLimit() Then ValidData = False
		Return ValidData
	End Function

	''' <summary>
	''' ClearError receives the same message text that AddError used, so both calls must keep using
	''' one identical string.
	''' </summary>
	Private Function ValidBasePoints() As Boolean
		Dim ValidPoints As Integer = 0
		Dim CurData As String = ""
		Dim NotValidNumberError As String = "Base Points must be a valid number."
		Dim CurControl As Control = txtBasePoints
		CurData = CurControl.Text

		If NotValidNumber(CurData) Then
			Errors.AddError(NotValidNumberError, CurControl)
			Return False
		Else
			Errors.ClearError(NotValidNumberError)
		End If

		ValidPoints = CInt(CurData)
		Return True
	End Function

	Private Function ValidDisadLimit() As Boolean
		Dim ValidPoints As Integer = 0
		Dim CurData As String = ""
		' The non-numeric and too-big cases use separate messages, so each is added and cleared as
		' its own entry.
		Dim NotValidNumberError As String = "Disadvantage Limit must be a valid number less than or equal to 0."
		Dim TooBigError As String = "Disadvantage Limit must be less than or equal to 0."
		Dim CurControl As Control = txtDisadLimit
		CurData = CurControl.Text

		If NotValidNumber(CurData) Then
			Errors.AddError(NotValidNumberError, CurControl)
			Return False
		Else
			Errors.ClearError(NotValidNumberError)
		End If

		ValidPoints = CInt(CurData)
		' Only positive values are refused: "-40" and "0" pass, while "10" adds TooBigError.
		If ValidPoints > 0 Then
			Errors.AddError(TooBigError, CurControl)
			Return False
		Else
			Errors.ClearError(TooBigError)

		End If
		Return True
	End Function

	''' <summary>
	''' Follows the same rules as ValidDisadLimit: the text must be a whole number of 0 or less.
	''' </summary>
	Private Function ValidQuirkLimit() As Boolean
		Dim ValidPoints As Integer = 0
		Dim CurData As String = ""
		Dim NotValidNumberError As String = "Quirk Limit must be a valid number less than or equal to 0."
		Dim TooBigError As String = "Quirk Limit must be less than or equal to 0."
		Dim CurControl As Control = txtQuirkLimit
		CurData = CurControl.Text

		If NotValidNumber(CurData) Then
			Errors.AddError(NotValidNumberError, CurControl)
			Return False
		Else
			Errors.ClearError(NotValidNumberError)
		End If

		ValidPoints = CInt(CurData)
		If ValidPoints > 0 Then
			Errors.AddError(TooBigError, CurControl)
			Return False
		Else
			Errors.ClearError(TooBigError)

		End If
		Return True
	End Function

	Private Function ValidRuleOf() As Boolean
		Dim ValidPoints As Integer = 0
		Dim CurData As String = ""
		Dim NotValidNumberError As String = "Rule Of must be a valid number of 0 or more."
		Dim CurControl As Control = txtRuleOf
		CurData = CurControl.Text

		If NotValidNumber(CurData) Then
			Errors.AddError(NotValidNumberError, CurControl)
			Return False
		Else
			' A negative value reuses the non-numeric message, so one entry covers both faults.
			' "0" is accepted.
			If Val(CurData) < 0 Then
				Errors.AddError(NotValidNumberError, CurControl)
				Return False
			Else
				Errors.ClearError(NotValidNumberError)
			End If
		End If

		ValidPoints = CInt(CurData)
		Return True
	End Function

	Private Function ValidCharRuleOf() As Boolean
		Dim ValidPoints As Integer = 0
		Dim CurData As String = ""
		' The message carries the selected character's FullName, so this error is a separate entry
		' for each character and needs MySelectedChar to be set.
		Dim NotValidNumberError As String = "Rule Of must be a valid number of 0 or more. [" & MySelectedChar.FullName & "]"
		Dim CurControl As Control = txtCharRuleOf
		CurData = CurControl.Text

		If NotValidNumber(CurData) Then
			Errors.AddError(NotValidNumberError, CurControl)
			Return False
		Else
			If Val(CurData) < 0 Then
				Errors.AddError(NotValidNumberError, CurControl)
				Return False
			Else
				Errors.ClearError(NotValidNumberError)
			End If
		End If

		ValidPoints = CInt(CurData)
		Return True
	End Function
#End Region

	Private Sub ResizeOptionBlocks()
		' The ratio is measured against an 8.25 pt font. At 11 pt it is about 1.333, giving blocks
		' Int(430 * 1.333) = 573 pixels wide.
		Dim ResizeRatio As Single = CSng(Font.SizeInPoints / 8.25)
		' 430 is a preset size for the block sizings and positionings
		Dim MyNewWidth As Integer = Int(430 * ResizeRatio)


		' The button is scaled from its current size, so each call multiplies it by the ratio
		' again.
		btnReset.Width = CInt(btnReset.Width * ResizeRatio)
		btnReset.Height = CInt(btnReset.Height * ResizeRatio)
		' Only Panel and MiserOptionsBlock children of the three flow panels are widened; other
		' controls keep their width.
		For Each CurControl As Control In FlowLayoutPanel1.Controls
			If TypeOf CurControl Is Panel Then
				CurControl.Width = MyNewWidth
			ElseIf TypeOf CurControl Is MiserOptionsBlock Then
				CurControl.Width = MyNewWidth
			End If
		Next
		For Each CurControl As Control In FlowLayoutPanel3.Controls
			If TypeOf CurControl Is Panel Then
				CurControl.Width = MyNewWidth
			ElseIf TypeOf CurControl Is MiserOptionsBlock Then
				CurControl.Width = MyNewWidth
			End If
		Next
		For Each CurControl As Control In FlowLayoutPanel2.Controls
			If TypeOf CurControl Is Panel Then
				CurControl.Width = MyNewWidth
			ElseIf TypeOf CurControl Is MiserOptionsBlock Then
				CurControl.Width = MyNewWidth
			End If
		Next
	End Sub

	Private Sub BuildSheetsCombo()
		' The default and per-character combos both receive the print profile names, and the two
		' export combos both receive the export profile names.
		With cmbDefaultCharSheet
			.BeginUpdate()
			.Items.Clear()
			' With no printer profiles the combo is left empty, and the export combos below are
			' still cleared and filled.
			If PrinterSheetProfiles IsNot Nothing Then
				For Each CurSheetSetting As ProfileName In PrinterSheetProfiles
					.Items.Add(CurSheetSetting.FullName)
				Next
			End If
			.EndUpdate()
		End With

		With cmbCharSheet
			.BeginUpdate()
			.Items.Clear()
			If PrinterSheetProfiles IsNot Nothing Then
				For Each CurSheetSetting As ProfileName In PrinterSheetProfiles
					.Items.Add(CurSheetSetting.FullName)
				Next
			End If
			.EndUpdate()
		End With

		With cmbDefaultExportSheet
			.BeginUpdate()
			.Items.Clear()
			If ExportSheetProfiles IsNot Nothing Then
				For Each CurSheetSetting As ProfileName In ExportSheetProfiles
					.Items.Add(CurSheetSetting.FullName)
				Next
			End If
			.EndUpdate()
		End With
		With cmbExportSheet
			.BeginUpdate()
			.Items.Clear()
			If ExportSheetProfiles IsNot Nothing Then
				For Each CurSheetSetting As ProfileName In ExportSheetProfiles
					.Items.Add(CurSheetSetting.FullName)
				Next
			End If
			.EndUpdate()
		End With
	End Sub

	Private Sub BuildAltSheetsList()
		With chkdDefaultAltSheets
			.BeginUpdate()
			.Items.Clear()
			If PrinterSheetProfiles IsNot Nothing Then
				For Each sch As ProfileName In PrinterSheetProfiles
					' An entry is checked when its FullName appears in the engine-wide alternate
					' list, so the match is by full name.
					.Items.Add(sch.FullName, EngineConfig.AlternatePrintSheets.Contains(sch.FullName))
				Next
			End If
			.EndUpdate()
		End With
		With chkdDefaultAltExportSheets
			.BeginUpdate()
			.Items.Clear()
			If ExportSheetProfiles IsNot Nothing Then
				For Each sch As ProfileName In ExportSheetProfiles
					.Items.Add(sch.FullName, EngineConfig.AlternateExportSheets.Contains(sch.FullName))
				Next
			End If
			.EndUpdate()
		End With
	End Sub

	Private Sub BuildCurCharAltSheets()
		With chkdAltSheets
			.BeginUpdate()
			.Items.Clear()
			If PrinterSheetProfiles IsNot Nothing Then
				For Each sch As ProfileName In PrinterSheetProfiles
					' Works like BuildAltSheetsList but checks against the selected character's
					' lists, so MySelectedCharOptions must be set first.
					.Items.Add(sch.FullName, MySelectedCharOptions.AltSheets.Contains(sch.FullName))
				Next
			End If
			.EndUpdate()
		End With

		With chkdAltExportSheets
			.BeginUpdate()
			.Items.Clear()
			If ExportSheetProfiles IsNot Nothing Then
				For Each sch As ProfileName In ExportSheetProfiles
					.Items.Add(sch.FullName, MySelectedCharOptions.AltExportSheets.Contains(sch.FullName))
				Next
			End If
			.EndUpdate()
		End With
	End Sub

	Private Sub BuildPDFStuff()
		MyPDFBin = EngineConfig.UserPDFBin
		Dim BookRefItem As BookRef
		' A new BookRef is filled by CopyTo for each entry, so MyBooks holds its own objects, not
		' the ones in BookCodes. Entries are keyed by DictionaryKey, and Dictionary.Add throws if
		' two books share a key.
		MyBooks = New Dictionary(Of String, BookRef)
		For Each KVP As KeyValuePair(Of String, BookRef) In BookCodes
			BookRefItem = New BookRef
			BookCodes(KVP.Key).CopyTo(BookRefItem)
			MyBooks.Add(BookRefItem.DictionaryKey, BookRefItem)
		Next
	End Sub

	Private Sub SavePDFStuff()
		With EngineConfig
			' The flags are reset to False first and then raised only for checked boxes, so the
			' saved values always match the check boxes.
			.PDFUnderlineLinks = False
			.PDFBoldLinks = False
			.PDFLaunchWithDoubleClick = False
			.PDFLaunchApp = txtPDFApp.Text
			.PDFLaunchArgs = txtPDFArgs.Text
			.PDFLinkColor = clrPDFLinkColor.Color
			If chkPDFUnderlineLinks.Checked Then
				.PDFUnderlineLinks = True
			End If
			If chkPDFBoldLinks.Checked Then
				.PDFBoldLinks = True
			End If
			If chkPDFDoubleClick.Checked Then
				.PDFLaunchWithDoubleClick = True
			End If
		End With
		With UIConfig
			.UnHandMyMouse = False
			If chkPDFNoHand.Checked Then
				.UnHandMyMouse = True
			End If
		End With

		' The path is built by plain concatenation, so UserBookBin is expected to end with a
		' separator.
		Dim FName As String = EngineConfig.UserBookBin & "bookcodes.xml"
		EngineConfig.UserPDFBin = MyPDFBin
		Try
			Dim settings As New Xml.XmlWriterSettings
			settings.Indent = True
			settings.Encoding = System.Text.Encoding.UTF8
			Using XMLOut As Xml.XmlWriter = Xml.XmlWriter.Create(FName, settings)
				' The root element "knownbooks" is written in the "gca5books" namespace.
				XMLOut.WriteStartElement("knownbooks", "gca5books")
				XMLOut.WriteStartElement("author")
				XMLOut.WriteRaw("This file contains data that overwrites the default settings.")
				XMLOut.WriteEndElement()
				Dim CurBook As BookRef, dfltBook As BookRef
				For Each CurBookRef As KeyValuePair(Of String, BookRef) In MyBooks
					CurBook = MyBooks.Item(CurBookRef.Key)
					' A book that matches its system default is skipped, so the file holds only
					' books that are new or changed.
					If SystemBookCodes.ContainsKey(CurBookRef.Key) Then
						dfltBook = SystemBookCodes.Item(CurBookRef.Key)
						If CurBook.Matches(dfltBook) Then Continue For
						CurBook.XMLWrite(XMLOut)
					Else
						CurBook.XMLWrite(XMLOut)
					End If
				Next
				XMLOut.WriteEndElement()
				XMLOut.Flush()
			End Using
		Catch ex As Exception
			' A write failure is reported through Notify and does not stop the method.
			Notify("frmOptions.SavePDFStuff: " & Err.Number & ": " + ex.Message + vbCrLf + "Stack Trace: " + vbCrLf + ex.StackTrace, Priority.Normal)
		End Try

		' BookCodes takes MyBooks even when writing the file failed.
		BookCodes = MyBooks
	End Sub

	Private Sub btnFolders_Click(sender As Object, e As EventArgs) Handles btnFolders.Click
		' The folder values are copied into the dialog and copied back only when it was not
		' canceled. The form is disposed afterwards.
		Dim FoldersForm As New frmFolders
		If frmMain.DisplayConfig.InTabletMode Then FoldersForm.MaximizeBox = False
		FoldersForm.Font = Font
		FoldersForm.BaseMyDocsFolder = BaseMyDocsFolder
		FoldersForm.UserPluginBin = UserPluginBin
		FoldersForm.UserLibraryBin = UserLibraryBin
		FoldersForm.UserBookBin = UserBookBin
		FoldersForm.UserCharacterBin = UserCharacterBin
		FoldersForm.UserImageBin = UserImageBin
		FoldersForm.ShowDialog(frmMain)
		If Not FoldersForm.Canceled Then
			BaseMyDocsFolder = FoldersForm.BaseMyDocsFolder
			UserPluginBin = FoldersForm.UserPluginBin
			UserLibraryBin = FoldersForm.UserLibraryBin
			UserBookBin = FoldersForm.UserBookBin
			UserCharacterBin = FoldersForm.UserCharacterBin
			UserImageBin = FoldersForm.UserImageBin
		End If
		FoldersForm.Dispose()
	End Sub

	Private Sub btnPDFs_Click(sender As Object, e As EventArgs) Handles btnPDFs.Click
		Dim PDFForm As New frmPDFs
		If frmMain.DisplayConfig.InTabletMode Then PDFForm.MaximizeBox = False
		PDFForm.Font = Font
		PDFForm.PDFBin = MyPDFBin
		' The dialog gets the MyBooks dictionary itself. PDFBin and Books are taken back only when
		' it was not canceled.
		PDFForm.Books = MyBooks
		PDFForm.ShowDialog(frmMain)
		If Not PDFForm.Canceled Then
			MyPDFBin = PDFForm.PDFBin
			MyBooks = PDFForm.Books
		End If
		PDFForm.Dispose()
	End Sub

	Private Sub ChangePDFLauncher()
		Dim MyItems As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
		Dim NewSettings As New DialogOptions_Choose
		NewSettings.ListItems = New Microsoft.VisualBasic.Collection
		Dim ItemID As Integer = 0
		For Each kvp As KeyValuePair(Of String, LauncherRef) In LaunchCodes
			Dim ChangeRef As LauncherRef = kvp.Value
			ItemID += 1
			Dim CLI As New ChooseListItem
			CLI.DisplayName = ChangeRef.Name
			CLI.Name = CLI.DisplayName
			' SourceIndex runs from 1 in LaunchCodes enumeration order.
			CLI.SourceIndex = ItemID
			CLI.SourceObject = ChangeRef
			MyItems.Add(CLI)
		Next
		NewSettings.FormTitle = "Select the PDF reader to use"
		NewSettings.FormExplainer = "Select the PDF reader you want to use when launching PDFs from page numbers."
		NewSettings.ListItems = MyItems
		NewSettings.SelectByNumberOrByCost = DialogOptions_Choose.SelectBy.Number
		' With a minimum and maximum of 1, the user must pick exactly one reader.
		NewSettings.MinNumber = 1
		NewSettings.MaxNumber = 1
		frmChoose.Options = NewSettings
		frmChoose.Font = frmMain.DisplayConfig.DisplayFont
		frmChoose.ShowDialog(frmMain)
		' The returned options are read before the chooser is closed, and cancelling leaves both
		' text boxes as they were.
		NewSettings = frmChoose.Options
		frmChoose.Close()
		If NewSettings.WasCanceled Then Exit Sub

		txtPDFApp.Text = ""
		txtPDFArgs.Text = ""
		' The result is read from the Selected flags on the same ChooseListItem objects handed to
		' the chooser. The first selected launcher fills both boxes.
		For Each CLI As ChooseListItem In MyItems
			If CLI.Selected Then
				Dim NewRef As LauncherRef = CType(CLI.SourceObject, LauncherRef)
				txtPDFApp.Text = NewRef.Program
				txtPDFArgs.Text = NewRef.Arguments
				Exit For
			End If
		Next
	End Sub

	Private Sub btnChangeLauncher_Click(sender As Object, e As EventArgs) Handles btnChangeLauncher.Click
		ChangePDFLauncher()
	End Sub

	Private Sub cmbGroupTraitTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGroupTraitTypes.SelectedIndexChanged
		If MySelectedChar Is Nothing Then Exit Sub
		' The editor's contents are stored under the old grouping before CurrentTraitGrouping
		' changes, otherwise those edits would be lost.
		GetCurrentGroupingOptions()
		' Combo positions map to TraitTypes values offset by one: index 0 becomes 1.
		Dim NewValue As Integer = cmbGroupTraitTypes.SelectedIndex + 1
		MySelectedCharOptions.CurrentTraitGrouping = CType(NewValue, TraitTypes)
		RefreshGroupingOptions()
	End Sub

	Private Sub RefreshGroupingOptions()
		If MySelectedChar Is Nothing Then Exit Sub
		Dim tempBoxSettingsTraits As BoxSettingsTraits
		' The border and title colors come from the system trait colors for the current grouping
		' type.
		tempBoxSettingsTraits = EngineConfig.SystemBoxColors.CharacterTraitColors(MySelectedCharOptions.CurrentTraitGrouping)
		usrCharGroupingOptions.MainBlock.BoxColor = tempBoxSettingsTraits.BorderColor
		usrCharGroupingOptions.MainBlock.TitleBackColor = tempBoxSettingsTraits.TitleBackColor
		usrCharGroupingOptions.MainBlock.TitleForeColor = tempBoxSettingsTraits.TitleForeColor
		usrCharGroupingOptions.MainBlock.Title = ReturnLongListName(MySelectedCharOptions.CurrentTraitGrouping) & " Grouping"

		' Tag references come from the selected character's library, so the editor offers that
		' library's tags.
		usrCharGroupingOptions.TagRefs = MySelectedChar.Library.AllTraitTags

		usrCharGroupingOptions.Options = MySelectedCharOptions.TraitGrouping(MySelectedCharOptions.CurrentTraitGrouping)
	End Sub

	Private Sub GetCurrentGroupingOptions()
		If MySelectedChar Is Nothing Then Exit Sub
		' Combo selections always give 1 or more, so a grouping of 0 has no slot to store into.
		If MySelectedCharOptions.CurrentTraitGrouping = 0 Then Exit Sub
		MySelectedCharOptions.TraitGrouping(MySelectedCharOptions.CurrentTraitGrouping) = usrCharGroupingOptions.Options
	End Sub

	Private Sub Phantom_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCheckForUpdatesPeriod.KeyDown, txtMaxMRUSize.KeyDown
		PhantomNonNumberEntered = False
		' The flag is set for anything except top-row digits, keypad digits and Backspace.
		If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
			If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
				If Not e.KeyCode = Keys.Back Then
					PhantomNonNumberEntered = True
				End If
			End If
		End If
		' With exactly Shift held, a digit key would type a symbol, so it is flagged as well.
		If Control.ModifierKeys = Keys.Shift Then
			PhantomNonNumberEntered = True
		End If
	End Sub

	''' <summary>
	''' Relies on KeyDown firing before KeyPress for the same key. Keys that produce no character,
	''' such as arrows, raise no KeyPress and so are never blocked.
	''' </summary>
	Private Sub Phantom_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCheckForUpdatesPeriod.KeyPress, txtMaxMRUSize.KeyPress
		If PhantomNonNumberEntered Then
			e.Handled = True
		End If
	End Sub

	Private Sub txtMinFontSize_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txtMinFontSize.Validating
		Dim MyText As String = txtMinFontSize.Text
		Dim MyNumber As Single = 0
		Try
			' Val reads only the leading number and gives 0 for text with none.
			MyNumber = CSng(Val(MyText))
		Catch ex As Exception
			MyNumber = 0
		End Try
		' Values above 100 reset to 8.25, and values below 8 rise to 8. "150" becomes "8.25",
		' "abc" becomes "8.00", and "12.5" becomes "12.50".
		If MyNumber > 100 Then MyNumber = 8.25
		If MyNumber < 8 Then MyNumber = 8
		txtMinFontSize.Text = Format(MyNumber, "##0.00")
	End Sub

End Class
