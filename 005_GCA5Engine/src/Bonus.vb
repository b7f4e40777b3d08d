' Holds one parsed bonus statement: a value expression, a target, optional clauses, and for gains
' bonuses a source item. ResetBonusPartsFromText splits the text on the clause keywords, fills the
' fields, then runs SetBonusAffects and Calculate in that order. Calculate finds the source
' object, evaluates BonusPart through Solver, scales it by the source's level, count, score or
' tag, caps it with Upto, rounds it, and flags ValueChanged. TextFromBonusParts rebuilds the
' statement text from the fields, and XMLRead and XMLWrite persist them. Several methods walk the
' Owner chain up to the GCACharacter, so Owner must be set before parsing or calculating.
Option Strict Off
Option Explicit On

<Serializable()> _
Public Class Bonus
    ''' <summary>
    ''' Followed through the Owner property by RootOwnerChar, and used directly as the source object
    ''' by Calculate when the bonus is not a gains bonus.
    ''' </summary>
    Private MyOwner As Object 'GCACharacter or GCATrait
    ''' <summary>
    ''' Clause keywords handed to the parser; the text after each keyword found is filed under that
    ''' keyword, and the text before the first keyword is filed under "".
    ''' </summary>
    Private MyClauses() As String = {"from", "onlyif", "unless", "listas", "class", "upto", "when", "bymode"}
    Public ItemsIAffect As SortedTraitCollection 'items which MY STRING VALUE affects, if any
    Public ItemsAffectingMe As SortedTraitCollection 'items that affect my STRING VALUE
    ''' <summary>
    ''' Stays 0, with an empty CollectionKey, until IDKey is assigned.
    ''' </summary>
    Private pIDKey As Long = 0
    Private pCollectionKey As String = ""

#Region "Public Properties"

    Public Property IDKey() As Long
        Get
            Return pIDKey
        End Get
        Set(ByVal value As Long)
            pIDKey = value
            ' The setter is the only place CollectionKey changes; an IDKey of 42 gives "k42".
            pCollectionKey = "k" & pIDKey
        End Set
    End Property

    Public ReadOnly Property CollectionKey() As String
        Get
            Return pCollectionKey
        End Get
    End Property

    Public Property Affects As String = ""
    Public Property BonusPart As String = ""
    ''' <summary>
    ''' Codes assigned by ResetBonusPartsFromText: 1 for a signed + or - bonus, 2 for a multiplier,
    ''' 3 for a set value, 4 for a set multiplier; Calculate scales only types 1 and 2.
    ''' </summary>
    Public Property BonusType As Integer = 0
    Public Property FullBonusText As String = ""
    Public Property ListAs As String = ""
    Public Property Notes As String = ""
    Public Property StringValue As String = ""
    Public Property StringValueText As String = ""
    Public Property TargetExt As String = ""
    Public Property TargetName As String = ""
    Public Property TargetPrefix As String = ""
    Public Property TargetTag As String = ""
    ''' <summary>
    ''' 0 for no list; -1 to -4 for owner, me, parent and child; otherwise the list number from the
    ''' prefix, or 1 when the bare name is found among the character's items.
    ''' </summary>
    Public Property TargetType As Integer = 0
    Public Property Upto As String = ""
    ''' <summary>
    ''' Result of Calculate, rounded to four decimals.
    ''' </summary>
    Public Property Value As Double = 0
    Public Property Unless As String = ""
    Public Property OnlyIf As String = ""
    ''' <summary>
    ''' Calculate sets this only when Value or StringValue differs from what it held before the run.
    ''' </summary>
    Public Property ValueChanged As Boolean = False
    Public Property Classes As Collection = New Collection
    Public Property ByMode As String = ""
    ''' <summary>
    ''' Set by Calculate when the multiplier comes out as zero.
    ''' </summary>
    Public Property IgnoreMe As Boolean = False
    Public Property FromPrefix As String = ""
    Public Property FromName As String = ""
    Public Property FromExt As String = ""
    Public Property FromTag As String = ""
    ''' <summary>
    ''' A positive value is a list number; -1 owner, -2 me, -3 parent, -4 child, -5 the character
    ''' itself.
    ''' </summary>
    Public Property FromType As Integer = 0

    ''' <summary>
    ''' True when the text has a from clause, or when XMLRead saw both fromname and targettype.
    ''' </summary>
    Private IAmGains As Boolean = False

    Public Property IsGains() As Boolean
        Get
            Return IAmGains
        End Get
        Set(ByVal value As Boolean)
            IAmGains = value
        End Set
    End Property

    Public Property Owner() As Object
        Get
            Return MyOwner
        End Get
        Set(ByVal value As Object)
            MyOwner = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same reference as Owner, read-only.
    ''' </summary>
    Public ReadOnly Property OwnerObject() As Object
        Get
            Return MyOwner
        End Get
    End Property

    ''' <summary>
    ''' Run by the constructor so that each Bonus gets its own empty collections and starts as a
    ''' non-gains bonus.
    ''' </summary>
    Private Sub InitializeData()
        MyOwner = Nothing
        IAmGains = False
        ItemsIAffect = New SortedTraitCollection
        ItemsAffectingMe = New SortedTraitCollection
        Classes = New Collection
    End Sub

    ''' <summary>
    ''' The source object decides everything below: its tag or level supplies the multiplier, and
    ''' Solver evaluates both BonusPart and Upto against it.
    ''' </summary>
    Public Sub Calculate()
        Dim BonusValue As Double
        Dim SaveValue As Double
        Dim Value1 As Double
        Dim BonusText As String, MyKey As String
        Dim FromObject As Object
        Dim Tmultiple As Double
        Dim FromKeys As Collection

        ' Both values are kept so that ValueChanged can be set by comparison at either exit.
        SaveValue = Value
        Dim SaveString = StringValue

        If IAmGains Then 'deal with gains bonuses
            ' RootOwnerChar only ends at a GCACharacter, so the owner chain must lead to one.
            Dim ThisChar = RootOwnerChar()
            FromKeys = New Collection
            FromObject = Nothing
            ' A positive list type is looked up by name and extension in that list; types -2 (me)
            ' and -4 (child) add no keys and so fall to the no-source branch.
            If FromType > 0 Then
                FromKeys = ThisChar.ItemKeysByNameAndExt(FromName, FromExt, FromType)
            ElseIf FromType = -1 Then 'from owner
                If TypeOf MyOwner Is GCATrait Then
                    With DirectCast(MyOwner, GCATrait)
                        If .TagItem("owned") = "yes" Then
                            MyKey = "k" & .TagItem("keep")
                            If ThisChar.Items.Item(MyKey) IsNot Nothing Then FromKeys.Add(MyKey)
                        End If
                    End With
                End If
            ElseIf FromType = -2 Then 'from me
            ElseIf FromType = -3 Then 'from parent
                ' The parent key is added first and the owner's keep item second; only the first
                ' key is used below.
                If TypeOf MyOwner Is GCATrait Then
                    With DirectCast(MyOwner, GCATrait)
                        If .ParentKey <> "" Then FromKeys.Add(.ParentKey)
                        If .TagItem("owned") = "yes" Then
                            MyKey = "k" & .TagItem("keep")
                            If ThisChar.Items.Item(MyKey) IsNot Nothing Then FromKeys.Add(MyKey)
                        End If
                    End With
                End If
            ElseIf FromType = -4 Then 'child
            ElseIf FromType = -5 Then 'char - special case
                ' The character itself is the source, so FromKeys stays empty and the check below
                ' lets it through instead of exiting.
                FromObject = ThisChar
            Else
                ' Covers type 0 and any value below -5.
                FromKeys = ThisChar.ItemKeysByNameAndExt(FromName, FromExt, FromType)
            End If

            ' When several items match, the first key is used.
            If FromKeys.Count >= 1 Then
                FromObject = ThisChar.Items.Item(FromKeys.Item(1))
            Else
                If TypeOf (FromObject) Is GCACharacter Then
                Else
                    ' With no source the bonus becomes 0 and the method exits early, skipping
                    ' Solver, the multiplier and Upto; a string bonus still gets Value 1 and
                    ' StringValue "0".
                    Value = 0
                    If StringValueText <> "" Then
                        If Value = 0 Then Value = 1 'this is tricky - if the value is 0 then ExpandString will never get to the stringvaluetext.
                        StringValue = "0"
                        ModTools.ReplaceAll(StringValue, "$/", "$") 'replace $/ with $ so only approved divides go through
                    Else : StringValue = ""
                    End If
                    ValueChanged = False
                    If SaveValue <> Value Then ValueChanged = True
                    If SaveString <> StringValue Then ValueChanged = True
                    Exit Sub
                End If
            End If
        Else
            ' A non-gains bonus is evaluated against its own owner.
            FromObject = MyOwner 'use me if not gains bonus
        End If

        If StringValueText <> "" Then
            ' Starting a string-only bonus at 1 keeps it from being zeroed and ignored below.
            BonusValue = 1 'special case, this is a stringvalue-only bonus
        Else
            BonusValue = Solver(BonusPart, FromObject)
        End If

        ' For a character source the multiplier comes from FromTag: no tag or an empty tag gives 0
        ' and the bonus is ignored, a numeric tag gives its number, and other text gives 1. For
        ' example a tag of "3" with BonusPart "+2" and type 1 yields 6.
        If TypeOf (FromObject) Is GCACharacter Then
            Tmultiple = 1
            With DirectCast(FromObject, GCACharacter)
                If FromTag = "" Then
                    Tmultiple = 0
                ElseIf .TagItem(FromTag) = "" Then
                    Tmultiple = 0
                ElseIf IsNumeric(.TagItem(FromTag)) Then
                    Tmultiple = Val(.TagItem(FromTag))
                Else : Tmultiple = 1
                End If
            End With
        Else 'for items
            ' For an item source the item type picks the tag: count for 11, score for 1, level for
            ' every other type. Val of text that is not a number gives 0, which zeroes the bonus.
            Select Case CInt(FromObject.ItemType)
                Case 4, 5, 6, 7, 9, 10, 12
                    Tmultiple = Val(FromObject.TagItem("level"))
                Case 11
                    Tmultiple = Val(FromObject.TagItem("count"))
                Case 1
                    Tmultiple = Val(FromObject.TagItem("score"))
                Case Else 'all else
                    Tmultiple = Val(FromObject.TagItem("level"))
            End Select

            ' A gains bonus with a relative source replaces the multiplier with GetItemVal on a
            ' reference rebuilt from the from fields, resolved against the root owner item;
            ' FromName "owner" with FromTag "level" gives "owner::level".
            If IAmGains AndAlso FromType < 0 Then
                BonusText = ""
                If FromPrefix <> "" Then BonusText = FromPrefix
                BonusText = BonusText & FromName
                If FromExt <> "" Then BonusText = BonusText & " (" & FromExt & ")"
                If FromTag <> "" Then BonusText = BonusText & "::" & FromTag
                Tmultiple = GetItemVal(BonusText, RootOwnerItem(MyOwner))
            End If
        End If

        ' Reset on each run so that a flag from an earlier zero multiplier does not stay set.
        IgnoreMe = False 'make sure this is reset every time
        If Tmultiple = 0 Then
            BonusValue = 0
            IgnoreMe = True
        Else
            ' Type 1 multiplies and type 2 raises to a power: BonusPart 2 with multiplier 3 gives
            ' 6 for type 1 and 8 for type 2. Types 3 and 4 are not scaled.
            If BonusType = 1 Then
                BonusValue = BonusValue * Tmultiple
            ElseIf BonusType = 2 Then
                BonusValue = BonusValue ^ Tmultiple
            End If
        End If

        ' Upto caps only from above, and a cap that evaluates to 0 means no cap: a value of 6 with
        ' Upto 5 becomes 5.
        Value1 = Solver(Upto, FromObject)
        If BonusValue > Value1 And Value1 <> 0 Then
            BonusValue = Value1
        End If

        ' Away-from-zero rounding makes 2.33335 become 2.3334 and -2.33335 become -2.3334.
        BonusValue = Math.Round(BonusValue, 4, MidpointRounding.AwayFromZero)

        Value = BonusValue
        If StringValueText <> "" Then
            If Value = 0 Then Value = 1 'this is tricky - if the value is 0 then ExpandString will never get to the stringvaluetext.
            ' The string result is produced from StringValueText by TextFunctionSolver against the
            ' same source object.
            StringValue = TextFunctionSolver(StringValueText, FromObject)
            ModTools.ReplaceAll(StringValue, "$/", "$") 'replace $/ with $ so only approved divides go through
        Else : StringValue = ""
        End If

        ' ValueChanged is cleared first, so it reflects only this run.
        ValueChanged = False
        If SaveValue <> Value Then ValueChanged = True
        If SaveString <> StringValue Then ValueChanged = True
    End Sub

    ''' <summary>
    ''' Rebuilds a statement that ResetBonusPartsFromText can parse again. Clauses are written in a
    ''' fixed order, and each optional field is wrapped in braces. Notes is written back as the when
    ''' clause, and a gains bonus is written as "to me", with its tag if any, followed by "from" and
    ''' the source name.
    ''' </summary>
    Public Function TextFromBonusParts() As String
        Dim NewText As String
        NewText = ""

        Select Case BonusType
            ' Multiplier and set types get a prefix. A type 1 BonusPart already carries its own + or - sign.
            Case 2
                NewText = NewText & "*"
            Case 3
                NewText = NewText & "="
            Case 4
                NewText = NewText & "=*"
            Case Else
                NewText = NewText & ""
        End Select
        NewText = NewText & BonusPart
        If IsGains Then
            NewText = NewText & " to me"
            If TargetTag <> "" Then NewText = NewText & "::" & TargetTag
            NewText = NewText & " from "
            NewText = NewText & ModHelperFunctions.CombinedName(FromName, FromExt, FromPrefix)
        Else
            NewText = NewText & " to "
            NewText = NewText & ModHelperFunctions.CombinedName(TargetName, TargetExt, TargetPrefix)
            ' The level tag is left out for an ordinary target because level is what
            ' SetBonusAffects assumes when no tag is given.
            If TargetTag <> "" AndAlso TargetTag <> "level" Then NewText = NewText & "::" & TargetTag
        End If
        If Upto <> "" Then NewText = NewText & " upto " & EncloseInBraces(Upto)
        If ListAs <> "" Then NewText = NewText & " listas " & EncloseInBraces(ListAs)
        If Notes <> "" Then NewText = NewText & " when " & EncloseInBraces(Notes)
        If ByMode <> "" Then NewText = NewText & " bymode " & EncloseInBraces(ByMode)
        If Unless <> "" Then NewText = NewText & " unless " & EncloseInBraces(Unless)
        If OnlyIf <> "" Then NewText = NewText & " onlyif " & EncloseInBraces(OnlyIf)
        ' The classes are written as a quoted, comma-separated list, which CreateClasses can read
        ' back.
        If Classes.Count > 0 Then NewText = NewText & " class " & EncloseInBraces(ClassesToString())

        Return NewText
    End Function

    ''' <summary>
    ''' Returns False for blank text, or when the main part has neither " to " nor a space and there
    ''' is no from clause; in that case the fields stay as they were. IAmGains is set from the from
    ''' clause before that check. Many locals share names with properties, which is why the
    ''' assignments at the end use Me.
    ''' </summary>
    Public Function ResetBonusPartsFromText(ByVal TextString As String) As Boolean
        Dim BonusPartsList As Dictionary(Of String, Collection)
        Dim BonusString As String, TargetString As String, TagItem As String, BonusIndex As Integer, BonusType As Integer
        Dim UptoString As String, NotesString As String, TargetPrefix As String, TargetName As String
        Dim TargetExt As String, FromPrefix As String, FromName As String, FromExt As String, TargetPart As String
        Dim classstring As String, ByModeString As String, FromString As String
        Dim FromTypeInt As Integer, TargetTypeInt As Integer, FromTag As String
        Dim ListAsString As String, UnlessString As String, OnlyIfString As String
        Dim FullBonusText As String
        Dim ThisChar As GCACharacter
        Dim ErrorFlag As Boolean
        Dim myparser As Parser
        Dim FromLocation As Integer
        Dim SubString As String, FromStringExt As String

        FullBonusText = ""
        BonusString = ""
        TargetString = ""
        ListAsString = ""
        UnlessString = ""
        OnlyIfString = ""
        ByModeString = ""
        classstring = ""
        FromString = ""
        UptoString = ""
        NotesString = ""
        FromTag = ""
        TargetPrefix = ""
        TargetName = ""
        TargetExt = ""
        TargetPart = ""
        FromTypeInt = 0
        FromPrefix = ""
        FromName = ""
        FromExt = ""
        FromStringExt = ""
        TagItem = ""

        ErrorFlag = True 'true if we have successfully found valid target
        myparser = New Parser

        If TextString.Trim = "" Then
            Return False
        End If

        ' Matching braces, parentheses and quotes keeps a clause keyword inside braces or quotes
        ' from splitting the text.
        myparser.MultiLongParseWithMatching(TextString, MyClauses, ParserMatch.BracesParensQuotes)
        BonusPartsList = myparser.MultiLongSepsAndFollowingFields()

        If BonusPartsList.ContainsKey("") Then
            ' The text before the first clause holds the value and the target, for example "+2 to
            ' Name".
            FullBonusText = BonusPartsList.Item("").Item(1).ToString
        End If

        If BonusPartsList.ContainsKey("upto") Then
            ' Each clause keeps only its first field, with surrounding quotes and braces removed.
            UptoString = BonusPartsList.Item("upto").Item(1).ToString
            RemoveQuotes(UptoString)
            RemoveBraces(UptoString)
        End If

        If BonusPartsList.ContainsKey("when") Then
            NotesString = BonusPartsList.Item("when").Item(1).ToString
            RemoveQuotes(NotesString)
            RemoveBraces(NotesString)
        End If

        If BonusPartsList.ContainsKey("listas") Then
            ListAsString = BonusPartsList.Item("listas").Item(1).ToString
            RemoveQuotes(ListAsString)
            RemoveBraces(ListAsString)
        End If

        If BonusPartsList.ContainsKey("unless") Then
            UnlessString = BonusPartsList.Item("unless").Item(1).ToString
            RemoveQuotes(UnlessString)
            RemoveBraces(UnlessString)
        End If

        If BonusPartsList.ContainsKey("onlyif") Then
            OnlyIfString = BonusPartsList.Item("onlyif").Item(1).ToString
            RemoveQuotes(OnlyIfString)
            RemoveBraces(OnlyIfString)
        End If
        If BonusPartsList.ContainsKey("class") Then
            classstring = BonusPartsList.Item("class").Item(1).ToString
            RemoveQuotes(classstring)
            RemoveBraces(classstring)
        End If

        If BonusPartsList.ContainsKey("bymode") Then
            ByModeString = BonusPartsList.Item("bymode").Item(1).ToString
            RemoveQuotes(ByModeString)
            RemoveBraces(ByModeString)
        End If

        IAmGains = False
        If BonusPartsList.ContainsKey("from") Then
            IAmGains = True
            ' The source reference is split into a "::tag" part, a prefix, and a name with
            ' extension; "owner::level" gives FromName "owner" and FromTag "level".
            FromString = BonusPartsList.Item("from").Item(1).ToString
            RemoveQuotes(FromString)
            RemoveBraces(FromString)
            FromLocation = InStr(FromString, "::")
            If FromLocation > 0 Then
                FromTag = LCase(Mid(FromString, FromLocation + 2))
                FromString = Left(FromString, FromLocation - 1)
            End If
            SepNameAndPrefix(FromString, FromPrefix, FromStringExt)
            SepNameAndExt(FromStringExt, FromName, FromExt)
            FromTypeInt = ReturnListForPrefix(FromPrefix)
            ThisChar = RootOwnerChar()
            ' Without a list prefix, the reserved names map to negative types; "parent" becomes
            ' -3.
            If FromTypeInt = 0 Then
                If LCase(FromName) = "owner" Then FromTypeInt = -1
                If LCase(FromName) = "me" Then FromTypeInt = -2
                If LCase(FromName) = "parent" Then FromTypeInt = -3
                If LCase(FromName) = "child" Then FromTypeInt = -4
                If LCase(FromName) = "char" Then FromTypeInt = -5
                If FromTypeInt = 0 Then
                    ' Otherwise the full name with extension is searched for in list 1, and any
                    ' nonzero position counts as found and sets type 1.
                    FromLocation = ThisChar.ItemPositionByNameAndExt(FromStringExt, 1, 1)
                    If FromLocation Then FromTypeInt = 1
                End If
            End If
        End If

        ' The search runs on lower-cased text, but the slicing uses the original text, which has
        ' the same length, so the case of the value and target is kept. "+2 to Name" gives "+2"
        ' and "Name".
        BonusIndex = myparser.InStrWithMatching(LCase(FullBonusText), " to ", ParserMatch.BracesParensQuotes, 1)
        If BonusIndex > 0 Then
            BonusString = Trim(Left(FullBonusText, BonusIndex - 1))
            TargetString = Trim(Mid(FullBonusText, BonusIndex + 4))
        Else
            ' Without " to ", the first space separates value and target; a gains bonus made of a
            ' single token, such as "+1", takes the whole text as its value.
            BonusIndex = InStr(1, FullBonusText, " ")
            If BonusIndex > 0 Then
                BonusString = Trim(Left(FullBonusText, BonusIndex - 1))
                TargetString = Trim(Mid(FullBonusText, BonusIndex + 1))
            ElseIf IAmGains Then
                BonusString = FullBonusText
            Else
                ErrorFlag = False
            End If
        End If

        RemoveQuotes(TargetString)
        RemoveBraces(TargetString)

        If ErrorFlag Then
            'handle the bonusString
            Select Case Left(BonusString, 1)
                ' The first character sets the type: "+3" and "-3" are type 1 and keep their sign,
                ' "*2" or "x2" is type 2, "=5" is type 3, "=*2" is type 4, and a bare "5" is type
                ' 3. Every prefix except the sign is stripped.
                Case "+", "-"
                    BonusType = 1 'remember this is a + or a - effect
                    BonusString = BonusString 'keep the negative or positive for calculation.
                Case "*", "/", "x", "X"
                    BonusType = 2
                    BonusString = Mid(BonusString, 2)
                Case "="
                    BonusType = 3
                    BonusString = Mid(BonusString, 2)
                    Select Case Left(BonusString, 1)
                        Case "*", "/", "x", "X"
                            BonusType = 4
                            BonusString = Mid(BonusString, 2)
                    End Select
                Case Else
                    BonusType = 3
            End Select
            'handle the targetstring
            BonusIndex = InStr(TargetString, "::")
            ' A trailing $ on the tag marks a string bonus: "Name::notes$" gives tag "notes", and
            ' the value text becomes StringValueText with its quotes removed but its leading sign
            ' kept, so +"abc" becomes +abc.
            If BonusIndex > 0 Then
                TagItem = LCase(Mid(TargetString, BonusIndex + 2))
                TargetString = Left(TargetString, BonusIndex - 1)
                If Right(TagItem, 1) = "$" Then
                    TagItem = Left(TagItem, Len(TagItem) - 1)
                    StringValueText = BonusString
                    If Left(StringValueText, 1) = "+" Or Left(StringValueText, 1) = "-" Then
                        SubString = Mid(StringValueText, 2)
                        RemoveQuotes(SubString)
                        SubString = Left(StringValueText, 1) & SubString
                        StringValueText = SubString
                    Else
                        RemoveQuotes(StringValueText)
                    End If
                End If
            End If

            If IAmGains Then
                ' A gains bonus always targets its own owner.
                TargetName = "me"
                TargetExt = "me"
                TargetPart = ""
                TargetPrefix = ""
            Else
                SepNameAndPrefix(TargetString, TargetPrefix, TargetName)
                ' SepNameAndExt writes the name into the local TargetExt and the extension into
                ' TargetPart; when only the extension is filled, it is turned back into a
                ' parenthesised name.
                SepNameAndExt(TargetName, TargetExt, TargetPart)
                If TargetExt = "" And TargetPart <> "" Then
                    TargetExt = "(" & TargetPart & ")"
                    TargetPart = ""
                End If
            End If

            TargetTypeInt = ReturnListForPrefix(TargetPrefix)
            ThisChar = RootOwnerChar()
            ' Reserved target names are checked against the local that holds the name, and the
            ' lookup in list 1 uses the full name with extension.
            If TargetTypeInt = 0 Then
                If LCase(TargetExt) = "owner" Then TargetTypeInt = -1
                If LCase(TargetExt) = "me" Then TargetTypeInt = -2
                If LCase(TargetExt) = "parent" Then TargetTypeInt = -3
                If LCase(TargetExt) = "child" Then TargetTypeInt = -4
                If TargetTypeInt = 0 Then
                    BonusIndex = ThisChar.ItemPositionByNameAndExt(TargetName, 1, 1)
                    If BonusIndex Then TargetTypeInt = 1
                End If
            End If

            'now set everything
            Me.FullBonusText = TextString
            Me.TargetPrefix = UCase(TargetPrefix)
            ' The locals are swapped here: the local TargetExt holds the name and TargetPart holds
            ' the extension.
            Me.TargetName = LCase(TargetExt)
            Me.TargetExt = LCase(TargetPart)
            Me.TargetType = TargetTypeInt
            Me.TargetTag = LCase(TagItem)
            Me.BonusPart = BonusString
            Me.Upto = UptoString
            Me.BonusType = BonusType
            Me.Notes = NotesString
            Me.ListAs = ListAsString
            Me.Unless = UnlessString
            Me.OnlyIf = OnlyIfString
            ' Classes are rebuilt only when a class clause is present, so earlier classes remain
            ' otherwise.
            If classstring <> "" Then CreateClasses(classstring)
            Me.ByMode = ByModeString
            Me.FromPrefix = UCase(FromPrefix)
            Me.FromName = LCase(FromName)
            Me.FromExt = LCase(FromExt)
            Me.FromType = FromTypeInt
            Me.FromTag = LCase(FromTag)
            ' SetBonusAffects must run first, because it can strip a "pts" suffix from BonusPart
            ' before Calculate evaluates it.
            Me.SetBonusAffects()
            Me.Calculate()
        End If
        Return ErrorFlag
    End Function

    ''' <summary>
    ''' A new key is taken from the character only after a successful parse; a failed parse leaves
    ''' IDKey unchanged.
    ''' </summary>
    Public Function CreateBonusFromText(ByVal TextString As String) As Boolean
        Dim ThisChar As GCACharacter
        If TextString = "" Then Return False
        Dim ReturnVal As Boolean = ResetBonusPartsFromText(TextString)
        If ReturnVal Then 'set the idkey if okay
            ThisChar = RootOwnerChar()
            IDKey = ThisChar.NewKeyTemp
        End If
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Replaces the class collection with the comma-separated names, lower-cased and stripped of
    ''' quotes and braces. Empty names and repeated names are skipped, so '"A", b, a' gives "a" and
    ''' "b".
    ''' </summary>
    Public Sub CreateClasses(ByVal ClassString As String)
        Dim ClassList() As String
        Dim clas As String

        Classes = New Collection
        ClassList = ParseArray(ClassString.Trim.ToLower, ",", ParserMatch.BracesParensQuotes)
        For Each clas In ClassList
            RemoveQuotes(clas)
            RemoveBraces(clas)
            clas = clas.Trim
            If clas <> "" Then
                ' Each class name is also its own key, and Collection.Add refuses a key that is
                ' already present, so the check has to come first.
                If Not Classes.Contains(clas) Then
                    Classes.Add(clas, clas)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Joins the classes with ", ", each one in quotes; an empty collection gives "".
    ''' </summary>
    Public Function ClassesToString() As String
        Dim outstring As String
        Dim cl As String

        outstring = ""
        For Each cl In Classes
            If outstring = "" Then
                outstring = EncloseInQuotes(cl)
            Else
                outstring = outstring & ", " & EncloseInQuotes(cl)
            End If
        Next
        Return outstring
    End Function

    ''' <summary>
    ''' Chooses what the bonus changes: level, points, other, or otherstring. The target tag takes
    ''' precedence over the target name, and a gains bonus without a tag always affects level.
    ''' </summary>
    Public Sub SetBonusAffects()
        Dim Ltemp As String

        If TargetPrefix <> "" Then 'not a character effect, so it's the level, unless it's specified differently
            If Right(LCase(BonusPart), 3) = "pts" Then
                ' For a prefixed target, a "pts" suffix marks a points bonus and is removed, so
                ' "+4 pts" becomes "+4".
                BonusPart = Trim(Left(BonusPart, Len(BonusPart) - 3))
                Affects = "points"
            Else
                Affects = "level"
            End If
        Else
            Ltemp = LCase(TargetName)
            If Ltemp = "mentalskillpoints" OrElse Ltemp = "physicalskillpoints" Then
                Affects = "points"
            ElseIf Ltemp = "mentalspellpoints" OrElse Ltemp = "physicalspellpoints" Then
                Affects = "points"
            ElseIf Ltemp = "stskillpoints" OrElse Ltemp = "dxskillpoints" OrElse Ltemp = "iqskillpoints" OrElse Ltemp = "htskillpoints" Then
                Affects = "points"
            ElseIf Ltemp = "stspellpoints" OrElse Ltemp = "dxspellpoints" OrElse Ltemp = "iqspellpoints" OrElse Ltemp = "htspellpoints" Then
                Affects = "points"
            ElseIf Ltemp = "skillpoints" OrElse Ltemp = "spellpoints" Then
                Affects = "points"
            ElseIf Ltemp = "stskills" OrElse Ltemp = "dxskills" OrElse Ltemp = "iqskills" OrElse Ltemp = "htskills" OrElse Ltemp = "stspells" OrElse Ltemp = "dxspells" OrElse Ltemp = "iqspells" OrElse Ltemp = "htspells" Then
                Affects = "level"
            Else : Affects = "level"
            End If
        End If

        If TargetTag <> "" Then 'character target options
            ' A non-string tag affects "other" unless the tag is level or points; any string bonus
            ' with a tag affects "otherstring".
            If StringValueText = "" Then
                Affects = "other" 'no real need to start with the string - this is for the character sheet
                If TargetTag = "level" Then
                    Affects = "level"
                ElseIf TargetTag = "points" Then
                    Affects = "points"
                End If
            Else
                Affects = "otherstring"
            End If
        End If

        If IsGains Then
            If TargetTag = "" Then Affects = "level"
        End If

    End Sub

