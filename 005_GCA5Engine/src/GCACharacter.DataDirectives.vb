Option Strict Off
Option Explicit On
Imports System.Xml.Serialization

Partial Public Class GCACharacter
    Implements ITaggedObject


#Region "Data Directives (Lists, Variables, Counters, Groups, Buckets, Timers...) plus Specialized Input Directives"

    ''' <summary>
    ''' Replaces the first #GROUPLIST( in Text with the named library group's items as one
    ''' formatted line. Returns True only when HandleDirectives reports True for the arguments.
    ''' Text must contain the directive.
    ''' </summary>
    Public Function HandleDirectiveGroupList(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean        '#GROUPLIST() -- This one allows the GMs to display a specific group (ex., "cards" or "Possessions") longhand. This is useful in story mode and debugging, but
        'would probably be considered a "spoiler" in round robins.  It is important to note that this one does NOT generate the "selected" array to preserve RR integrity.

        Dim i As Integer
        Dim tempName As String
        Dim tempContList As String
        Dim InfoObject As Group
        Dim ListSeparator As String
        Dim mysep As Integer
        Dim realItem As Integer
        Dim MissingCloseDelimGuy As Boolean
        Dim Indelim As Boolean
        Dim InParens As Boolean
        Dim InBraces As Boolean
        Dim MasterBraces As Boolean
        Dim MasterQuotes As Boolean

        Dim WorkingText As String
        Dim remainderStr As String
        Dim xprefix As String
        Dim SpecialItem As Boolean
        Dim params() As String
        Dim prepend As String

        HandleDirectiveGroupList = False
        ListSeparator = ""
        prepend = ""
        WorkingText = Text

        ' The offset 11 is the length of "#grouplist(", so tempContList starts just inside the
        ' open paren. For "ab#grouplist(x)c", mysep is 3, xprefix is "ab" and tempContList is
        ' "x)c".
        mysep = InStr(1, LCase$(WorkingText), "#grouplist(")
        xprefix = Left$(WorkingText, mysep - 1)
        tempContList = Mid$(WorkingText, mysep + 11)

        ' The returned position is used as the closing paren: everything before it is the
        ' argument list and everything after it is kept as the remainder.
        mysep = PMatch2(tempContList, MatchContainers.BracesParensQuotes)
        remainderStr = Mid$(tempContList, mysep + 1)
        tempContList = Left$(tempContList, mysep - 1)


        'set up protection to avoid recursion
        NotHandled = ""
        ' Element 0 is skipped, so protected names start at index 1. A protected name found
        ' anywhere in the arguments, as a substring and ignoring case, puts the directive back
        ' unexpanded in Text and NotHandled and returns False.
        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase$(tempContList), LCase$(ProtectedVars(i))) > 0 Then
                'this is recursing
                NotHandled = "#grouplist(" & tempContList & ")"
                Text = xprefix & NotHandled & remainderStr

                Exit Function
            End If
        Next i

        ' Nested directives in the arguments are expanded first. When that reports True, the
        ' result is passed up and Text is left as it came in.
        HandleDirectiveGroupList = HandleDirectives(tempContList, NotHandled, ProtectedVars)
        If HandleDirectiveGroupList = True Then
            Exit Function
        End If
        Dim TempSplit() As String
        ReDim TempSplit(0)
        TempSplit = ParseArray(tempContList, ",", ParserMatch.Quotes)

        For i = 1 To UBound(TempSplit)
            RemoveQuotes(TempSplit(i))
        Next i


        '#GROUPLIST (list name, prepend, append, flags, master prepend, master append, somename)
        'Flags parameter allows inquotes, parens and noprefix (not indoublequotes due to nesting).
        'MasterPrepend and MasterAppend allows you to prepend and append the entire list with additional text (ex., question marks)

        'only prepend, append and flags are parsed from varprepend
        Dim varprepend As String


        varprepend = ""
        ' The first argument is the group name and the rest are joined back with leading
        ' commas. "Cards, a, b" gives tempName "cards" and varprepend ",a,b".
        If UBound(TempSplit) > 1 Then
            tempName = Trim$(LCase$(TempSplit(1)))

            For i = 2 To UBound(TempSplit)
                varprepend = varprepend & "," & TempSplit(i)
            Next i
        Else 'straight case, nothing spiffy
            tempName = Trim$(LCase$(TempSplit(1)))
        End If


        'initialize flags
        Indelim = False
        InParens = False
        MasterQuotes = False
        InBraces = False
        MissingCloseDelimGuy = False
        SpecialItem = False
        MasterBraces = False

        If varprepend <> "" Then
            Dim tparseSp() As String
            Dim firstParse() As String

            ReDim tparseSp(0)
            ReDim firstParse(0)
            ReturnTagItems(varprepend, tparseSp, firstParse)
            For i = 1 To UBound(tparseSp)
                ' Only append, prepend and flags are acted on. Any other tag name in the
                ' arguments is ignored.
                Select Case LCase$(tparseSp(i))
                    Case "append"
                        ListSeparator = firstParse(i)
                    Case "prepend"
                        prepend = firstParse(i)
                    Case "flags"
                        ReDim params(0)
                        params = ParseArray(firstParse(i), ",", ParserMatch.None)

                        ' Flags are applied left to right, so noquotes clears inquotes only
                        ' when it comes after it. Unknown flag words are ignored.
                        For realItem = 1 To UBound(params)
                            Select Case LCase$(params(realItem))
                                Case "quotes", "inquotes"
                                    Indelim = True
                                Case "indoublequotes", "indoubledquotes"
                                    MissingCloseDelimGuy = True
                                Case "noquotes"
                                    Indelim = False
                                Case "masterquotes"
                                    MasterQuotes = True
                                Case "parens", "parenit", "inparens"
                                    InParens = True
                                Case "inbraces"
                                    InBraces = True
                                Case "masterbraces"
                                    MasterBraces = True
                                Case "noprefix"
                                    SpecialItem = True
                            End Select
                        Next realItem
                End Select
            Next i
        End If


        'assuming the above works out, I should get all the variables in place that I want
        'time to get the return string.

        SepNameAndPrefix(tempName, WorkingText, tempName)
        WorkingText = ""
        ' An unknown group gives an empty list, so the directive is removed from Text with
        ' nothing in its place and False is still returned.
        InfoObject = MyLibrary.Groups(tempName)
        If InfoObject IsNot Nothing Then
            ' Each item is built in a fixed order: prefix and colon, name, NameExt in parens,
            ' then inquotes, indoublequotes, parens and braces, then prepend and append, then
            ' master quotes and master braces. With noprefix, inquotes, parens, prepend "+"
            ' and append "!", the item Sword with NameExt Fine becomes +("Sword (Fine)")!
            For i = 1 To InfoObject.Count
                tempContList = ""
                If SpecialItem = False Then
                    tempContList = ReturnListPrefix(InfoObject.Item(i).ItemType)
                    tempContList = tempContList & ":"
                End If
                tempContList = tempContList & InfoObject.Item(i).Name
                If InfoObject.Item(i).NameExt <> "" Then
                    tempContList = tempContList & " (" & InfoObject.Item(i).NameExt & ")"
                End If
                If Indelim = True Then
                    tempContList = ChrW(34) & tempContList & ChrW(34)
                End If
                If MissingCloseDelimGuy = True Then
                    tempContList = ChrW(34) & ChrW(34) & tempContList & ChrW(34) & ChrW(34)
                End If
                If InParens = True Then
                    tempContList = "(" & tempContList & ")"
                End If
                'If under braces, add the braces
                If InBraces = True Then
                    tempContList = "{" & tempContList & "}"
                End If
                'now need to add in prepending string. 
                tempContList = prepend & tempContList
                'and appending string
                tempContList = tempContList & ListSeparator
                'if under master quotes, add quotes to entire varprepend
                If MasterQuotes = True Then
                    tempContList = ChrW(34) & tempContList & ChrW(34)

                End If
                If MasterBraces Then
                    tempContList = "{" & tempContList & "}"
                End If

                ' Items are always joined with ", ", and the append value goes on every item,
                ' the last one too. Append ";" on items A and B gives "A;, B;".
                If WorkingText = "" Then
                    WorkingText = tempContList
                Else
                    WorkingText = WorkingText & ", " & tempContList
                End If
            Next i
        End If

        Text = xprefix & WorkingText & remainderStr

        Exit Function

    End Function


    ''' <summary>
    ''' Replaces #GET(name) with the stored string of that name. When the name is unknown, the
    ''' directive is kept for a later pass.
    ''' </summary>
    Public Function HandleDirectiveGet(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean   '#GET(xxxx)

        Dim i As Integer
        Dim tstr As String
        Dim WorkingText As String
        Dim xprefix As String
        Dim remainderstr As String

        HandleDirectiveGet = False


        WorkingText = Text

        ' The offset 5 is the length of "#get(". The other handlers use 7 for "#input(", 14
        ' for "#inputreplace(", 12 for "#inputtotag(" and 19 for "#inputtotagreplace(".
        i = InStr(1, LCase$(WorkingText), "#get(")
        xprefix = Left$(WorkingText, i - 1)
        tstr = Mid$(WorkingText, i + 5)

        i = PMatch2(tstr, MatchContainers.BracesParensQuotes)
        remainderstr = Mid$(tstr, i + 1)
        tstr = Left$(tstr, i - 1)

        'set up protection to avoid recursion
        NotHandled = ""
        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase$(tstr), LCase$(ProtectedVars(i))) > 0 Then
                'this is recursing
                NotHandled = "#get(" & tstr & ")"
                Text = xprefix & NotHandled & remainderstr

                Exit Function
            End If
        Next i

        HandleDirectiveGet = HandleDirectives(tstr, NotHandled, ProtectedVars)
        If HandleDirectiveGet = True Then
            Exit Function
        End If

        ' The key is the lowercased argument without trimming, so spaces around the name
        ' become part of the key.
        Dim tempval As String
        tempval = tstr.ToLower

        If MyLibrary.StoredStrings.ContainsKey(tempval) Then
            tstr = MyLibrary.StoredStrings.Item(tempval)


            ' Only the local copy is converted, and the value kept in StoredStrings stays as
            ' it was.
            PMarkToCRLF(tstr)
            Text = xprefix & tstr & remainderstr
        Else
            'if we have processed the GMSection and we still have GET statements, then there is a problem.
            'so let's warn the user, even though this is where things like Required Equipment MISSING will come from
            If EngineConfig.VerboseTemplateProcessing Then
                Notify("No stored value for #Get: " & tempval, Priority.Red)

            End If
            ' The unmatched directive goes back into Text and into NotHandled, and False is
            ' returned.
            NotHandled = "#get(" & tstr & ")"
            Text = xprefix & NotHandled & remainderstr
        End If
    End Function


    ''' <summary>
    ''' Asks for one value and puts it wherever %input% appears in the text around the
    ''' directive.
    ''' </summary>
    Public Function HandleDirectiveInput(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean     '#INPUT
        'two parameters: first is prompt, second is default entry 
        'can be used to pass in variables such as name or other things
        'can use for quick, randomly generated text (such as NPC names) or for quick choices
        'second parameter is whatever the user had in the last time text.

        Dim i As Integer
        Dim WorkingText As String
        Dim tstrArray() As String
        Dim xprefix As String
        Dim strReplacement As String
        Dim userentry As String
        Dim varoriginal As String
        Dim InputTitle As String
        Dim Prompt As String
        Dim ReplaceStr As String
        Dim remainderstr As String
        Dim trueReplace As String


        HandleDirectiveInput = False
        ReplaceStr = ""
        userentry = ""
        varoriginal = ""
        InputTitle = ""


        WorkingText = Text

        i = InStr(1, LCase$(WorkingText), "#input(")
        xprefix = Left$(WorkingText, i - 1)
        strReplacement = Mid$(WorkingText, i + 7)

        i = PMatch2(strReplacement, MatchContainers.BracesParensQuotes)
        remainderstr = Mid$(strReplacement, i + 1)
        strReplacement = Left$(strReplacement, i - 1)

        'set up protection to avoid recursion
        NotHandled = ""
        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase$(strReplacement), LCase$(ProtectedVars(i))) > 0 Then
                'this is recursing
                NotHandled = "#input(" & strReplacement & ")"
                Text = xprefix & NotHandled & remainderstr

                Exit Function
            End If
        Next i

        HandleDirectiveInput = HandleDirectives(strReplacement, NotHandled, ProtectedVars)
        If HandleDirectiveInput = True Then
            Exit Function
        End If

        'have to split up the stuff after #Input 
        ReDim tstrArray(0)
        tstrArray = ParseArray(strReplacement, ",", ParserMatch.QuotesBraces)
        ' Commas inside quotes or braces do not split. A braced argument has only its braces
        ' removed, so RemoveQuotes is not applied to it.
        For i = 1 To UBound(tstrArray)
            If InBraces(tstrArray(i)) Then
                RemoveBraces(tstrArray(i))
            Else
                RemoveQuotes(tstrArray(i))
            End If
        Next i

        userentry = ""
        varoriginal = ""
        InputTitle = "GCA Input"

        ' Zero arguments or more than three leave the default prompt, no default entry and the
        ' GCA Input title.
        Select Case UBound(tstrArray)
            Case 1 'prompt
                userentry = tstrArray(1)
            Case 2 'prompt and default entry
                userentry = tstrArray(1)
                varoriginal = tstrArray(2)
            Case 3
                userentry = tstrArray(1)
                varoriginal = tstrArray(2)
                InputTitle = tstrArray(3) 'this is a parameter to let the user set a little name so we can use this command for multiple things

        End Select

        If userentry = "" Then userentry = "Please enter value:"

        ' Queued responses come first, then safe mode, then the dialog, so no InputBox is
        ' shown while responses are queued. A popped response is used up even when it leads to
        ' a bailout.
        If ResponseCount() > 0 Then
            ReplaceStr = PopResponse()

        Else


            'if Safeplayonly, then pull the original text and use it rather than popping up input boxes
            If (Flags And 65536) <> 0 Then
                If varoriginal <> "" Then
                    ReplaceStr = varoriginal
                Else
                    ReplaceStr = "FILL THIS IN"
                End If
            Else
                ReplaceStr = InputBox(userentry, InputTitle, varoriginal)

            End If
        End If

        ' An empty answer, which is also what InputBox returns on Cancel, returns True and
        ' leaves Text as it was, directive included.
        If ReplaceStr = "" Then
            'treat it as a bailout
            HandleDirectiveInput = True
            Exit Function
        End If


        ' The directive is dropped, and every %input% in the surrounding text, before or after
        ' it, takes the answer. "Name: %input% #input(Your name)" answered "Bo" gives "Name:
        ' Bo ".
        trueReplace = xprefix & remainderstr

        Prompt = "%input%"
        ReplaceAll(trueReplace, Prompt, ReplaceStr)
        Text = trueReplace

    End Function

    ''' <summary>
    ''' Asks for one value and replaces every occurrence of a given search text in the
    ''' surrounding text with it.
    ''' </summary>
    Public Function HandleDirectiveInputReplace(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean       '#INPUTREPLACE(ENTRY,VALUE)  
        'this version is meant specifically for inserting the user input into a certain part of text, instead of replacing the whole thing with the input like the original version does
        'first parameter is prompt, second parameter is the "delimiter" in the text, third is the default entry, fourth is the input title
        'so you can use #InputReplace("please enter a value","Big Table","My Table") and just replace "Big Table" with the value you input.

        'the main difference is that this returns the edited text and does not simply replace the text.

        Dim i As Integer
        Dim WorkingText As String
        Dim tstrArray() As String
        Dim xprefix As String
        Dim strReplacement As String
        Dim userentry As String
        Dim varoriginal As String
        Dim InputTitle As String
        Dim Prompt As String
        Dim ReplaceStr As String
        Dim remainderstr As String
        Dim trueReplace As String

        HandleDirectiveInputReplace = False
        ReplaceStr = ""
        userentry = ""
        varoriginal = ""
        InputTitle = ""
        trueReplace = ""

        WorkingText = Text

        i = InStr(1, LCase$(WorkingText), "#inputreplace(")
        xprefix = Left$(WorkingText, i - 1)
        strReplacement = Mid$(WorkingText, i + 14)

        i = PMatch2(strReplacement, MatchContainers.BracesParensQuotes)
        remainderstr = Mid$(strReplacement, i + 1)
        strReplacement = Left$(strReplacement, i - 1)


        'set up protection to avoid recursion
        NotHandled = ""
        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase$(strReplacement), LCase$(ProtectedVars(i))) > 0 Then
                'this is recursing
                NotHandled = "#inputreplace(" & strReplacement & ")"
                Text = xprefix & NotHandled & remainderstr

                Exit Function
            End If
        Next i

        HandleDirectiveInputReplace = HandleDirectives(strReplacement, NotHandled, ProtectedVars)
        If HandleDirectiveInputReplace = True Then
            Exit Function
        End If

        'have to split up the stuff after #Input 
        ReDim tstrArray(0)
        tstrArray = ParseArray(strReplacement, ",", ParserMatch.QuotesBraces)
        For i = 1 To UBound(tstrArray)
            If InBraces(tstrArray(i)) Then
                RemoveBraces(tstrArray(i))
            Else
                RemoveQuotes(tstrArray(i))
            End If
        Next i

        ' With a single argument, that argument is the search text, not the prompt.
        Select Case UBound(tstrArray)
            Case 0  'No parameters sent, so flag error and skip out.
                If EngineConfig.VerboseTemplateProcessing Then
                    Notify("Improper #InputReplace directive: " & Text, Priority.None)
                End If
                HandleDirectiveInputReplace = True
                Exit Function
            Case 1 'input, default entry
                userentry = "Please enter value:"
                trueReplace = tstrArray(1)
                varoriginal = ""
                InputTitle = "GCA Input"
            Case 2 'input, default entry
                userentry = tstrArray(1)
                trueReplace = tstrArray(2)
                varoriginal = ""
                InputTitle = "GCA Input"

            Case 3
                userentry = tstrArray(1)
                trueReplace = tstrArray(2)
                varoriginal = tstrArray(3)
                InputTitle = "GCA Input"
            Case 4
                userentry = tstrArray(1)
                trueReplace = tstrArray(2)
                varoriginal = tstrArray(3)
                InputTitle = tstrArray(4)
        End Select


        If ResponseCount() > 0 Then
            ReplaceStr = PopResponse()

        Else
            If (Flags And 65536) <> 0 Then
                If varoriginal <> "" Then
                    ReplaceStr = varoriginal
                Else
                    ReplaceStr = "FILL THIS IN"
                End If
            Else
                ReplaceStr = InputBox(userentry, InputTitle, varoriginal)

            End If
        End If
        If ReplaceStr = "" Then
            'treat as bail out
            HandleDirectiveInputReplace = True
            Exit Function

        End If
        ' "My Big Table #inputreplace("Name?","Big Table")" answered "Oak" gives "My Oak ".
        Prompt = xprefix & remainderstr
        ReplaceAll(Prompt, trueReplace, ReplaceStr)
        Text = Prompt


    End Function

    ''' <summary>
    ''' Stores the answer as a tag in the text, written as ,name(value). It prompts only when
    ''' that tag has no value yet.
    ''' </summary>
    Public Function HandleDirectiveInputToTag(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean        '#INPUTTOTAG(TAGNAME, PROMPT, DEFAULT)   'and you could stack clothes items this way too!
        'first parameter is prompt, second parameter is tagname to tag to, third parameter is the default entry
        'What we will do here is check if something is ALREADY TAGGED with the Tag name (which may be more durable)
        'If so, we keep that value and do not ask again.
        'if not, the input is added to the text as the tag.
        'Compare how it is done in #INPUT and you will see this new code does that!

        '#inputtotag(badge number,,11),badge(badge number)

        Dim i As Integer
        Dim WorkingText As String
        Dim tstrArray() As String
        Dim xprefix As String
        Dim strReplacement As String
        Dim userentry As String
        Dim varoriginal As String
        Dim InputTitle As String
        Dim Prompt As String
        Dim ReplaceStr As String
        Dim tagname As String
        Dim remainderstr As String
        Dim trueReplace As String

        HandleDirectiveInputToTag = False
        ReplaceStr = ""
        userentry = ""
        varoriginal = ""
        InputTitle = ""
        Prompt = ""
        tagname = ""


        WorkingText = Text

        i = InStr(1, LCase$(WorkingText), "#inputtotag(")
        xprefix = Left$(WorkingText, i - 1)
        strReplacement = Mid$(WorkingText, i + 12)

        i = PMatch2(strReplacement, MatchContainers.BracesParensQuotes)
        remainderstr = Mid$(strReplacement, i + 1)
        strReplacement = Left$(strReplacement, i - 1)


        'set up protection to avoid recursion
        NotHandled = ""
        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase$(strReplacement), LCase$(ProtectedVars(i))) > 0 Then
                'this is recursing
                NotHandled = "#inputtotag(" & strReplacement & ")"
                Text = xprefix & NotHandled & remainderstr

                Exit Function
            End If
        Next i

        HandleDirectiveInputToTag = HandleDirectives(strReplacement, NotHandled, ProtectedVars)
        If HandleDirectiveInputToTag = True Then
            Exit Function
        End If

        'have to split up the stuff after #Input 
        ReDim tstrArray(0)
        tstrArray = ParseArray(strReplacement, ",", ParserMatch.QuotesBraces)
        For i = 1 To UBound(tstrArray)
            If InBraces(tstrArray(i)) Then
                RemoveBraces(tstrArray(i))
            Else
                RemoveQuotes(tstrArray(i))
            End If
        Next i

        ' Two to four arguments are needed: prompt, tag name, default and title. The tag name
        ' is lowercased, so the tag is always written in lowercase.
        Select Case UBound(tstrArray)
            Case 2 'input, default entry
                userentry = tstrArray(1)
                tagname = LCase$(tstrArray(2))
                varoriginal = ""
                InputTitle = "GCA Input"
            Case 3
                userentry = tstrArray(1)
                tagname = LCase$(tstrArray(2))
                varoriginal = tstrArray(3)
                InputTitle = "GCA Input"
            Case 4
                userentry = tstrArray(1)
                tagname = LCase$(tstrArray(2))
                varoriginal = tstrArray(3)
                InputTitle = tstrArray(4)
            Case Else

                If EngineConfig.VerboseTemplateProcessing Then
                    Notify("Improper #InputToTag directive: " & Text, Priority.None)
                End If
                HandleDirectiveInputToTag = True
                Exit Function
        End Select

        ' The tag is read from the text with this directive already removed. A non-empty value
        ' means the tag was filled on an earlier pass, so the directive is dropped, nothing is
        ' asked and no queued response is used up.
        trueReplace = xprefix & remainderstr 'THIS IS NEEDED TO FIND WHETHER WE ALREADY HAVE A VALUE FOR THE TAG AND THEN EXIT THE FUNCTION IF SO.
        WorkingText = GetTag(tagname, trueReplace)
        'added this so it would not resubstitute after a first pass
        If WorkingText <> "" Then
            If EngineConfig.VerboseTemplateProcessing Then
                Notify("we already have a value for that tag!: " & tagname & " = " & WorkingText, Priority.None)
            End If
            Text = trueReplace
            Exit Function
        End If

        If ResponseCount() > 0 Then
            ReplaceStr = PopResponse()
        Else

            If (Flags And 65536) <> 0 Then
                If varoriginal <> "" Then
                    ReplaceStr = varoriginal
                Else
                    ReplaceStr = "FILL THIS IN"
                End If
            Else
                ReplaceStr = InputBox(userentry, InputTitle, varoriginal)


            End If
        End If

        If ReplaceStr = "" Then
            'treat as a bailout
            HandleDirectiveInputToTag = True
            Exit Function
        End If


        ' Only the counts of ( and ) are compared, so ")(" passes. This message box can appear
        ' in safe mode too, when the default is unbalanced.
        If InCount(ReplaceStr, ")") <> InCount(ReplaceStr, "(") Then
            MsgBox("You entered a mismatched number of parentheses, which is not allowed. Please try again.")
            HandleDirectiveInputToTag = True
            Exit Function
        End If

        Dim alreadyStr As String

        ' The tag is found only when written with a leading comma as ,name( and, for the test
        ' on the next line, in lowercase. Otherwise a new tag is added at the end.
        alreadyStr = "," & tagname & "("
        If InStr(1, trueReplace, alreadyStr) > 0 Then
            i = InStr(1, LCase$(trueReplace), alreadyStr)
            xprefix = Left$(trueReplace, i - 1)
            strReplacement = Mid$(trueReplace, i + Len(alreadyStr))

            i = PMatch2(strReplacement, MatchContainers.BracesParensQuotes)
            remainderstr = Mid$(strReplacement, i + 1)
            strReplacement = Left$(strReplacement, i - 1)
            ' The old value between the tag's parens is dropped and the answer takes its
            ' place.
            trueReplace = xprefix & alreadyStr & ReplaceStr & ")" & remainderstr
        Else
            ' "Badge #inputtotag(Number?,badge number)" answered "11" gives "Badge ,badge
            ' number(11)".
            trueReplace = trueReplace & alreadyStr & ReplaceStr & ")"
        End If
        Text = trueReplace

    End Function      'WORKS, TESTED 1/15/04


    ''' <summary>
    ''' Same as #INPUTTOTAG, except that an existing tag value never stops the prompt, so this
    ''' always asks and overwrites.
    ''' </summary>
    Public Function HandleDirectiveInputToTagReplace(ByRef Text As String, ByRef NotHandled As String, ByVal ProtectedVars() As String) As Boolean       '#INPUTTOTAGREPLACE(TAGNAME, PROMPT, DEFAULT)   'and you could stack stuff too!
        '#inputtotagreplace("Enter name of Shirt:","shirt title")
        'Then, you define your text here, as in #Def(Shirt,Lonesome George#inputtotagreplace("Enter name of shirt to replace:","shirt title")) and add it to the live table file.
        'then, if you wish to re-edit what you just input, you simply enter it again with whatever template command you prefer, plus limit the range if applicable.

        Dim i As Integer
        Dim WorkingText As String
        Dim tstrArray() As String
        Dim xprefix As String
        Dim strReplacement As String
        Dim userentry As String
        Dim varoriginal As String
        Dim InputTitle As String
        Dim Prompt As String
        Dim ReplaceStr As String
        Dim tagname As String
        Dim remainderstr As String
        Dim trueReplace As String

        HandleDirectiveInputToTagReplace = False
        ReplaceStr = ""
        userentry = ""
        varoriginal = ""
        InputTitle = ""
        Prompt = ""
        tagname = ""

        WorkingText = Text

        i = InStr(1, LCase$(WorkingText), "#inputtotagreplace(")
        xprefix = Left$(WorkingText, i - 1)
        strReplacement = Mid$(WorkingText, i + 19)

        i = PMatch2(strReplacement, MatchContainers.BracesParensQuotes)
        remainderstr = Mid$(strReplacement, i + 1)
        strReplacement = Left$(strReplacement, i - 1)


        'set up protection to avoid recursion
        NotHandled = ""
        For i = 1 To UBound(ProtectedVars)
            If InStr(1, LCase$(strReplacement), LCase$(ProtectedVars(i))) > 0 Then
                'this is recursing
                NotHandled = "#inputtotagreplace(" & strReplacement & ")"
                Text = xprefix & NotHandled & remainderstr

                Exit Function
            End If
        Next i

        HandleDirectiveInputToTagReplace = HandleDirectives(strReplacement, NotHandled, ProtectedVars)
        If HandleDirectiveInputToTagReplace = True Then
            Exit Function
        End If


        'have to split up the stuff after #Input 
        ReDim tstrArray(0)
        tstrArray = ParseArray(strReplacement, ",", ParserMatch.QuotesBraces)
        For i = 1 To UBound(tstrArray)
            If InBraces(tstrArray(i)) Then
                RemoveBraces(tstrArray(i))
            Else
                RemoveQuotes(tstrArray(i))
            End If
        Next i

        Select Case UBound(tstrArray)
            Case 2 'input, default entry
                userentry = tstrArray(1)
                tagname = LCase$(tstrArray(2))
                varoriginal = ""
                InputTitle = "GCA Input"
            Case 3
                userentry = tstrArray(1)
                tagname = LCase$(tstrArray(2))
                varoriginal = tstrArray(3)
                InputTitle = "GCA Input"
            Case 4
                userentry = tstrArray(1)
                tagname = LCase$(tstrArray(2))
                varoriginal = tstrArray(3)
                InputTitle = tstrArray(4)
            Case Else
                If EngineConfig.VerboseTemplateProcessing Then
                    Notify("Improper #InputToTagReplace directive: " & Text, Priority.None)
                End If
                HandleDirectiveInputToTagReplace = True
                Exit Function
        End Select

        ' GetTag is not checked here, unlike #INPUTTOTAG, so a filled tag is replaced on every
        ' pass.
        trueReplace = xprefix & remainderstr

        If ResponseCount() > 0 Then
            ReplaceStr = PopResponse()
        Else

            If (Flags And 65536) <> 0 Then
                If varoriginal <> "" Then
                    ReplaceStr = varoriginal
                Else
                    ReplaceStr = "FILL THIS IN"
                End If
            Else
                ReplaceStr = InputBox(userentry, InputTitle, varoriginal)


            End If
        End If

        If ReplaceStr = "" Then
            'treat as a bailout
            HandleDirectiveInputToTagReplace = True
            Exit Function
        End If


        If InCount(ReplaceStr, ")") <> InCount(ReplaceStr, "(") Then
            MsgBox("You entered a mismatched number of parenthesis, which is not allowed. Please try again.")
            HandleDirectiveInputToTagReplace = True
            Exit Function
        End If

        Dim alreadyStr As String

        alreadyStr = "," & tagname & "("
        If InStr(1, trueReplace, alreadyStr) > 0 Then
            i = InStr(1, LCase$(trueReplace), alreadyStr)
            xprefix = Left$(trueReplace, i - 1)
            strReplacement = Mid$(trueReplace, i + Len(alreadyStr))

            i = PMatch2(strReplacement, MatchContainers.BracesParensQuotes)
            remainderstr = Mid$(strReplacement, i + 1)
            strReplacement = Left$(strReplacement, i - 1)
            trueReplace = xprefix & alreadyStr & ReplaceStr & ")" & remainderstr
        Else
            trueReplace = trueReplace & alreadyStr & ReplaceStr & ")"
        End If
        Text = trueReplace

    End Function


#End Region
End Class
