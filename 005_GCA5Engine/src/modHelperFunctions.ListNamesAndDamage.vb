Imports System.Text

''' <summary>
''' Log indentation, the trait list names and prefixes, and the GDF, damage and DB helpers.
''' List numbers are the constants of modConstants: 1 Stats to 12 Templates; 0 is no list.
''' </summary>
Partial Public Module modHelperFunctions

#Region "Indentation of log text"
    Private IndentLevel As Integer = 0
    Private Const IndentText As String = "    "

    ''' <summary>
    ''' The indent of the current level, plus Levels more steps.
    ''' </summary>
    Public Function Indent(Optional ByVal Levels As Integer = 0) As String
        Dim Steps As Integer = IndentLevel + Levels
        If Steps <= 0 Then Return ""
        Return New StringBuilder().Insert(0, IndentText, Steps).ToString
    End Function
    Public Sub PushIndent()
        IndentLevel += 1
    End Sub
    Public Sub PopIndent()
        If IndentLevel > 0 Then IndentLevel -= 1
    End Sub
#End Region

#Region "List names and prefixes"
    ' Index = list number.
    Private ReadOnly ListNamesNew() As String = {"", "Attributes", "Languages", "Cultures", "Advantages", "Perks", "Disadvantages", "Quirks", "Features", "Skills", "Spells", "Equipment", "Templates"}
    Private ReadOnly ListNamesOld() As String = {"", "Stats", "Languages", "Cultures", "Ads", "Perks", "Disads", "Quirks", "Features", "Skills", "Spells", "Equipment", "Packages"}
    Private ReadOnly ListNamesLong() As String = {"", "Attributes", "Languages", "Cultural Familiarities", "Advantages", "Perks", "Disadvantages", "Quirks", "Features", "Skills", "Spells", "Equipment", "Templates"}
    Private ReadOnly ListPrefixes() As String = {"", "ST", "LA", "CU", "AD", "PE", "DI", "QU", "FE", "SK", "SP", "EQ", "TE"}

    Private Function ListEntry(ByVal Names() As String, ByVal ListNumber As Integer) As String
        If ListNumber < 0 OrElse ListNumber > UBound(Names) Then Return ""
        Return Names(ListNumber)
    End Function

    ''' <summary>
    ''' The list name used in data and character files, such as "Advantages".
    ''' </summary>
    Public Function ReturnListNameNew(ByVal ListNumber As Integer) As String
        Return ListEntry(ListNamesNew, ListNumber)
    End Function
    ''' <summary>
    ''' The short list name of the "itemtype" tag, such as "Ads".
    ''' </summary>
    Public Function ReturnListName(ByVal ListNumber As Integer) As String
        Return ListEntry(ListNamesOld, ListNumber)
    End Function
    ''' <summary>
    ''' The list name shown to the user, such as "Cultural Familiarities".
    ''' </summary>
    Public Function ReturnLongListName(ByVal ListNumber As Integer) As String
        Return ListEntry(ListNamesLong, ListNumber)
    End Function
    ''' <summary>
    ''' The prefix (without colon) that names an item of the list, such as "AD".
    ''' </summary>
    Public Function ReturnListPrefix(ByVal ListNumber As Integer) As String
        Return ListEntry(ListPrefixes, ListNumber)
    End Function

    ''' <summary>
    ''' The list number for a prefix such as "SK" or "sk:", from the prefix table; 0 when unknown.
    ''' </summary>
    Public Function ReturnListForPrefix(ByVal Prefix As String) As Integer
        If prefixName Is Nothing Then InitPrefixLists()
        Prefix = UCase(Trim(Prefix))
        If Prefix.EndsWith(":") Then Prefix = Left(Prefix, Len(Prefix) - 1)
        If Prefix = "" Then Return 0
        For i As Integer = 1 To UBound(prefixName)
            If prefixName(i) = Prefix Then Return prefixListRef(i)
        Next
        Return 0
    End Function
    Public Function ReturnTraitTypeForPrefix(ByVal Prefix As String) As TraitTypes
        Return CType(ReturnListForPrefix(Prefix), TraitTypes)
    End Function

    ''' <summary>
    ''' The list number for a list name in any of its forms (singular, plural, short or long),
    ''' a prefix or a list number; 0 when the name matches no list (as "all" does).
    ''' </summary>
    Public Function GetListToUseFromName(ByVal ListName As String) As Integer
        Dim Name As String = LCase(Trim(ListName))
        If IsNumeric(Name) Then
            If Val(Name) >= 0 AndAlso Val(Name) <= LastItemType Then Return CInt(Val(Name))
            Return 0
        End If
        For i As Integer = 1 To LastItemType
            For Each Names() As String In {ListNamesNew, ListNamesOld, ListNamesLong}
                Dim s As String = LCase(Names(i))
                If Name = s OrElse (s.EndsWith("s") AndAlso Name = Left(s, Len(s) - 1)) Then Return i
            Next
        Next
        Select Case Name
            Case "attr" : Return Stats
            Case "lang" : Return Languages
            Case "cultural familiarity" : Return Cultures
            Case "powers" : Return Perks
            Case "equip", "possessions" : Return Equipment
            Case "newpackages", "meta-traits", "metatraits" : Return Packages
        End Select
        Return ReturnListForPrefix(Name)
    End Function
    Public Function GetTraitTypeFromName(ByVal ListName As String) As TraitTypes
        Return CType(GetListToUseFromName(ListName), TraitTypes)
    End Function

    ''' <summary>
    ''' Older files number their lists by the data file section codes (1 Ads, 2 Disads, 3 Quirks,
    ''' 4 Perks, 5 Skills, 6 Spells, 11 Packages, 12 Stats, 13 Equipment, 18 Templates,
    ''' 21 Cultures, 22 Languages, 26 Features); this gives the list number used now, or 0.
    ''' </summary>
    Public Function ReturnGCA5TypeFromGCA4ListNum(ByVal GCA4ListNum As Integer) As Integer
        Select Case GCA4ListNum
            Case 1 : Return Ads
            Case 2 : Return Disads
            Case 3 : Return Quirks
            Case 4 : Return Perks
            Case 5 : Return Skills
            Case 6 : Return Spells
            Case 11, 18 : Return Packages
            Case 12 : Return Stats
            Case 13 : Return Equipment
            Case 21 : Return Cultures
            Case 22 : Return Languages
            Case 26 : Return Features
            Case Else : Return 0
        End Select
    End Function
#End Region

#Region "Data file lines"
    ''' <summary>
    ''' The first field of a data file line: the name with its extension in parentheses, quoted
    ''' when it holds a comma.
    ''' </summary>
    Private Function GDFNameField(ByVal Name As String, ByVal NameExt As String) As String
        Dim s As String = Name
        If Trim(NameExt) <> "" Then s &= " (" & NameExt & ")"
        If InStr(s, ",") > 0 Then s = vbQuote & s & vbQuote
        Return s
    End Function

    ''' <summary>
    ''' A trait as one data file line, such as "Acrobatics, type(DX/H), ...", in the form the
    ''' library reads back. Character traits leave out their per-character tags.
    ''' </summary>
    Public Function ReturnGDFTraitTagString(ByVal Trait As Object) As String
        If TypeOf Trait Is GCATrait Then
            Dim t As GCATrait = CType(Trait, GCATrait)
            Return GDFNameField(t.Name, t.NameExt) & t.TagListForSavingAsSystemItem(False)
        End If
        Dim st As SystemTrait = CType(Trait, SystemTrait)
        Dim sb As New StringBuilder(GDFNameField(st.Name, st.NameExt))
        If Trim(st.Category) <> "" Then sb.Append(", cat(" & st.Category & ")")
        For Each kv As KeyValuePair(Of String, String) In st.TagDictionary
            Select Case kv.Key
                Case "name", "nameext", "cat"
                Case Else
                    sb.Append(", " & kv.Key & "(" & kv.Value & ")")
            End Select
        Next
        Return sb.ToString
    End Function

    Public Function ReturnGDFModifierTagString(ByVal Modifier As GCAModifier) As String
        Return GDFNameField(Modifier.Name, Modifier.NameExt) & Modifier.TagListForSavingAsSystemItem(False)
    End Function
#End Region

#Region "Damage and protection"
    ''' <summary>
    ''' Works a damage expression such as "thr+1", "sw-2" or "2d+1+3" out to dice and adds,
    ''' returned as dice, "d", then the adds when not zero ("2d1", "1d-2", "0d3", "0d").
    ''' thr and sw are the thrust and swing damage for the effective ST of the mode (ModeRef is the
    ''' mode number or the Mode itself), or for the owner's striking ST.
    ''' </summary>
    Public Function CalcDamage(ByVal Damage As String, ByVal Item As GCATrait, Optional ByVal ModeRef As Object = Nothing) As String
        Dim Work As String = LCase(Damage).Replace(" ", "")
        Dim Dice As Double = 0, Adds As Double = 0

        If InStr(Work, "th") > 0 OrElse InStr(Work, "sw") > 0 Then
            Dim Owner As GCACharacter = RootOwnerChar(Item)
            If Owner IsNot Nothing Then
                Dim ST As String = ""
                If TypeOf ModeRef Is Mode Then
                    ST = CType(ModeRef, Mode).TagItem("chareffectivest")
                ElseIf ModeRef IsNot Nothing AndAlso IsNumeric(ModeRef) Then
                    Dim p() As String = ParseArray(Item.TagItem("chareffectivest"), "|")
                    If CInt(ModeRef) >= 1 AndAlso CInt(ModeRef) <= UBound(p) Then ST = p(CInt(ModeRef))
                End If
                If Not IsNumeric(ST) Then ST = CStr(Solver("ST:" & Owner.ActualStrikingSTAttributeUsed(), Item))
                Work = Work.Replace("thr", Owner.ReturnThrFromScore(Val(ST))).Replace("th", Owner.ReturnThrFromScore(Val(ST)))
                Work = Work.Replace("sw", Owner.ReturnSwFromScore(Val(ST)))
            End If
        End If

        ' Split into signed terms outside parentheses; a term "Nd" (or "d", "NdxM", "Nd*M") is
        ' dice, anything else adds.
        Dim Terms As New List(Of String)
        Dim Depth As Integer = 0, Start As Integer = 1
        For i As Integer = 1 To Len(Work)
            Dim c As String = Mid(Work, i, 1)
            If c = "(" Then Depth += 1
            If c = ")" Then Depth -= 1
            If Depth = 0 AndAlso (c = "+" OrElse c = "-") AndAlso i > Start Then
                Terms.Add(Mid(Work, Start, i - Start))
                Start = i
            End If
        Next
        If Start <= Len(Work) Then Terms.Add(Mid(Work, Start))

        For Each Term As String In Terms
            Dim Sign As Double = 1
            If Term.StartsWith("-") Then Sign = -1
            Term = Term.TrimStart("+"c, "-"c)
            If Term = "" Then Continue For
            Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(Term, "^(\d*\.?\d*)d(?:[x\*](\d+(?:\.\d+)?))?$")
            If m.Success Then
                Dim n As Double = 1
                If m.Groups(1).Value <> "" Then n = Val(m.Groups(1).Value)
                If m.Groups(2).Value <> "" Then n *= Val(m.Groups(2).Value)
                Dice += Sign * n
            Else
                Adds += Sign * Solver(Term, Item)
            End If
        Next

        CalcDamage = CStr(CInt(Int(Dice))) & "d"
        If CInt(Adds) <> 0 Then CalcDamage &= CStr(CInt(Adds))
    End Function

    ''' <summary>
    ''' Deducts from every value of a DB text, as SubtractFromDR does for DR.
    ''' </summary>
    Function SubtractFromDB(ByVal DB As String, ByVal SubtractThisValue As Integer) As String
        Return SubtractFromDR(DB, SubtractThisValue)
    End Function
#End Region

End Module