#End Region

#Region "Class Creation and Destruction"

    Public Sub New()
        MyBase.New()
        InitializeData()
    End Sub

    ''' <summary>
    ''' Starts from this bonus and follows Owner through late binding until it reaches a character.
    ''' </summary>
    Private Function RootOwnerChar() As GCACharacter
        Dim ThisOwner As Object
        ThisOwner = Me
        Do Until TypeOf (ThisOwner) Is GCACharacter
            ThisOwner = ThisOwner.Owner
        Loop
        Return ThisOwner
    End Function
#End Region

#Region "File I/O"

    ''' <summary>
    ''' Reads up to the closing bonus element and assigns each text node to the field named by the
    ''' element before it. Values are stored as written, without lower-casing, and Calculate is not
    ''' run. The method returns True.
    ''' </summary>
    Public Function XMLRead(ByVal reader As Xml.XmlReader) As Boolean
        Dim TempString As String
        Dim TagValue As String
        TagValue = ""

        Dim HasTargetType As Boolean = False
        Dim HasFromName As Boolean = False

        Do While reader.Read
            Select Case reader.NodeType
                Case Xml.XmlNodeType.Element
                    TagValue = reader.Name
                Case Xml.XmlNodeType.Text
                    TempString = reader.Value
                    Select Case TagValue
                        Case "targetprefix" : TargetPrefix = TempString
                        Case "targetname" : TargetName = TempString
                        Case "targetext" : TargetExt = TempString
                        Case "targettag" : TargetTag = TempString
                        ' The list type is stored by its name and converted back to a number here.
                        Case "targettype" : TargetType = GetListToUseFromName(TempString) : HasTargetType = True
                        Case "bonus", "bonuspart" : BonusPart = TempString
                        Case "affects" : Affects = TempString
                        Case "upto" : Upto = TempString
                        Case "value" : Value = Val(TempString)
                        Case "stringvaluetext" : StringValueText = TempString
                        Case "stringvalue" : StringValue = TempString
                        Case "bonustype" : BonusType = CInt(TempString)
                        Case "notes" : Notes = TempString
                        Case "listas" : ListAs = TempString
                        Case "unless" : Unless = TempString
                        Case "onlyif" : OnlyIf = TempString
                        Case "fullbonustext" : FullBonusText = TempString
                        ' Replaces the whole class collection with the parsed list.
                        Case "classes" : Call CreateClasses(TempString)
                        Case "fromprefix" : FromPrefix = TempString
                        Case "fromname" : FromName = TempString : HasFromName = True
                        Case "fromext" : FromExt = TempString
                        Case "fromtag" : FromTag = TempString
                        Case "fromtype" : FromType = GetListToUseFromName(TempString)
                    End Select
                Case Xml.XmlNodeType.EndElement
                    If reader.Name = "bonus" Then Exit Do
            End Select
        Loop

        ' XMLWrite always writes targettype, so any saved bonus with a FromName is read back as a
        ' gains bonus.
        If HasFromName And HasTargetType Then IAmGains = True

        Return True
    End Function

    ''' <summary>
    ''' Writes the tags that XMLRead reads. Target name, target type, affects, bonuspart, bonustype,
    ''' fullbonustext and value are always written; the other fields are written only when they are
    ''' non-empty. IsGains is not written itself.
    ''' </summary>
    Public Sub XMLWrite(ByVal Writer As System.Xml.XmlWriter)
        Writer.WriteStartElement("bonus")
        If TargetPrefix <> "" Then Writer.WriteElementString("targetprefix", TargetPrefix)
        Writer.WriteElementString("targetname", TargetName)
        If TargetExt <> "" Then Writer.WriteElementString("targetext", TargetExt)
        If TargetTag <> "" Then Writer.WriteElementString("targettag", TargetTag)
        Writer.WriteElementString("targettype", ReturnListNameNew(TargetType))
        Writer.WriteElementString("affects", Affects)
        Writer.WriteElementString("bonuspart", BonusPart)
        Writer.WriteElementString("bonustype", BonusType.ToString)
        Writer.WriteElementString("fullbonustext", FullBonusText)
        If Upto <> "" Then Writer.WriteElementString("upto", Upto)
        Writer.WriteElementString("value", OutNumberShorter(Value))
        If StringValue <> "" Then Writer.WriteElementString("stringvalue", StringValue)
        If StringValueText <> "" Then Writer.WriteElementString("stringvaluetext", StringValueText)
        If Notes <> "" Then Writer.WriteElementString("notes", Notes)
        If ListAs <> "" Then Writer.WriteElementString("listas", ListAs)
        If Unless <> "" Then Writer.WriteElementString("unless", Unless)
        If OnlyIf <> "" Then Writer.WriteElementString("onlyif", OnlyIf)
        If Classes.Count > 0 Then Writer.WriteElementString("classes", ClassesToString)
        If FromName <> "" Then
            ' fromtype is written only together with fromname, which is also what XMLRead needs in
            ' order to restore IsGains.
            Writer.WriteElementString("fromname", FromName)
            Writer.WriteElementString("fromtype", ReturnListNameNew(FromType))
        End If
        If FromPrefix <> "" Then Writer.WriteElementString("fromprefix", FromPrefix)
        If FromExt <> "" Then Writer.WriteElementString("fromext", FromExt)
        If FromTag <> "" Then Writer.WriteElementString("fromtag", FromTag)
        Writer.WriteEndElement()
    End Sub
#End Region

End Class
