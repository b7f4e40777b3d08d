Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Drawing.Printing
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports System.Drawing


Partial Public Class GCACharacter
    Implements ITaggedObject

    'slated for removal, part of old non-QWeb PrintOut Dialog
    'slated for removal, part of old non-QWeb character sheet display

    '********************************************************************************************
    'GCACharacter Hub Objects - these ensure that all Affect Links get cleared and rebuilt right
    '********************************************************************************************
    'The below SortedTraitCollections should never be written direct to, always use hub object functionality.
    '********************************************************************************************
    'GCACharacter References for Hub Object's Storage LET SubClasses handle thier own storage. and hub or "FfmHome" object
    '********************************************************************************************
    '********************************************************************************************
    'GCACharacter Owned Objects - these are properly owned and saved by sub classes.
    '********************************************************************************************

    'Sheet Display State

#Region " File Operations"
    ''' <summary>
    ''' innow is the section code being closed. Text sections turn each "&lt;CRLF&gt;" marker back
    ''' into a line break before they are stored.
    ''' </summary>
    Private Sub FileReadGCA4CloseSection(ByVal innow As Integer, ByVal work As String, ByVal newlogentry As LogEntry, ByVal ReadVersionMajor As Integer, ByVal ReadVersionMinor As Integer, ByVal ReadVersionRevision As Integer)
        Select Case innow
            Case 11 'END DISPLAY NAME
                modTools.ReplaceAll(work, "<CRLF>", vbCrLf)
                Description = work
            Case 12 'END NOTE
                modTools.ReplaceAll(work, "<CRLF>", vbCrLf)
                Notes = work
            Case 17 'END TIMELINE DESCRIPTION
                modTools.ReplaceAll(work, "<CRLF>", vbCrLf)
                newlogentry.Notes = work
            Case 28 'End Items Section
                If ReadVersionMajor = 4 AndAlso ReadVersionMinor = 0 AndAlso ReadVersionRevision <= 314 Then
                    'An entire loadout tag used to be stored in each trait's tag
                    'starting with build 315, this changes to a simple combination of 
                    '"load_" & branch
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds load-outs from each trait's "load" tag, a comma list of load-out names. A name that
    ''' does not exist yet creates a new load-out owned by this character. Traits with an "aa" tag
    ''' also count as armor, and traits with a "shieldarc" tag as shields.
    ''' </summary>
    Public Sub RebuildGCA4LoadOuts()
        Dim newitem As GCATrait
        Dim newload As LoadOut
        Dim x As Integer
        Dim xlist As String
        Dim array() As String

        For x = 1 To Items.Count()
            newitem = Items.Item(x) 'get item x
            xlist = newitem.TagItem("load") 'get the loadtag list from the current item
            If xlist <> "" Then 'if its empty, that's this no loat tags came with this item, skip it
                array = ParseArray(xlist, ",", ParserMatch.None) 'parse the NEW style of loadout list
                xlist = ""
                ' Entries start at index 1, so element 0 of the parsed array is never read.
                For y As Integer = 1 To UBound(array)
                    If Not String.IsNullOrEmpty(array(y)) Then 'cautionary check in case the array isn't formed right)
                        newload = New GCA5Engine.LoadOut
                        If LoadOuts.Contains(array(y)) Then 'does this loadout already exist?
                            ' The new LoadOut made above is thrown away when one with this name
                            ' already exists.
                            newload = LoadOuts.Item(array(y)) 'yes go get it
                        Else 'no it doesn't
                            newload.Name = array(y) 'set the Name
                            newload.Owner = Me 'get the owning character set
                            LoadOuts.Add(newload) 'add this to the characters master load list
                        End If
                        newload.Items.Add(newitem) 'add this item to its item list
                        'do waht's needed for worn armor
                        If newitem.TagItem("aa") <> "" Then
                            newload.ArmorItems.Add(newitem) 'add this item to the list of armor items for this loadout
                        End If
                        'do what's needed for shields
                        If newitem.TagItem("shieldarc") <> "" Then
                            newload.ShieldItems.Add(newitem) 'add this to the list of shields for this loadout
                            newload.ShieldArcs.Add(newitem.TagItem("shieldarc"), newitem.CollectionKey) 'add this shield's coverage to the coverage list for this loadout
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' The writer is closed by Using before the dirty flag is touched. If XMLWrite throws, the
    ''' character stays marked unsaved and no refresh is raised. Passing False leaves both the flag
    ''' and the display as they were.
    ''' </summary>
    Public Sub FileWriteGCA5(ByVal FileNameWithPath As String, Optional ByVal ClearDirtyFlag As Boolean = True)
        Dim settings As XmlWriterSettings = New XmlWriterSettings
        settings.Indent = True
        Using writer As XmlWriter = XmlWriter.Create(FileNameWithPath, settings)
            ' Everything the character writes sits inside one gca5 root element.
            writer.WriteStartElement("gca5", "gca5")
            XMLWrite(writer)
            writer.WriteEndElement()
            writer.Flush()
        End Using

        If ClearDirtyFlag Then
            pDirty = False
            RaiseEvent RefreshDisplay(Me)
        End If

    End Sub

