' A user control that lists the tags of a trait, modifier or character in a two-column C1FlexGrid.
' It lets the user edit values in place, add, remove, copy and paste tags, and shows help for the
' selected tag. Setting EditItem loads the item's expanded tag dictionary into BaseTagList and
' picks tag help from the owner's library. It then calls CreateWorkingTags, which rebuilds the
' ordered MyTags and redraws the grid through UpdateGrid. Selection changes run through
' UpdateCurrentRow into ShowTagInfo and UpdateButtons. Copy and paste move tags through the
' clipboard as an XML fragment rooted at a tags element.
Imports C1.Win.C1FlexGrid
Imports GCA5Engine
Imports System.ComponentModel
Imports System.Text
Imports System.Xml

Public Class usrAdvancedEditGrid

  ''' <summary>
  ''' Raised by UpdateCurrentRow after every handled row change, and by UpdateGrid when the grid is
  ''' left with no data rows.
  ''' </summary>
  Public Event SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
  ''' <summary>
  ''' TagEditBegins fires from StartEdit once the multiline editor is installed; TagEditEnds fires
  ''' from AfterEdit after the cleaned value has been stored.
  ''' </summary>
  Public Event TagEditBegins(ByVal sender As Object)
  Public Event TagEditEnds(ByVal sender As Object)

  ''==PRIVATE MEMBER VARIABLES==
  Private Refreshing As Boolean = False

  ''' <summary>
  ''' Stays Nothing until EditItem receives a non-Nothing value; Save, Remove and the save-button
  ''' visibility all test it.
  ''' </summary>
  Private pEditItem As ITaggedObject
  Private MyRefLibrary As GCALibrary
  ''' <summary>
  ''' Nothing for characters and for ownerless traits; then no cell gets a group style and every tag
  ''' is described as Unknown.
  ''' </summary>
  Private AllTagsHelp As SortedTagRefCollection

  ''' <summary>
  ''' Working copy rebuilt by CreateWorkingTags; its insertion order is the grid's row order, and it
  ''' is handed to frmAddTag as the existing tags.
  ''' </summary>
  Private MyTags As New Dictionary(Of String, String)
  ''' <summary>
  ''' Holds the dictionary returned by TagDictionaryExpanded; edits, additions, pastes and removals
  ''' are written into it before MyTags is rebuilt.
  ''' </summary>
  Private BaseTagList As New Dictionary(Of String, String)


  ''' <summary>
  ''' Grid row of the current selection; row 0 is the header row, so 0 means no tag is selected and
  ''' data rows start at 1.
  ''' </summary>
  Private curRow As Integer = 0
  ''' <summary>
  ''' Set by AddRow so the next UpdateGrid selects that row; UpdateGrid clears it after every fill.
  ''' </summary>
  Private newlyAddedTag As String = ""


  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' UpdateGrid applies these two styles to value cells according to the tag-help group; their
    ' fonts are reset in the FontChanged handler.
    flexgrid.Styles.Add("managed").BackColor = Color.AliceBlue
    flexgrid.Styles("managed").ForeColor = Color.Black
    flexgrid.Styles("managed").Font = Me.Font
    flexgrid.Styles.Add("calculated").BackColor = Color.LavenderBlush
    flexgrid.Styles("calculated").ForeColor = Color.Black
    flexgrid.Styles("calculated").Font = Me.Font

  End Sub


  ''==PUBLIC PROPERTIES==
  Public Property EditItem() As ITaggedObject
    Get
      Return pEditItem
    End Get


    Set(ByVal value As ITaggedObject)


      ' A Nothing value is ignored, so the previous item, dictionaries and grid all stay as they
      ' were.
      If value Is Nothing Then
        Exit Property
      End If


      pEditItem = value


      ' MyTags and the grid are not rebuilt from this until CreateWorkingTags runs at the end of
      ' the setter.
      BaseTagList = pEditItem.TagDictionaryExpanded
      ' Hidden by default; only a trait that has an owner shows its IDKey panel.
      pnlIDKey.Visible = False


      If TypeOf pEditItem Is GCATrait Then


        ' An ownerless trait has no library, so its tags are shown without tag help.
        If TryCast(pEditItem, GCATrait).Owner Is Nothing Then
          AllTagsHelp = Nothing
          CreateWorkingTags()
          Exit Property
        End If


        MyRefLibrary = TryCast(pEditItem, GCATrait).Owner.Library
        AllTagsHelp = MyRefLibrary.AllTraitTags

        pnlIDKey.Visible = True
        txtIDKey.Text = CType(pEditItem, GCATrait).IDKey.ToString()


      ElseIf TypeOf pEditItem Is GCAModifier Then


        ' An ownerless modifier leaves the setter before CreateWorkingTags, so MyTags and the grid
        ' are not rebuilt for it, and AllTagsHelp keeps its earlier value.
        If TryCast(pEditItem, GCAModifier).Owner Is Nothing Then
          Exit Property
        End If

        ' Modifiers reach their library through RootOwnerChar rather than through Owner.
        MyRefLibrary = TryCast(pEditItem, GCAModifier).RootOwnerChar.Library
        AllTagsHelp = MyRefLibrary.AllModifierTags


      ElseIf TypeOf value Is GCACharacter Then

        MyRefLibrary = CType(pEditItem, GCACharacter).Library
        AllTagsHelp = Nothing


      End If

      ' Any other ITaggedObject type arrives here with MyRefLibrary and AllTagsHelp left from the
      ' previous item.
      CreateWorkingTags()


    End Set
  End Property


  ''' <summary>
  ''' Returns the MyTags field itself; CreateWorkingTags assigns a new dictionary, so a reference
  ''' kept by a caller stops tracking the grid after an add, a paste or a new EditItem.
  ''' </summary>
  Public ReadOnly Property ChangedTags() As Dictionary(Of String, String)
    Get
      Return MyTags
    End Get
  End Property

  ''' <summary>
  ''' Reads column 0, where UpdateGrid writes each row caption; returns "" when no data row is
  ''' selected.
  ''' </summary>
  Public ReadOnly Property CurrentTag() As String
    Get
      If curRow < 1 Then
        Return ""
      Else
        Return CType(flexgrid.Item(curRow, 0), String)
      End If
    End Get
  End Property

  Public ReadOnly Property CurrentTagValue() As String
    Get
      If curRow < 1 Then
        Return ""
      Else
        Return CType(flexgrid.Item(curRow, 1), String)
      End If
    End Get
  End Property

  Public ReadOnly Property CurrentRow() As Integer
    Get
      Return curRow
    End Get
  End Property


#Region "Form Control Events"
  Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
    If pEditItem Is Nothing Then Exit Sub

    ' Only traits and modifiers can be saved; the item is wrapped in a Collection because
    ' SaveItemsToDataFile takes a collection.
    If TypeOf pEditItem Is GCATrait OrElse TypeOf pEditItem Is GCAModifier Then


      Dim TempSaveCollection As New Collection
      TempSaveCollection.Add(pEditItem)
      frmMain.SaveItemsToDataFile(TempSaveCollection)

    End If
  End Sub

  Private Sub btnAddTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTag.Click
    AddRow()
  End Sub

  Private Sub btnRemoveTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveTag.Click
    RemoveRow()
  End Sub
#End Region

#Region "FlexGrid Events"
  Private Sub flexgrid_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexgrid.AfterSelChange

    ' While UpdateGrid resizes and fills the grid, Refreshing suppresses this handler so
    ' half-built rows are never read; r1 is the top row of the new selection.
    If Refreshing Then Exit Sub

    curRow = e.NewRange.r1


    UpdateCurrentRow()

  End Sub

  ''' <summary>
  ''' Reads the edited cell and takes the tag name from column 0. The cleaned value is written back
  ''' to the grid and to both MyTags and BaseTagList, keeping the three in step. For example, "  12
  ''' " is stored as "12".
  ''' </summary>
  Private Sub flexgrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexgrid.AfterEdit

    'Declare local tagupdate vars
    Dim TagToUpdate As String = ""
    Dim ValueToUpdate As String = ""

    ValueToUpdate = CType(flexgrid.Item(e.Row, e.Col), String)
    TagToUpdate = CType(flexgrid.Item(e.Row, 0), String)

    '1. Remove cr/lf from ValueToUpdate
    '2. trim
    ValueToUpdate = modHelperFunctions.CleanUpText(ValueToUpdate).Trim()

    '3. Push it back to the flex
    flexgrid.Item(e.Row, e.Col) = ValueToUpdate

    'Update local tag collection
    MyTags(TagToUpdate) = ValueToUpdate

    BaseTagList(TagToUpdate) = ValueToUpdate


    RaiseEvent TagEditEnds(Me)

  End Sub

  Private Sub flexgrid_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexgrid.Validated
    ''FLEX EVENT: After Edit. Editor has been removed and we are back to chilin'

  End Sub

  Private Sub flexgrid_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexgrid.ValidateEdit
    ''FLEX EVENT: validated, nothing to do here

  End Sub

  ''' <summary>
  ''' Committing the open editor here sends its text through AfterEdit before focus leaves the grid,
  ''' so the value is not lost.
  ''' </summary>
  Private Sub flexgrid_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles flexgrid.Validating
    ''FLEX EVENT: validating, always finish the edit

    If flexgrid.Editor IsNot Nothing Then flexgrid.FinishEditing()

  End Sub

  ''' <summary>
  ''' Each style holds its own Font, assigned in the constructor, so the styles must be reassigned
  ''' when the control font changes.
  ''' </summary>
  Private Sub usrAdvancedEditGrid_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
    flexgrid.Font = Me.Font
    flexgrid.Styles("managed").Font = Me.Font
    flexgrid.Styles("calculated").Font = Me.Font
  End Sub

  ''' <summary>
  ''' With curRow still 0 at load time, this only sets the buttons and raises SelectionChanged.
  ''' </summary>
  Private Sub usrAdvancedEditGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    UpdateCurrentRow()
  End Sub

  Private Sub flexgrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexgrid.KeyDown
    'Keydown handler- keyboard shortcuts for copy and paste of tags (only works on selected grid tags!!!

    e.Handled = False


    ' Ctrl+Shift+C copies the selected tags, and Ctrl+V is consumed only when HandlePaste
    ' recognised a tags fragment. Plain Ctrl+C and any other Ctrl+V fall through to the grid.
    Select Case e.KeyCode
      Case Keys.C
        If e.Control Then
          If e.Shift Then
            Me.HandleCopy()
            e.Handled = True
          End If
        End If

      Case Keys.V
        If e.Control Then
          If Me.HandlePaste() Then e.Handled = True

        End If


      Case Else
        'do nuttin

    End Select


  End Sub

#End Region

#Region "Long TEXT Editor Events"

#End Region

#Region "Selection Context Menu Events"

  Private Sub mnuCopyTags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyTags.Click
    HandleCopy()
  End Sub

  Private Sub mnuPasteTags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPasteTags.Click
    HandlePaste()

  End Sub

  Private Sub mnuAddTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddTag.Click
    AddRow()
  End Sub

  Private Sub mnuRemoveTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveTag.Click
    RemoveRow()
  End Sub

  Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
    Dim ClipboardString As String = ""

    'enable/disable delete
    If CurrentTag = "name" Then
      mnuRemoveTag.Enabled = False
    Else
      mnuRemoveTag.Enabled = True
    End If

    mnuCopyTags.Enabled = False
    If flexgrid.Rows.Selected.Count > 0 Then mnuCopyTags.Enabled = True

    mnuPasteTags.Enabled = False
    If Clipboard.ContainsText Then


      ClipboardString = Clipboard.GetText.Trim

      ' This is the same trimmed, case-insensitive test that HandlePaste uses, so the menu item is
      ' enabled exactly when a paste would be attempted.
      If ClipboardString.ToLower.StartsWith("<tags>") Then
        mnuPasteTags.Enabled = True
      End If

    End If


  End Sub

#End Region

#Region "Work with tags"
  ''' <summary>
  ''' The collection is indexed from 1 to Count. MyTags receives the keys in the order the
  ''' collection yields them, and because UpdateGrid walks MyTags in insertion order, that order
  ''' becomes the grid's row order.
  ''' </summary>
  Private Sub CreateWorkingTags()
    'Builds MY sorted copy of the item's tags from the base tag list,
    'then refreshes the grid from it.

    Dim x As Integer = 0
    Dim TagName As String = ""

    Dim SortedMydict As New SortedStringCollection
    For Each d As KeyValuePair(Of String, String) In BaseTagList
      SortedMydict.Add(d.Key, d.Key)
    Next

    MyTags = New Dictionary(Of String, String)
    For x = 1 To SortedMydict.Count
      TagName = SortedMydict(x)
      MyTags.Add(TagName, BaseTagList(TagName))
    Next

    UpdateGrid()

  End Sub
