' Loads data-file lines into the library's collections: modifiers, basic damage rows, damage
' breaks, category reference items and skill types. It also finds modifiers by name, group and
' level, gathers the keys of all items with a given name, builds the default viewports and tab
' names, and fills the trigger and resync tag-name lists. It tests library items against their
' needs, and reads tag definitions from tagdefs.xml, checked against tagdefs.xsd.
' AddModItemFromDataFile turns a raw line into a tag list through ReturnModTagList before storing
' the modifier in Mods. XMLReadTagDefs and XMLReadTagBlock share one XmlReader, so each tag block
' is read to its closing element before the outer loop goes on.
Option Strict Off
Option Explicit On

Imports GCA5Engine.modTools
Imports GCA5Engine.modSolver
Imports GCA5Engine.GCAConstants
Imports GCA5Engine.LogicOutcome
Imports GCA5Engine.ParserMatch
Imports GCA5Engine.ModifierRestrictions
Imports GCA5Engine.MatchContainers
Imports System.Xml
Imports System.Xml.Schema
Imports System.Windows.Forms
Imports GCA5Engine.modConstants
Imports GCA5Engine.modUIAssistance
Imports GCA5Engine.modHelperFunctions
Imports GCA5Engine.ReturnType
Imports GCA5Engine.modNeeds
Imports System.Text

Partial Public Class GCALibrary
#Region "Class Properties"

#End Region