#End Region

#Region "Save Section Methods"
    ''' <summary>
    ''' Writes only the bonuses and conditionals whose direct Owner has this IDKey. Bonuses come
    ''' first, then conditionals. Each block is skipped when empty, and its count attribute equals
    ''' the number of entries written.
    ''' </summary>
    Friend Sub FileWriteGCA5BonusBlock(ByVal IDKey As Long, ByVal writer As XmlWriter)
        Dim item As Bonus
        Dim newcol As Collection

        'Save out the Bonuses list
        newcol = New Collection
        For Each item In Bonuses
            If item.Owner.IDKey = IDKey Then newcol.Add(item, )
        Next
        If newcol.Count > 0 Then
            writer.WriteStartElement("bonuses")
            writer.WriteAttributeString("count", newcol.Count.ToString)
            For x As Integer = 1 To newcol.Count
                item = newcol.Item(x)
                item.XMLWrite(writer)
            Next
            writer.WriteEndElement()
        End If

        'Save out the Conditionals list
        newcol = New Collection
        For Each item In Conditionals
            If item.Owner.IDKey = IDKey Then newcol.Add(item, )
        Next
        If newcol.Count > 0 Then
            writer.WriteStartElement("conditionals")
            writer.WriteAttributeString("count", newcol.Count.ToString)
            For x As Integer = 1 To newcol.Count
                item = newcol.Item(x)
                item.XMLWrite(writer)
            Next
            writer.WriteEndElement()
        End If
    End Sub

#End Region

#Region "Sheet" 'Should list all code owned by this specific region

    Public Property SheetViewPosition() As System.Drawing.PointF
        Get
            Return _SheetViewPosition
        End Get
        Set(ByVal value As System.Drawing.PointF)
            _SheetViewPosition = value
        End Set
    End Property
    Public Property SheetViewZoomFactor() As System.Single
        Get
            Return _SheetViewZoomFactor
        End Get
        Set(ByVal value As System.Single)
            _SheetViewZoomFactor = value
        End Set
    End Property
    ''' <summary>
    ''' This reads and writes pQuickView, the default main character sheet.
    ''' </summary>
    Public Property SheetViewSheet() As String
        Get
            Return pQuickView
        End Get
        Set(ByVal value As String)
            pQuickView = value
        End Set
    End Property

    Public Property PrintSheet() As String
        Get
            Return pPrintSheet
        End Get
        Set(ByVal Value As String)
            pPrintSheet = Value
        End Set
    End Property 'Get Default Print Sheet

    Public Property ExportSheet() As String
        Get
            Return pExportSheet
        End Get
        Set(ByVal Value As String)
            pExportSheet = Value
        End Set
    End Property 'Get Default Export Sheet

    Public Sub AltPrintSheetsClear() 'Clear the alternate print sheets collection
        pAltPrintSheets.Clear()
    End Sub
    Public Sub AltPrintSheetsAdd(ByVal newItem As String) 'Add a new member to the alternate print sheets collection
        pAltPrintSheets.Add(newItem)
    End Sub
    Public Function AltPrintSheetsCount() As Integer 'Return the count of alternate print sheets
        Return pAltPrintSheets.Count
    End Function
    ''' <summary>
    ''' The index is 1-based, as in a VB Collection. Out-of-range values return "" instead of
    ''' throwing.
    ''' </summary>
    Public Function AltPrintSheet(ByVal Index As Integer) As String 'Return a member of the alternate print sheets collection by index
        If Index < 1 Then Return ""
        If Index > pAltPrintSheets.Count Then Return ""
        Return pAltPrintSheets.Item(Index).ToString
    End Function
    Public Property AlternatePrintSheets() As Collection
        Get
            Return pAltPrintSheets
        End Get
        Set(ByVal Value As Collection)
            pAltPrintSheets = Value
        End Set
    End Property 'Get Alternate Print Sheets

    Public Sub AltExportSheetsClear() 'Clear the alternate export sheets collection
        pAltExportSheets.Clear()
    End Sub
    Public Sub AltExportSheetsAdd(ByVal newItem As String) 'Add a new member to the alternate export sheets collection
        pAltExportSheets.Add(newItem)
    End Sub
    Public Function AltExportSheetsCount() As Integer 'return the count of alternate export sheets
        Return pAltExportSheets.Count
    End Function
    ''' <summary>
    ''' The index is 1-based. Out-of-range values return "" instead of throwing.
    ''' </summary>
    Public Function AltExportSheet(ByVal Index As Integer) As String
        If Index < 1 Then Return ""
        If Index > pAltExportSheets.Count Then Return ""
        Return pAltExportSheets.Item(Index).ToString 'return a member of the alternate export sheets collection by index
    End Function
    Public Property AlternateExportSheets() As Collection
        Get
            Return pAltExportSheets
        End Get
        Set(ByVal Value As Collection)
            pAltExportSheets = Value
        End Set
    End Property 'Get Alternate Export Sheets

#End Region 'should list all code owned by this specific region

#Region "Add Methods"
    ''' <summary>
    ''' The library entry supplies both the list type and the starting tags. The matching display
    ''' list is flagged for refresh, and the new trait's key is returned.
    ''' </summary>
    Public Function AddItemFromSystem(ByVal SystemItemKey As String, ByVal ParentKey As String, Optional ByVal NoBuild As Boolean = False, Optional ByVal NoAutoAddNeeds As Boolean = False, Optional ByVal ForceDupes As Boolean = False) As Long
        Dim newListNum As Integer = MyLibrary.Items.Item(SystemItemKey).ItemType
        Dim newTagList As String = MyLibrary.Items.Item(SystemItemKey).TagList
        Dim newkey As Long

        newkey = CreateNewItem(newListNum, newTagList, SystemItemKey, ParentKey, NoBuild, NoAutoAddNeeds, ForceDupes)

        RefreshList(newListNum) = True
        Return newkey
    End Function
    ''' <summary>
    ''' TagList must be "keyblock|tags". Without a "|", PipeAt is 0 and Left gets a length of -1,
    ''' which throws.
    ''' </summary>
    Public Sub AddItemFromSaved(ByVal ListNum As Integer, ByVal TagList As String)
        Dim newitem As New GCATrait
        Dim PipeAt As Integer
        Dim StagingKey As String
        Dim StagingValue As String
        Dim TagArray() As String
        Dim ValueArray() As String
        Dim PendingChildKeyList As String
        newitem.ItemType = ListNum
        newitem.Owner = Me
        'Preprocess the IDKey, ParentKey and ChildKeyList and pass a clean list to NewTagList
        PipeAt = InStr(1, TagList, "|")
        StagingKey = Left(TagList, PipeAt - 1)
        TagList = Mid(TagList, PipeAt + 1)

        ReDim TagArray(0)
        ReDim ValueArray(0)
        ' The key block holds idkey, parentkey and childkeylist. These are applied here instead of
        ' through NewTagList, and other names in it are ignored. A non-numeric idkey makes the
        ' Long conversion throw.
        ReturnTagItems(StagingKey, TagArray, ValueArray)
        PendingChildKeyList = ""
        For x As Integer = 1 To UBound(TagArray)
            StagingValue = LCase(TagArray(x))
            Select Case StagingValue
                Case "idkey"
                    newitem.IDKey = CType(ValueArray(x), Long)
                Case "parentkey"
                    newitem.ParentKey = ValueArray(x)
                Case "childkeylist"
                    PendingChildKeyList = ValueArray(x)
            End Select
        Next

        newitem.NewTagList(TagList)
        If PendingChildKeyList <> "" Then
            ' The child list is kept only as the PendingChildKeyList tag, and only when it is not
            ' empty.
            newitem.TagItem("PendingChildKeyList") = PendingChildKeyList
        End If

        ' Saved advantages that carry the Language or Cultural Familiarity category are moved to
        ' their own lists. ListNum changes with them so ItemsByType files the trait in the new
        ' list. When both categories are present, Cultures wins because it is checked last.
        If newitem.ItemType = TraitTypes.Ads Then
            If InCat("Language", newitem.TagItem("cat")) Then
                Notify(Indent(1) & "Moving '" & newitem.FullName & "' from " & ReturnListNameNew(ListNum) & " to Languages.", Priority.Blue)
                WorkPrint(Indent(1) & "Moving '" & newitem.FullName & "' from " & ReturnListNameNew(ListNum) & " to Languages.", Priority.Blue)
                newitem.ItemType = TraitTypes.Languages
                ListNum = TraitTypes.Languages
            End If
            If InCat("Cultural Familiarity", newitem.TagItem("cat")) Then
                Notify(Indent(1) & "Moving '" & newitem.FullName & "' from " & ReturnListNameNew(ListNum) & " to Cultural Familiarities.", Priority.Blue)
                WorkPrint(Indent(1) & "Moving '" & newitem.FullName & "' from " & ReturnListNameNew(ListNum) & " to Cultural Familiarities.", Priority.Blue)
                newitem.ItemType = TraitTypes.Cultures
                ListNum = TraitTypes.Cultures
            End If
        End If

        ' The trait goes into Items and its type list before links are built, because
        ' CreateAffectsLinks walks Items.
        Items.Add(newitem)
        ItemsByType(ListNum).Add(newitem)

        Viewports.AddItemToViewports(newitem)

        CreateAffectsLinks(newitem)

    End Sub

    Public Sub AddModFromSystem(ByVal SystemItemKey As String, ByVal Owner As GCA5Engine.IModifiableObject)
        Dim newTagList As String = ""
        Dim newGroup As String = ""
        Dim newkey As Long = 0

        newTagList = MyLibrary.Mods.Item(SystemItemKey).TagList
        newGroup = MyLibrary.Mods.Item(SystemItemKey).Group

        newkey = CreateNewMod(newTagList, newGroup, Owner)

    End Sub

    ''' <summary>
    ''' TagList uses the same "keyblock|tags" form as AddItemFromSaved. parentkey stays 0 when the
    ''' key block has no parentkey entry.
    ''' </summary>
    Public Sub AddModFromSaved(ByVal TagList As String)
        Dim newitem As GCATrait = Nothing
        Dim newmod As New GCAModifier
        Dim PipeAt As Integer
        Dim StagingKey As String = ""
        Dim StagingValue As String
        Dim TagArray() As String
        Dim ValueArray() As String
        Dim x As Integer
        Dim parentkey As Long
        Dim parentobject As Object = Nothing
        Dim parentfound As Boolean

        PipeAt = InStr(1, TagList, "|")
        StagingKey = Left(TagList, PipeAt - 1)
        TagList = Mid(TagList, PipeAt + 1)
        ReDim TagArray(0)
        ReDim ValueArray(0)
        ReturnTagItems(StagingKey, TagArray, ValueArray)

        For x = 1 To UBound(TagArray)
            StagingValue = LCase(TagArray(x))
            Select Case StagingValue
                Case "idkey"
                    newmod.IDKey = CType(ValueArray(x), Long)
                Case "parentkey"
                    parentkey = CType(ValueArray(x), Long)
            End Select
        Next
        newmod.NewTagList(TagList, "")
        'attach the new gcamodifier to its parent object
        parentfound = GetObjectFromIDKey(parentkey, parentobject) 'Look up parent object again
        If parentfound Then
            newmod.Owner = parentobject
            parentobject.Mods.Add(newmod, newmod.CollectionKey)
            newitem = RootOwnerItem(newmod)
            ' Links are rebuilt on the root trait, since a new modifier can change what that trait
            ' affects.
            CreateAffectsLinks(newitem)
        Else
            ' When no owner is found, the modifier is dropped: it is added to no collection. The
            ' user is told by a notice and a message box.
            Notify("GCACharacter.AddModFromSaved: Owning item not found for mod: " & newmod.FullName, Priority.None)
            MsgBox("Error: Owning item not found for mod: " & newmod.FullName)
        End If
    End Sub

#End Region 'should list all code owned by this specific region

#Region "Link Managment"
    ''' <summary>
    ''' Gives every trait that substitutes for Affecter the same link to AffectedTrait, skipping
    ''' ones that already have it.
    ''' </summary>
    Public Sub CreateAffectsLinksForSubstitutions(ByVal Affecter As GCATrait, ByVal AffectedTrait As GCATrait)
        Dim SubThis As Collection = SubsForMeList(Affecter)
        For Each trait As GCATrait In SubThis
            If Not trait.Affects.Contains(AffectedTrait.CollectionKey) Then
                trait.Affects.Add(AffectedTrait)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds every link for one trait: trait to trait both ways, substitutes, shared groups, the
    ''' character hub, bonuses and conditionals. The clear must come first, or links that no longer
    ''' apply after a change would stay.
    ''' </summary>
    Public Sub CreateAffectsLinks(ByVal newItem As GCATrait)
        Dim olditem As GCATrait
        Dim flag As Boolean

        'determine who this trait affects
        'Step 1, clear any link to this item due to it's changed increments
        ClearAffectsLinks(newItem)
        Dim subs As String = ""
        'Step 2 For every other trait in the library, determine if affects has to be set
        For Each olditem In Items
            ' The trait is already in Items when this runs, so this check keeps it from linking to
            ' itself.
            If olditem.IDKey <> newItem.IDKey Then
                'Add a link from this trait to the sub traits in question
                flag = ThisItemAffectsThatItem(newItem, olditem)
                If flag Then
                    If newItem.Affects.Contains(olditem.CollectionKey) Then
                    Else
                        newItem.Affects.Add(olditem)
                    End If
                    ' Whatever substitutes for the affecting trait also gets a link to the same
                    ' affected trait.
                    CreateAffectsLinksForSubstitutions(newItem, olditem)
                End If

                'Add a link from the sub trait in question to the trait
                flag = ThisItemAffectsThatItem(olditem, newItem)
                If flag Then
                    If olditem.Affects.Contains(newItem.CollectionKey) Then
                    Else
                        olditem.Affects.Add(newItem)
                    End If
                    CreateAffectsLinksForSubstitutions(olditem, newItem)
                End If

                'Determine if newItem is affected by olditem via reference of groups owned by olditem
                subs = olditem.TagItem("needs").ToLower
                ' Group needs are found by a substring search for "gr:" plus the group name in the
                ' lowercased needs tag.
                If InStr(subs, "gr:") > 0 Then
                    'Check group's stored in newItem's groupsIIAm tag
                    'if one of those refers to a group owned by olditem
                    For Each item As String In newItem.GroupsIBelongTo
                        If InStr(subs, "gr:" & item) > 0 Then
                            If newItem.Affects.Contains(olditem.CollectionKey) Then
                            Else
                                newItem.Affects.Add(olditem)
                            End If
                            CreateAffectsLinksForSubstitutions(newItem, olditem)
                        End If
                    Next
                End If
                'Determine if olditem is affected by newItem via reference of groups owned by newItem
                subs = newItem.TagItem("needs").ToLower
                If InStr(subs, "gr:") > 0 Then
                    'Check group's stored in olditems's groupsbelongingtome tag
                    'if one of those refers to a group owned by newItem
                    For Each item As String In olditem.GroupsIBelongTo
                        If InStr(subs, "gr:" & item) > 0 Then
                            If olditem.Affects.Contains(newItem.CollectionKey) Then
                            Else
                                olditem.Affects.Add(newItem)
                            End If
                            CreateAffectsLinksForSubstitutions(olditem, newItem)
                        End If
                    Next
                End If
            End If
        Next

        'check for affects leading back to character hub object
        If newItem.TagDict_AnyTagContains("char::", False, False) Then
            newItem.AffectedByChar = True
            If Affects.Contains(newItem.CollectionKey) Then
            Else
                Affects.Add(newItem)
            End If
        End If

        'Handle the DBTAC setting (defense bonus to active defenses only)
        If Settings.ApplyDBToActiveDefenses AndAlso newItem.ItemType = TraitTypes.Stats Then
            If newItem.Name.ToLower = "block" Then
                newItem.AffectedByChar = True
                If Affects.Contains(newItem.CollectionKey) Then
                Else
                    Affects.Add(newItem)
                End If
            End If
            If newItem.Name.ToLower = "dodge" Then
                newItem.AffectedByChar = True
                If Affects.Contains(newItem.CollectionKey) Then
                Else
                    Affects.Add(newItem)
                End If
            End If
            If newItem.Name.ToLower = "parry" Then
                newItem.AffectedByChar = True
                If Affects.Contains(newItem.CollectionKey) Then
                Else
                    Affects.Add(newItem)
                End If
            End If
        End If

        'Determine which bonuses newItem affects
        Dim newBonus As GCA5Engine.Bonus
        For Each newBonus In Bonuses
            flag = ThisItemAffectsThatBonus(newItem, newBonus)
            If flag Then
                Dim bonusOwner As GCA5Engine.GCATrait = RootOwnerItem(newBonus)
                'Only make an affects link if the owner of the bonus is not the same as the owner of the affecting item
                If bonusOwner.IDKey <> newItem.IDKey Then
                    If newItem.AffectsBonuses.Contains(newBonus.CollectionKey) Then
                    Else
                        newItem.AffectsBonuses.Add(newBonus)
                    End If
                    If newBonus.ItemsAffectingMe.Contains(newItem.CollectionKey) Then 'This condition never seems to undergo a collection
                    Else
                        newBonus.ItemsAffectingMe.Add(newItem)
                    End If
                End If

            End If

            'Determine if newItem is affected by a bonus from another trait
            Dim DoIHaveThis As Boolean = False
            ' Gains bonuses apply only to the trait that owns them, matched by IDKey. All other
            ' bonuses are tested by reference through BonusAppliesByRef.
            If newBonus.IsGains Then
                If newItem.IDKey = newBonus.Owner.IDKey Then DoIHaveThis = True
            Else
                If newItem.BonusAppliesByRef(newBonus) Then DoIHaveThis = True
            End If
            If DoIHaveThis Then
                'newItem has asked if it is affected by bonus, and the answer is yes
                If newItem.AffectedByBonuses.Contains(newBonus.CollectionKey) Then
                Else
                    newItem.AffectedByBonuses.Add(newBonus)
                End If
                If newBonus.ItemsIAffect.Contains(newItem.CollectionKey) Then
                Else
                    newBonus.ItemsIAffect.Add(newItem)
                End If
                ' Only bonuses set the target-tag flag. The conditional loop below records links
                ' but sets no flag.
                newItem.SetBonusAffectsFlag(newBonus.TargetTag)
            End If
        Next

        'Determine which conditionals newItem affects
        Dim newConditional As GCA5Engine.Bonus
        For Each newConditional In Conditionals
            flag = ThisItemAffectsThatBonus(newItem, newConditional)
            If flag Then
                Dim conditionalOwner As GCA5Engine.GCATrait = RootOwnerItem(newConditional)
                'Only make an affects link if the owner of the bonus is not the same as the owner of the affecting item
                If conditionalOwner.IDKey <> newItem.IDKey Then
                    If newItem.AffectsConditionals.Contains(newConditional.CollectionKey) Then
                    Else
                        newItem.AffectsConditionals.Add(newConditional)
                    End If
                    If newConditional.ItemsAffectingMe.Contains(newItem.CollectionKey) Then
                    Else
                        newConditional.ItemsAffectingMe.Add(newItem)
                    End If
                End If
            End If

            'Determine if newItem is affected by a conditional from another trait
            Dim DoIHaveThis As Boolean = False
            If newConditional.IsGains Then
                If newItem.IDKey = newConditional.Owner.IDKey Then DoIHaveThis = True
            Else
                If newItem.ConditionalAppliesByRef(newConditional) Then DoIHaveThis = True
            End If
            If DoIHaveThis Then
                'newItem has asked if it is affected by bonus, and the answer is yes
                If newItem.AffectedByConditionals.Contains(newConditional.CollectionKey) Then
                Else
                    newItem.AffectedByConditionals.Add(newConditional)
                End If
                If newConditional.ItemsIAffect.Contains(newItem.CollectionKey) Then
                Else
                    newConditional.ItemsIAffect.Add(newItem)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Links a newly made bonus to the character and to every trait. Nothing is cleared first, but
    ''' the Contains checks mean calling it twice adds no duplicates.
    ''' </summary>
    Public Sub CreateBonusAffectsLinks(ByVal newBonus As GCA5Engine.Bonus)
        Dim olditem As GCATrait
        Dim flag As Boolean
        Dim bonustext As String = ""
        Dim loc As Long = 0

        'locate sheet references in the bonus and create links for them
        If newBonus.TargetType = TargetTypes.Character Then
            bonustext = LCase(newBonus.FullBonusText)
            loc = InStr(1, bonustext, "char::base")
            If loc > 0 Then
                'char::base points to the character object
                If AffectedByBonuses.Contains(newBonus.CollectionKey) Then
                Else
                    AffectedByBonuses.Add(newBonus)
                End If
            End If
        End If

        'locate item references in the bonus and create links for them
        For Each olditem In Items
            flag = ThisItemAffectsThatBonus(olditem, newBonus)
            If flag Then
                Dim bonusOwner As GCA5Engine.GCATrait = RootOwnerItem(newBonus)
                'Only make an affects link if the owner of the bonus is not the same as the owner of the affecting item
                If olditem.IDKey <> bonusOwner.IDKey Then
                    If olditem.AffectsBonuses.Contains(newBonus.CollectionKey) Then
                    Else
                        olditem.AffectsBonuses.Add(newBonus)
                    End If
                    If newBonus.ItemsAffectingMe.Contains(olditem.CollectionKey) Then 'This condition never seems to undergo a collection
                    Else
                        newBonus.ItemsAffectingMe.Add(olditem)
                    End If
                End If
            End If

            'Determine if newItem is affected by a bonus from another trait
            Dim DoIHaveThis As Boolean = False
            If newBonus.IsGains Then
                If olditem.IDKey = newBonus.Owner.idkey Then DoIHaveThis = True
            Else
                If olditem.BonusAppliesByRef(newBonus) Then DoIHaveThis = True
            End If
            If DoIHaveThis Then
                'newItem has asked if it is affected by bonus, and the answer is yes
                If olditem.AffectedByBonuses.Contains(newBonus.CollectionKey) Then
                Else
                    olditem.AffectedByBonuses.Add(newBonus)
                End If
                If newBonus.ItemsIAffect.Contains(olditem.CollectionKey) Then
                Else
                    newBonus.ItemsIAffect.Add(olditem)
                End If
                olditem.SetBonusAffectsFlag(newBonus.TargetTag)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Works like CreateBonusAffectsLinks but for conditionals. Non-gains conditionals are tested
    ''' with ConditionalAppliesByRef, and no character link or target flag is set.
    ''' </summary>
    Public Sub CreateConditionalAffectsLinks(ByVal newBonus As GCA5Engine.Bonus)
        Dim olditem As GCATrait
        Dim flag As Boolean

        For Each olditem In Items
            flag = ThisItemAffectsThatBonus(olditem, newBonus)
            If flag Then
                Dim bonusOwner As GCA5Engine.GCATrait = RootOwnerItem(newBonus)
                'Only make an affects link if the owner of the bonus is not the same as the owner of the affecting item
                If olditem.IDKey <> bonusOwner.IDKey Then
                    If olditem.AffectsConditionals.Contains(newBonus.CollectionKey) Then
                    Else
                        olditem.AffectsConditionals.Add(newBonus)
                    End If
                    If newBonus.ItemsAffectingMe.Contains(olditem.CollectionKey) Then
                    Else
                        newBonus.ItemsAffectingMe.Add(olditem)
                    End If
                End If
            End If

            'Determine if newItem is affected by a bonus from another trait
            Dim DoIHaveThis As Boolean = False
            If newBonus.IsGains Then
                If olditem.IDKey = newBonus.Owner.idkey Then DoIHaveThis = True
            Else
                If olditem.ConditionalAppliesByRef(newBonus) Then DoIHaveThis = True
            End If
            If DoIHaveThis Then
                'newItem has asked if it is affected by bonus, and the answer is yes
                If olditem.AffectedByConditionals.Contains(newBonus.CollectionKey) Then
                Else
                    olditem.AffectedByConditionals.Add(newBonus)
                End If
                If newBonus.ItemsIAffect.Contains(olditem.CollectionKey) Then
                Else
                    newBonus.ItemsIAffect.Add(olditem)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Affects links to this trait are rebuilt from scratch, so every link in both directions is
    ''' removed first. FindGroupsIBelongTo runs here, before CreateAffectsLinks reads
    ''' GroupsIBelongTo, so group matching uses the trait's current groups.
    ''' </summary>
    Public Sub ClearAffectsLinks(ByVal newItem As GCATrait)
        Dim olditem As GCATrait
        Dim newBonus As GCA5Engine.Bonus

        'Step 4 find all existing affects links for me (global look up) and remove them
        newItem.Affects.Clear()
        newItem.FindGroupsIBelongTo()
        For Each olditem In Items
            ' Exit For follows the Remove at once, so the loop never reads past the count it
            ' captured at the start. One entry is removed per trait, which is enough because the
            ' adds are guarded by Contains and keep each link only once.
            For x As Integer = 1 To olditem.Affects.Count
                If olditem.Affects.Item(x).IDKey = newItem.IDKey Then
                    olditem.Affects.Remove(x)
                    Exit For
                End If
            Next
        Next
        ' Exit For right after the Remove stops the enumeration before it steps past a changed
        ' collection.
        For Each olditem In Affects
            If olditem.IDKey = newItem.IDKey Then
                Affects.Remove(newItem.CollectionKey)
                Exit For
            End If
        Next

        'Determine which bonuses newItem affects
        For Each newBonus In newItem.AffectsBonuses
            newBonus.ItemsAffectingMe.Remove(newItem.CollectionKey)
        Next
        For Each newBonus In newItem.AffectsConditionals
            newBonus.ItemsAffectingMe.Remove(newItem.CollectionKey)
        Next
        newItem.AffectsBonuses.Clear()
        newItem.AffectsConditionals.Clear()

        'Determine which bonuses newItem is affected by
        For Each newBonus In newItem.AffectedByBonuses
            newBonus.ItemsIAffect.Remove(newItem.CollectionKey)
        Next
        For Each newBonus In newItem.AffectedByConditionals
            newBonus.ItemsIAffect.Remove(newItem.CollectionKey)
        Next
        ' The AffectedBy lists are replaced with new collections rather than cleared. Each bonus
        ' has already had this trait removed from its ItemsIAffect.
        newItem.AffectedByBonuses = New GCA5Engine.BonusCollection
        newItem.AffectedByConditionals = New GCA5Engine.BonusCollection

    End Sub

#End Region

End Class