#End Region

#Region "Private functions"

  ''' <summary>
  ''' Sizes the grid to one header row plus one row per tag, so 5 tags give 6 rows, with data in
  ''' rows 1 to 5. It writes the captions and values, styles the value cells, and then selects
  ''' either the newly added tag or row 1.
  ''' </summary>
  Private Sub UpdateGrid()

    Dim cnt As Integer = 0
    Dim j As Integer = 0
    Dim item As KeyValuePair(Of String, String)
    Dim r As C1.Win.C1FlexGrid.Row
    Dim TagHelp As TagRefItem


    If MyTags.Count > 0 Then 'resize the flexgrid

      TagHelp = New TagRefItem
      Refreshing = True
      flexgrid.BeginUpdate()
      flexgrid.Rows.Count = MyTags.Count + 1
      flexgrid.AutoResize = True
      flexgrid.ExtendLastCol = True

      'Set tags
      cnt = 1
      For Each item In MyTags
        r = flexgrid.Rows.Item(cnt)
        r.Caption = item.Key
        r.Item(1) = item.Value

        ' Rows are reused between fills, so each value cell is reset to normal before any group
        ' style is applied.
        flexgrid.SetCellStyle(cnt, 1, "normal")
        If AllTagsHelp IsNot Nothing Then
          If AllTagsHelp.Contains(item.Key) Then
            TagHelp = AllTagsHelp.Item(item.Key)
            If TagHelp.Group = TagGroups.Managed Then
              flexgrid.SetCellStyle(cnt, 1, "managed")
            ElseIf TagHelp.Group = TagGroups.Calculated Then
              flexgrid.SetCellStyle(cnt, 1, "calculated")
            End If
          End If
        End If

        If newlyAddedTag = item.Key Then
          j = cnt
        End If
        cnt += 1
      Next

      ' Refreshing is cleared before the Select below, so that selection change reaches
      ' UpdateCurrentRow.
      Refreshing = False
      newlyAddedTag = ""
      flexgrid.AutoSizeCol(0)
      flexgrid.EndUpdate()


      UpdateButtons()

      If j > 0 Then
        flexgrid.Select(j, 0, j, 1)
      Else
        flexgrid.Select(1, 0, 1, 1)
      End If

    Else 'no items to display
      ' Only the header row remains; with no row to select, the help text is cleared and
      ' SelectionChanged is raised directly.
      Refreshing = True
      flexgrid.BeginUpdate()
      flexgrid.Rows.Count = MyTags.Count + 1
      Refreshing = False
      flexgrid.EndUpdate()
      rtfViewInfo.Rtf = ""

      UpdateButtons()

      RaiseEvent SelectionChanged(Me, New EventArgs())


    End If

  End Sub


  ''' <summary>
  ''' The local CurrentTag and CurrentTagValue shadow the properties of the same name. A tag that is
  ''' missing from the help, or shown when there is no help at all, gets a stand-alone entry with
  ''' the Unknown group and no description, which ShowTagInfo renders as "&lt;no info&gt;".
  ''' </summary>
  Private Sub UpdateCurrentRow()

    'update refs
    Dim CurrentTag As String = ""
    Dim CurrentTagValue As String = ""
    Dim tt As TagRefItem = New TagRefItem

    If curRow > 0 Then

      CurrentTagValue = CType(flexgrid.Item(curRow, 1), String)
      CurrentTag = CType(flexgrid.Item(curRow, 0), String)

      If AllTagsHelp IsNot Nothing Then
        If AllTagsHelp.Contains(CurrentTag) Then
          tt = AllTagsHelp.Item(CurrentTag)
        Else
          tt.Name = CurrentTag
          tt.Group = TagGroups.Unknown
          tt.Description = ""
        End If
      Else 'always allow custom tag when no editor is selected (e.g.- character)
        tt.Name = CurrentTag
        tt.Group = TagGroups.Unknown
        tt.Description = ""
      End If

      ShowTagInfo(tt)

    End If

    UpdateButtons()


    RaiseEvent SelectionChanged(Me, New EventArgs())


  End Sub

  Private Sub UpdateButtons()

    btnRemoveTag.Enabled = False

    ' A row must be selected and its tag must not be "name"; the empty "name" case leaves the
    ' button disabled.
    If Me.CurrentRow > 0 Then
      Select Case Me.CurrentTag
        Case "name"
        Case Else
          If Me.CurrentRow > 0 Then btnRemoveTag.Enabled = True
      End Select


    End If

    If TypeOf pEditItem Is GCATrait OrElse TypeOf pEditItem Is GCAModifier Then
      btnSave.Show()
    Else
      btnSave.Hide()
    End If

  End Sub

  ''' <summary>
  ''' Builds an RTF document with the tag name in bold, the group on its own line and then the
  ''' description. The size comes from ViewInfoDefaultFontSize: 10 gives \fs11 for the name and
  ''' \fs10 for the rest, while Int truncates, so 9 gives 9.9 and then \fs9.
  ''' </summary>
  Private Sub ShowTagInfo(ByVal tt As TagRefItem)

    Dim MySB As New System.Text.StringBuilder
    Dim MySize As Single

    MySize = modFuncs.ViewInfoDefaultFontSize()

    MySB.Append(ViewInfoRTFHeader())
    MySB.Append("{\b\f1\fs" & Int(MySize * 1.1).ToString & " " & RtfEscape(tt.Name) & "}")
    MySB.Append("\fs" & Int(MySize).ToString & " ")

    MySB.Append("\par ")
    ' The \cf numbers select entries in the colour table that ViewInfoRTFHeader writes.
    Select Case tt.Group
      Case TagGroups.Managed
        MySB.Append("{\f1\cf3 Managed }")
      Case TagGroups.Editable
        MySB.Append("{\f1\cf2 Editable }")
      Case TagGroups.Calculated
        MySB.Append("{\f1\cf1 Calculated }")
      Case Else
        MySB.Append("{\f1\cf1 Unknown }")
    End Select
    MySB.Append("\par ")

    MySB.Append("\par ")

    If tt.Description = "" Then
      MySB.Append("<no info>")
    Else
      MySB.Append(RtfEscape(tt.Description))
    End If

    MySB.Append("}")
    rtfViewInfo.Rtf = MySB.ToString

  End Sub

  ''' <summary>
  ''' Backslashes are escaped first so the backslashes added before braces are not doubled; "a{b}\c"
  ''' becomes "a\{b\}\\c".
  ''' </summary>
  Private Function RtfEscape(ByVal text As String) As String
    If text Is Nothing Then Return ""
    Return text.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
  End Function

  ''' <summary>
  ''' Copies every selected grid row as a name/value pair. If nothing is selected, XMLWriteFragment
  ''' returns "" and the clipboard is left unchanged.
  ''' </summary>
  Private Sub HandleCopy()
    Dim r As Row
    Dim copylist As New Dictionary(Of String, String)
    Dim newtag As String
    Dim newval As String
    Dim newxml As String


    'get selected rows in the flexgrid
    For Each r In flexgrid.Rows.Selected
      newtag = r.Item(0)
      newval = r.Item(1)
      copylist.Add(newtag, newval)

    Next

    'get the xml list
    newxml = XMLWriteFragment(copylist)

    'assign the clipbaord to the xml list
    If newxml <> "" Then Clipboard.SetText(newxml)

    'done!
  End Sub


  ''' <summary>
  ''' Returns True whenever the clipboard holds a tags fragment, even if it yields no tags or the
  ''' user cancels, so that KeyDown marks Ctrl+V as handled. New tags are added directly, while each
  ''' existing tag is confirmed with Yes to replace or No to skip.
  ''' </summary>
  Private Function HandlePaste() As Boolean
    Dim temptag As KeyValuePair(Of String, String)
    Dim pastetags As Dictionary(Of String, String)
    Dim clipbaordstring As String
    Dim message As String

    'check if the clipbaord stuff is xml tags
    If Clipboard.ContainsText Then
      clipbaordstring = Clipboard.GetText.Trim

      If clipbaordstring.ToLower.StartsWith("<tags>") Then
        ' Each pasted tag that already exists is confirmed one by one. Cancel stops there; tags
        ' accepted earlier stay in BaseTagList and are shown.
        pastetags = XMLInsertFragment(clipbaordstring)

        'deal with exisitng attributes
        If pastetags.Count > 0 Then
          For Each temptag In pastetags
            If BaseTagList.ContainsKey(temptag.Key) Then
              'warn about existing attribute
              message = "The tag " & Chr(10) & Chr(10)
              message = message & temptag.Key & Chr(10) & Chr(10)
              message = message & "already exists for this trait. The current value is " & Chr(10) & Chr(10)
              message = message & BaseTagList(temptag.Key) & Chr(10) & Chr(10)
              message = message & "and the new value is " & Chr(10) & Chr(10)
              message = message & temptag.Value & Chr(10) & Chr(10)
              message = message & "Do you want to replace the current value with the new value?"

              Select Case MsgBox(message, CType(vbExclamation + vbYesNoCancel, MsgBoxStyle), "Replace Tag Value")


                Case MsgBoxResult.Yes ' [OverWrite Item]
                  ' Remove followed by Add replaces the stored value for this key.
                  BaseTagList.Remove(temptag.Key)
                  BaseTagList.Add(temptag.Key, temptag.Value)

                Case MsgBoxResult.No ' [Skip Item]
                  'skip
                Case MsgBoxResult.Cancel
                  CreateWorkingTags()
                  Return True ' [Cancelled]. Escape out
                Case Else
                  'skip
              End Select
            Else
              BaseTagList.Add(temptag.Key, temptag.Value)
            End If

          Next
          CreateWorkingTags()
        End If
        Return True
      Else
        Return False
      End If
    Else
      Return False
    End If

  End Function

