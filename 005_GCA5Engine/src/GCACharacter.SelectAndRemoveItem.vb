' Runs the interactive selection and deletion steps for character items. HandleSelect reads a
' select tag's options (points and item-count limits, candidate lists, recommendations, explainer
' text) and builds a DialogOptions_Select. It records that dialog in the item's
' HistoricalSelectOptions and raises SelectXNeeded, then either rolls back the picks or finalizes
' them with tags and owner links. HandleSelectSpecialVariables uses those recorded dialogs to fill
' %...% tokens in later expressions. HandleSets forces values and adds mods on items already on
' the character. RemoveItem drains a last-in-first-out key stack fed by PushDeleteItem and
' PopDeleteItem, unlinking each item from parents, owners and loadouts before dropping it and
' recalculating.
Option Strict Off
Option Explicit On


Imports System.Collections
Imports System.Text
Imports System.Speech.Synthesis

Partial Public Class GCACharacter
    Implements ITaggedObject

#Region "Public Events"

#End Region 'Public Events

#Region "Member Variables"

#End Region 'Member Variables


#Region "Public Properties"


#End Region 'Public Properties

#Region "Public Methods"

    ''' <summary>
    ''' The result is True when HandleSelectXDirectives has already processed the tag, or when the
    ''' user cancels the dialog. It is False when the conditional option solves to 0, and also after
    ''' a normal completed selection, because the value from HandleSelectXDirectives is never
    ''' changed afterwards. CurSelectNumber is read only for the default name and the caption.
    ''' </summary>
    Public Function HandleSelect(ByVal WorkItem As GCATrait, ByRef CurSelectNumber As Integer, ByRef NewItemsAdded As SortedTraitCollection, ByRef NewExistingItems As SortedTraitCollection, ByVal MaxSelectCount As Integer, ByVal TagText As String) As Boolean
        'takes 
        '  name='parametername',
        '  conditional='solver condition - now for limited need',
        '  tagwith='list to append to new tag - evaluated if contains %'
        ' itemswanted a number: this many items wanted, 1 if not specified
        ' itemswanted types:
        '   <# - number of items in our pick
        '   =# - yeah, I know I put this in twice: # of items added is exactly equal to this
        '   >#  Require at least this many for our character
        'pointswanted - points we want from these picks - default ANY
        'pointswanted types:
        '  All of the above, but based on points
        Dim Working As Integer
        Dim ListIndex As Integer
        Dim ListString As String
        Dim ListPrefix As String
        Dim WorkElements() As String
        Dim a As Integer
        Dim UptoItemCount As Integer        'support for ITEMswanted maximum, as opposed to #rating setting for an item
        Dim SelectContainer As DialogOptions_Select
        Dim SelectQuestionNum As String
        Dim ListIsType As Integer           'list returns a particular type, specified by this
        Dim SelectIsMultiType As Boolean    'flag set if MultiType is allowed for this selection
        Dim CurrentList As SystemTrait
        Dim ListNeeded As String            'name of the last list returned
        Dim TagNameKey As Microsoft.VisualBasic.Collection        'collection of tagnames processed
        Dim rString() As String             ' results from the base LT.ParseString function
        Dim NameParts() As String           ' for handling inside nameparts
        Dim AfterProcessString() As String  'the tag we process after we get all of our basic selects
        Dim PointsMinimum As Double
        Dim PointsMaximum As Double
        Dim CollectionKeyString As String
        Dim WorkFunction As GCATrait
        Dim HandleTransformAndGeturn As Boolean
        Dim SelectName As String
        Dim SelectMaximum As String
        Dim SelectMinimum As String
        Dim Tok() As String
        '%NAME% - keyword if we must use it
        Dim NameMatch As String
        Dim LenToMatch As Integer
        Dim AppendedText As String
        Dim importstring As String
        Dim ExplainerText As String = ""
        Dim tValue As String
        Dim LibrarySearchExt As Integer
        Dim WTC As String
        Dim tfield As String
        Dim NewTagList As String
        Dim TokenLength As Integer
        Dim TokenPosition As Integer
        Dim AdjustString As String
        Dim Key As String
        Dim ExistingItem As GCATrait
        Dim tmac As Integer
        Dim tmaxc As Integer
        Dim MT As Integer
        Dim SX As DialogOptions_Select
        Dim AST As SortedSystemTraitCollection
        Dim idname As String
        Dim AppendListContents As String
        Dim iID As Long
        Dim OutName As String
        Dim SQS As System.Text.StringBuilder
        Dim NewParts() As String
        Dim SC As String
        Dim SD As String
        Dim SP As String
        Dim ExtTag As String
        Dim SpecialVariables() As String
        Dim CreateListProcessor As Microsoft.VisualBasic.Collection
        Dim RecommendedName As String
        Dim T() As String
        Dim Msg As String
        Dim TestExpression As String

        HandleSelect = False

        idname = ""
        ' The select number as text is the default name. A name= option replaces it, and the
        ' result becomes SX.SelectName, the prefix that HandleSelectSpecialVariables matches in
        ' later selects.
        SelectQuestionNum = CurSelectNumber.ToString.Trim
        AST = New SortedSystemTraitCollection
        CreateListProcessor = New Microsoft.VisualBasic.Collection
        tmac = 0
        tmaxc = 0
        PointsMaximum = 0
        PointsMinimum = 0
        ' Two slots are used, and only slot 1 is preset, to the %AddedItemsList% token, before the
        ' array goes to HandleSelectXDirectives.
        rString = New String(1) {}
        rString(1) = "%AddedItemsList%"

        importstring = ""
        HandleSelect = HandleSelectXDirectives(TagText, importstring, rString)


        ' The directive handler consumed the tag, so no dialog is built and True is returned.
        If HandleSelect = True Then
            Exit Function
        End If

        NameParts = New String(0) {}
        NewParts = New String(0) {}
        ' Splits the tag into parallel arrays of option names and option values; both are read
        ' from index 1.
        ModHelperFunctions.ReturnTagItems(TagText, NameParts, NewParts)

        WorkElements = New String(0) {}

        AfterProcessString = New String(0) {}
        CollectionKeyString = ""

        ' Options are handled in tag order. A later pointswanted or itemswanted overrides the
        ' limits set by an earlier one, while every list option adds more entries to AST.
        For Working = 1 To UBound(NameParts)

            Select Case LCase(NameParts(Working))
                Case "name"
                    SelectQuestionNum = NewParts(Working)
                Case "conditional"
                    WTC = NewParts(Working)
                    WTC = HandleSelectSpecialVariables(WorkItem, WTC)

                    ' A conditional that solves to 0 ends the call before any dialog is raised or
                    ' recorded in the history, so the caller gets False.
                    If Solver(WTC, WorkItem) = 0 Then
                        '  cannot allow this selection, for rString, exit as though we already handled
                        Exit Function 'will return false for HandleSelect
                    End If
                Case "tagwith"
                    CollectionKeyString = NewParts(Working)
                Case "text"
                    ExplainerText = NewParts(Working)
                    ExplainerText = HandleSelectSpecialVariables(WorkItem, ExplainerText)
                    RemoveQuotes(ExplainerText)
                    PMarkToCRLF(ExplainerText)
                Case "multitype", "mixedtype" 'handle multitype option
                    ' Either the word yes or any nonzero number turns multitype on; anything else
                    ' leaves it False.
                    If LCase(NewParts(Working)) = "yes" OrElse Val(NewParts(Working)) <> 0 Then
                        SelectIsMultiType = True
                    End If
                Case "pointswanted" 'total of any point-based object must come between min and max, if available
                    'Minumum, Maximum, Exactly
                    tValue = NewParts(Working)
                    tValue = HandleSelectSpecialVariables(WorkItem, tValue)
                    WorkElements = New String(0) {}
                    WorkElements = ParseArray(tValue, ",", ParserMatch.BracesParensQuotes)
                    ' Each comma part sets a limit. "exactly" and "atleast" are 7 characters, so
                    ' Mid from 8 starts right after the keyword, and "upto" is 4, so Mid from 5.
                    ' For example, "atleast 10, upto 20" gives PointsMinimum 10 and PointsMaximum
                    ' 20. A bare expression such as "15" sets both to 15.
                    For a = 1 To UBound(WorkElements)
                        importstring = WorkElements(a)
                        If importstring.ToLower.StartsWith("exactly") Then
                            importstring = Mid(importstring, 8).Trim
                            PointsMinimum = Solver(importstring, WorkItem)
                            PointsMaximum = PointsMinimum

                        ElseIf importstring.ToLower.StartsWith("atleast") Then
                            importstring = Mid(importstring, 8).Trim
                            PointsMinimum = Solver(importstring, WorkItem)
                        ElseIf importstring.ToLower.StartsWith("upto") Then
                            importstring = Mid(importstring, 5).Trim
                            PointsMaximum = Solver(importstring, WorkItem)
                        Else
                            PointsMinimum = Solver(importstring, WorkItem)
                            PointsMaximum = PointsMinimum
                        End If
                    Next a

                Case "itemswanted", "numberwanted"
                    tValue = NewParts(Working)
                    tValue = HandleSelectSpecialVariables(WorkItem, tValue)
                    WorkElements = New String(0) {}
                    WorkElements = ParseArray(tValue, ",", ParserMatch.BracesParensQuotes)
                    ' This uses the same keyword scheme as pointswanted, but CInt rounds each
                    ' solved value to a whole count. "upto 3" alone gives tmac 0 and tmaxc 3.
                    For a = 1 To UBound(WorkElements)
                        importstring = WorkElements(a)
                        If importstring.ToLower.StartsWith("exactly") Then
                            importstring = Mid(importstring, 8).Trim
                            tmac = CInt(Solver(importstring, WorkItem))
                            tmaxc = tmac

                        ElseIf importstring.ToLower.StartsWith("atleast") Then
                            importstring = Mid(importstring, 8).Trim
                            tmac = CInt(Solver(importstring, WorkItem))
                        ElseIf importstring.ToLower.StartsWith("upto") Then
                            importstring = Mid(importstring, 5).Trim
                            tmaxc = CInt(Solver(importstring, WorkItem))
                        Else
                            tmac = CInt(Solver(importstring, WorkItem))
                            tmaxc = tmac
                        End If
                    Next a

                Case "recommend", "recommended"
                    Dim Rec() As String
                    Rec = New String(0) {}
                    Rec = ParseArray(NewParts(Working), ",", ParserMatch.BracesParensQuotes)
                    For ListIndex = 1 To UBound(Rec)
                        Msg = Rec(ListIndex)
                        RemoveQuotes(Msg)
                        RemoveBraces(Msg)
                        If Msg = "" Then
                        Else
                            If CreateListProcessor.Contains(Msg.ToLower) Then
                            Else
                                CreateListProcessor.Add(Msg, Msg.ToLower)
                            End If
                        End If
                    Next ListIndex
                Case "list"
                    Dim List() As String
                    List = New String(0) {}

                    List = ParseArray(NewParts(Working), ",", ParserMatch.BracesParensQuotes)
                    For ListIndex = 1 To UBound(List)
                        Msg = List(ListIndex)
                        If Msg = "" Then
                        Else
                            TestExpression = ""
                            ' A trailing #codes(...) holds per-entry limits. "#codes(" is 7
                            ' characters, so a+7 starts right after the open paren, and Msg keeps
                            ' only the text before it.
                            a = InStr(LCase(Msg), "#codes(")
                            If a > 0 Then
                                TestExpression = Trim(Mid(Msg, a + 7))
                                Msg = Trim(Left(Msg, a - 1))
                                a = PMatch2(TestExpression, MatchContainers.BracesParensQuotes)
                                ' The position from PMatch2 marks where the contents end, and Left
                                ' keeps everything before that point as the codes list.
                                TestExpression = Trim(Left(TestExpression, a - 1))
                            End If

                            Dim TestStrings() As String
                            TestStrings = New String(0) {}

                            SelectMaximum = ""
                            SelectMinimum = ""
                            If TestExpression <> "" Then
                                TestStrings = ParseArray(TestExpression, ",", ParserMatch.BracesParensQuotes)
                                For a = 1 To UBound(TestStrings)
                                    Tok = New String(0) {}
                                    Tok = ParseArray(TestStrings(a), " ", ParserMatch.BracesParensQuotes)
                                    Select Case LCase(Tok(1))
                                        Case "upto"
                                            SelectMaximum = Tok(2)
                                        Case "downto"
                                            SelectMinimum = Tok(2)
                                    End Select
                                Next
                            End If
                            RemoveQuotes(Msg)
                            RemoveBraces(Msg)
                            ' "#newitem(" is 9 characters. This branch builds a list entry from
                            ' inline tag text instead of looking up an existing item. The first
                            ' value's prefix gives the item type, and a fresh library key becomes
                            ' its IDKey.
                            If LCase(Left(Msg, 9)) = "#newitem(" Then
                                Dim NewItemTok() As String
                                Dim NewItemTok2() As String
                                NewItemTok = New String(0) {}
                                NewItemTok2 = New String(0) {}
                                ReturnTagItems(Msg, NewItemTok, NewItemTok2)
                                SepNameAndPrefix(NewItemTok2(1), idname, Msg)
                                ListIsType = ReturnListForPrefix(idname)
                                ' A prefix that maps to no list type (0 or less) drops the entry.
                                ' The drop is reported only when verbose template processing is
                                ' on.
                                If ListIsType > 0 Then
                                    Select Case ListIsType
                                        Case ItemTypes.Skill, ItemTypes.Technique
                                            Msg = MyLibrary.ReturnSkillTagList(Msg)
                                        Case ItemTypes.Equipment
                                            Msg = MyLibrary.ReturnEquipmentTagList(Msg)
                                        Case Else
                                            Msg = MyLibrary.ReturnAdTagList(Msg)
                                    End Select
                                    CurrentList = New SystemTrait
                                    CurrentList.IDKey = MyLibrary.NewKey
                                    CurrentList.Owner = MyLibrary
                                    CurrentList.NewTagList(Msg, "")
                                    CurrentList.ItemType = ListIsType
                                    ' Display cost is computed for every entry, and display weight
                                    ' only for equipment, from the freshly set tag list.
                                    CurrentList.ListDisplayCost = ReturnListDisplayCost(CurrentList)
                                    If CurrentList.ItemType = ItemTypes.Equipment Then
                                        CurrentList.ListDisplayWeight = ModHelperFunctions.ReturnListDisplayWeight(CurrentList)
                                    End If
                                    AST.Add(CurrentList)
                                    If SelectMaximum <> "" Then CurrentList.TagItem("control_upto") = SelectMaximum
                                    If SelectMinimum <> "" Then CurrentList.TagItem("control_downto") = SelectMinimum
                                Else
                                    If EngineConfig.VerboseTemplateProcessing = True Then Notify("Select: Error: Invalid #newitem: Missing or Unknown Item Type Identifier Prefix (AD:, SK:, etc.): ", Priority.Red)
                                    If EngineConfig.VerboseTemplateProcessing = True Then Notify(ModHelperFunctions.Indent(1) & Msg, Priority.Blue)
                                End If
                            Else
                                ' For plain names, the library is searched first. If the name is
                                ' not there, the character's own items are searched.
                                ModHelperFunctions.SepNameAndPrefix(Msg, idname, Msg)
                                ListIsType = ModHelperFunctions.ReturnListForPrefix(idname)
                                Msg = Trim(Msg)
                                If Not Msg = "" Then
                                    a = MyLibrary.ItemPositionByNameAndExt(Msg, ListIsType, 0)
                                    If a > 0 Then


                                        CurrentList = New SystemTrait
                                        ' A library match keeps the library item's IDKey and
                                        ' copies its tag list and type.
                                        CurrentList.IDKey = MyLibrary.Items.Item(a).IDKey
                                        CurrentList.Owner = MyLibrary
                                        CurrentList.ItemType = MyLibrary.Items.Item(a).ItemType
                                        CurrentList.NewTagList(MyLibrary.Items.Item(a).TagList, "")
                                        CurrentList.ListDisplayCost = ReturnListDisplayCost(CurrentList)
                                        If CurrentList.ItemType = ItemTypes.Equipment Then
                                            CurrentList.ListDisplayWeight = ModHelperFunctions.ReturnListDisplayWeight(CurrentList)
                                        End If
                                        ' A prefix that means everything is narrowed to the found
                                        ' item's type, so SX.ListNum gets a concrete type when
                                        ' this is the last entry.
                                        If ListIsType = ItemTypes.everything Then ListIsType = CurrentList.ItemType
                                        AST.Add(CurrentList)
                                        If SelectMaximum = "" Then
                                        Else
                                            CurrentList.TagItem("control_upto") = SelectMaximum
                                        End If
                                        If SelectMinimum = "" Then
                                        Else
                                            CurrentList.TagItem("control_downto") = SelectMinimum
                                        End If
                                    Else
                                        If EngineConfig.VerboseTemplateProcessing = True Then Notify("Select: Alert: Didn't find item: " & idname & ":" & Msg & " in the Library; checking the character.", Priority.Blue)
                                        ' Fallback: the character's item is turned into a new
                                        ' library-owned trait. Its full name plus its saved tag
                                        ' list is rebuilt through the library routine for the
                                        ' requested type, under a new library key.
                                        a = ItemPositionByNameAndExt(Msg, ListIsType, 0)
                                        If a > 0 Then


                                            CurrentList = New SystemTrait
                                            CurrentList.IDKey = MyLibrary.NewKey
                                            CurrentList.Owner = MyLibrary
                                            Msg = Items.Item(a).FullName & Items.Item(a).TagListForSavingAsSystemItem(False)
                                            Select Case ListIsType
                                                Case ItemTypes.Skill, ItemTypes.Technique

                                                    Msg = MyLibrary.ReturnSkillTagList(Msg)
                                                Case ItemTypes.Equipment

                                                    Msg = MyLibrary.ReturnEquipmentTagList(Msg)
                                                Case Else
                                                    ' these are advantages and can come into anything with some part of their name with no prefix
                                                    Msg = MyLibrary.ReturnAdTagList(Msg)


                                            End Select
                                            CurrentList.NewTagList(Msg, "")
                                            CurrentList.ItemType = ListIsType
                                            CurrentList.ListDisplayCost = ReturnListDisplayCost(CurrentList)
                                            If CurrentList.ItemType = ItemTypes.Equipment Then
                                                CurrentList.ListDisplayWeight = ModHelperFunctions.ReturnListDisplayWeight(CurrentList)
                                            End If

                                            AST.Add(CurrentList)
                                            If SelectMaximum = "" Then
                                            Else
                                                CurrentList.TagItem("control_upto") = SelectMaximum
                                            End If
                                            If SelectMinimum = "" Then
                                            Else
                                                CurrentList.TagItem("control_downto") = SelectMinimum
                                            End If
                                        Else
                                            If EngineConfig.VerboseTemplateProcessing = True Then Notify("Select: Alert: Didn't find item: " & idname & ":" & Msg, Priority.None)
                                        End If
                                    End If
                                Else
                                    If EngineConfig.VerboseTemplateProcessing = True Then Notify("Select: Alert: Didn't find item: " & idname & ":" & Msg, Priority.None)
                                End If
                            End If
                        End If
                    Next ListIndex
            End Select
        Next Working
        If CreateListProcessor.Count > 0 Then
            ' Any list entry whose type matches a recommended name's prefix type, and whose full
            ' name matches case-insensitively, is flagged 1 for the dialog. Recommendations
            ' without a name part are skipped.
            For Each CurrentList In AST


                For Each RecommendedName In CreateListProcessor
                    idname = ""
                    Msg = ""
                    SepNameAndPrefix(RecommendedName, idname, Msg)
                    If Msg <> "" Then
                        ListIsType = ReturnListForPrefix(idname)
                        If ListIsType = CurrentList.ItemType AndAlso CurrentList.FullName.ToLower = Msg.ToLower Then
                            CurrentList.Flag = 1
                        End If
                    End If
                Next RecommendedName
            Next CurrentList
        End If
        ' With no itemswanted given, or one that solved to 0 for both bounds, the select defaults
        ' to exactly one item.
        If tmac = 0 And tmaxc = 0 Then
            tmac = 1
            tmaxc = 1
        End If

        SX = New DialogOptions_Select

        SX.MinNumber = tmac
        SX.MaxNumber = tmaxc
        SX.MinCost = PointsMinimum
        SX.MaxCost = PointsMaximum
        SX.MultiType = SelectIsMultiType
        ' ListIsType holds whatever the last processed list entry left in it, not a value merged
        ' across all entries.
        SX.ListNum = ListIsType
        SX.ListItems = AST
        SX.CurrentCharacter = Me
        ' For example, select 2 of 5 gives the caption "Dialog 2 of 5".
        SX.DialogNumberCaption = "Dialog " & CurSelectNumber & " of " & MaxSelectCount
        If ExplainerText <> "" Then
            SX.FormExplainer = ExplainerText
        End If

        SX.SelectName = SelectQuestionNum
        ' The dialog is recorded before the event is raised, so its spent and unused counts are
        ' available to later HandleSelectSpecialVariables calls on this item.
        WorkItem.HistoricalSelectOptions.Add(SX)
        ' The handler's results are read from SX after the event returns: WasCanceled, ItemsAdded
        ' and ExistingItemsAdded.
        RaiseEvent SelectXNeeded(Me, SX)


        If CreateListProcessor.Count > 0 Then
            For Each CurrentList In AST

                ' Recommendation flags are cleared after the dialog, so they do not carry over to
                ' any later use of these list entries.
                CurrentList.Flag = 0
            Next
        End If


        NewItemsAdded = SX.ItemsAdded
        NewExistingItems = SX.ExistingItemsAdded

        ' Cancel rolls everything back. Items that already existed are first taken out of the
        ' new-items list, so the deletion loop below leaves them on the character. Each one gets
        ' its score restored from its waslevel tag (Val of an empty tag gives 0) and its temporary
        ' tags removed. Every remaining new item is then deleted, and both ByRef outputs are
        ' replaced with empty collections.
        If SX.WasCanceled Then
            HandleSelect = True
            For Each WorkFunction In NewExistingItems
                'this removes it from the new list
                NewItemsAdded.Remove(WorkFunction.CollectionKey)
                WorkFunction.DeleteTag("control_upto")
                WorkFunction.DeleteTag("control_downto")
                importstring = WorkFunction.TagItem("waslevel")
                Working = WorkFunction.SetScoreTo(Val(importstring))

                WorkFunction.DeleteTag("waspoints")
                WorkFunction.DeleteTag("waslevel")
            Next
            For Each WorkFunction In NewItemsAdded
                RemoveItem(WorkFunction.CollectionKey)
            Next
            NewItemsAdded = New SortedTraitCollection
            NewExistingItems = New SortedTraitCollection
        Else
            ' On acceptance, each new item loses the temporary control and was* tags, and the
            ' tagwith text, if any, is appended to its tag list.
            For Each WorkFunction In NewItemsAdded
                WorkFunction.DeleteTag("control_upto")
                WorkFunction.DeleteTag("control_downto")

                'strip of special circumstance points added tags
                WorkFunction.DeleteTag("waspoints")
                WorkFunction.DeleteTag("waslevel")
                If CollectionKeyString <> "" Then
                    WorkFunction.AppendToTagList(CollectionKeyString)
                End If

                ' When the selecting item has an owns tag, each pick is linked to it. The pick's
                ' keep tag holds the owner's IDKey, the owner's pkids list gains the pick's IDKey,
                ' and owned=yes is set. RemoveItem later follows these links.
                If WorkItem.TagItem("owns") = "" Then
                Else
                    WorkFunction.TagItem("keep") = WorkItem.IDKey.ToString
                    ListString = WorkItem.TagItem("pkids")
                    InsertItemIntoList("" & WorkFunction.IDKey, ListString)
                    WorkItem.TagItem("pkids") = ListString
                    WorkFunction.TagItem("owned") = "yes"
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' For each earlier dialog on the item, tokens made from its SelectName plus a keyword are
    ''' replaced with that dialog's current numbers. For example, with SelectName "1" and 5 unspent
    ''' points, "%1unspentpoints%" becomes "5". The numberunused and numberused tokens are aliases
    ''' for unusedslots and usedslots. Items with no recorded dialogs get the expression back
    ''' unchanged.
    ''' </summary>
    Public Function HandleSelectSpecialVariables(ByVal WorkItem As GCATrait, ByVal Expression As String) As String

        Dim ReplaceText As String, WithText As String, WithText3 As String
        Dim SelectName As String

        ReplaceText = Expression
        For Each workoption As DialogOptions_Select In WorkItem.HistoricalSelectOptions
            SelectName = workoption.SelectName
            WithText = workoption.UnspentPoints.ToString()
            WithText3 = "%" & SelectName & "unspentpoints%"
            ReplaceAll(ReplaceText, WithText3, WithText)

            WithText3 = "%" & SelectName & "spentpoints%"
            WithText = workoption.SpentPoints.ToString
            ReplaceAll(ReplaceText, WithText3, WithText)

            WithText = workoption.UnusedSlots.ToString()
            WithText3 = "%" & SelectName & "unusedslots%"
            ReplaceAll(ReplaceText, WithText3, WithText)

            WithText = workoption.UsedSlots.ToString()
            WithText3 = "%" & SelectName & "usedslots%"
            ReplaceAll(ReplaceText, WithText3, WithText)

            WithText = workoption.UnusedSlots.ToString()
            WithText3 = "%" & SelectName & "numberunused%"
            ReplaceAll(ReplaceText, WithText3, WithText)

            WithText = workoption.UsedSlots.ToString()
            WithText3 = "%" & SelectName & "numberused%"
            ReplaceAll(ReplaceText, WithText3, WithText)
        Next
        Return ReplaceText
    End Function

    ''' <summary>
    ''' The sets tag is deleted before it is processed, so calling this again on the same item does
    ''' nothing. An empty tag returns at once.
    ''' </summary>
    Public Sub HandleSets(ByVal newItem As GCATrait)

        Dim importstring As String

        importstring = newItem.TagItem("sets")
        If importstring = "" Then Exit Sub
        newItem.DeleteTag("sets")

        HandleSets(newItem, importstring)
    End Sub

    ''' <summary>
    ''' Each comma part has the form PREFIX:Name=value with mods, where both the =value and the with
    ''' parts are optional. The part is split on " with " first, so an = inside the mods text does
    ''' not split the name. Only items already on the character are affected, and unmatched names
    ''' are skipped silently.
    ''' </summary>
    Public Sub HandleSets(ByVal newItem As GCATrait, ByVal TagText As String)

        Dim Whereat As Integer
        Dim locVal As Long
        Dim WorkItems() As String
        Dim ListPrefix As String
        Dim ListIsType As Integer
        Dim WorkString As String
        Dim WorkElements() As String
        Dim CashValue As String
        Dim ExistingCollectionKey As String
        Dim SelectedItem As Integer
        Dim i As String
        ListPrefix = ""


        WorkElements = New String(0) {}
        WorkElements = ParseArray(TagText, ",", ParserMatch.QuotesParens)

        ReDim WorkItems(UBound(WorkElements))
        For Whereat = 1 To UBound(WorkElements)
            WorkString = WorkElements(Whereat)

            WorkItems = New String(0) {}
            WorkItems = ParseArrayLong(WorkString, " with ", ParserMatch.QuotesParens)

            i = ""
            If UBound(WorkItems) > 1 Then
                WorkElements(Whereat) = WorkItems(1)
                i = WorkItems(2)
            End If
            CashValue = ""
            WorkItems = New String(0) {}
            ' What follows = becomes the forced value, and the element is cut down to the name
            ' part before quotes, braces and prefix are stripped.
            WorkItems = ParseArray(WorkElements(Whereat), "=", ParserMatch.QuotesParens)
            If UBound(WorkItems) > 1 Then
                CashValue = WorkItems(2)
                WorkElements(Whereat) = WorkItems(1)
            End If
            RemoveQuotes(WorkElements(Whereat))
            RemoveBraces(WorkElements(Whereat))
            ModHelperFunctions.SepNameAndPrefix(WorkElements(Whereat), ListPrefix, WorkElements(Whereat))
            ListIsType = ModHelperFunctions.ReturnListForPrefix(ListPrefix)

            SelectedItem = ItemPositionByNameAndExt(WorkElements(Whereat), ListIsType, 0)
            If SelectedItem > 0 Then
                locVal = Items.Item(SelectedItem).IDKey
                ExistingCollectionKey = Items.Item(SelectedItem).CollectionKey
            Else
                locVal = 0
                ExistingCollectionKey = ""
            End If

            ' A value ending in "pts" has that suffix removed and is forced with the points mode.
            ' For example, "5pts" forces 5 with "points", while "12" forces 12 with an empty mode.
            ' The suffix test is case-sensitive.
            If (locVal > 0) Then
                'force value
                If CashValue <> "" Then
                    If Right(CashValue, 3) = "pts" Then
                        WorkString = Trim(Left(CashValue, Len(CashValue) - 3))
                        ForceExistingItemToValue(ExistingCollectionKey, WorkString, Items.Item(ExistingCollectionKey).FullName, 2, "points")
                    Else
                        ForceExistingItemToValue(ExistingCollectionKey, CashValue, Items.Item(ExistingCollectionKey).FullName, 2, "")
                    End If
                End If


            End If
            If locVal > 0 Then
                ' This receives the text after " with ", or an empty string when the part had
                ' none.
                AddModsFromAndList(i, Items.Item(ExistingCollectionKey))

            End If
        Next Whereat

    End Sub

    ''' <summary>
    ''' removes item and its children from the character and handles revesions and such
    ''' </summary>
    ''' <param name="CollectionKey"></param>
    ''' <remarks></remarks>
    Public Sub RemoveItem(ByVal CollectionKey As String)
        ' Each PushIndent is paired with the PopIndent at the end, so nested and recursive
        ' deletions indent their notices one more level.
        PushIndent()
        Dim CT As Microsoft.VisualBasic.Collection
        Dim Working As Integer
        Dim workitem As GCATrait
        Dim locVal As Long
        Dim FormerKey As Long
        Dim idkey As Long
        idkey = CLng(Mid(CollectionKey, 2))

        If Items.Contains(CollectionKey) = False Then
            Exit Sub
        End If
        Dim ParentCollectionKey As String, WorkProfile As String
        Dim CurrentLoadOut As LoadOut
        Dim GoOn As Microsoft.VisualBasic.Collection
        Dim WorkText As String
        Dim ChildWorkCount As Integer
        Dim ChildWorkIndex As IEnumerator

        CT = New Microsoft.VisualBasic.Collection

        ' The requested key seeds the shared delete stack. The loop then pops keys until
        ' PopDeleteItem returns an empty string, so children pushed during an iteration are
        ' deleted in later iterations of the same loop.
        PushDeleteItem(CollectionKey)
        Do
            CollectionKey = ""
            CollectionKey = PopDeleteItem()

            If CollectionKey = "" Then
                Exit Do
            End If
            workitem = Items.Item(CollectionKey)

            ' The deletion copy is saved before any unlinking, so it reflects the item as it stood
            ' before removal.
            SaveDeletionCopy(workitem)

            RemoveSubstitutions(workitem)
            LoadOuts.RemoveItemFromAllLoadouts(workitem)
            CurrentLoadOut = LoadOuts.UnassignedItemsAsLoadoutWithProtection(Me)
            Transforms.RemoveItemFromAllTransforms(workitem)
            'note - the items are not actually removed in these functions, no changes in their list of children are made
            RemoveBonusesFromOwner(workitem, True)
            RemoveTaboosFromOwner(workitem)
            RemoveModsFromOwner(workitem)
            'if from a parent, remove from parent. Set parent reference to "" if workitem gets processed on its own later, it no longer has a parent
            If Not workitem.ParentKey = "" Then
                ParentCollectionKey = workitem.ParentKey
                'parent lists need to be refreshed for correct cost display
                Items.Item(ParentCollectionKey).RemoveChild(CollectionKey)
                Items.Item(ParentCollectionKey).Calculate()
                Me.RefreshList(CInt(Items.Item(ParentCollectionKey).ItemType)) = True
                Me(CInt(Items.Item(ParentCollectionKey).ItemType)) = True
            End If


            ' if the workitem has children, pop them on the stack
            'keep flags as ""

            If workitem.Children.Count > 0 Then

                ' Children are queued for deletion and their ParentKey cleared. When they are
                ' popped they skip the parent block, because their parent is being removed anyway.
                For Working = 1 To workitem.Children.Count

                    PushDeleteItem(workitem.Children.Item(Working).CollectionKey)
                    ' don't keep flagging back to parent if this is the last time we do the parent
                    workitem.Children.Item(Working).ParentKey = ""
                Next Working
            End If
            ' Owned or disabled items point to their owner through the keep tag. The item's IDKey
            ' is removed from the owner's pkids list, and the owner is recorded in CT for
            ' recalculation after the loop. If the lookup leaves Items.ErrorCode at 5, this step
            ' is skipped.
            If Not workitem.TagItem("owned") = "" OrElse Not workitem.TagItem("disabled") = "" Then
                ParentCollectionKey = "k" & workitem.TagItem("keep")
                FormerKey = Items.Item(ParentCollectionKey).IDKey
                If Items.ErrorCode = 5 Then
                    ParentCollectionKey = ""

                Else
                    WorkProfile = Items.Item(ParentCollectionKey).TagItem("pkids")
                    RemoveItemFromList("" & workitem.IDKey, WorkProfile)
                    Items.Item(ParentCollectionKey).TagItem("pkids") = WorkProfile

                    CT.Add(ParentCollectionKey)
                    Me.RefreshList(CInt(Items.Item(ParentCollectionKey).ItemType)) = True
                    Me(CInt(Items.Item(ParentCollectionKey).ItemType)) = True
                End If
            End If

            ' An item with a pkids list owns other items. Those items are found by scanning for
            ' keep tags that point back at this key, and each is removed by a recursive call.
            WorkProfile = workitem.TagItem("pkids")
            If WorkProfile <> "" Then
                ' find children keyed to this one, pop on the collection
                GoOn = New Microsoft.VisualBasic.Collection
                ' Keys are collected first and removed afterwards, so Items is not changed while
                ' the index scan runs backward over it.
                For Working = Items.Count To 1 Step -1
                    WorkProfile = "k" & Items.Item(Working).TagItem("keep")
                    If WorkProfile = CollectionKey Then
                        GoOn.Add(Items.Item(Working).CollectionKey)
                    End If
                Next Working
                Dim varElem As Object
                For Each varElem In GoOn

                    WorkText = CStr(varElem)
                    ' The recursive call shares charDeleteItemKeys and loops until the stack is
                    ' empty. It therefore also processes keys still pending from this call, such
                    ' as the children pushed above.
                    RemoveItem(WorkText)
                Next

            End If
            HandleReversion(workitem.IDKey)
            CachedTokens.ClearTokensForItem(workitem)
            PushRecalcItems(workitem)


            ClearAffectsLinks(workitem)
            ' The type is read before removal, because it is needed to find the per-type
            ' collection and the list to refresh.
            Working = CInt(workitem.ItemType)
            Items.Remove(CollectionKey)
            ItemsByType.Item(Working).Remove(CollectionKey)
            Viewports.RemoveItemFromViewports(workitem)
            ' Recalculation of items queued by PushRecalcItems runs after the item has left Items
            ' and ItemsByType, so dependents no longer see it.
            TrickleRecalcItems()
            Me.RefreshList(Working) = True
            Me(Working) = True
        Loop
        ' ItemsChanged is raised once per call, after the whole cascade, not once for each deleted
        ' item.
        RaiseEvent ItemsChanged(Me)
        'handle the addbackitems
        For locVal = 1 To CT.Count
            Items.Item(CT.Item(locVal)).Calculate()
        Next locVal
        PopIndent()
    End Sub

    ''' <summary>
    ''' add an item to the list to delete from the character. Do not push an empty key
    ''' </summary>
    ''' <param name="CollectionKey"></param>
    ''' <remarks></remarks>
    Public Sub PushDeleteItem(ByVal CollectionKey As String)
        ' The key doubles as the Collection key, so a key already queued is ignored and no item is
        ' queued twice. An empty key would make PopDeleteItem return "" and stop the RemoveItem
        ' loop early.
        If charDeleteItemKeys.Contains(CollectionKey) Then
            Exit Sub
        End If
        charDeleteItemKeys.Add(CollectionKey, CollectionKey)
    End Sub

    ''' <summary>
    ''' Pop the last deleted item from the list for deletion from the character. Returns empty string if no elements.order "Last In, First Out"
    ''' </summary>
    ''' <remarks></remarks>
    Public Function PopDeleteItem() As String
        ' The last added key is taken by its 1-based position and removed, which gives
        ' last-in-first-out order. An empty stack returns "".
        Dim i As Integer, locstring As String
        i = charDeleteItemKeys.Count
        If i = 0 Then
            Return ""
        End If
        locstring = charDeleteItemKeys.Item(i)
        charDeleteItemKeys.Remove(i)
        Return locstring
    End Function

    Public Sub RemoveBonusesFromOwnerMods(ByVal BonusOwner As IModifiableObject)
        ' Depth-first: each mod's own bonuses are removed first, then the same is done for the
        ' mods attached to that mod.
        For working As Integer = 1 To BonusOwner.Mods.Count
            RemoveBonusesFromOwner(BonusOwner.Mods(working), True)
            RemoveBonusesFromOwnerMods(BonusOwner.Mods(working))
        Next
    End Sub

#End Region 'Public Methods

End Class