#Region "Modifier Handling Code"
    ''' <summary>
    ''' Builds a GCAModifier from one data-file line and stores it in Mods. Each step of its history
    ''' is recorded as a touch-list entry against CurrentFileBeingProcessed. When Mods.Add reports
    ''' ErrorCode 1, that is taken to mean an entry with the same key already exists. The older
    ''' entry is then removed and the new modifier is added in its place, so the definition loaded
    ''' last wins.
    ''' </summary>
    Public Sub AddModItemFromDataFile(ByVal LineToAdd As String, ByVal CurrentCategory As String, Optional ByVal FileVersion As Integer = 2, Optional ByVal CurrentFileBeingProcessed As String = "")
        Dim ItemName As String
        Dim tmpMod As GCAModifier
        Dim ModID As String

        ItemName = ReturnModTagList(LineToAdd)

        tmpMod = New GCAModifier
        tmpMod.IDKey = NewKey()
        tmpMod.Owner = Me
        ' Turns the escape tokens in the built tag list into real line-break characters before the
        ' list is parsed into tags.
        ReplaceAll(ItemName, "<CRLF>", vbCrLf)
        ReplaceAll(ItemName, "<CR>", vbCr)
        ReplaceAll(ItemName, "<LF>", vbLf)
        tmpMod.NewTagList(ItemName, "")
        ' A non-empty category subhead overrides the modifier's own group() tag. For example, with
        ' group(Enhancements) under category Limitations, the group becomes Limitations. The
        ' override is logged in the touch list, and a warning is shown only when verbose mode and
        ' group-replacement warnings are both on. The comparison ignores case, so a group that
        ' differs from the category only in case is left as written.
        If CurrentCategory <> "" Then 'Category setting gets precedence now.
            If tmpMod.Group = "" Then
                tmpMod.Group = CurrentCategory
            ElseIf CurrentCategory.ToLower <> tmpMod.Group.ToLower Then
                If EngineConfig.CurrentlyVerbose AndAlso EngineConfig.CurrentlyModifierGroupReplacementWarnings Then
                    Notify("Modifier: " & tmpMod.FullName, Priority.Red)
                    Notify(Indent(1) & "Warning: The Modifier's included group(" & tmpMod.Group & ") is being overwritten by the Category subhead value of '" & CurrentCategory & "'.", Priority.Red)
                    Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
                End If
                tmpMod.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Replaced Tag:} Modifier group() tag value replaced by <Group> category subhead.")
                tmpMod.Group = CurrentCategory
            End If
        End If
        ' If both the group tag and the category are empty, the group stays empty. In that case
        ' only a verbose warning marks it, and the modifier is still added.
        If tmpMod.Group = "" Then tmpMod.Group = CurrentCategory
        If tmpMod.Group = "" AndAlso EngineConfig.CurrentlyVerbose Then
            Notify("Modifier: " & tmpMod.FullName, Priority.Red)
            Notify(Indent(1) & "Warning: No Group!", Priority.Red)
            Notify(Indent(1) & "Line # " & EngineConfig.ReadingLineNumber, Priority.Blue)
        End If
        ' The key is read once and reused for the first add and for any replacement add.
        ModID = tmpMod.SysCollectionKey
        ' The bookkeeping tags thiswasclonedfrom and originaldeleted become touch-list history and
        ' are then deleted, so they do not stay on the stored modifier.
        If tmpMod.TagItem("thiswasclonedfrom") <> "" Then
            tmpMod.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Cloned:} '" & tmpMod.TagItem("thiswasclonedfrom") & "'.")
            tmpMod.DeleteTag("thiswasclonedfrom")
        End If
        If tmpMod.TagItem("originaldeleted") <> "" Then
            tmpMod.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Deleted:} previous instance: '" & tmpMod.TagItem("originaldeleted") & "'.")
            tmpMod.DeleteTag("originaldeleted")
        End If

        Mods.Add(tmpMod, ModID)
        tmpMod.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Created.}")
        If Mods.ErrorCode = 1 Then
            Mods.Remove(ModID)
            Mods.Add(tmpMod, ModID)
            tmpMod.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Replaced:} Item replaced previously loaded version.")
        End If
    End Sub

    ''' <summary>
    ''' Rewrites a comma-separated modifier line as a tag list. Field 1 is the name, with quotes and
    ''' braces stripped and any extension split into nameext(). Field 2 becomes cost() unless it
    ''' already contains "(", in which case it is taken as a tag. Every later field is appended
    ''' trimmed and unchanged. For example, Foo, +10%, group(X) gives name(Foo),cost(+10%),group(X)
    ''' when no extension is split off. A line with one field yields only the name part.
    ''' </summary>
    Public Function ReturnModTagList(ByVal tmpLine As String) As String
        Dim tmpStrArray() As String
        Dim cntr As Integer
        Dim returnstring As String
        Dim tmpBuild As String
        Dim NamePart As String = ""
        Dim NameExt As String = ""
        Dim NewParser As Parser
        Dim sb As System.Text.StringBuilder
        Dim tmpString As String

        NewParser = New Parser
        ' Matching braces, parentheses and quotes keeps commas inside them from splitting fields,
        ' so a tag such as group(A,B) stays one field.
        NewParser.ParseWithMatching(tmpLine, ",", ParserMatch.BracesParensQuotes)
        sb = New System.Text.StringBuilder(512)
        tmpBuild = NewParser.Field(1)
        RemoveQuotes(tmpBuild)
        RemoveBraces(tmpBuild)
        SepNameAndExt(tmpBuild, NamePart, NameExt)
        sb.Append("name(" & NamePart & ")")
        If NameExt <> "" Then sb.Append(",nameext(" & NameExt & ")")
        For cntr = 2 To NewParser.NumFields
            If cntr = 2 Then
                tmpBuild = NewParser.Field(cntr)
                If InStr(tmpBuild, "(") <> 0 Then
                    sb.Append("," & Trim(NewParser.Field(cntr)))
                Else
                    sb.Append(",cost(" & Trim(NewParser.Field(cntr)) & ")")
                End If
            Else
                sb.Append("," & Trim(NewParser.Field(cntr)))
            End If
        Next
        tmpString = sb.ToString
        Return tmpString 'Return our built list. 
    End Function

    ''' <summary>
    ''' Creates one BasicDamage row from tagged values. st is read with Val, so a non-numeric value
    ''' becomes 0. thr and sw are split on "d" into a base and an optional add. For example,
    ''' thr(1d-2) gives THBase "1" and THAdd "-2". Unknown tags are ignored, and the row is added
    ''' even when no tag matched.
    ''' </summary>
    Public Sub AddBasicDamageFromDataFile(ByVal LoadLine As String)
        Dim tmpStrArray() As String = {""}
        Dim CurTagIndex As Integer
        Dim tmpBasicDamage As BasicDamage
        Dim tmpTagItems() As String = {""}
        Dim tmpValues() As String = {""}

        ReturnTagItems(LoadLine, tmpTagItems, tmpValues) 'Event Messages here.
        tmpBasicDamage = New BasicDamage
        For CurTagIndex = 1 To UBound(tmpTagItems)
            Select Case LCase(tmpTagItems(CurTagIndex))
                Case "st"
                    tmpBasicDamage.ST = Val(tmpValues(CurTagIndex))
                Case "thr"
                    tmpStrArray = New String() {""}
                    ' ParseArray results are used from index 1, so UBound > 1 means a second piece
                    ' followed the "d".
                    tmpStrArray = ParseArray(tmpValues(CurTagIndex), "d", ParserMatch.QuotesParens)
                    tmpBasicDamage.THBase = tmpStrArray(1)
                    If UBound(tmpStrArray) > 1 Then
                        tmpBasicDamage.THAdd = tmpStrArray(2)
                    End If
                Case "sw"
                    tmpStrArray = New String() {""}
                    tmpStrArray = ParseArray(tmpValues(CurTagIndex), "d", ParserMatch.QuotesParens)
                    tmpBasicDamage.SWBase = tmpStrArray(1)
                    If UBound(tmpStrArray) > 1 Then
                        tmpBasicDamage.SWAdd = tmpStrArray(2)
                    End If
            End Select
        Next

        BasicDamageList.Add(tmpBasicDamage)
    End Sub

    ''' <summary>
    ''' Creates one DamageBreak row from the break, adddice and subtract tags, each read with Val.
    ''' Missing or non-numeric values leave 0 or the class default, and the row is always appended.
    ''' </summary>
    Public Sub AddDamageBreakFromDataFile(ByVal LoadLine As String)
        Dim CurTagIndex As Integer
        Dim tmpDamageBreak As DamageBreak
        Dim tmpTagItems() As String = {""}
        Dim tmpValues() As String = {""}

        ReturnTagItems(LoadLine, tmpTagItems, tmpValues) 'Event Messages here.
        tmpDamageBreak = New DamageBreak
        For CurTagIndex = 1 To UBound(tmpTagItems)
            Select Case LCase(tmpTagItems(CurTagIndex))
                Case "break"
                    tmpDamageBreak.Break = Val(tmpValues(CurTagIndex))
                Case "adddice"
                    tmpDamageBreak.AddDice = Val(tmpValues(CurTagIndex))
                Case "subtract"
                    tmpDamageBreak.Subtract = Val(tmpValues(CurTagIndex))
            End Select
        Next

        DamageBreaks.Add(tmpDamageBreak)
    End Sub

    ''' <summary>
    ''' Splits the line into prefix, name and extension. The prefix picks the item type through
    ''' ReturnListForPrefix. The resulting RefItem is added to the group that Groups.NewGroup
    ''' returns for the current category.
    ''' </summary>
    Public Sub AddRefItemFromDataFile(ByVal LineToAdd As String, ByVal CurrentCategory As String) ' versioned 3 7.110
        Dim tmpGroup As Group
        Dim ItemName As String
        Dim PrefixName As String
        Dim tmpItemName As String = ""
        Dim tmpItemNameExt As String = ""
        Dim tmpItemPrefix As String = ""

        Dim tmpRefItem As RefItem
        ' Parse out the name and prefix(If any)
        tmpRefItem = New RefItem
        SepNameAndPrefix(LineToAdd, PrefixName, ItemName)
        SepNameAndExt(ItemName, tmpItemName, tmpItemNameExt)
        tmpRefItem.Name = tmpItemName
        tmpRefItem.NameExt = tmpItemNameExt
        tmpRefItem.ItemType = ReturnListForPrefix(PrefixName)
        tmpGroup = Groups.NewGroup(CurrentCategory)
        tmpGroup.Add(tmpRefItem)
    End Sub

    ''' <summary>
    ''' Builds a SkillCosts item from a generic tag list. Whether an existing entry counts as the
    ''' same item depends on how SkillTypes matches items. When one matches, it is removed and the
    ''' new item is appended, so the later definition replaces the earlier one.
    ''' </summary>
    Public Sub AddSkillTypeItemFromDataFile(ByVal LineToAdd As String)
        Dim ItemName As String = ""
        Dim tmpItem As SkillCosts
        tmpItem = New SkillCosts
        ItemName = ReturnGenericTagList(LineToAdd)
        tmpItem.NewTagList(ItemName)
        If SkillTypes.Contains(tmpItem) Then
            SkillTypes.Remove(tmpItem)
            SkillTypes.Add(tmpItem)
        Else
            SkillTypes.Add(tmpItem)
        End If
    End Sub

    ''' <summary>
    ''' Finds a modifier from a reference of the form Name = level from Group, where both the level
    ''' and the from part are optional. For example, Foo = 3 from "Bar" looks for name Foo in group
    ''' Bar and sets level 3. The reference returns Nothing when it names no group and no
    ''' SearchGroupNames are given. Mods is scanned in order, and the first modifier whose name,
    ''' extension and group all match is used. The result is a copy, so setting its level never
    ''' changes the library entry.
    ''' </summary>
    Public Function GetModifier(ByVal ModNameReference As String, Optional ByVal SearchGroupNames As String = "") As GCAModifier
        Dim tmpStrArray() As String
        Dim ModCount As Integer
        Dim IsGroupCount As Integer
        Dim tmpMod As GCAModifier
        Dim TempModGroup As String
        Dim MatchCount As Integer
        Dim MatchName As String = ""
        Dim ExtName As String = ""
        Dim MatchGroup As String = ""
        Dim MatchLevel As String = ""
        Dim MatchPosition As Integer
        Dim tmpReturnItem As GCAModifier

        ' The search skips text inside braces, parentheses and quotes, so a " from " inside a
        ' quoted name is not taken as the separator. The +6 steps past the six characters of "
        ' from ".
        MatchPosition = InStrWithContainers(ModNameReference, " from ", MatchContainers.BracesParensQuotes, 1)
        If MatchPosition > 0 Then 'System specified.
            MatchName = Left(ModNameReference, MatchPosition - 1).Trim
            MatchGroup = Mid(ModNameReference, MatchPosition + 6).Trim
            RemoveQuotes(MatchGroup)
            RemoveBraces(MatchGroup)
        Else
            MatchName = ModNameReference
        End If
        ' The part after "=" is the requested level. It is later passed through CInt, so a
        ' non-numeric level raises a cast error and a fractional one is rounded.
        MatchPosition = InStrWithContainers(MatchName, "=", MatchContainers.BracesParensQuotes, 1)
        If MatchPosition > 0 Then
            MatchLevel = Mid(MatchName, MatchPosition + 1).Trim
            MatchName = Left(MatchName, MatchPosition - 1).Trim
        End If
        RemoveQuotes(MatchName)
        RemoveBraces(MatchName)
        SepNameAndExt(MatchName, MatchName, ExtName)
        If MatchGroup = "" Then
            If SearchGroupNames <> "" Then
                tmpStrArray = ParseArray(SearchGroupNames, ",", ParserMatch.None)
            Else
                Return Nothing
            End If
        Else
            ' ReDim(1) creates indexes 0 and 1, and the loop below reads from 1, matching the
            ' 1-based layout of ParseArray results.
            ReDim tmpStrArray(1)
            tmpStrArray(1) = MatchGroup
        End If
        For ModCount = 1 To Mods.Count
            tmpMod = Mods.Item(ModCount)
            If tmpMod.Name = MatchName AndAlso tmpMod.NameExt = ExtName Then
                ' For each modifier, every allowed group is tested. The first modifier in Mods
                ' order wins, not the first group in the search list.
                For IsGroupCount = 1 To UBound(tmpStrArray)
                    TempModGroup = tmpMod.Group
                    If TempModGroup = tmpStrArray(IsGroupCount) Then 'We've got a right group match
                        tmpReturnItem = New GCAModifier
                        tmpMod.CopyTo(tmpReturnItem)
                        If MatchLevel <> "" Then tmpReturnItem.TagItem("level") = CStr(CInt(MatchLevel))
                        Return tmpReturnItem
                    End If
                Next
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Collects the collection keys of every item of TypeWanted with the given name. Each search
    ''' restarts one past the last position found, and the loop stops when no further position is
    ''' found. The returned array is 1-based with an empty string at index 0. With no matches it
    ''' holds only that empty slot.
    ''' </summary>
    Public Function GetAllItems(ByVal ItemName As String, ByVal TypeWanted As Integer) As String()
        Dim ReturnList() As String = {""}
        Dim tmpItemKeys As New Collection
        Dim ItemPosition As Integer
        Dim functionReturnValue As String
        Dim I As Integer
        ItemPosition = 0

        Do
            ItemPosition = ItemPositionByNameAndTypeOnly(ItemName, TypeWanted, ItemPosition + 1)
            If ItemPosition > 0 Then
                functionReturnValue = ItemsByType(TypeWanted).Item(ItemPosition).CollectionKey
                tmpItemKeys.Add(functionReturnValue)
            End If
        Loop While ItemPosition > 0
        ReDim ReturnList(tmpItemKeys.Count)
        For I = 1 To UBound(ReturnList)
            ReturnList(I) = tmpItemKeys.Item(I)
        Next I

        Return ReturnList

    End Function