#Region "xml reader and importer function"
  ''' <summary>
  ''' Writes tags, then extended with a count, then one extendedtag per entry. Each entry holds its
  ''' tag name, lowercased, with a trailing $ turned into .str and a trailing # into .num. For
  ''' example, {"cost#":"5"} gives
  ''' &lt;tagname&gt;cost.num&lt;/tagname&gt;&lt;tagvalue&gt;5&lt;/tagvalue&gt;. A Nothing or empty
  ''' dictionary returns "".
  ''' </summary>
  Public Function XMLWriteFragment(ByVal WriteTags As Dictionary(Of String, String)) As String
    Dim tag As String
    Dim val As String

    Dim TempSB As New System.Text.StringBuilder(512)
    Dim MySettings As New XmlWriterSettings

    MySettings.Indent = True
    MySettings.ConformanceLevel = ConformanceLevel.Fragment ' for multiple piece top level elements


    If WriteTags Is Nothing Then Return ""
    If WriteTags.Count = 0 Then Return ""


    Using xwriter As XmlWriter = XmlWriter.Create(TempSB, MySettings)

      xwriter.WriteStartElement("tags")

      xwriter.WriteStartElement("extended")
      xwriter.WriteAttributeString("count", CType(WriteTags.Count, String))


      For Each p As KeyValuePair(Of String, String) In WriteTags

        tag = p.Key
        val = p.Value
        If tag.EndsWith("$") Then
          tag = RemoveFromEnd(tag, "$", True)
          tag = tag & ".str"
        ElseIf tag.EndsWith("#") Then
          tag = RemoveFromEnd(tag, "#", True)
          tag = tag & ".num"

        End If

        xwriter.WriteStartElement("extendedtag")
        xwriter.WriteElementString("tagname", tag.ToLower)
        xwriter.WriteElementString("tagvalue", val)
        xwriter.WriteEndElement()

      Next

      xwriter.WriteEndElement()
      xwriter.WriteEndElement()

    End Using

    Return TempSB.ToString

  End Function

  ''' <summary>
  ''' Walks the fragment and passes each extended element to XMLReadExtendedBlock, which fills
  ''' NewTags, stopping at the closing tags element. Malformed XML raises XmlException and yields an
  ''' empty dictionary, so HandlePaste changes nothing.
  ''' </summary>
  Public Function XMLInsertFragment(ByVal XMLFragmentString As String) As Dictionary(Of String, String)

    Dim NewTags As New Dictionary(Of String, String)
    Dim XMLSchema As New System.Xml.Schema.XmlSchema
    Dim settings As System.Xml.XmlReaderSettings
    Dim SchemaReader As XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder & "gca5.xsd")
    Dim eventHandler As New System.Xml.Schema.ValidationEventHandler(AddressOf XMLSchemaReadingHandler)
    SchemaReader.Close()


    settings = New XmlReaderSettings()

    settings.ConformanceLevel = ConformanceLevel.Fragment ' for multiple piece top level elements
    settings.ValidationFlags = System.Xml.Schema.XmlSchemaValidationFlags.None
    settings.ValidationType = ValidationType.Schema

    Dim s As New System.IO.StringReader(XMLFragmentString)

    Try
    Using reader As XmlReader = XmlReader.Create(s, settings)

      ' Parse the fragment.
      Do While (reader.Read())
        Select Case reader.NodeType
          Case XmlNodeType.Element
            Select Case reader.Name.ToLower
              Case "extended"
                XMLReadExtendedBlock(reader, NewTags)
            End Select
          Case XmlNodeType.EndElement
            If reader.Name = "tags" Then
              Exit Do
            End If
        End Select
      Loop
    End Using
    Catch ex As XmlException
      Return New Dictionary(Of String, String)
    End Try

    Return NewTags
  End Function


  ''' <summary>
  ''' A small state machine: tagname text records the name with an empty value, and the following
  ''' tagvalue text sets that value and resets the state. Suffixes are mapped back, so "cost.num"
  ''' with "5" gives NewTags("cost#") = "5". An empty tagvalue has no text node, so the tag keeps
  ''' "". A repeated name keeps its last value, and any other element, such as extendedtag, clears
  ''' the pending name.
  ''' </summary>
  Private Function XMLReadExtendedBlock(ByVal reader As XmlReader, ByVal NewTags As Dictionary(Of String, String)) As Boolean
    Dim TagName As String = ""
    Dim SearchState As Integer = 0

    Do While (reader.Read())
      Select Case reader.NodeType
        Case XmlNodeType.Element
          Select Case reader.Name
            Case "tagname"
              SearchState = 1
            Case "tagvalue"
              SearchState = 2
            Case Else ' for now, other elements ignored

              TagName = ""
              SearchState = 0
          End Select


        Case XmlNodeType.Text


          Select Case SearchState
            Case 1
              TagName = reader.Value
              If TagName.EndsWith(".str") Then
                TagName = RemoveFromEnd(TagName, ".str", True)
                TagName = TagName & "$"
              ElseIf TagName.EndsWith(".num") Then
                TagName = RemoveFromEnd(TagName, ".num", True)
                TagName = TagName & "#"
              End If

              NewTags.Item(TagName) = ""
            Case 2
              If TagName <> "" Then
                NewTags.Item(TagName) = reader.Value
              End If

              TagName = ""
              SearchState = 0
          End Select

        Case XmlNodeType.EndElement
          If reader.Name = "extended" Then
            Exit Do
          End If

      End Select
    Loop

    Return True

  End Function

  Private Sub XMLSchemaReadingHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)

    MsgBox(e.Exception.ToString() & Chr(10) & "line: " & e.Exception.LineNumber)
  End Sub

#End Region

  ''' <summary>
  ''' Asks for confirmation, showing the tag and its value. Nothing happens if there is no edit item
  ''' or no selected row.
  ''' </summary>
  Private Sub RemoveRow()
    Dim Result As MsgBoxResult

    Dim Message As String = ""
    Dim DeleteTag As String = ""
    Dim DeleteTagValue As String = ""

    If pEditItem Is Nothing Then Exit Sub


    DeleteTag = CurrentTag
    DeleteTagValue = CurrentTagValue

    If DeleteTag = "" Then Exit Sub

    Message = "Are you sure you want to delete the tag named " & vbCrLf & vbCrLf
    Message = Message & DeleteTag & vbCrLf & vbCrLf
    Message = Message & "containing the Value " & vbCrLf & vbCrLf
    Message = Message & DeleteTagValue & vbCrLf & vbCrLf
    Message = Message & "from this item?"
    Result = MsgBox(Message, CType(vbExclamation + vbYesNo, MsgBoxStyle), "Delete Tag")
    If Result = vbYes Then
      RemoveCurrentRow()
    End If

  End Sub

#End Region

#Region "Public functions"
  ''' <summary>
  ''' Removes the tag without confirmation from both dictionaries, using the control's Tag property
  ''' to hold the name. curRow is reset to 0 before the redraw because the rows below the removed
  ''' one shift up.
  ''' </summary>
  Public Sub RemoveCurrentRow()
    If curRow < 1 Then Exit Sub

    Me.Tag = flexgrid.Item(curRow, 0)
    MyTags.Remove(CType(Me.Tag, String))
    BaseTagList.Remove(CType(Me.Tag, String))

    curRow = 0
    UpdateGrid()

  End Sub

  ''' <summary>
  ''' Scrolls to the value cell and opens its editor, which runs StartEdit.
  ''' </summary>
  Public Sub EditRow(ByVal RowToEdit As Integer)
    flexgrid.ShowCell(RowToEdit, 1)
    flexgrid.StartEditing(RowToEdit, 1)

  End Sub
  ''' <summary>
  ''' Compares the lowercased name with column 0 of rows 1 onward and edits the first match; if
  ''' there is no match, nothing happens.
  ''' </summary>
  Public Sub EditRow(ByVal RowName As String)
    Dim i As Integer = -1
    Dim myrow As String = LCase(RowName)

    For i = 1 To flexgrid.Rows.Count - 1
      If flexgrid.Item(i, 0) = myrow Then
        EditRow(i)
        Exit For
      End If
    Next
  End Sub

  ''' <summary>
  ''' Hands the dialog the tag help and the current MyTags. A name or value that is blank after
  ''' trimming adds nothing, and a name already in BaseTagList keeps its old value. newlyAddedTag is
  ''' still set, so UpdateGrid selects that row. The dialog is disposed explicitly because forms
  ''' shown with ShowDialog are not disposed on close.
  ''' </summary>
  Public Sub AddRow()
    Dim tagform As New frmAddTag
    Dim newname As String = ""
    Dim newval As String = ""


    If frmMain.DisplayConfig.InTabletMode Then
      tagform.MaximizeBox = False
    End If

    tagform.Hide()
    tagform.Font = Me.Font
    tagform.TagReference = AllTagsHelp
    tagform.ExistingTags = MyTags


    tagform.ShowDialog(frmMain)

    If tagform.Canceled = False Then
      newname = Trim(tagform.TagName)
      newval = Trim(tagform.TagValue)

      If newname = "" OrElse newval = "" Then
        'blank names or values are not added
      Else


        ' this should never trigger here, since existing tags don't get added to the list. Use tagform display existing tag entry instead
        If BaseTagList.ContainsKey(newname) Then
        Else
          BaseTagList.Add(newname, newval)
        End If


        newlyAddedTag = newname
        CreateWorkingTags()
      End If
    End If
    tagform.Dispose()

  End Sub
#End Region

#Region "Validation Events for FC"
  Private Sub flexgrid_SetupEditor(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexgrid.SetupEditor

  End Sub

  ''' <summary>
  ''' A new multiline, bordered TextBox is installed for every edit, so long values can wrap;
  ''' AfterEdit later strips any line breaks and trims the result.
  ''' </summary>
  Private Sub flexgrid_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexgrid.StartEdit

    Dim TextBoxEditor As New TextBox
    ' creates the editor
    TextBoxEditor.BorderStyle = BorderStyle.FixedSingle
    TextBoxEditor.Multiline = True
    flexgrid.Editor = TextBoxEditor

    RaiseEvent TagEditBegins(Me)

  End Sub

  Private Sub edit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

  End Sub

#End Region


End Class
