' Holds a character's state and writes the whole character out as one nested XML element tree. It
' also keeps trait bookkeeping consistent: it repairs parent/child links between traits, rebuilds
' each trait's flag symbols, and turns a template's component list into real children. Traits
' share per-item Dirty and Touched flags with the character's RefreshList. A change marks a trait
' Dirty, ScrubDirtyItems turns that into Touched plus a list refresh, and ScrubTouchedItems clears
' Touched later. Event handler signatures and a small serializable options object for requesting a
' file complete the file.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml

Partial Public Class GCACharacter

    ''' <summary>
    ''' While this is True, SecureFamilyBonds returns at once and makes no repairs to parent links.
    ''' </summary>
    Friend LoadingSaveData As Boolean
    ''' <summary>
    ''' Free-form name/value pairs, written as extendedtag elements only when at least one exists.
    ''' </summary>
    Friend Tags As Dictionary(Of String, String)
    ''' <summary>
    ''' XMLWrite only reads indexes 1 to UBound, so element 0 is never written.
    ''' </summary>
    Public TraitGrouping As TraitListGroupingOptions()
    ''' <summary>
    ''' RemoveMessage keys entries by Caption concatenated with Text.
    ''' </summary>
    Public Messages As Collection
    ''' <summary>
    ''' XMLWrite indexes this from 1 to 12, one entry per trait list.
    ''' </summary>
    Public ItemsByType As TraitsByTypeCollection
    ''' <summary>
    ''' Looked up both by string key (such as "k" plus an ID) and by numeric position.
    ''' </summary>
    Public Items As SortedTraitCollection
    Public Cats As SortedCatCollection
    Public BasicDamageList As List(Of BasicDamage)
    Public DamageBreaks As List(Of DamageBreak)
    Public SkillTypes As List(Of SkillCosts)
    Public Groups As GroupsManager
    Public Campaign As CampaignInfo
    Public BonusClasses As Collection
    ''' <summary>
    ''' Flag symbols that BuildTraitSymbols tests against each trait.
    ''' </summary>
    Public Symbols As Collection
    Public LoadOuts As LoadOutManager
    Public Transforms As TransformManager
    Public BodyImageStore As ImageStore
    ''' <summary>
    ''' Character-level change flag; ClearDirtyFlag resets it without touching any trait flags.
    ''' </summary>
    Private pDirty As Boolean
    Private MyLibrary As GCALibrary
    Private pPrintSheet As String
    ''' <summary>
    ''' Read with 1-based indexes up to AltPrintSheetsCount when saving.
    ''' </summary>
    Private pAltPrintSheets As Collection
    Private pQuickView As String
    Private pExportSheet As String
    Private pAltExportSheets As Collection
    ''' <summary>
    ''' XMLWrite clones this before encoding and disposes only the clone.
    ''' </summary>
    Private MyPortraitImage As Bitmap

    ''' <summary>
    ''' Writes one &lt;character&gt; element, and its children always come in this fixed order. The
    ''' caller supplies the writer already positioned where an element may start, and this method
    ''' neither starts nor ends the document.
    ''' </summary>
    Public Sub XMLWrite(ByVal writer As XmlWriter)
        Dim cnt As Integer
        Dim curItem As BasicDamage
        Dim curItem2 As DamageBreak
        Dim GCAItem As GCATrait
        Dim curItem3 As SkillCosts
        Dim i As Integer
        Dim pic As Image
        Dim ex As Exception
        Dim keypair As KeyValuePair(Of String, String)
        Dim curMessage As Message
        Dim curSymbol As FlagSymbol
        Dim curBonus As BonusClass

        writer.WriteStartElement("character")
        writer.WriteStartElement("author")
        writer.WriteElementString("name", "GURPS Character Assistant")
        writer.WriteElementString("version", LongFormEngineVersion)
        writer.WriteElementString("copyright", "Program code is copyright © 1995-2022 by Dana Q. Ellsworth. All data files, graphics, and other GURPS-specific content is copyright © 2005 and other years by Northwind Game Press Incorporated. GURPS and the all-seeing pyramid are registered trademarks of Northwind Game Press Incorporated. All rights reserved.")
        writer.WriteElementString("datecreated", DateCreated)
        writer.WriteEndElement() ' author

        writer.WriteStartElement("system")
        ' The file format version is written as the literal 5, not taken from any setting.
        writer.WriteElementString("version", 5.ToString)
        writer.WriteElementString("lastkey", LastKey.ToString)
        writer.WriteEndElement() ' system

        writer.WriteStartElement("library")
        ' The library path and each data file path are shortened before writing, and the data
        ' files are read with indexes 1 to DataFileCount.
        writer.WriteElementString("name", ReturnFileNameWithShorterPath(DFTypes.fDataSet, MyLibrary.LibraryPath & MyLibrary.LibraryFile))
        For cnt = 1 To MyLibrary.DataFileCount
            writer.WriteElementString("book", ReturnFileNameWithShorterPath(DFTypes.fDatafile, MyLibrary.DataPath(cnt) & MyLibrary(cnt)))
        Next cnt
        writer.WriteEndElement() ' library

        writer.WriteStartElement("settings")
        writer.WriteElementString("ruleof", Settings.RuleOf.ToString)
        ' Booleans are stored as "-1" for True and "0" for False, which matches Visual Basic's
        ' numeric value for True.
        If Settings.GlobalRuleOf = True Then writer.WriteElementString("globalruleof", "-1") Else writer.WriteElementString("globalruleof", "0")
        If Settings.ModMultPercents = True Then writer.WriteElementString("modmultpercents", "-1") Else writer.WriteElementString("modmultpercents", "0")
        If Settings.UseDiceAddsConversion = True Then writer.WriteElementString("usediceaddsconversion", "-1") Else writer.WriteElementString("usediceaddsconversion", "0")
        If Settings.AllowNonIQOptSpecs = True Then writer.WriteElementString("allownoniqoptspecs", "-1") Else writer.WriteElementString("allownoniqoptspecs", "0")
        If Settings.AllowStackingDeflect = True Then writer.WriteElementString("allowstackingdeflect", "-1") Else writer.WriteElementString("allowstackingdeflect", "0")
        If Settings.AllowStackingFortify = True Then writer.WriteElementString("allowstackingfortify", "-1") Else writer.WriteElementString("allowstackingfortify", "0")
        If InPlay = True Then writer.WriteElementString("inplay", "-1") Else writer.WriteElementString("inplay", "0")
        If ShowCharacterTraitSymbols = True Then writer.WriteElementString("showcharactertraitsymbols", "-1") Else writer.WriteElementString("showcharactertraitsymbols", "0")
        If RenderNonLoadoutItemsInactive = True Then writer.WriteElementString("rendernonloadoutitemsinactive", "-1") Else writer.WriteElementString("rendernonloadoutitemsinactive", "0")
        If GrayOutInactiveItems = True Then writer.WriteElementString("grayoutinactiveitems", "-1") Else writer.WriteElementString("grayoutinactiveitems", "0")
        If IncludeUnassignedItemsInCurrentLoadout = True Then writer.WriteElementString("includeunassigneditemsincurrentloadout", "-1") Else writer.WriteElementString("includeunassigneditemsincurrentloadout", "0")
        If Settings.NoDefaultLevelDiscount Then writer.WriteElementString("nodefaultleveldiscount", "-1") Else writer.WriteElementString("nodefaultleveldiscount", "0")
        If AllowUserTraitOrdering = True Then writer.WriteElementString("allowusertraitordering", "-1") Else writer.WriteElementString("allowusertraitordering", "0")
        If Settings.FlagOverspentSkills = True Then writer.WriteElementString("flagoverspentskills", "-1") Else writer.WriteElementString("flagoverspentskills", "0")
        ' The name is lowercased so this element follows the all-lowercase naming of its siblings.
        If Settings.ApplyDBToActiveDefenses = True Then writer.WriteElementString("ApplyDBToActiveDefenses".ToLower, "-1") Else writer.WriteElementString("ApplyDBToActiveDefenses".ToLower, "0")
        writer.WriteStartElement("traitgrouping")
        ' The count attribute is UBound, not the array length. With UBound 3, entries 1 to 3 are
        ' written with count="3" and slot 0 is skipped.
        writer.WriteAttributeString("count", UBound(TraitGrouping).ToString)
        For i = 1 To UBound(TraitGrouping)
            TraitGrouping(i).XMLWrite(writer)
        Next i
        writer.WriteEndElement()

        writer.WriteEndElement() ' settings

        With Me
            writer.WriteElementString("name", .Name)
            writer.WriteElementString("player", .Player)
            writer.WriteElementString("bodytype", .DefaultBodyType)
            ' An empty element is written when there is no default body image, so the element is
            ' always present.
            If Not .DefaultBodyImage Is Nothing Then writer.WriteElementString("bodyimagefile", .DefaultBodyImage.FullyQualifiedFileName) Else writer.WriteElementString("bodyimagefile", "")
            ' The current loadout and transform names are written only when a loadout manager
            ' exists.
            If .LoadOuts IsNot Nothing Then
                writer.WriteElementString("currentloadout", .CurrentLoadout)
                writer.WriteElementString("currenttransform", .CurrentTransform)
            End If
            writer.WriteStartElement("output")
            writer.WriteElementString("sheetviewsheet", pQuickView)
            writer.WriteElementString("charactersheet", pPrintSheet)
            For i = 1 To AltPrintSheetsCount()
                writer.WriteElementString("altcharactersheet", pAltPrintSheets(i).ToString)
            Next i
            writer.WriteElementString("exportsheet", pExportSheet)
            For i = 1 To AltExportSheetsCount()
                writer.WriteElementString("altexportsheet", pAltExportSheets(i).ToString)
            Next i
            writer.WriteEndElement() ' output

            writer.WriteStartElement("vitals")
            writer.WriteElementString("race", .Race)
            writer.WriteElementString("height", .Height)
            writer.WriteElementString("weight", .Weight)
            writer.WriteElementString("age", .Age)
            writer.WriteElementString("appearance", .Appearance)
            writer.WriteElementString("portraitfile", .Portrait)

            ' The portrait is embedded only when the engine is configured to store portraits.
            ' Cloning first means the encoding works on a copy. If cloning throws, pic stays
            ' Nothing and the image is left out without an error.
            If EngineConfig.StorePortraitsInCharacterFiles = True Then
                pic = Nothing
                Try
                    If MyPortraitImage IsNot Nothing Then
                        pic = MyPortraitImage.Clone()
                    Else
                        pic = Nothing
                    End If
                Catch ex
                    pic = Nothing
                End Try
                If Not pic Is Nothing Then
                    writer.WriteStartElement("portraitimage")
                    ' The Base64 text goes into CDATA inside the portraitimage element.
                    writer.WriteCData(BitmapToBase64String(pic))
                    writer.WriteEndElement() ' portraitimage
                    pic.Dispose()
                End If
            End If
            writer.WriteEndElement() ' vitals

            writer.WriteStartElement("basicdefense")
            writer.WriteElementString("parryidkey", .ParryIDKey.ToString)
            writer.WriteElementString("parryusing", .ParryUsing)
            writer.WriteElementString("parryscore", .ParryScore.ToString)
            writer.WriteElementString("blockidkey", .BlockIDKey.ToString)
            writer.WriteElementString("blockusing", .BlockUsing)
            writer.WriteElementString("blockscore", .BlockScore.ToString)
            writer.WriteEndElement() ' basicdefense

            writer.WriteStartElement("description")
            ' Description and notes are written as CDATA so that markup characters in user text
            ' need no escaping.
            writer.WriteCData(.Description)
            writer.WriteEndElement() ' description

            writer.WriteStartElement("notes")
            writer.WriteCData(.Notes)
            writer.WriteEndElement() ' notes

        End With

        ' The default body and hit table write their own elements here, after the basic defense,
        ' description and notes blocks.
        DefaultBody.XMLWrite(writer)
        DefaultHitTable.XMLWrite(writer)

        ' The tags and messages blocks are written only when they have entries, each with a count
        ' attribute.
        If Tags.Count > 0 Then
            writer.WriteStartElement("tags")
            writer.WriteAttributeString("count", Tags.Count.ToString)
            For Each keypair In Tags
                writer.WriteStartElement("extendedtag")
                writer.WriteElementString("tagname", keypair.Key)
                writer.WriteElementString("tagvalue", keypair.Value)
                writer.WriteEndElement()
            Next keypair
            writer.WriteEndElement()
        End If

        If Messages.Count > 0 Then
            writer.WriteStartElement("messages")
            writer.WriteAttributeString("count", Messages.Count.ToString)
            For Each curMessage In Messages
                curMessage.XMLWrite(writer)
            Next curMessage
            writer.WriteEndElement()
        End If

        writer.WriteStartElement("traits")
        ' Twelve trait lists are written, each under its lowercased list name with a count
        ' attribute. AllowUserTraitOrdering decides whether traits are fetched through DirectItem
        ' or Item. Both loops run from 1 to Count.
        For i = 1 To 12
            writer.WriteStartElement(ReturnListNameNew(i).ToLower)
            writer.WriteAttributeString("count", ItemsByType(i).Count.ToString)
            For cnt = 1 To ItemsByType(i).Count
                If AllowUserTraitOrdering = True Then
                    GCAItem = ItemsByType(i).DirectItem(cnt)
                    GCAItem.XMLWrite(writer)
                Else
                    GCAItem = ItemsByType(i).Item(cnt)
                    GCAItem.XMLWrite(writer)
                End If
            Next cnt
            writer.WriteEndElement() ' traitname
        Next i
        writer.WriteEndElement() ' traits

        ' Loadouts, transforms and campaign data serialize themselves at this point in the tree.
        LoadOuts.XMLWrite(writer)
        Transforms.XMLWrite(writer)
        Campaign.XMLWrite(writer)

        writer.WriteStartElement("basicdamages")
        writer.WriteAttributeString("count", BasicDamageList.Count.ToString)
        ' BasicDamageList, DamageBreaks and SkillTypes are generic Lists, so these loops run
        ' 0-based, unlike the 1-based collections above.
        For cnt = 0 To BasicDamageList.Count - 1
            curItem = BasicDamageList.Item(cnt)
            curItem.XMLWrite(writer)
        Next cnt
        writer.WriteEndElement() ' basicdamages

        writer.WriteStartElement("damagebreaks")
        writer.WriteAttributeString("count", DamageBreaks.Count.ToString)
        For cnt = 0 To DamageBreaks.Count - 1
            curItem2 = DamageBreaks.Item(cnt)
            curItem2.XMLWrite(writer)
        Next cnt
        writer.WriteEndElement() ' damagebreaks

        writer.WriteStartElement("skilltypes")
        writer.WriteAttributeString("count", SkillTypes.Count.ToString)
        For cnt = 0 To SkillTypes.Count - 1
            curItem3 = SkillTypes.Item(cnt)
            curItem3.XMLWrite(writer)
        Next cnt
        writer.WriteEndElement() ' skilltypes

        Groups.XMLWrite(writer)

        writer.WriteStartElement("categories")
        writer.WriteAttributeString("count", Cats.Count.ToString)
        ' Categories are 1-based. The code element is omitted when empty, and the item type uses
        ' ReturnListName rather than the ReturnListNameNew form used for trait lists.
        For cnt = 1 To Cats.Count
            writer.WriteStartElement("category")
            writer.WriteElementString("name", Cats.Item(cnt).Name)
            If Cats.Item(cnt).Code <> "" Then
                writer.WriteElementString("code", Cats.Item(cnt).Code)
            End If
            writer.WriteElementString("itemtype", ReturnListName(Cats.Item(cnt).ItemType))
            writer.WriteEndElement() ' category
        Next cnt
        writer.WriteEndElement() ' categories

        ' Symbols and bonus classes are each written only when non-empty.
        If Symbols.Count > 0 Then
            writer.WriteStartElement("symbols")
            writer.WriteAttributeString("count", Symbols.Count.ToString)
            For Each curSymbol In Symbols
                curSymbol.XMLWrite(writer)
            Next curSymbol
            writer.WriteEndElement() ' symbols
        End If

        If BonusClasses.Count > 0 Then
            writer.WriteStartElement("bonusclasses")
            writer.WriteAttributeString("count", BonusClasses.Count.ToString)
            For Each curBonus In BonusClasses
                curBonus.XMLWrite(writer)
            Next curBonus
            writer.WriteEndElement() ' bonusclasses
        End If

        If BodyImageStore.Count > 0 Then
            ' The third argument is the negation of the portrait-storage setting, and the store is
            ' written only when it holds entries.
            BodyImageStore.XMLWrite(writer, "bodyimagestore", Not EngineConfig.StorePortraitsInCharacterFiles)
        End If

        writer.WriteEndElement() ' character
    End Sub

    ''' <summary>
    ''' Builds a compact summary of the non-default rule options in a fixed order. Each active
    ''' option is appended with a leading separator, and the first separator is stripped at the end.
    ''' Example: RuleOf 16 with global rule-of and percent multipliers on gives ",R16G,x%" and
    ''' returns "R16G,x%". With no options active, the result is "n/a".
    ''' </summary>
    Public Function QuickRulesOptionsCode(Optional ByVal Sep As String = ",") As String
        Dim str As String = ""
        ' A rule-of of 20 without the global flag counts as default and is omitted. The global
        ' flag forces output even at 20, giving "R20G".
        If Settings.RuleOf <> 20 OrElse Settings.GlobalRuleOf Then
            str = str & Sep & "R" & Settings.RuleOf
            If Settings.GlobalRuleOf Then
                str = str & "G"
            End If
        End If
        If Settings.UseDiceAddsConversion Then
            str = str & Sep & "d+a"
        End If
        If Settings.ModMultPercents Then
            str = str & Sep & "x%"
        End If
        If Settings.AllowNonIQOptSpecs Then
            str = str & Sep & "OptSpecs"
        End If
        If Settings.AllowStackingDeflect Then
            str = str & Sep & "+Deflect"
        End If
        If Settings.AllowStackingFortify Then
            str = str & Sep & "+Fortify"
        End If
        If Settings.NoDefaultLevelDiscount Then
            str = str & Sep & "-deffrom"
        End If
        ' Cutting Sep.Length characters removes the leading separator correctly even when Sep is
        ' longer than one character.
        If str <> "" Then str = str.Substring(Sep.Length)
        If str = "" Then
            str = "n/a"
        End If
        Return str
    End Function

    ''' <summary>
    ''' Rebuilds the trait's symbol list from scratch. A symbol is added only when its AppliesTo
    ''' equals the trait's ItemType and its CriteriaMet returns True. Every addition marks the trait
    ''' Dirty, which ScrubDirtyItems later turns into Touched and a list refresh.
    ''' </summary>
    Public Sub BuildTraitSymbols(ByVal curItem As GCATrait)
        Dim curSymbol As FlagSymbol
        Dim flag As Boolean
        curItem.SymbolNames = New Collection
        For Each curSymbol In Symbols
            flag = False
            If curItem.ItemType = curSymbol.AppliesTo Then
                flag = curSymbol.CriteriaMet(curItem)
                If flag Then
                    ' Names serve as Collection keys, and adding an existing key would throw, so
                    ' duplicate symbol names are skipped and each name appears once.
                    If curItem.SymbolNames.Contains(curSymbol.Name) Then Continue For
                    curItem.SymbolNames.Add(curSymbol.Name, curSymbol.Name, Nothing, Nothing)
                    curItem.Dirty = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks from the parent down. Any child in Children whose ParentKey differs from the parent's
    ''' CollectionKey is passed through AddChild again to re-link it, and each repair is reported. A
    ''' Nothing parent or an empty Children collection does nothing.
    ''' </summary>
    Public Sub FindLostChildren(ByVal ParentItem As GCATrait)
        Dim curChild As GCATrait
        If ParentItem IsNot Nothing AndAlso ParentItem.Children.Count > 0 Then
            For Each curChild In ParentItem.Children
                If curChild.ParentKey <> ParentItem.CollectionKey Then
                    ParentItem.AddChild(curChild)
                    Notify("FindLostChildren has reunited lost child", Priority.Blue)
                    Notify(Indent(1) & curChild.FullName, Priority.None)
                    Notify(Indent(1) & "with parent", Priority.Blue)
                    Notify(Indent(1) & ParentItem.FullName, Priority.None)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks from the child up, the opposite direction to FindLostChildren. If the parent key names
    ''' no trait in Items, the key is cleared. If the parent exists but lacks the child, AddChild
    ''' restores the link. If the parent already contains the child, nothing changes.
    ''' </summary>
    Public Sub SecureFamilyBonds(ByVal ChildItem As GCATrait)
        If LoadingSaveData Then
            Exit Sub
        End If
        If ChildItem IsNot Nothing AndAlso ChildItem.ParentKey <> "" Then
            ' The code treats a Nothing result from this lookup as the parent key naming no trait.
            Dim ParentItem As GCATrait = Items(ChildItem.ParentKey)
            If ParentItem Is Nothing Then
                ChildItem.ParentKey = ""
                Notify("SecureFamilyBonds has found that child", Priority.Blue)
                Notify(Indent(1) & ChildItem.FullName, Priority.None)
                Notify(Indent(1) & "wants a parent that doesn't exist, so the reference has been removed.", Priority.Blue)
            Else
                If ParentItem.Children.Contains(ChildItem.CollectionKey) Then
                    Exit Sub
                End If
                ParentItem.AddChild(ChildItem)
                Notify("SecureFamilyBonds has reunited child", Priority.Blue)
                Notify(Indent(1) & ChildItem.FullName, Priority.None)
                Notify(Indent(1) & "with forgetful parent", Priority.Blue)
                Notify(Indent(1) & ParentItem.FullName, Priority.None)
                Notify(Indent(1) & "that had lost it.", Priority.Blue)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds a trait named "Metric" by position, where zero means not found. The character counts
    ''' as metric only when that trait's score, converted to Integer, equals 1.
    ''' </summary>
    Public Function IsMetric() As Boolean
        Dim pos As Integer
        Dim result As Boolean = False
        pos = ItemPositionByNameAndExt("Metric", 1, 0)
        If pos > 0 AndAlso CInt(Items(pos).Score) = 1 Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Any Dirty trait becomes Touched and flags its list for refresh. Then Dirty is cleared on
    ''' every trait, while Touched stays set until ScrubTouchedItems runs.
    ''' </summary>
    Public Sub ScrubDirtyItems()
        Dim curItem As GCATrait
        For Each curItem In Items
            If curItem.Dirty Then
                curItem.Touched = True
                RefreshList(curItem.ItemType) = True
            End If
            curItem.Dirty = False
        Next
    End Sub

    Public Sub ScrubTouchedItems()
        Dim curItem As GCATrait
        For Each curItem In Items
            curItem.Touched = False
        Next
    End Sub

    ''' <summary>
    ''' Only the character-level flag is reset here; trait Dirty and Touched flags are left as they
    ''' are.
    ''' </summary>
    Public Sub ClearDirtyFlag()
        pDirty = False
    End Sub

    ''' <summary>
    ''' The key is Caption followed directly by Text, so Caption "Warning" with Text "Low ST" gives
    ''' "WarningLow ST". A missing key throws in Remove, and the exception is caught and reported at
    ''' red priority.
    ''' </summary>
    Public Sub RemoveMessage(ByVal MessageItem As Message)
        Try
            Messages.Remove(MessageItem.Caption & MessageItem.Text)
        Catch ex As Exception
            Notify("Unable to remove message: " & MessageItem.Caption & ": " & MessageItem.Text, Priority.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the owner's comma-separated "pkids" list into real children. Each field is trimmed and
    ''' prefixed with "k" to form a key into Items, so "12, 15" gives "k12" and "k15". An owner with
    ''' no pkids tag returns Nothing at once and nothing changes.
    ''' </summary>
    Public Function ConvertTemplateToParent(ByVal Owner As GCATrait) As GCATrait
        Dim Kids As SortedTraitCollection
        Dim tmpKey As String
        Dim curItem As GCATrait
        Dim DisabledItems As Collection
        Dim i As Integer
        Dim result As GCATrait
        Dim numFields As Integer
        Dim tmpParse As New Parser

        result = Nothing
        Kids = New SortedTraitCollection

        If Owner.TagItem("pkids") = "" Then
            Return Nothing
        End If

        WorkPrint("Converting the template or metatrait '" & Owner.DisplayName & "' to a parent with children...", Priority.None)
        WorkPrint(Indent(1) & "Gathing children...", Priority.None)
        tmpParse.ParseWithMatching(Owner.TagItem("pkids"), ",", ParserMatch.None)
        numFields = tmpParse.NumFields
        For i = 1 To numFields
            tmpKey = "k" & Trim(tmpParse.Field(i))
            ' An empty field yields just "k" and is skipped, and keys not present in Items are
            ' ignored.
            If tmpKey <> "k" AndAlso Items.Contains(tmpKey) Then
                curItem = Items(tmpKey)
                Kids.Add(curItem)
            End If
        Next

        ' A kid counts as disabled when its "disabledfrom" tag is non-empty.
        DisabledItems = New Collection
        For Each curItem In Kids
            If curItem.TagItem("disabledfrom") <> "" Then
                DisabledItems.Add(curItem)
            End If
        Next

        ' When any kid is disabled, EnableItem runs on every kid, not only the disabled ones. The
        ' disabled kids are then dropped from Kids so they do not become children.
        If DisabledItems.Count > 0 Then
            WorkPrint(Indent(1) & "Reversing disabling of any disabled components...", Priority.None)
            For Each curItem In Kids
                EnableItem(curItem)
            Next
            WorkPrint(Indent(1) & "Removing opposing disabled components...", Priority.None)
            For Each curItem In DisabledItems
                Kids.Remove(curItem.CollectionKey)
            Next
        End If

        WorkPrint(Indent(1) & "Converting component owner to parent...", Priority.None)
        ' The owner loses its component tags and is marked as a parent before any kids are
        ' attached.
        Owner.DeleteTag("pkids")
        Owner.DeleteTag("owns")
        Owner.DeleteTag("locks")
        Owner.DeleteTag("hides")
        Owner.TagItem("isparent") = "yes"

        WorkPrint(Indent(1) & "Removing component features from components...", Priority.None)
        ' Component tags are removed from each kid, its list is flagged for refresh, and it is
        ' pushed onto the recalc stack.
        For Each curItem In Kids
            curItem.DeleteTag("keep")
            curItem.DeleteTag("hide")
            curItem.DeleteTag("owned")
            curItem.DeleteTag("locked")
            RefreshList(curItem.ItemType) = True
            PushRecalcStack(curItem)
        Next
        RefreshList(Owner.ItemType) = True

        WorkPrint(Indent(1) & "Adding former components back to parent as children...", Priority.None)
        ' Kids are attached only after their component tags are gone.
        For Each curItem In Kids
            Owner.AddChild(curItem)
        Next

        WorkPrint("... Done!", Priority.None)
        Notify("The template or metatrait '" & Owner.DisplayName & "' has been converted to a parent with children.", Priority.None)
        ' ItemsChanged is raised once, after all kids are attached.
        RaiseEvent ItemsChanged(Me)
        Return result
    End Function

    ''' <summary>
    ''' Deletes a fixed set of tags from the trait. The numbered select tags are removed from
    ''' select1 upward and removal stops at the first missing number. With select1, select2 and
    ''' select4 present, select4 survives, and select99 is the highest ever removed.
    ''' </summary>
    Public Sub RemoveSystemTraitTags(ByVal newItem As GCATrait)
        Dim i As Integer
        newItem.DeleteTag("x")
        newItem.DeleteTag("initmods")
        newItem.DeleteTag("init")
        newItem.DeleteTag("triggers")
        For i = 1 To 99
            If newItem.TagDict_ContainsTag("select" & i) Then
                newItem.DeleteTag("select" & i)
            Else
                Exit For
            End If
        Next i
        newItem.DeleteTag("addmods")
        newItem.DeleteTag("adds")
        newItem.DeleteTag("creates")
        newItem.DeleteTag("bodytype")
        newItem.DeleteTag("charheight")
        newItem.DeleteTag("charweight")
        newItem.DeleteTag("childof")
        newItem.DeleteTag("mergetags")
        newItem.DeleteTag("parentof")
        newItem.DeleteTag("race")
        newItem.DeleteTag("removemods")
        newItem.DeleteTag("removes")
        newItem.DeleteTag("removesbytag")
        newItem.DeleteTag("replacetags")
        newItem.DeleteTag("sets")
        newItem.DeleteTag("invisible")
        newItem.DeleteTag("displayname")
        newItem.DeleteTag("links")
    End Sub

    ''' <summary>
    ''' Copies the loadout's armor and shield assignments onto its traits and its body onto
    ''' DefaultBody. Only possible armor items that the loadout contains, directly or through a
    ''' parent, are changed. The "aa" tag is set to "1" when the item is in ArmorItems and removed
    ''' otherwise. "shieldarc" takes the loadout's arc value when the item is a shield and is
    ''' removed otherwise.
    ''' </summary>
    Public Sub SaveThisLoadoutAsAllUnassignedItems(ByVal CurrentLoadout As LoadOut)
        Dim PossibleItems As Collection
        Dim CurItem As GCATrait
        Dim i As Integer
        PossibleItems = CurrentLoadout.AllPossibleArmorItems
        For i = 1 To PossibleItems.Count
            CurItem = PossibleItems.Item(i)
            If CurrentLoadout.ContainsItemOrParent(CurItem) Then
                If CurrentLoadout.ArmorItems.Contains(CurItem.CollectionKey) Then
                    CurItem.TagItem("aa") = "1"
                Else
                    CurItem.DeleteTag("aa")
                End If
                If CurrentLoadout.ShieldItems.Contains(CurItem.CollectionKey) Then
                    CurItem.TagItem("shieldarc") = CurrentLoadout.ShieldArcs(CurItem.CollectionKey).ToString
                Else
                    CurItem.DeleteTag("shieldarc")
                End If
            End If
        Next
        ' The loadout body is copied into the character's default body after all tags are updated.
        CurrentLoadout.Body.CopyTo(DefaultBody)
    End Sub

    ''' <summary>
    ''' Event handler signatures for character events. ItemsChangedEventHandler matches the
    ''' ItemsChanged event raised at the end of ConvertTemplateToParent.
    ''' </summary>
    Public Delegate Sub BuildComboEventHandler(ByVal sender As GCACharacter, ByVal ComboItem As GCATrait)
    Public Delegate Sub BuildItemEventHandler(ByVal sender As GCACharacter, ByVal BuildItem As GCATrait)
    Public Delegate Sub ConfirmationNeededEventHandler(ByVal sender As GCACharacter, ByVal FormOptions As DialogOptions_Confirm)
    Public Delegate Sub DuplicateItemAddedEventHandler(ByVal sender As GCACharacter, ByVal IDKey As Long)
    Public Delegate Sub EditItemEventHandler(ByVal sender As GCACharacter, ByVal EditItem As GCATrait)
    Public Delegate Sub ItemChoiceNeededEventHandler(ByVal sender As GCACharacter, ByVal FormOptions As DialogOptions_Choose)
    Public Delegate Sub ItemsChangedEventHandler(ByVal sender As GCACharacter)
    Public Delegate Sub MessageEventHandler(ByVal sender As GCACharacter, ByVal Message As String, ByVal Prompt As String)
    Public Delegate Sub MultiChoiceNeededEventHandler(ByVal sender As GCACharacter, ByVal FormOptions As DialogOptions_Choose)
    Public Delegate Sub RefreshDisplayEventHandler(ByVal sender As GCACharacter)
    Public Delegate Sub SelectXNeededEventHandler(ByVal sender As GCACharacter, ByVal FormOptions As DialogOptions_Select)
    Public Delegate Sub StillNeededItemsEventHandler(ByVal sender As GCACharacter, ByVal FormOptions As DialogOptions_StillNeeded)
    Public Delegate Sub ValidationEventHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
End Class

''' <summary>
''' Serializable options for a file request. Canceled starts True through both the initializer and
''' the constructor, so a request counts as canceled until a handler sets it False and supplies
''' FileName, which starts empty.
''' </summary>
<Serializable()>
Public Class FileNeededOptions
    Public Sub New()
        Canceled = True
    End Sub
    Public Property FileName As String = ""
    Public Property Canceled As Boolean = True
End Class