#End Region

#Region "GCAL Default MainView methods."
    ''' <summary>
    ''' Replaces ViewportDefinitions with the built-in viewports. The first is an Attributes
    ''' viewport limited to traits whose mainwin tag is non-empty and ordered by mainwin. After it
    ''' comes one full-list viewport for each list from 1 to InStats, which matches every trait and
    ''' uses the entire list.
    ''' </summary>
    Private Sub InitDefaultViewportDefinitions()
        Dim tmpTraitViewPort As TraitViewportDefinition
        Dim cntr As Integer
        Dim tmpListName As String
        ViewportDefinitions = New Collection

        tmpTraitViewPort = New TraitViewportDefinition
        tmpTraitViewPort.Name = "_gca_default_MainWin_Attributes"
        tmpTraitViewPort.Label = "Typical Attributes"
        tmpTraitViewPort.Description = "This is the default trait viewport for the typically used and viewed Attributes."
        tmpTraitViewPort.UseEntireList = False
        tmpTraitViewPort.Criteria = "Attributes where mainwin isnot {}"
        tmpTraitViewPort.DefaultOrderBy = "mainwin+#"
        ViewportDefinitions.Add(tmpTraitViewPort, tmpTraitViewPort.CollectionKey)

        For cntr = 1 To InStats
            tmpListName = ReturnListNameNew(cntr)
            tmpTraitViewPort = New TraitViewportDefinition
            tmpTraitViewPort.Name = "_gca_default_" & tmpListName
            tmpTraitViewPort.Label = ReturnLongListName(cntr)
            tmpTraitViewPort.Description = "This is the default trait viewport for the full " & tmpTraitViewPort.Label & " trait list."
            tmpTraitViewPort.UseEntireList = True
            tmpTraitViewPort.Criteria = tmpListName & " where All is All"
            ViewportDefinitions.Add(tmpTraitViewPort, tmpTraitViewPort.CollectionKey)
        Next cntr

    End Sub

    ''' <summary>
    ''' Appends the long name of each list from 1 to InStats, so CustomTraitTabNames follows list
    ''' order. The collection is not cleared first.
    ''' </summary>
    Private Sub InitDefaultTabNames()
        Dim cntr As Integer
        For cntr = 1 To InStats
            CustomTraitTabNames.Add(ReturnLongListName(cntr))
        Next cntr
    End Sub

    ''' <summary>
    ''' Indexes outside 1 to InStats return an empty string instead of failing.
    ''' </summary>
    Public Function CustomTabName(ByVal Index As Integer) As String
        If Index >= 1 AndAlso Index <= InStats Then
            Return CustomTraitTabNames.Item(Index)
        Else
            Return ""
        End If
    End Function

#End Region

#Region "Trait and Modifier tagdefs code"
    ''' <summary>
    ''' Each trigger tag name is stored with itself as the key, so membership can be tested by key.
    ''' "select{0}" is kept as a separate entry from the plain "select".
    ''' </summary>
    Private Sub InitTriggerTagNames()
        TriggerTags.Add("addmods", "addmods")
        TriggerTags.Add("adds", "adds")
        TriggerTags.Add("bodytype", "bodytype")
        TriggerTags.Add("charheight", "charheight")
        TriggerTags.Add("charweight", "charweight")
        TriggerTags.Add("childof", "childof")
        TriggerTags.Add("creates", "creates")
        TriggerTags.Add("mergetags", "mergetags")
        TriggerTags.Add("parentof", "parentof")
        TriggerTags.Add("race", "race")
        TriggerTags.Add("removemods", "removemods")
        TriggerTags.Add("removes", "removes")
        TriggerTags.Add("removesbytag", "removesbytag")
        TriggerTags.Add("replacetags", "replacetags")
        TriggerTags.Add("select{0}", "select{0}")
        TriggerTags.Add("select", "select")
        TriggerTags.Add("sets", "sets")
    End Sub

    ''' <summary>
    ''' Fills ResyncPreservedTags with tag names, each stored with itself as the key so a lookup by
    ''' tag name tests membership.
    ''' </summary>
    Private Sub InitResyncPreservedTags()
        ResyncPreservedTags.Add("tl", "tl")
        ResyncPreservedTags.Add("count", "count")
        ResyncPreservedTags.Add("load", "load")
        ResyncPreservedTags.Add("owned", "owned")
        ResyncPreservedTags.Add("owns", "owns")
        ResyncPreservedTags.Add("locked", "locked")
        ResyncPreservedTags.Add("hide", "hide")
        ResyncPreservedTags.Add("pkids", "pkids")

        ResyncPreservedTags.Add("keep", "keep")
        ResyncPreservedTags.Add("basedon", "basedon")
        ResyncPreservedTags.Add("usernotes", "usernotes")
        ResyncPreservedTags.Add("usescount", "usescount")
        ResyncPreservedTags.Add("useslocation", "useslocation")
        ResyncPreservedTags.Add("skip", "skip")
        ResyncPreservedTags.Add("uses", "uses")
        ResyncPreservedTags.Add("uses_sections", "uses_sections")
        ResyncPreservedTags.Add("uses_settings", "uses_settings")
        ResyncPreservedTags.Add("uses_used", "uses_used")
    End Sub

    ''' <summary>
    ''' Both readers run in turn and their results are discarded, so a failure in the trait tag
    ''' definitions does not stop the target tag definitions from loading.
    ''' </summary>
    Private Sub InitDefaultTagDefinitions()
        Dim tmpBoolean As Boolean
        tmpBoolean = Me.XMLReadTagDefs
        tmpBoolean = Me.XMLReadTargetTagDefs
    End Sub

    ''' <summary>
    ''' Returns True when the key finds no item or the item's needs tag is empty. Otherwise it
    ''' returns whatever NeedsCheckORItems reports for the needs list. A needs list containing "$"
    ''' is first run through TextFunctionSolver, so text functions are resolved before the check.
    ''' </summary>
    Public Function LibItemNeedsCheck(ByVal CollectionKey As String, ByRef ItemStillNeeds As String) As Boolean
        Dim LibItem As SystemTrait
        Dim tmpNeedsList As String
        Dim ItemWasNotAvailable As Boolean = False
        Dim needsArray() As String = {""}

        LibItem = Me.Items.Item(CollectionKey)
        If LibItem Is Nothing Then Return True
        tmpNeedsList = LibItem.TagItem("needs")
        If InStr(1, tmpNeedsList, "$") > 0 Then
            tmpNeedsList = TextFunctionSolver(tmpNeedsList, LibItem)
        End If
        If Trim(tmpNeedsList) = "" Then
            ItemWasNotAvailable = True
        Else
            ItemWasNotAvailable = NeedsCheckORItems(LibItem, tmpNeedsList, needsArray)
        End If

        Return ItemWasNotAvailable

    End Function

    ''' <summary>
    ''' Same check as the key-based overload, applied to a trait already in hand. A Nothing trait
    ''' returns True.
    ''' </summary>
    Public Function LibItemNeedsCheck(ByVal SysTrait As SystemTrait, ByRef ItemStillNeeds As String) As Boolean
        Dim tmpNeedsList As String
        Dim ItemWasNotAvailable As Boolean = False
        Dim needsArray() As String = {""}

        If SysTrait Is Nothing Then Return True
        tmpNeedsList = SysTrait.TagItem("needs")
        If InStr(1, tmpNeedsList, "$") > 0 Then
            tmpNeedsList = TextFunctionSolver(tmpNeedsList, SysTrait)
        End If
        If Trim(tmpNeedsList) = "" Then
            ItemWasNotAvailable = True
        Else
            ItemWasNotAvailable = NeedsCheckORItems(SysTrait, tmpNeedsList, needsArray)
        End If

        Return ItemWasNotAvailable

    End Function
    ''' <summary>
    ''' Reports a problem found while reading tagdefs.xsd. It passes the full exception text and its
    ''' line number to Notify at red priority.
    ''' </summary>
    Private Sub XMLSchemaReadingHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        Dim tmpString As String
        tmpString = e.Exception.ToString & vbLf & "line: " & e.Exception.LineNumber
        Notify(tmpString, Priority.Red)
    End Sub

    ''' <summary>
    ''' Reports each validation problem found while reading tagdefs.xml. Because this handler is
    ''' attached, reading goes on after each report.
    ''' </summary>
    Private Sub XMLValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Notify(String.Format("XMLReadTagDefs: XmlReaderSettings: Read Validation Error: {0}", e.Message), Priority.Red)
    End Sub

    ''' <summary>
    ''' Loads the tag definitions. The schema from tagdefs.xsd is compiled into the reader settings
    ''' first. tagdefs.xml is then read with validation, and each traittags or modifiertags block is
    ''' handed to XMLReadTagBlock. It returns False only when tagdefs.xml is missing. Exceptions
    ''' caught while reading are shown in a message box and sent to Notify, and the function still
    ''' returns True.
    ''' </summary>
    Private Function XMLReadTagDefs() As Boolean
        Dim tagdefsSchema As XmlSchema
        Dim tagdefsReader As XmlReader
        Dim currentnodename As String
        Dim settings As XmlReaderSettings
        Dim tagdefsschemaset As XmlSchemaSet
        Dim tagdefsvalidationeventhandler As ValidationEventHandler
        Dim tmpFileName As String
        Dim tmpString() As String
        tmpFileName = modConstants.EngineConfig.BaseSystemDataFolder & "tagdefs.xml"
        tagdefsschemaset = New XmlSchemaSet()
        tagdefsSchema = New XmlSchema()

        ' The Finally block closes the schema reader even when XmlSchema.Read throws.
        tagdefsReader = XmlReader.Create((modConstants.EngineConfig.BaseSystemDataFolder & "tagdefs.xsd"))

        tagdefsvalidationeventhandler = New ValidationEventHandler(AddressOf XMLSchemaReadingHandler)
        Try
            tagdefsSchema = XmlSchema.Read(tagdefsReader, tagdefsvalidationeventhandler)
        Finally
            tagdefsReader.Close()
        End Try
        tagdefsschemaset.Add(tagdefsSchema)

        settings = New XmlReaderSettings()
        settings.Schemas = tagdefsschemaset
        settings.ConformanceLevel = ConformanceLevel.Auto
        settings.ValidationType = System.Xml.ValidationType.Schema
        'If validationEventArgs wasn't provided for the callback, exceptions are thrown on errors.
        AddHandler settings.ValidationEventHandler, AddressOf XMLValidationCallBack
        ' Both collections are reset before the file check, so a missing file leaves them empty
        ' instead of holding older data.
        AllTraitTags = New SortedTagRefCollection
        AllModifierTags = New SortedTagRefCollection

        If Not FileExists(tmpFileName) Then
            Notify("The 'tagdefs.xml' file was not found. There will be no information to explain what the various tags are for.", Priority.None)
            Return False
        End If
        Try
            Using Reader As XmlReader = XmlReader.Create(tmpFileName, settings)
                Do While Reader.Read
                    Select Case Reader.NodeType
                        Case XmlNodeType.XmlDeclaration
                        Case XmlNodeType.Comment
                        Case XmlNodeType.Element
                            currentnodename = Reader.Name
                            Select Case currentnodename
                                Case "traittags"
                                    ' The same reader is passed on. XMLReadTagBlock leaves it on
                                    ' the block's closing element, and this loop then carries on
                                    ' from there.
                                    AllTraitTags = XMLReadTagBlock("traittags", Reader)
                                Case "modifiertags"
                                    AllModifierTags = XMLReadTagBlock("modifiertags", Reader)
                            End Select
                    End Select
                Loop
            End Using


        Catch ex As XmlSchemaException
            MsgBox("XMLReadTagDefs: XMLSchemaException: " & Err.Number & ": " & ex.Message & vbCrLf & " Line: " & ex.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Notify("XMLReadTagDefs: XMLSchemaException: " & Err.Number & ": " & ex.Message & vbCrLf & " Line: " & ex.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
        Catch ex As XmlException
            MsgBox("XMLReadTagDefs: XML.Exception: " & Err.Number & ": " & ex.Message & vbCrLf & " Line: " & ex.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Notify("XMLReadTagDefs: XML.Exception: " & Err.Number & ": " & ex.Message & vbCrLf & " Line: " & ex.LineNumber & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
        Catch ex As Exception
            MsgBox("XMLReadTagDefs: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Notify("XMLReadTagDefs: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Reads tag elements from the shared reader until the EndElement named ClosingBlock. Each tag
    ''' is loaded by TagRefItem.XMLRead from that same reader and stored under its Name. If the
    ''' closing element never appears, reading runs to the end of the document.
    ''' </summary>
    Private Function XMLReadTagBlock(ByVal ClosingBlock As String, ByVal Reader As XmlReader) As SortedTagRefCollection
        Dim NewBlock As New SortedTagRefCollection

        Do While Reader.Read
            Select Case Reader.NodeType
                Case XmlNodeType.XmlDeclaration
                Case XmlNodeType.Comment
                Case XmlNodeType.Element
                    Select Case Reader.Name
                        Case "tag"
                            Dim TagLine As TagRefItem
                            TagLine = New TagRefItem
                            TagLine.XMLRead(Reader)
                            NewBlock.Add(TagLine, TagLine.Name)
                    End Select
                ' Stopping on the matching end element returns control with the reader still
                ' inside the document, so the caller's loop can read the next block.
                Case XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case ClosingBlock
                            Exit Do
                    End Select
            End Select
        Loop

        Return NewBlock
    End Function
#End Region

End Class
