' Provides shared string helpers for the engine: reading, extracting and deleting tags written as
' ",name(value)" inside tag strings, splitting whole tag lines into dictionaries or parallel
' arrays, and building comma-joined or "|"-joined lists from arrays and collections. Walks Owner
' and ParentKey chains upward to find the owning character, item or top parent trait. Picks the
' cost and weight text shown in lists, expands escape codes after String.Format, and reads and
' writes the single files(...) line of a library file. Also turns strings and files into MD5 or
' SHA-256 hashes, returned as hex or Base64 text. Most array helpers use 1-based arrays and ignore
' slot 0; only the _ZeroBased functions read slot 0.
Imports System.Text
Imports System.IO
Imports System.Windows.Forms


Partial Public Module modHelperFunctions
    ''' <summary>
    ''' takes a DR string and deducts from the values.
    ''' </summary>
    Function SubtractFromDR(DR As String, SubtractThisValue As Integer) As String
        Dim DrArray() As String
        Dim x As Integer
        Dim NumPart, DescPart As String
        Dim NonIntegerLoc As Integer
        Dim DrVal As Double
        Dim TmpStr As String

        ReDim DrArray(0)
        DrArray = modTools.ParseArray(DR, "/", ParserMatch.None)

        TmpStr = ""
        ' The array from ParseArray is walked from 1, so slot 0 is never read.
        For x = 1 To UBound(DrArray)
            ' FirstNonIntegerChar gives the position of the first character that is not a digit,
            ' so for "12abc" NumPart is "12" and DescPart is "abc". A result of 0 means the whole
            ' step is numeric.
            NonIntegerLoc = modTools.FirstNonIntegerChar(DrArray(x))
            If NonIntegerLoc > 0 Then
                NumPart = Left$(DrArray(x), NonIntegerLoc - 1)
                DescPart = Mid(DrArray(x), NonIntegerLoc)
                DrVal = Val(NumPart)
                DrVal = DrVal - SubtractThisValue
                DrArray(x) = "" & CStr(DrVal) & DescPart
            Else
                DrVal = Val(DrArray(x))
                DrVal = DrVal - SubtractThisValue
                DrArray(x) = "" & CStr(DrVal)
            End If

            ' The joined string is rebuilt with "/" only between steps, so an input with one step
            ' produces no separator.
            If TmpStr = "" Then
                TmpStr = DrArray(x)
            Else
                TmpStr = TmpStr & "/" & DrArray(x)
            End If

        Next

        SubtractFromDR = TmpStr
    End Function

    ''' <summary>
    ''' Walks the late-bound Owner chain. A GCACharacter passed in is returned as is; reaching a
    ''' Nothing owner returns Nothing.
    ''' </summary>
    Function RootOwnerChar(ChildObject As Object) As GCACharacter
        'used to navigate the Owner tree up until the owning character is reached. Returns nothing if the root owner is not a character
        'This is now almost deprecated. While we still keep some traits like DFList and Vows in the item list, I am looking into moving all
        'character traits into characters own new properties. As such I don't know if this function will return null or not.

        If TypeOf ChildObject Is SystemTrait Then
            ' A SystemTrait does not go through the chain at all. It is tied to the engine's
            ' current working character.
            Return EngineConfig.WorkingCharacter
        End If


        Dim unknownOwner As Object = ChildObject

        Do
            If TypeOf unknownOwner Is GCACharacter Then
                Return unknownOwner
            End If

            ' Owner is resolved at run time on Object, so every object in the chain needs an Owner
            ' member.
            unknownOwner = unknownOwner.Owner

            If unknownOwner Is Nothing Then Return Nothing

        Loop

    End Function

    ''' <summary>
    ''' Returns the first GCATrait met while climbing Owner links, including ChildObject itself. The
    ''' climb stops with Nothing on reaching a character or a missing owner, so a trait is only
    ''' found below the character level.
    ''' </summary>
    Function RootOwnerItem(ChildObject As Object) As GCATrait
        'used to navigate the Owner tree up until the owning item is reached.
        'Almost deprecated. See RootOwnerChar above. 2015 Jan
        Dim unknownOwner As Object = ChildObject

        Do
            If TypeOf unknownOwner Is GCATrait Then Return unknownOwner
            If unknownOwner Is Nothing OrElse TypeOf unknownOwner Is GCACharacter Then Return Nothing
            unknownOwner = unknownOwner.Owner
        Loop

    End Function


    ''' <summary>
    ''' Follows ParentKey links through OwnerChar.Items by recursion until it reaches a trait with
    ''' an empty ParentKey, and returns that top trait. If any key in the chain has no matching
    ''' item, the result is Nothing.
    ''' </summary>
    Public Function RootParent(ChildTrait As GCATrait, OwnerChar As GCACharacter) As GCATrait
        If ChildTrait.ParentKey <> "" Then
            Dim parentTrait = OwnerChar.Items(ChildTrait.ParentKey)
            If parentTrait Is Nothing Then 'shouldn't be
                Return Nothing
            Else
                Return RootParent(parentTrait, OwnerChar)
            End If
        Else
            Return ChildTrait
        End If
    End Function


    Public Sub Echo(Text As String, Optional Priority As Priority = GCA5Engine.Priority.None)

    End Sub

    ''' <summary>
    ''' Swaps the internal "::baseapppoints" token for the short label "pts" before the needs text
    ''' is shown to the user.
    ''' </summary>
    Function NeedsListUserFriendly(NeedsList As String) As String
        ReplaceAll(NeedsList, "::baseapppoints", "pts")
        NeedsListUserFriendly = NeedsList
    End Function

    ''' <summary>
    ''' Uses the Mid statement to overwrite characters in place, so the string keeps its length. For
    ''' example, "a&lt;tab&gt;b" becomes "a b", and tag removal sees the same spacing no matter
    ''' which whitespace was used.
    ''' </summary>
    Public Function RemoveNonSpaceWhites(TextString As String) As String
        'makes sure there aren't any white characters, like tabs, nulls, etc in the
        'string but doesn't remove spaces. Good for making sure consistent tag deletion behavior
        Do While InStr(TextString, vbNullChar) > 0
            Mid(TextString, InStr(TextString, vbNullChar), 1) = " "
        Loop
        Do While InStr(TextString, vbTab) > 0
            Mid(TextString, InStr(TextString, vbTab), 1) = " "
        Loop
        RemoveNonSpaceWhites = TextString
    End Function

    ''' <summary>
    ''' Like ReturnTagValue, but also cuts the whole ",name(value)" piece out of the ByRef TagList.
    ''' The value is returned untrimmed. If the tag is missing or its bracket never closes, TagList
    ''' is left unchanged and "" is returned.
    ''' </summary>
    Public Function ReturnTagValueExtractingTag(ByRef TagList As String, tagWanted As String) As String
        'right now I'm taking the easy way out - modifying the tag string by making the calls
        'to modify it and then assigning the copy to itself. It'd be better in the long run
        'to optimize this function (if we need to) to take care of modifying the tag string
        'itself as this plays nicely with the hooks of the property that uses this method to
        'access an ability's tags...
        Dim Start As Integer, ending As Integer
        Dim leftString As String
        Dim wt As String
        Dim tl As String

        Dim Result As String = ""

        wt = LCase(tagWanted)
        ' The search key includes the leading comma and the opening parenthesis, so "cost" cannot
        ' match inside "basecost(" and only whole tag names match. It also means a tag at the very
        ' start of the list is found only if the list begins with a comma.
        wt = "," & wt & "("
        ' Only the copy of TagList used for searching is lowercased, so the match ignores case
        ' while the value keeps its original case.
        Start = InStr(1, LCase(TagList), wt, CompareMethod.Binary)
        If Start > 0 Then
            leftString = Left(TagList, Start - 1)
            tl = Mid(TagList, Start + Len(wt))
            ' PMatch2 is given the text just after the opening parenthesis and returns the
            ' position of the bracket that closes it. Nested braces, parentheses and quotes inside
            ' the value are skipped.
            ending = PMatch2(tl, MatchContainers.BracesParensQuotes)
            If ending > 0 Then 'we had a match, so get the result and delete the tag from the string
                Result = Left(tl, ending - 1)
                'remove tag from tag list
                tl = Mid(tl, ending + 1)
                ' For example, ",cost(5),name(x)" with tagWanted "Cost": Start is 1, tl is
                ' "5),name(x)", and ending is 2. The result is "5", and TagList becomes
                ' ",name(x)".
                TagList = leftString & tl
            End If
        End If
        ReturnTagValueExtractingTag = Result
    End Function

    ''' <summary>
    ''' Reads a tag without changing the list and trims the value. A missing tag and an empty tag
    ''' both return "", so callers cannot tell them apart.
    ''' </summary>
    Public Function ReturnTagValue(TagList As String, tagWanted As String) As String
        Dim Start As Integer, ending As Integer
        Dim wt As String
        Dim tl As String

        ReturnTagValue = ""

        wt = LCase(tagWanted)
        wt = "," & wt & "("
        Start = InStr(1, LCase(TagList), wt, CompareMethod.Binary)
        If Start > 0 Then
            tl = Mid(TagList, Start + Len(wt))
            ending = PMatch2(tl, MatchContainers.BracesParensQuotes)
            If ending > 0 Then 'we had a match, so get the result
                ReturnTagValue = Trim(Left(tl, ending - 1))
            End If
        End If
    End Function

    ''' <summary>
    ''' Removes the first matching ",name(value)" piece using the same search and bracket matching
    ''' as ReturnTagValueExtractingTag. TagList changes only when a closing bracket is found.
    ''' </summary>
    Public Sub DeleteTagFromTagString(ByRef TagList As String, tagWanted As String)
        Dim Start As Integer, ending As Integer
        Dim leftString As String
        Dim wt As String
        Dim tl As String
        Dim trimmedString As String


        wt = LCase(tagWanted)
        wt = "," & wt & "("
        Start = InStr(1, LCase(TagList), wt, CompareMethod.Binary)
        If Start > 0 Then
            'set left of starting tag
            leftString = Left(TagList, Start - 1)
            tl = Mid(TagList, Start + Len(wt))
            ending = PMatch2(tl, MatchContainers.BracesParensQuotes)
            If ending > 0 Then
                'trim string and set remainder to the characters
                'that follow the end bracket
                trimmedString = Left(tl, ending - 1)
                tl = Mid(tl, ending + 1)
                TagList = leftString & tl
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the cost text for a list row by item type. Flaws and common quirks show nothing.
    ''' Equipment shows displaycost, falling back to basecost. Advantages try displaycost, then
    ''' points, then cost. All other types try displaycost, then cost.
    ''' </summary>
    Public Function ReturnListDisplayCost(curItem As SystemTrait) As String
        Dim uptoVal, NumOfSlashes As Integer
        Dim ret As String = ""
        Dim FullString As String

        Select Case curItem.ItemType
            Case ItemType.Flaw, ItemType.QuirkCom
            Case ItemType.Advantage  'defaults
                If curItem("displaycost") <> "" Then
                    ret = curItem("displaycost")
                ElseIf curItem("points") <> "" Then
                    ret = curItem("points")
                Else 'default behavior is that non-ranked advantages show DR value
                    FullString = curItem("cost")
                    ret = FullString
                    ' A cost with slashes is a stepped cost. "/+" is appended when upto allows
                    ' more steps than are listed, or when upto is empty or 0. For example,
                    ' "5/10/15" has 2 slashes and so 3 steps: upto 3 shows "5/10/15", while upto 5
                    ' or no upto shows "5/10/15/+".
                    NumOfSlashes = InCount(FullString, "/")
                    If NumOfSlashes > 0 Then
                        uptoVal = Val(curItem("upto"))
                        If uptoVal > (NumOfSlashes + 1) OrElse uptoVal = 0 Then ret = ret & "/+"
                    End If
                End If
            Case ItemType.Equipment
                If curItem("displaycost") <> "" Then
                    ret = curItem("displaycost")
                Else
                    ret = curItem("basecost")
                End If
            Case Else
                If curItem("displaycost") <> "" Then
                    ret = curItem("displaycost")
                Else
                    FullString = curItem("cost")
                    ret = FullString
                    NumOfSlashes = InCount(FullString, "/")
                    If NumOfSlashes > 0 Then
                        uptoVal = Val(curItem("upto"))
                        If uptoVal > (NumOfSlashes + 1) OrElse uptoVal = 0 Then ret = ret & "/+"
                    End If
                End If
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Only equipment has a list weight: displayweight if set, otherwise baseweight. Every other
    ''' type returns "".
    ''' </summary>
    Public Function ReturnListDisplayWeight(curItem As SystemTrait) As String
        Select Case curItem.ItemType
            Case ItemType.Equipment
                If curItem("displayweight") <> "" Then
                    Return curItem("displayweight")
                Else
                    Return curItem("baseweight")
                End If
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Removes every entry equal to Value, ignoring case, and rebuilds the list with ", " between
    ''' the entries that are kept. Parsing respects braces, parentheses and quotes, so commas inside
    ''' an entry do not split it.
    ''' </summary>
    Public Sub RemoveItemFromList(Value As String, ByRef ListOfItems As String)
        'Removes Value from ListOfItems which is a comma delimited text string.
        Dim Items() As String
        Dim i As Integer
        Dim NewList As String
        Dim ScanVal As String

        ReDim Items(0)
        Items = modTools.ParseArray(ListOfItems, ",", ParserMatch.BracesParensQuotes)
        ScanVal = Trim(LCase(Value))
        ' This quick substring test exits before any rebuilding when Value cannot be present. A
        ' hit only means a full entry might match; the exact check is in the loop below.
        If InStr(1, LCase(ListOfItems), ScanVal, CompareMethod.Binary) <= 0 Then Exit Sub  'no match, nothing to do
        NewList = ""
        For i = 1 To UBound(Items)
            If ScanVal <> LCase(Items(i)) Then
                If NewList = "" Then
                    NewList = Items(i)
                Else
                    NewList = NewList & ", " & Items(i)
                End If
            End If
        Next
        ListOfItems = NewList
    End Sub

    ''' <summary>
    ''' Gives the same trimmed result as ReturnTagValue, with the arguments in the opposite order.
    ''' </summary>
    Public Function GetTag(Tag As String, TagList As String) As String
        Dim sts As String
        Dim ending As Integer

        GetTag = ""
        sts = "," & LCase(Tag) & "("
        ending = InStr(LCase(TagList), sts, CompareMethod.Binary)
        If ending > 0 Then
            GetTag = Mid(TagList, ending + Len(sts))
            ending = PMatch2(GetTag, MatchContainers.BracesParensQuotes)
            If ending > 0 Then
                GetTag = Trim(Left(GetTag, ending - 1))
            Else
                GetTag = ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Joins elements 1 through UBound with ", " and ignores slot 0. An array with only slot 0
    ''' gives "".
    ''' </summary>
    Public Function CreateListFromStringArray(TheArray() As String) As String
        Dim ind As Integer
        Dim SB As New StringBuilder

        For ind = 1 To UBound(TheArray)
            If ind = 1 Then
                SB.Append(TheArray(ind))
            Else
                SB.Append(", " & TheArray(ind))
            End If
        Next

        CreateListFromStringArray = SB.ToString()
    End Function

    ''' <summary>
    ''' Same joining as CreateListFromStringArray, but calls ToString on each element, so elements 1
    ''' and up must not be Nothing.
    ''' </summary>
    Public Function CreateListFromOtherArray(TheArray() As Object) As String
        Dim ind As Integer
        Dim SB As New StringBuilder

        For ind = 1 To UBound(TheArray)
            If ind = 1 Then
                SB.Append(TheArray(ind).ToString)
            Else
                SB.Append(", " & TheArray(ind).ToString)
            End If
        Next

        CreateListFromOtherArray = SB.ToString()
    End Function

    ''' <summary>
    ''' Joins items at positions 1 through Count with ", ".
    ''' </summary>
    Public Function CreateListFromCollection(TheCollection As StringCollection) As String
        Dim ind As Integer
        Dim SB As New StringBuilder

        For ind = 1 To TheCollection.Count()
            If ind = 1 Then
                SB.Append(TheCollection(ind))
            Else
                SB.Append(", " & TheCollection(ind))
            End If
        Next

        CreateListFromCollection = SB.ToString()
    End Function

    ''' <summary>
    ''' The VB Collection is 1-based, so positions 1 through Count cover every item. Each item is
    ''' converted with ToString.
    ''' </summary>
    Public Function CreateListFromCollection(TheCollection As Collection) As String
        Dim ind As Integer
        Dim SB As New StringBuilder

        For ind = 1 To TheCollection.Count()
            If ind = 1 Then
                SB.Append(TheCollection(ind).ToString())
            Else
                SB.Append(", " & TheCollection(ind).ToString)
            End If
        Next

        CreateListFromCollection = SB.ToString()
    End Function


    ''' <summary>
    ''' Turns every "~P" paragraph marker into a CR+LF line break, changing the caller's string.
    ''' </summary>
    Public Sub PMarkToCRLF(ByRef Text As String)
        ReplaceAll(Text, "~P", vbCrLf)
    End Sub

    ''' <summary>
    ''' Splits a line such as "cost(5), name(Bob)" at top-level commas into a dictionary with
    ''' lowercased, trimmed keys: {"cost":"5","name":"Bob"}. Fields without "(" are skipped. The
    ''' last character of each field is taken to be the closing ")" and dropped.
    ''' </summary>
    Public Function ReturnTagDictionary(LineToBreak As String) As Dictionary(Of String, String)
        Dim FieldSeparator As Parser
        Dim x As Integer
        Dim Title As String
        Dim EndPos As Integer
        Dim NumTagsFound As Integer
        Dim Tagline() As String
        Dim TagContent As String
        Dim RetVal As New Dictionary(Of String, String)

        FieldSeparator = New Parser
        ' Matching braces and parentheses keeps commas inside a value, such as "x(a,b)", from
        ' splitting the field.
        FieldSeparator.ParseWithMatching(LineToBreak, ",", ParserMatch.BracesParens)
        NumTagsFound = FieldSeparator.NumFields()
        ReDim Tagline(NumTagsFound)
        For x = 1 To NumTagsFound
            Tagline(x) = Trim(FieldSeparator.Field(x))
        Next

        For x = 1 To NumTagsFound
            Title = ""
            TagContent = ""
            EndPos = InStr(1, Tagline(x), "(")
            If EndPos > 0 Then
                Title = LCase(Trim(Left(Tagline(x), EndPos - 1)))
                Tagline(x) = Trim(Mid(Tagline(x), EndPos + 1))
                ' The field was trimmed, so its last character is the ")" that ends the tag.
                TagContent = Trim(Left(Tagline(x), Len((Tagline(x))) - 1))
                ' With duplicate keys the later value wins. The engine is told which line and
                ' which value were replaced, using its current reading line number.
                If RetVal.ContainsKey(Title) Then
                    'if the tag already exists, log an error and update the data
                    Notify("Duplicate tag data in line, replacing existing '" & Title & "' value '" & RetVal(Title) & "' with new value '" & TagContent & "'.", Priority.Red)
                    Notify("Line with duplicate data is: " & LineToBreak, Priority.None)
                    Notify("Line #" & EngineConfig.ReadingLineNumber, Priority.Blue)
                    RetVal(Title) = TagContent
                Else
                    RetVal.Add(Title, TagContent)
                End If
            End If
        Next


        Return RetVal
    End Function

    ''' <summary>
    ''' Fills Tags and TagValues as parallel arrays indexed 1 to the field count, with slot 0
    ''' unused. Fields without "(" keep Nothing in both arrays at their index, and duplicate names
    ''' stay as separate entries.
    ''' </summary>
    Public Sub ReturnTagItems(LineToBreak As String, ByRef Tags() As String, ByRef TagValues() As String)
        Dim FieldSeparator As Parser
        Dim x As Integer
        Dim y As Integer
        Dim NumTagsFound As Integer
        Dim Tagline() As String

        FieldSeparator = New Parser
        FieldSeparator.ParseWithMatching(LineToBreak, ",", ParserMatch.BracesParens)
        NumTagsFound = FieldSeparator.NumFields()
        ReDim Tagline(NumTagsFound)
        ReDim Tags(NumTagsFound)
        ReDim TagValues(NumTagsFound)
        For x = 1 To NumTagsFound
            Tagline(x) = Trim(FieldSeparator.Field(x))
        Next

        For x = 1 To NumTagsFound
            y = InStr(1, Tagline(x), "(")
            If y > 0 Then
                Tags(x) = LCase(Trim(Left(Tagline(x), y - 1)))
                Tagline(x) = Trim(Mid(Tagline(x), y + 1))
                TagValues(x) = Trim(Left(Tagline(x), Len(Tagline(x)) - 1))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same as ReturnTagItems except the value is not trimmed, so "note( a )" gives the value " a "
    ''' instead of "a". The tag name is still lowercased and trimmed.
    ''' </summary>
    Public Sub ReturnTagItemsNoTrim(LineToBreak As String, ByRef Tags() As String, ByRef TagValues() As String)
        Dim FieldSeparator As Parser
        Dim x As Integer
        Dim y As Integer
        Dim NumTagsFound As Integer
        Dim Tagline() As String

        FieldSeparator = New Parser
        FieldSeparator.ParseWithMatching(LineToBreak, ",", ParserMatch.BracesParens)
        NumTagsFound = FieldSeparator.NumFields()
        ReDim Tagline(NumTagsFound)
        ReDim Tags(NumTagsFound)
        ReDim TagValues(NumTagsFound)
        For x = 1 To NumTagsFound
            Tagline(x) = Trim(FieldSeparator.Field(x))
        Next

        For x = 1 To NumTagsFound
            y = InStr(1, Tagline(x), "(")
            If y > 0 Then
                Tags(x) = LCase(Trim(Left(Tagline(x), y - 1)))
                Tagline(x) = Mid(Tagline(x), y + 1)
                TagValues(x) = Left(Tagline(x), Len(Tagline(x)) - 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts RTF to plain text using a temporary RichTextBox, which the Using block disposes.
    ''' Text that the control rejects as RTF is returned unchanged, so plain input passes through.
    ''' </summary>
    Public Function PlainText(rtfText As String) As String
        Using RichText As New RichTextBox()
            Try
                RichText.Rtf = rtfText
            Catch ex As Exception
                Return rtfText
            End Try
            Return RichText.Text
        End Using
    End Function

    ''' <summary>
    ''' Expands backslash codes in already formatted text: \n, \par, \quote, \tab, \indent1-4,
    ''' \indent(N) and a bare \indent.
    ''' </summary>
    Private Function FormatStringProcessor(ret As String) As String
        Dim x As Integer
        Dim work As String
        Dim temp As String

        x = 0

        ' A doubled backslash is hidden behind "~\\~" first so that text such as "\\n" is not read
        ' as a code. It is changed back to a single "\" only at the end.
        ReplaceAll(ret, "\\", "~\\~")
        ReplaceAll(ret, "\n", Chr(10))
        ReplaceAll(ret, "\par", vbCrLf)
        ReplaceAll(ret, "\quote", Chr(34))
        ReplaceAll(ret, "\tab", vbTab)
        ' The numbered forms must be replaced before the bare "\indent" below, or "\indent2" would
        ' become one indent followed by "2".
        ReplaceAll(ret, "\indent1", Indent(1))
        ReplaceAll(ret, "\indent2", Indent(2))
        ReplaceAll(ret, "\indent3", Indent(3))
        ReplaceAll(ret, "\indent4", Indent(4))

        ' "\indent(" is 8 characters long, so Mid(ret, x + 8) starts at the width. For example,
        ' "a\indent(3)b" becomes "a" & Indent(3) & "b". The search restarts on the rebuilt string
        ' until no "\indent(" remains.
        x = InStr(ret, "\indent(")
        Do While x > 0
            temp = Left(ret, x - 1)
            work = Mid(ret, x + 8)
            x = InStr(work, ")")
            Dim width As String = Left(work, x - 1)
            work = Mid(work, x + 1)
            ret = temp & Indent(CInt(width)) & work
            x = InStr(ret, "\indent(")
        Loop

        ReplaceAll(ret, "\indent", Indent(1))
        ReplaceAll(ret, "~\\~", "\")

        Return ret
    End Function

    ''' <summary>
    ''' Formats with String.Format and then expands the backslash codes. With this ParamArray
    ''' overload, a bad format string or a missing argument gives "&lt;!&gt;" instead of an
    ''' exception.
    ''' </summary>
    Public Function FormatString(Format As String, ParamArray args() As Object) As String
        Dim work As String
        Try
            work = String.Format(Format, args)
        Catch ex As Exception
            Return "<!>"
        End Try

        work = FormatStringProcessor(work)

        Return work

    End Function
    ''' <summary>
    ''' The one-argument and two-argument overloads do the same work without a handler, so a format
    ''' error reaches the caller.
    ''' </summary>
    Public Function FormatString(Format As String, arg0 As Object) As String
        Dim work As String = String.Format(Format, arg0)
        work = FormatStringProcessor(work)
        Return work
    End Function
    Public Function FormatString(Format As String, arg0 As Object, arg1 As Object) As String
        Dim work As String = String.Format(Format, arg0, arg1)
        work = FormatStringProcessor(work)
        Return work
    End Function

    ''' <summary>
    ''' Collects the names listed in every files(...) tag of a library file, with the quotes
    ''' removed, in file order. Tags from several lines add to the same collection. This is the
    ''' format that SaveLibraryFiles writes.
    ''' </summary>
    Public Function ReturnLibraryFiles(LibraryWithPath As String) As Collection
        Dim Retval As New Collection
        Dim FileToRead As New FileReader
        Dim fileLine As String
        Dim TagFound() As String
        Dim TagContent() As String
        Dim i, ind As Integer
        Dim FilesList() As String

        Try
            FileToRead.FileOpen(LibraryWithPath, 0, True)
        Catch ex As Exception
            MsgBox("modHelperFunctions.ReturnLibraryFiles: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace)
            Notify("modHelperFunctions.ReturnLibraryFiles: " & Err.Number & ": " & ex.Message & vbCrLf & "Stack Trace: " & vbCrLf & ex.StackTrace, Priority.None)
        End Try

        ReDim FilesList(0)

        Do While Not FileToRead.FileEOF
            fileLine = FileToRead.FileNextLine

            ReDim TagFound(0)
            ReDim TagContent(0)

            ReturnTagItems(fileLine, TagFound, TagContent)
            For i = 1 To UBound(TagFound)
                Select Case LCase(TagFound(i))
                    Case "files"
                        ReDim FilesList(0)
                        ' The files list is split at commas that are not inside quotes or
                        ' parentheses, so a quoted name containing a comma stays whole.
                        FilesList = ParseArray(TagContent(i), ",", ParserMatch.QuotesParens)
                        For ind = 1 To UBound(FilesList)
                            RemoveQuotes(FilesList(ind))
                            Retval.Add(FilesList(ind))
                        Next

                End Select
            Next
        Loop

        FileToRead.FileClose()

        Return Retval

    End Function

    ''' <summary>
    ''' Rewrites the library file as one line, files("a", "b"), replacing its old contents. Entries
    ''' that are empty after processing are left out.
    ''' </summary>
    Public Sub SaveLibraryFiles(LibraryWithPath As String, IncludedFiles As Collection)
        Dim x As Integer
        Dim LibName As String = "", librarypath As String = ""
        Dim ThisItem As String
        Dim FileToWrite As FileWriter
        Dim FilesString As String

        FilesString = ""
        For x = 1 To IncludedFiles.Count()
            ThisItem = IncludedFiles.Item(x).ToString
            ReturnFileNameAndPath(ThisItem, LibName, librarypath)

            ' Files in the "%sys%\" folder are stored by bare name, while other files keep their
            ' full path. The comparison ignores case.
            If LCase(librarypath) = "%sys%\" Then ThisItem = LibName

            If ThisItem <> "" Then
                If FilesString = "" Then
                    FilesString = FilesString & """" & ThisItem & """"
                Else
                    FilesString = FilesString & ", """ & ThisItem & """"
                End If
            End If
        Next

        FileToWrite = New FileWriter
        FileToWrite.FileOpen(LibraryWithPath, FileWriter.WriteMode.Overwrite)
        FileToWrite.Write("files(" & FilesString & ")")

        FileToWrite.FileClose()

    End Sub

    '  '***********************************************************************
    '  'a few functions to create hashes for text strings. NOTE: they are NOT secure
    '  'and will be susceptible to an exhaustive hash attack. 
    '  'http://msdn.microsoft.com/en-us/library/system.security.cryptography.hashalgorithm(v=vs.71).aspx
    '  ByVal md5Hash As System.Security.Cryptography.MD5 -- this is a pointer to the mD5 Hash function
    '  ByVal input As String -- this contains the raw string to be hashed
    Public Function Md5GetHash(ByVal md5Hash As System.Security.Cryptography.MD5, ByVal input As String) As String
        ' Convert the input string to a byte array and compute the hash.
        Dim data As Byte() = md5Hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))

        ' Create a new Stringbuilder to collect the bytes
        ' and create a string.
        Dim sBuilder As New StringBuilder()

        ' Loop through each byte of the hashed data 
        ' and format each one as a hexadecimal string.
        Dim i As Integer
        ' "x2" writes each byte as two lowercase hex digits, so the 16-byte MD5 result becomes 32
        ' characters.
        For i = 0 To data.Length - 1
            sBuilder.Append(data(i).ToString("x2"))
        Next

        ' Return the hexadecimal string.
        Return sBuilder.ToString()
    End Function

    'Verify a hash
    Public Function Md5VerifyHash(ByVal md5Hash As System.Security.Cryptography.MD5, ByVal input As String, ByVal hash As String) As Boolean
        ' Hash the input.
        Dim hashOfInput As String = Md5GetHash(md5Hash, input)

        ' Create a StringComparer an compare the hashes.
        Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase

        ' The comparison ignores case, so a hash stored in uppercase hex still verifies.
        If 0 = comparer.Compare(hashOfInput, hash) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Hashes the UTF-16 bytes of the text and returns Base64, a 24-character string for MD5. For
    ''' the same input this differs from Md5GetHash, which uses UTF-8 and hex.
    ''' </summary>
    Public Function GenerateHash(SourceText As String) As String

        'Create a UnicodeEncoder to convert between byte array And string.
        Dim ue As New UnicodeEncoding()
        Dim ByteSourceText() As Byte
        Dim ByteHash() As Byte

        ' Create a byte array from source data.
        ByteSourceText = ue.GetBytes(SourceText)

        ' Compute the hash value from the source.
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()

        ByteHash = md5.ComputeHash(ByteSourceText)

        ' And convert it to String format for return 
        Return System.Convert.ToBase64String(ByteHash)

    End Function

    Public Function GenerateFileHash(FileNameWithPath As String) As clsHashAndSize
        Dim Retval As New clsHashAndSize
        Dim FileText As String

        If FileExists(FileNameWithPath) Then
            ' The file is read as decoded text, so Size counts characters rather than bytes. A
            ' missing file returns a clsHashAndSize with its fields unset.
            FileText = My.Computer.FileSystem.ReadAllText(FileNameWithPath)
            Retval.Size = FileText.Length
            Retval.Hash = GenerateHash(FileText)

        End If

        Return Retval

    End Function

    ''' <summary>
    ''' Returns the SHA-256 of the UTF-8 bytes as 64 uppercase hex characters.
    ''' </summary>
    Function SHA256GetHash(ByVal inputString As String) As String
        Dim sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(inputString)
        Dim hash() As Byte = sha.ComputeHash(bytes)

        Dim stringBuilder As New StringBuilder()
        Dim i As Integer
        For i = 0 To hash.Length - 1
            stringBuilder.Append(hash(i).ToString("X2"))
        Next i

        SHA256GetHash = stringBuilder.ToString()

    End Function

    ''' <summary>
    ''' Hashes the raw bytes of the file with SHA-256 and returns it as Base64 with the size in
    ''' bytes. FileShare.Read lets other readers keep the file open while it is hashed. A missing
    ''' file returns empty fields.
    ''' </summary>
    Public Function GenerateBinaryFileHash(FileNameWithPath As String) As clsHashAndSize
        Dim Retval As New clsHashAndSize
        Dim TheFile As FileStream
        Dim Hash() As Byte

        If FileExists(FileNameWithPath) Then
            TheFile = New FileStream(FileNameWithPath, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
            TheFile.Position = 0

            Dim hasher As New System.Security.Cryptography.SHA256CryptoServiceProvider()
            Hash = hasher.ComputeHash(TheFile)
            Retval.Hash = Convert.ToBase64String(Hash)
            Retval.Size = TheFile.Length
            TheFile.Close()
        End If

        Return Retval

    End Function

    ''' <summary>
    ''' Turns entries 1 and up into "1" or "0" and joins them with "|". Any text except "", "False"
    ''' and "0" counts as true, so ("True", "", "yes") gives "1|0|1". The caller's array is also
    ''' overwritten with the normalized values.
    ''' </summary>
    Public Function ReturnStringFromTrueFalseStringArray(a() As String) As String
        Dim x As Integer
        Dim RetVal As String = ""

        For x = 1 To UBound(a)
            If a(x) <> "" AndAlso a(x) <> "False" AndAlso a(x) <> "0" Then
                a(x) = "1"
            Else
                a(x) = "0"
            End If
            If x = 1 Then
                RetVal &= a(x)
            Else
                RetVal &= "|" & a(x)
            End If
        Next

        Return RetVal
    End Function

    ''' <summary>
    ''' Reverses the "|" format into a Boolean array with slot 0 unused and left False. Only "true"
    ''' in any case or "1" gives True, so "1|0|True" gives (False, True, False, True).
    ''' </summary>
    Public Function ReturnTrueFalseArrayFromString(StringValues As String) As Boolean()
        Dim x As Integer
        Dim TempArray() As String
        Dim RetVal() As Boolean

        ReDim TempArray(0)
        ReDim RetVal(0)

        TempArray = ParseArray(StringValues, "|", ParserMatch.None)
        ReDim RetVal(UBound(TempArray))
        For x = 1 To UBound(TempArray)
            If LCase(TempArray(x)) = "true" OrElse TempArray(x) = "1" Then
                RetVal(x) = True
            Else
                RetVal(x) = False
            End If
        Next

        Return RetVal
    End Function

    ''' <summary>
    ''' Returns the values of the array, starting at index 0, as a single string with the values
    ''' separated by Separator ("|" by default), for storing in the settings file.
    ''' </summary>
    Public Function ReturnSettingsStringFromStringArray_ZeroBased(Value() As String, Optional Separator As String = "|") As String
        ' Unlike the 1-based list builders, this starts at Value(0), so the array must hold at
        ' least one element. For example, {"a","b"} gives "a|b".
        Dim SB As New Text.StringBuilder

        SB.Append(Value(0))

        For i = 1 To UBound(Value)
            SB.Append(Separator & Value(i))
        Next

        Return SB.ToString

    End Function

    ''' <summary>
    ''' Writes each Boolean as "1" or "0" starting at index 0. For example, {True, False, True}
    ''' gives "1|0|1", and an empty array cannot be passed.
    ''' </summary>
    Public Function ReturnSettingsStringFromBooleanArray_ZeroBased(Value() As Boolean, Optional Separator As String = "|") As String
        Dim SB As New Text.StringBuilder

        If Value(0) = True Then
            SB.Append("1")
        Else
            SB.Append("0")
        End If

        For i = 1 To UBound(Value)
            If Value(i) Then
                SB.Append(Separator & "1")
            Else
                SB.Append(Separator & "0")
            End If
        Next

        Return SB.ToString

    End Function

End Module
