' Resolves a choice directive in a character's text. The middle part lists options, either as a
' plain comma list or as tagged fields such as list, aliaslist, alt1list to alt9list, default,
' picksallowed, totalcost and method, while the left and right parts hold %name...% placeholders.
' DoChoiceMainPart parses the options into parallel 1-based arrays and builds ChooseListItem
' entries with optional costs and preselections. It then settles the selection from autoaccept, a
' stored response or the MultiChoiceNeeded event. Selected and unselected values fill the
' placeholders in leftpart plus rightpart, and True is returned only when the dialog is canceled.
Option Strict Off
Option Explicit On

Imports System.Xml.XPath
Imports System.Linq
Imports System.Security.Cryptography


Partial Public Class GCACharacter
    Implements ITaggedObject

    'Masterpart will be a tagged pair, parameters, and question format txt.   
    Public Function DoChoiceMainPart(ByRef leftpart As String, ByRef middlepart As String, ByRef rightpart As String, ByRef ReturnText As String) As Boolean
        ' Shared loop counter for the tag loop, item building and placeholder passes; each For
        ' reassigns it, so no value carries from one pass to the next.
        Dim i As Integer
        ' Each option array starts with one slot and is refilled 1-based by ReDim, leaving slot 0
        ' unused; a tag that never appears leaves UBound at 0, so the bounds checks when gathering
        ' selections add nothing for it.
        Dim OneArray() As String = New String(0) {}
        Dim AliasArray() As String = New String(0) {}
        Dim Alt1Array() As String = New String(0) {}
        Dim Alt2Array() As String = New String(0) {}
        Dim Alt3Array() As String = New String(0) {}
        Dim Alt4Array() As String = New String(0) {}
        Dim Alt5Array() As String = New String(0) {}
        Dim Alt6Array() As String = New String(0) {}
        Dim Alt7Array() As String = New String(0) {}
        Dim Alt8Array() As String = New String(0) {}
        Dim Alt9Array() As String = New String(0) {}
        ' One parser instance is reused for every split, so each ParseWithMatching call overwrites
        ' the fields of the previous one.
        Dim MyParser As New Parser
        ' Costs run parallel to OneArray by index; the array shrinks back to one slot when no
        ' entry carries a cost, which later keeps CostList and CostNotList empty.
        Dim CostArray() As Double = New Double(0) {}
        ' Set by a non-blank autoaccept tag; it bypasses both stored responses and the dialog
        ' event.
        Dim UseAutoAccept As Boolean = False
        Dim HasCost As Boolean
        Dim ResponseIndex As Integer
        Dim ListItems As Collection
        ' Item numbers to preselect, 1-based with slot 0 holding 0; later reused to hold the
        ' numbers read from a stored response.
        Dim DefaultArray() As Integer = New Integer(0) {}
        Dim SelectByNumberOrByCost As Integer = 1 ' 1 is by number, 2 is by cost, 3 is byboth

        Dim Title As String = ""
        Dim Explainer As String = ""
        Dim Name As String = ""
        Dim DefaultCount As Integer = 0
        ' Both pick limits start at 0; if picksallowed leaves them there they become 1 and 1
        ' below, so a plain choice allows exactly one pick.
        Dim MaxNum As Integer = 0
        Dim MinNum As Integer = 0
        ' Cost limits stay 0 unless totalcost sets them, and are passed to the dialog as they are.
        Dim MinCost As Double = 0
        Dim MaxCost As Double = 0

        ' Jan 31, 18. We got input along the lines of list="First(1,2,3), second(2,3,4),...," Blank at the end. The issue is that the code is splitting on any comma, not just ones 
        ' outside braces. So we need to do regular Parse on that, so the splitter honors the braces.

        If InStr(1, Trim(LCase(middlepart)), "list(") > 0 Then
            'We are now handling a more complex item, in which the middle part has a number of fields.
            'At the very least this means name and list. It may also inlude: 
            'title="Some Text"
            'text="Choose wisely"
            'alt1list="Some other text" alt2list="Yet more text"
            'picksallowed="atleast 1, upto 3"
            'name="Namename"
            'totalcost="upto 10"
            'method=bycost
            'default=1,3 = pre-chosen
            'autoaccept=yes - automatically accept current settings ' In future we might want a list of setting that need to be automatically accepted, so allow numbers to separate.
            Dim tarray() As String = New String(0) {}
            Dim varray() As String = New String(0) {}
            ' ReturnTagItems fills tarray and varray as parallel 1-based arrays of tag names and
            ' their values; names that match no case below are ignored.
            ReturnTagItems(middlepart, tarray, varray)
            For i = 1 To UBound(tarray)
                ' Tag names compare case-insensitively; a repeated tag is handled again and its
                ' later value replaces the earlier one.
                Select Case LCase(tarray(i))
                    Case "name"
                        ' The lowercased name builds every placeholder below, e.g. name=Weapon
                        ' gives %weapon%, %weapon1% and %weaponlist%.
                        Name = LCase(varray(i))
                    Case "title"
                        Title = varray(i)
                    Case "text"
                        Explainer = varray(i)
                    Case "list"
                        'Added CostArray to carry cost as well.
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)

                        Dim NumFields As Integer = MyParser.NumFields
                        ' All fields are copied out before the second pass because that pass
                        ' re-splits each entry with the same parser and would overwrite these
                        ' fields.
                        ReDim OneArray(NumFields)
                        ReDim CostArray(NumFields)
                        For j = 1 To NumFields
                            OneArray(j) = Trim(MyParser.Field(j))
                        Next
                        HasCost = False
                        For j = 1 To NumFields
                            'Sep 13, 18: add ability to have cost here, similar to ask.
                            MyParser.ParseWithMatching(OneArray(j), "=", ParserMatch.BracesParensQuotes)
                            OneArray(j) = Trim(MyParser.Field(1))
                            ' An entry wrapped in braces has only the braces stripped; otherwise
                            ' surrounding quotes and doubled quotes are removed.
                            If InBraces(OneArray(j)) Then
                                RemoveBraces(OneArray(j))
                            Else
                                RemoveQuotes(OneArray(j))
                                RemoveDoubledQuotes(OneArray(j))
                            End If

                            If MyParser.NumFields > 1 Then
                                 ' Val reads the leading number, so a non-numeric cost becomes 0
                                 ' but still marks the list as costed.
                                 CostArray(j) = Val(Trim(MyParser.Field(2)))
                                HasCost = True
                            End If
                        Next
                        ' With no cost anywhere the array drops to one slot, so later code treats
                        ' the list as cost-free.
                        If Not HasCost Then ReDim CostArray(0)

                    Case "aliaslist"
                        ' Aliases are split and unwrapped like list entries but take no cost; they
                        ' pair with list items by position, so an aliaslist shorter than list
                        ' leaves the later items without an alias.
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim AliasArray(NumFields)
                        For j = 1 To NumFields
                            AliasArray(j) = Trim(MyParser.Field(j))
                            If InBraces(AliasArray(j)) Then
                                RemoveBraces(AliasArray(j))
                            Else
                                RemoveQuotes(AliasArray(j))
                                RemoveDoubledQuotes(AliasArray(j))
                            End If
                        Next
                    ' Each altNlist case repeats the alias handling into its own array, which
                    ' pairs with list items by position.
                    Case "alt1list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt1Array(NumFields)
                        For j = 1 To NumFields
                            Alt1Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt1Array(j)) Then
                                RemoveBraces(Alt1Array(j))
                            Else
                                RemoveQuotes(Alt1Array(j))
                                RemoveDoubledQuotes(Alt1Array(j))
                            End If
                        Next
                    Case "alt2list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt2Array(NumFields)
                        For j = 1 To NumFields
                            Alt2Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt2Array(j)) Then
                                RemoveBraces(Alt2Array(j))
                            Else
                                RemoveQuotes(Alt2Array(j))
                                RemoveDoubledQuotes(Alt2Array(j))
                            End If
                        Next
                    Case "alt3list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt3Array(NumFields)
                        For j = 1 To NumFields
                            Alt3Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt3Array(j)) Then
                                RemoveBraces(Alt3Array(j))
                            Else
                                RemoveQuotes(Alt3Array(j))
                                RemoveDoubledQuotes(Alt3Array(j))
                            End If
                        Next
                    Case "alt4list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt4Array(NumFields)
                        For j = 1 To NumFields
                            Alt4Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt4Array(j)) Then
                                RemoveBraces(Alt4Array(j))
                            Else
                                RemoveQuotes(Alt4Array(j))
                                RemoveDoubledQuotes(Alt4Array(j))
                            End If
                        Next
                    Case "alt5list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt5Array(NumFields)
                        For j = 1 To NumFields
                            Alt5Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt5Array(j)) Then
                                RemoveBraces(Alt5Array(j))
                            Else
                                RemoveQuotes(Alt5Array(j))
                                RemoveDoubledQuotes(Alt5Array(j))
                            End If
                        Next
                    Case "alt6list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt6Array(NumFields)
                        For j = 1 To NumFields
                            Alt6Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt6Array(j)) Then
                                RemoveBraces(Alt6Array(j))
                            Else
                                RemoveQuotes(Alt6Array(j))
                                RemoveDoubledQuotes(Alt6Array(j))
                            End If
                        Next
                    Case "alt7list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt7Array(NumFields)
                        For j = 1 To NumFields
                            Alt7Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt7Array(j)) Then
                                RemoveBraces(Alt7Array(j))
                            Else
                                RemoveQuotes(Alt7Array(j))
                                RemoveDoubledQuotes(Alt7Array(j))
                            End If
                        Next
                    Case "alt8list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt8Array(NumFields)
                        For j = 1 To NumFields
                            Alt8Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt8Array(j)) Then
                                RemoveBraces(Alt8Array(j))
                            Else
                                RemoveQuotes(Alt8Array(j))
                                RemoveDoubledQuotes(Alt8Array(j))
                            End If
                        Next
                    ' alt9list is the last alternate set; a tag such as alt10list matches no case
                    ' and is ignored.
                    Case "alt9list"
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        Dim NumFields As Integer = MyParser.NumFields
                        ReDim Alt9Array(NumFields)
                        For j = 1 To NumFields
                            Alt9Array(j) = Trim(MyParser.Field(j))
                            If InBraces(Alt9Array(j)) Then
                                RemoveBraces(Alt9Array(j))
                            Else
                                RemoveQuotes(Alt9Array(j))
                                RemoveDoubledQuotes(Alt9Array(j))
                            End If
                        Next
                    ' Only blankness is tested, so any text at all, even "no", turns auto-accept
                    ' on.
                    Case "autoaccept"
                        Dim tstring As String
                        tstring = varray(i).Trim
                        If tstring <> "" Then
                            UseAutoAccept = True
                        End If 'for now do nothing, in future make it compare with result.

                    Case "default"
                        ' Defaults are split like the list, unwrapped and evaluated through
                        ' Solver, so default=1,3 gives DefaultArray {0,1,3} and preselects the
                        ' first and third items.
                        MyParser.ParseWithMatching(varray(i), ",", ParserMatch.BracesParensQuotes)
                        ReDim DefaultArray(MyParser.NumFields)
                        For j = 1 To UBound(DefaultArray)
                            Dim tstring As String = MyParser.Field(j)
                            RemoveQuotes(tstring)
                            RemoveBraces(tstring)
                            DefaultArray(j) = CInt(Solver(tstring, Nothing))
                        Next
                    ' Parts are split on commas and then on spaces, so "atleast 1, upto 3" yields
                    ' MinNum 1 and MaxNum 3.
                    Case "picksallowed"
                        Dim tstring As String
                        tstring = Trim(varray(i))
                        Dim SubParts() As String = New String(0) {}
                        SubParts = ParseArray(tstring, ",", ParserMatch.BracesParensQuotes)

                        For j = 1 To UBound(SubParts)
                            Dim tarray2() As String = New String(0) {}
                            tarray2 = ParseArray(SubParts(j), " ", ParserMatch.BracesParensQuotes)
                            ' A part with two or more words is read by its first word, and an
                            ' unknown keyword changes nothing; a single-word part counts as exact,
                            ' so picksallowed=2 sets both limits to 2.
                            If UBound(tarray2) > 1 Then
                                Select Case LCase(tarray2(1))
                                    Case "exactly"
                                        tstring = tarray2(2)
                                        RemoveQuotes(tstring)
                                        RemoveBraces(tstring)
                                        ' CInt rounds the solved value to the nearest integer with
                                        ' ties to even, so a solved 2.5 becomes 2.
                                        MinNum = CInt(Solver(tstring, Nothing))
                                        MaxNum = MinNum
                                    Case "atleast"
                                        tstring = tarray2(2)
                                        RemoveQuotes(tstring)
                                        RemoveBraces(tstring)
                                        MinNum = CInt(Solver(tstring, Nothing))
                                    Case "upto"
                                        tstring = tarray2(2)
                                        RemoveQuotes(tstring)
                                        RemoveBraces(tstring)
                                        MaxNum = CInt(Solver(tstring, Nothing))
                                End Select
                            Else
                                'Treat it like exactly
                                tstring = tarray2(1)
                                RemoveQuotes(tstring)
                                RemoveBraces(tstring)
                                MinNum = CInt(Solver(tstring, Nothing))
                                MaxNum = MinNum
                            End If
                        Next
                    ' Same grammar as picksallowed but for the cost range; Int truncates downward,
                    ' so a solved 7.6 gives 7 and -0.5 gives -1.
                    Case "totalcost"
                        Dim tstring As String
                        tstring = Trim(varray(i))
                        Dim SubParts() As String = New String(0) {}
                        SubParts = ParseArray(tstring, ",", ParserMatch.BracesParensQuotes)

                        For j = 1 To UBound(SubParts)
                            Dim tarray2() As String = New String(0) {}
                            tarray2 = ParseArray(SubParts(j), " ", ParserMatch.BracesParensQuotes)
                            If UBound(tarray2) > 1 Then
                                Select Case LCase(tarray2(1))
                                    Case "exactly"
                                        tstring = tarray2(2)
                                        RemoveQuotes(tstring)
                                        RemoveBraces(tstring)
                                        MinCost = Int(Solver(tstring, Nothing))
                                        MaxCost = MinCost
                                    Case "atleast"
                                        tstring = tarray2(2)
                                        RemoveQuotes(tstring)
                                        RemoveBraces(tstring)
                                        MinCost = Int(Solver(tstring, Nothing))
                                    Case "upto"
                                        tstring = tarray2(2)
                                        RemoveQuotes(tstring)
                                        RemoveBraces(tstring)
                                        MaxCost = Int(Solver(tstring, Nothing))
                                End Select
                            Else
                                'Treat it like exactly
                                tstring = tarray2(1)
                                RemoveQuotes(tstring)
                                RemoveBraces(tstring)
                                MinCost = Int(Solver(tstring, Nothing))
                                MaxCost = MinCost
                            End If
                        Next
                    Case "method"
                        ' An unrecognised method word leaves selection by number in place.
                        Select Case LCase(varray(i))
                            Case "bynumber", "bynum", "num", "number", "bycount", "count"
                                SelectByNumberOrByCost = 1
                            Case "bycost", "cost"
                                SelectByNumberOrByCost = 2
                            Case "byboth", "both"
                                SelectByNumberOrByCost = 3
                        End Select

                End Select
            Next i
        Else
            ' The plain form parses the whole middle part exactly as the list tag is parsed; name,
            ' limits, defaults and alternate lists keep their initial values.
            MyParser.ParseWithMatching(middlepart, ",", ParserMatch.BracesParensQuotes)
            Dim NumFields As Integer = MyParser.NumFields
            ReDim OneArray(NumFields)
            ReDim CostArray(NumFields)
            For j = 1 To NumFields
                OneArray(j) = Trim(MyParser.Field(j))
            Next
            HasCost = False
            For j = 1 To NumFields
                'Sep 13, 2018: add ability to have costs here, similar to ask.
                MyParser.ParseWithMatching(OneArray(j), "=", ParserMatch.BracesParensQuotes)
                OneArray(j) = Trim(MyParser.Field(1))
                If InBraces(OneArray(j)) Then
                    RemoveBraces(OneArray(j))
                Else
                    RemoveQuotes(OneArray(j))
                    RemoveDoubledQuotes(OneArray(j))
                End If

                If MyParser.NumFields > 1 Then
                    CostArray(j) = Val(Trim(MyParser.Field(2)))
                    HasCost = True
                End If
            Next
            If Not HasCost Then ReDim CostArray(0) 'Waste of effort at the moment.
        End If

        ' Only when both are 0: picksallowed="atleast 2" alone leaves MinNum 2 and MaxNum 0, which
        ' is passed on unchanged.
        If MinNum = 0 And MaxNum = 0 Then
            MinNum = 1
            MaxNum = 1
        End If

        ' Items are added in list order, so an item's 1-based position in ListItems equals its
        ' SourceIndex, which the stored-response path relies on.
        ListItems = New Collection()

        For i = 1 To UBound(OneArray, 1)
            Dim c As ChooseListItem = New ChooseListItem()
            c.Name = OneArray(i)
            c.SourceIndex = i
            If HasCost Then
                c.Cost = CostArray(i)
                ' Costed items show their cost in the dialog, e.g. "Sword, 5"; in a costed list an
                ' entry without an equals sign shows ", 0".
                c.DisplayName = OneArray(i) + ", " + CStr(CostArray(i))
            Else : c.DisplayName = OneArray(i)
            End If
            c.Selected = False
            ' DefaultArray slot 0 holds 0 and i starts at 1, so the unused slot never preselects
            ' an item.
            If DefaultArray.Contains(i) Then
                c.Selected = True
            End If
            ListItems.Add(c)
        Next
        ' The options carry limits, method, texts and the item collection; after the event the
        ' selection is read back from ListItems.
        Dim ofc As New DialogOptions_Choose
        ofc.MinCost = MinCost
        ofc.MaxCost = MaxCost
        ofc.MinNumber = MinNum
        ofc.MaxNumber = MaxNum
        ofc.SelectByNumberOrByCost = SelectByNumberOrByCost
        ofc.ListItems = ListItems
        ofc.FormTitle = Title
        ofc.FormExplainer = Explainer

        ' With autoaccept neither responses nor the dialog are consulted, and the default
        ' preselection stands.
        If UseAutoAccept Then
        Else
            ' When a stored response exists it is used in place of raising the dialog event, and
            ' one response is taken per call.
            If Me.ResponseCount > 0 Then
                Dim t = PopResponse()
                Dim ResponseArray As String() = New String(0) {}
                ' A response is item numbers separated by commas, e.g. "1,3"; ParserMatch.None
                ' splits on every comma, and Val turns non-numeric parts into 0, which the loop
                ' below skips.
                ResponseArray = ParseArray(t, ",", ParserMatch.None)
                ReDim DefaultArray(UBound(ResponseArray))
                For ResponseIndex = 1 To UBound(DefaultArray)
                    DefaultArray(ResponseIndex) = CInt(Val(ResponseArray(ResponseIndex)))
                Next

                ' All selections, defaults included, are cleared first so the response alone
                ' decides the result.
                For Each c As ChooseListItem In ListItems
                    c.Selected = False
                Next
                For ResponseIndex = 1 To UBound(DefaultArray)
                    ' Numbers of 0 or above the item count are skipped; since ListItems keeps list
                    ' order, ListItems(3) is the third list entry.
                    If DefaultArray(ResponseIndex) <> 0 AndAlso DefaultArray(ResponseIndex) <= ListItems.Count Then
                        Dim c As ChooseListItem = ListItems(DefaultArray(ResponseIndex))
                        c.Selected = True
                    End If
                Next
            Else
                ' Handlers receive ofc; a cancel is reported back through WasCanceled.
                RaiseEvent MultiChoiceNeeded(Me, ofc)
                If ofc.WasCanceled Then
                    ' On cancel the three original parts are rejoined unchanged, and this is the
                    ' only path that returns True.
                    ReturnText = leftpart + middlepart + rightpart
                    Return True
                End If
            End If
        End If
        ' Selected items feed the main, cost, alias and alternate lists; unselected items feed
        ' only the not-lists for names, costs and aliases.
        Dim List As StringCollection = New StringCollection()
        Dim AliasList As StringCollection = New StringCollection()
        Dim Alt1List As StringCollection = New StringCollection()
        Dim Alt2List As StringCollection = New StringCollection()
        Dim Alt3List As StringCollection = New StringCollection()
        Dim Alt4List As StringCollection = New StringCollection()
        Dim Alt5List As StringCollection = New StringCollection()
        Dim Alt6List As StringCollection = New StringCollection()
        Dim Alt7List As StringCollection = New StringCollection()
        Dim Alt8List As StringCollection = New StringCollection()
        Dim Alt9List As StringCollection = New StringCollection()
        Dim CostList As StringCollection = New StringCollection()
        Dim NotList As StringCollection = New StringCollection()
        Dim AliasNotList As StringCollection = New StringCollection()
        Dim CostNotList As StringCollection = New StringCollection()
        Dim alternative As String
        Dim WorkText As String
        ' Iteration follows list order, so numbered placeholders count selected items rather than
        ' source positions: selecting items 2 and 4 makes %choice1% the second entry and %choice2%
        ' the fourth.
        For Each c As ChooseListItem In ListItems
            If c.Selected Then
                List.Add(OneArray(c.SourceIndex), "")
                ' Each secondary list gets a value only when its array reaches this index; with
                ' three list items, two aliases and items 2 and 3 selected, AliasList holds just
                ' the second alias, so %choice1alias% is item 2's alias.
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(CostArray) Then
                    CostList.Add(CostArray(c.SourceIndex).ToString, "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(AliasArray) Then
                    AliasList.Add(AliasArray(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt1Array) Then
                    Alt1List.Add(Alt1Array(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt2Array) Then
                    Alt2List.Add(Alt2Array(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt3Array) Then
                    Alt3List.Add(Alt3Array(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt4Array) Then
                    Alt4List.Add(Alt4Array(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt5Array) Then
                    Alt5List.Add(Alt5Array(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt6Array) Then
                    Alt6List.Add(Alt6Array(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt7Array) Then
                    Alt7List.Add(Alt7Array(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt8Array) Then
                    Alt8List.Add(Alt8Array(c.SourceIndex), "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(Alt9Array) Then
                    Alt9List.Add(Alt9Array(c.SourceIndex), "")
                End If
            Else
                ' No alternate not-lists exist; only names, costs and aliases of unselected items
                ' are gathered.
                NotList.Add(OneArray(c.SourceIndex), "")
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(CostArray) Then
                    CostNotList.Add(CostArray(c.SourceIndex).ToString, "")
                End If
                If c.SourceIndex > 0 AndAlso c.SourceIndex <= UBound(AliasArray) Then
                    AliasNotList.Add(AliasArray(c.SourceIndex), "")
                End If
            End If
        Next
        ' Name is empty in the plain form or when no name tag was given; placeholders then use
        ' choice, e.g. %choice1%.
        If Name = "" Then Name = "choice"
        ' The middle part is dropped: the output is the surrounding text with its placeholders
        ' filled.
        WorkText = leftpart + rightpart
        If List.Count() > 0 Then
            ' %name% receives the first selected item; further picks are reached only through
            ' numbered or list placeholders.
            alternative = "%" + Name + "%"
            ReplaceAll(WorkText, alternative, List(1))
        End If
        If CostList.Count() > 0 Then
            alternative = "%" + Name + "cost%"
            ReplaceAll(WorkText, alternative, CostList(1))
        End If
        If AliasList.Count() > 0 Then
            alternative = "%" + Name + "alias%"
            ReplaceAll(WorkText, alternative, AliasList(1))
        End If
        ' Numbered placeholders run from 1 to each list's count, e.g. %choice2% and
        ' %choice2alias%, while the cost form puts the number after cost, as in %choicecost2%.
        For i = 1 To List.Count()
            alternative = "%" + Name + CStr(i) + "%"
            ReplaceAll(WorkText, alternative, List(i))
        Next
        For i = 1 To AliasList.Count()
            alternative = "%" + Name + CStr(i) + "alias%"
            ReplaceAll(WorkText, alternative, AliasList(i))
        Next
        For i = 1 To CostList.Count()
            alternative = "%" + Name + "cost" + CStr(i) + "%"
            ReplaceAll(WorkText, alternative, CostList(i))
        Next
        For i = 1 To Alt1List.Count()
            alternative = "%" + Name + CStr(i) + "alt1%"
            ReplaceAll(WorkText, alternative, Alt1List(i))
        Next
        For i = 1 To Alt2List.Count()
            alternative = "%" + Name + CStr(i) + "alt2%"
            ReplaceAll(WorkText, alternative, Alt2List(i))
        Next
        For i = 1 To Alt3List.Count()
            alternative = "%" + Name + CStr(i) + "alt3%"
            ReplaceAll(WorkText, alternative, Alt3List(i))
        Next
        For i = 1 To Alt4List.Count()
            alternative = "%" + Name + CStr(i) + "alt4%"
            ReplaceAll(WorkText, alternative, Alt4List(i))
        Next
        For i = 1 To Alt5List.Count()
            alternative = "%" + Name + CStr(i) + "alt5%"
            ReplaceAll(WorkText, alternative, Alt5List(i))
        Next
        For i = 1 To Alt6List.Count()
            alternative = "%" + Name + CStr(i) + "alt6%"
            ReplaceAll(WorkText, alternative, Alt6List(i))
        Next
        For i = 1 To Alt7List.Count()
            alternative = "%" + Name + CStr(i) + "alt7%"
            ReplaceAll(WorkText, alternative, Alt7List(i))
        Next
        For i = 1 To Alt8List.Count()
            alternative = "%" + Name + CStr(i) + "alt8%"
            ReplaceAll(WorkText, alternative, Alt8List(i))
        Next
        For i = 1 To Alt9List.Count()
            alternative = "%" + Name + CStr(i) + "alt9%"
            ReplaceAll(WorkText, alternative, Alt9List(i))
        Next

        ' Leftover numbered placeholders up to 9 are blanked: with two picks, %choice3% through
        ' %choice9% become empty. Numbers above 9 and the alternate forms are left in the text.
        For i = List.Count() To 9
            alternative = "%" + Name + CStr(i) + "%"
            ReplaceAll(WorkText, alternative, "")
        Next
        For i = AliasList.Count() To 9
            alternative = "%" + Name + CStr(i) + "alias%"
            ReplaceAll(WorkText, alternative, "")
        Next
        For i = CostList.Count() To 9
            alternative = "%" + Name + "cost" + CStr(i) + "%"
            ReplaceAll(WorkText, alternative, "")
        Next

        ' Each whole collection is also offered as one string from CreateListFromCollection, e.g.
        ' %choicelist% for all selected names and %choicenotlist% for the unselected ones.
        Dim ListString = CreateListFromCollection(List)
        alternative = "%" + Name + "list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(AliasList)
        alternative = "%" + Name + "aliaslist%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt1List)
        alternative = "%" + Name + "alt1list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt2List)
        alternative = "%" + Name + "alt2list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt3List)
        alternative = "%" + Name + "alt3list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt4List)
        alternative = "%" + Name + "alt4list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt5List)
        alternative = "%" + Name + "alt5list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt6List)
        alternative = "%" + Name + "alt6list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt7List)
        alternative = "%" + Name + "alt7list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt8List)
        alternative = "%" + Name + "alt8list%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(Alt9List)
        alternative = "%" + Name + "alt9list%"
        ReplaceAll(WorkText, alternative, ListString)

        ' CostList is empty when no entry had a cost, so %choicecostlist% then gets whatever
        ' CreateListFromCollection returns for an empty collection.
        ListString = CreateListFromCollection(CostList)
        alternative = "%" + Name + "costlist%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(NotList)
        alternative = "%" + Name + "notlist%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(AliasNotList)
        alternative = "%" + Name + "aliasnotlist%"
        ReplaceAll(WorkText, alternative, ListString)

        ListString = CreateListFromCollection(CostNotList)
        alternative = "%" + Name + "costnotlist%"
        ReplaceAll(WorkText, alternative, ListString)


        ' Normal completion returns False, in contrast to True on cancel.
        ReturnText = WorkText
        Return False
    End Function


End Class
