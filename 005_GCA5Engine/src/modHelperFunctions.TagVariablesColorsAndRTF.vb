' Gathers shared helpers for turning a trait's tags into display text, for colours and for Rich
' Text. Template expansion runs ReplaceTemplateTagVariables, which sends each %…% or %%…%% token
' to VariablizedTagItem; that function reads a tag value or hands the token to one of the
' VariablizedSpecialtyTagItem functions, then escapes any percent sign in the result. The RTF
' helpers share two module-level RichTextBox controls as scratch space, so each call either clears
' the control before returning or, for ScratchRTF, relies on the caller to run RTF_SetRTF,
' RTF_Insert, RTF_GetRTF and RTF_Clear in order.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Reflection
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Xml.Schema
Imports System.Windows.Forms

Partial Public Module modHelperFunctions

    ''' <summary>
    ''' Decrypts a Base64 string with Windows DPAPI in the CurrentUser scope, so only data protected
    ''' by the same Windows user and with the same entropy bytes can be read back; if Unprotect
    ''' fails, the result is an empty string.
    ''' </summary>
    Public Function UnprotectString(ByVal EncryptedString As String, Optional ByVal OptEntropy As String = "") As String
        Dim scope As DataProtectionScope = DataProtectionScope.CurrentUser
        Dim UnprotectedString As String
        ' Convert the encrypted string into a byte array.
        Dim ciphertext As Byte()
        Dim entropy As Byte()


        If EncryptedString = "" Then
            Throw New ArgumentException("EncryptedString")
        End If
        ' An empty entropy argument is replaced by a fixed text, so decryption succeeds only if
        ' the data was protected with that same text as entropy.
        If OptEntropy = "" Then
            OptEntropy = "notastring"
        End If

        ' This conversion sits outside the Try, so malformed Base64 raises a FormatException to
        ' the caller instead of producing an empty result.
        ciphertext = Convert.FromBase64String(EncryptedString)
        entropy = System.Text.Encoding.UTF8.GetBytes(OptEntropy)

        Dim plaintext As Byte()
        Try 'decrypt into the original string, give entropy if you used it to encrypt
            plaintext = ProtectedData.Unprotect(ciphertext, entropy, scope)
        Catch ex As Exception
            ' Set plaintext to a UTF8 encoded empty string.
            plaintext = System.Text.Encoding.UTF8.GetBytes("")
        End Try
        UnprotectString = System.Text.Encoding.UTF8.GetString(plaintext)
    End Function

    ''' <summary>
    ''' Builds the footnote reference text for a mode, such as "[2, 5]", by registering each note
    ''' with FootNotes and listing the returned indexes once each. A mode with no notes and an empty
    ''' "notes" tag gets a generic note, and its index is returned without brackets; a mode with no
    ''' notes but a non-empty "notes" tag returns "".
    ''' </summary>
    Public Function CreateItemNotes(ByVal myMode As Mode, ByVal FootNotes As FootnoteManager) As String
        Dim Note As String
        Dim ItemNotes As New SortedStringCollection
        Dim FootNoteIndex As String
        Dim CleanItemNotes As String = ""
        If myMode.ItemNotesCount = 0 Then
            If myMode.TagItem("notes") = "" Then
                Note = "See item description in book, and/or weapon tables for weapons, for special notes."
                CleanItemNotes = FootNotes.Add(Note)
            End If
            Return CleanItemNotes
        End If
        For Each Note In myMode.ItemNotesCollection
            If Note <> "" Then
                FootNoteIndex = FootNotes.Add(Note)
                ' A note text can map to an index that is already listed, so notes whose indexes
                ' come back as 2, 5, 2 still yield "[2, 5]".
                If Not ItemNotes.Contains(FootNoteIndex) Then
                    ItemNotes.Add(FootNoteIndex, FootNoteIndex)
                End If
            End If
        Next Note
        For Each Note In ItemNotes
            CleanItemNotes &= Note & ", "
        Next Note
        ' After the join the text ends in ", ". Trim leaves a trailing comma, which RemoveFromEnd
        ' then strips.
        CleanItemNotes = CleanItemNotes.Trim()
        CleanItemNotes = RemoveFromEnd(CleanItemNotes, ",", True)
        If CleanItemNotes <> "" Then
            CleanItemNotes = "[" & CleanItemNotes & "]"
        End If
        Return CleanItemNotes
    End Function

    ''' <summary>
    ''' Writes a recursive diagnostic listing of a modifier tree through Notify. Each modifier is
    ''' shown with its key and its owner's name and key, and its child mods are listed one indent
    ''' level deeper.
    ''' </summary>
    Public Sub IterateMods(ByVal Modifier As IModifiableObject)
        Dim ParentAsChar As GCACharacter
        Dim ParentAsTrait As GCATrait
        Dim ParentAsMod As GCAModifier
        Dim ParentName As String
        Dim ParentKey As String
        If TypeOf Modifier.OwnerObject Is GCAModifier Then
            ParentAsMod = CType(Modifier.OwnerObject, GCAModifier)
            ParentName = ParentAsMod.FullNameTL
            ParentKey = ParentAsMod.CollectionKey
        ElseIf TypeOf Modifier.OwnerObject Is GCATrait Then
            ParentAsTrait = CType(Modifier.OwnerObject, GCATrait)
            ParentName = ParentAsTrait.FullNameTL
            ParentKey = ParentAsTrait.CollectionKey
        Else
            ParentAsChar = CType(Modifier.OwnerObject, GCACharacter)
            ParentName = ParentAsChar.FullName
            ParentKey = ParentAsChar.CollectionKey
        End If
        Notify(Indent() & "Item (" & _
               Modifier.CollectionKey & "): " & _
               Modifier.FullNameTL & " (Owner: " & _
               ParentName & " (" & ParentKey & "))", Priority.None)
        If Modifier.Mods.Count > 0 Then
            Dim ThisMod As GCAModifier
            For Each ThisMod In Modifier.Mods
                ' PushIndent and PopIndent are paired around each recursive call, so the indent
                ' returns to this level before the next sibling is printed.
                PushIndent()
                IterateMods(ThisMod)
                PopIndent()
            Next ThisMod
        End If
    End Sub

    ''' <summary>
    ''' Expands tag tokens in two passes: first %%name%% specialty tokens, then %name% tag tokens,
    ''' each replaced by VariablizedTagItem's result. A \% sequence is never treated as a marker,
    ''' and it is turned back into % only at the end, and only when RemoveEscapes is set.
    ''' </summary>
    Public Function ReplaceTemplateTagVariables(ByVal QueryObject As ITaggedObject, ByVal template As String, Optional ByVal RemoveEscapes As Boolean = False) As String
        Dim TagMarker As String
        Dim TagStart As Integer
        Dim TagStop As Integer
        Dim LenTagStart As Integer
        Dim TagItem As String
        Dim TagName As String
        TagMarker = "%%"
        LenTagStart = Len(TagMarker)
        TagStart = InStr(template, TagMarker)
        ' After each replacement the search restarts at the start of the text. This ends because
        ' VariablizedTagItem turns every % in its result into \%, so a replacement never forms a
        ' new %% pair. A lone %% with no later partner ends the pass.
        Do While TagStart > 0
            TagStop = InStr(TagStart + 1, template, TagMarker)
            If TagStop - TagStart > 1 Then
                ' For "a %%modscount%% b", TagStart is 3 and TagStop is 14, so the substring is
                ' 14-3+2 = 13 characters long and covers both markers: "%%modscount%%".
                TagName = Mid(template, TagStart, TagStop - TagStart + LenTagStart)
                TagItem = VariablizedTagItem(QueryObject, TagName)
                ReplaceAll(template, TagName, TagItem)
                TagStart = InStr(template, TagMarker)
            Else
                Exit Do
            End If
        Loop
        TagMarker = "%"
        LenTagStart = Len(TagMarker)
        Dim PreviousIsEscape As Boolean = False
        TagStart = InStr(template, TagMarker)
        Do While TagStart > 0
            ' A % preceded by a backslash is an escape, either from the template or from an
            ' earlier replacement. It is stepped over, and the next % is then checked the same
            ' way.
            If TagStart > 1 AndAlso Mid(template, TagStart - 1, 1) = "\" Then
                PreviousIsEscape = True
            End If
            If PreviousIsEscape Then
                TagStart = InStr(TagStart + 1, template, TagMarker)
                PreviousIsEscape = False
            Else
                TagStop = InStr(TagStart + 1, template, TagMarker)
                ' A difference of 1 means two adjacent percent signs, which form an empty name,
                ' and a missing closing % gives a negative difference; in either case the second
                ' pass stops and leaves the rest of the text as it is.
                If TagStop - TagStart > 1 Then
                    TagName = Mid(template, TagStart, TagStop - TagStart + 1)
                    TagItem = VariablizedTagItem(QueryObject, TagName)
                    ReplaceAll(template, TagName, TagItem)
                    TagStart = InStr(template, TagMarker)
                Else
                    Exit Do
                End If
            End If
        Loop
        If RemoveEscapes Then
            ReplaceAll(template, "\%", "%")
        End If
        Return template
    End Function

    ''' <summary>
    ''' Maps a lowercase specialty name to its builder. Unknown names give "", so an unrecognised
    ''' %%token%% is removed from the template.
    ''' </summary>
    Public Function VariablizedSpecialtyTagItem(ByVal specialtag As String, ByVal QueryObject As ITaggedObject) As String
        Select Case specialtag
            Case "appliedmodifiers"
                Return VariablizedSpecialtyTagItemAppliedModifiers(QueryObject)
            Case "appliedmods"
                Return VariablizedSpecialtyTagItemAppliedMods(QueryObject)
            Case "modscount"
                Return VariablizedSpecialtyTagItemModsCount(QueryObject)
            Case "costprog"
                Return VariablizedSpecialtyTagItemCostProg(QueryObject)
            Case "keeper"
                Return VariablizedSpecialtyTagItemKeeper(QueryObject)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Resolves one token, including its percent markers, to text. %%name%% goes to the specialty
    ''' builders. %description% and %usernotes% become a "~description~key~~" or "~usernotes~key~~"
    ''' placeholder when the text is not empty, and any other %name% returns that tag's value.
    ''' </summary>
    Public Function VariablizedTagItem(ByVal QueryObject As ITaggedObject, ByVal tagasvariable As String) As String

        Dim varvalue As String = ""

        If tagasvariable.StartsWith("%%") Then
            tagasvariable = Mid(tagasvariable, 3)
            If tagasvariable.EndsWith("%%") Then
                tagasvariable = RemoveFromEnd(tagasvariable, "%%", True).Trim.ToLower
                varvalue = VariablizedSpecialtyTagItem(tagasvariable, QueryObject)
            End If
        End If
        If tagasvariable.ToLower = "%description%" Then
            varvalue = RTFtoPlainText(QueryObject.TagItem("description"))
            If varvalue = "" Then
                Return varvalue
            End If
            ' Clearing the token name stops the generic %name% branch below from overwriting the
            ' placeholder. For objects that are not traits, modifiers or system traits, the plain
            ' text itself is returned.
            tagasvariable = ""
            If TypeOf QueryObject Is GCATrait Then
                varvalue = "~description~" & CType(QueryObject, GCATrait).CollectionKey & "~~"
            ElseIf TypeOf QueryObject Is GCAModifier Then
                varvalue = "~description~" & CType(QueryObject, GCAModifier).CollectionKey & "~~"
            ElseIf TypeOf QueryObject Is SystemTrait Then
                varvalue = "~description~" & CType(QueryObject, SystemTrait).CollectionKey & "~~"
            End If
        ElseIf tagasvariable.ToLower = "%usernotes%" Then
            varvalue = RTFtoPlainText(QueryObject.TagItem("usernotes"))
            If varvalue = "" Then
                Return varvalue
            End If
            tagasvariable = ""
            If TypeOf QueryObject Is GCATrait Then
                varvalue = "~usernotes~" & CType(QueryObject, GCATrait).CollectionKey & "~~"
            ElseIf TypeOf QueryObject Is GCAModifier Then
                varvalue = "~usernotes~" & CType(QueryObject, GCAModifier).CollectionKey & "~~"
            ElseIf TypeOf QueryObject Is SystemTrait Then
                varvalue = "~usernotes~" & CType(QueryObject, SystemTrait).CollectionKey & "~~"
            End If
        End If
        If tagasvariable.StartsWith("%") Then
            tagasvariable = Mid(tagasvariable, 2)
            If tagasvariable.EndsWith("%") Then
                tagasvariable = RemoveFromEnd(tagasvariable, "%", True).Trim.ToLower
                varvalue = QueryObject.TagItem(tagasvariable)
            End If
        End If
        ' Escaping makes a value such as "50%" come back as "50\%", so the template passes never
        ' read it as a marker.
        If InStr(varvalue, "%") > 0 Then
            ReplaceAll(varvalue, "%", "\%")
        End If
        Return varvalue
    End Function

    ''' <summary>
    ''' Val turns an empty or non-numeric "upto" tag into 0, which ReturnCostProgDisplay reads as
    ''' having no upper limit.
    ''' </summary>
    Public Function VariablizedSpecialtyTagItemCostProg(ByVal QueryObject As ITaggedObject) As String
        Dim TagItem As String = ""
        Dim UpTo_Level As String = ""

        TagItem = QueryObject.TagItem("cost")
        UpTo_Level = Val(QueryObject.TagItem("upto")).ToString
        TagItem = ReturnCostProgDisplay(TagItem, CInt(UpTo_Level))
        Return TagItem
    End Function

    ''' <summary>
    ''' Looks up the trait named by the "keep" tag under the key "k" plus that value in the owner's
    ''' item list, and returns its display name. The cast assumes QueryObject is a GCATrait and
    ''' throws for any other type.
    ''' </summary>
    Public Function VariablizedSpecialtyTagItemKeeper(ByVal QueryObject As ITaggedObject) As String
        Dim TagItem As String = ""
        Dim keepKey As String
        Dim keeper As GCATrait
        TagItem = QueryObject.TagItem("keep")
        If TagItem = "" Then
            Return TagItem
        End If
        keepKey = "k" & TagItem
        keeper = CType(QueryObject, GCATrait).Owner.Items.Item(keepKey)
        If keeper IsNot Nothing Then
            TagItem = keeper.DisplayName
        Else
            TagItem = "Unknown! How did that happen?"
        End If
        Return TagItem
    End Function

    ''' <summary>
    ''' System traits have no mods and give "". Any other object is converted to IModifiableObject
    ''' at run time, and that conversion throws if the object does not implement the interface.
    ''' </summary>
    Public Function VariablizedSpecialtyTagItemModsCount(ByVal QueryObject As ITaggedObject) As String
        Dim ModObject As IModifiableObject
        If TypeOf QueryObject Is SystemTrait Then
            Return ""
        End If
        ModObject = QueryObject
        Return ModObject.Mods.Count.ToString

    End Function

    ''' <summary>
    ''' Joins each mod's expanded caption with "; " and ends the list with a period. Two mods with
    ''' captions A and B give "A; B.", and no mods give "".
    ''' </summary>
    Public Function VariablizedSpecialtyTagItemAppliedMods(ByVal QueryObject As ITaggedObject) As String
        Dim ModObject As IModifiableObject
        Dim sModifiers As String = ""
        Dim sBuilder As New StringBuilder(256)
        Dim indx As Integer
        ModObject = QueryObject
        sModifiers = ""
        If ModObject.Mods.Count > 0 Then
            ' Mods is indexed from 1 through Count here, so the last index is where the period
            ' goes.
            For indx = 1 To ModObject.Mods.Count
                sBuilder.Append(ModObject.Mods(indx).CaptionExpanded(True))
                If indx = ModObject.Mods.Count Then
                    sBuilder.Append(".")
                Else
                    sBuilder.Append("; ")
                End If
            Next indx
            sModifiers = sBuilder.ToString
        End If
        Return sModifiers

    End Function

    ''' <summary>
    ''' Works like the applied-mods list, but each entry is the mod's default indexed member called
    ''' with True, then ", " and the mod's "value" tag.
    ''' </summary>
    Public Function VariablizedSpecialtyTagItemAppliedModifiers(ByVal QueryObject As ITaggedObject) As String
        Dim ModObject As IModifiableObject
        Dim sModifiers As String = ""
        Dim sBuilder As New StringBuilder(256)
        Dim indx As Integer
        ModObject = QueryObject
        sModifiers = ""
        If ModObject.Mods.Count > 0 Then
            For indx = 1 To ModObject.Mods.Count
                sBuilder.Append(ModObject.Mods(indx)(True) & ", " & ModObject.Mods(indx).TagItem("value"))
                If indx = ModObject.Mods.Count Then
                    sBuilder.Append(".")
                Else
                    sBuilder.Append("; ")
                End If
            Next indx
            sModifiers = sBuilder.ToString
        End If
        Return sModifiers

    End Function

    ''' <summary>
    ''' Appends "/+" to a slash-separated cost list when further levels exist beyond the listed
    ''' ones. "10/20/30" has 2 slashes and so 3 listed levels: with Upto 0 or 4 it becomes
    ''' "10/20/30/+", and with Upto 3 it stays as is. A list with no slash never gets the suffix.
    ''' </summary>
    Public Function ReturnCostProgDisplay(ByVal CostList As String, ByVal Upto As Integer) As String
        Dim tctr As Integer
        Dim TmpStr As String = ""
        Dim dispcost0 As String
        dispcost0 = CostList
        TmpStr &= dispcost0
        tctr = InCount(dispcost0, "/")
        If tctr > 0 AndAlso (Upto > tctr + 1 Or Upto = 0) Then TmpStr &= "/+"

        Return TmpStr

    End Function

    ''' <summary>
    ''' A leading &amp; always means hex. Otherwise a known colour name is used, and an unknown
    ''' name, which Color.FromName returns with all ARGB components 0, falls back to a hex parse.
    ''' </summary>
    Public Function GetColor(ByVal Value As String) As System.Drawing.Color
        Dim ColorTest As System.Drawing.Color
        If Left(Value, 1) = "&" Then
            Return GetHexToColor(Value)
        End If
        ColorTest = System.Drawing.Color.FromName(Value)
        If ColorTest.ToArgb = 0 Then
            Return GetHexToColor(Value)
        Else
            Return ColorTest
        End If
    End Function

    ''' <summary>
    ''' Parses RRGGBB or AARRGGBB after stripping an "&amp;x", "&amp;h" or "&amp;" prefix.
    ''' "&amp;80FF0000" gives alpha 128, red 255, green 0, blue 0, and any length other than 6 or 8
    ''' gives opaque black.
    ''' </summary>
    Public Function GetHexToColor(ByVal HexCode As String) As System.Drawing.Color
        Dim rgbAlphaValue As Integer = CInt(Val("&hFF"))
        Dim rgbRedValue As Integer
        Dim rgbGreenValue As Integer
        Dim rgbBlueValue As Integer
        If Left(HexCode, 2) = "&x" Then
            HexCode = Mid(HexCode, 3)
        End If
        If Left(HexCode, 2) = "&h" Then
            HexCode = Mid(HexCode, 3)
        End If
        If Left(HexCode, 1) = "&" Then
            HexCode = Mid(HexCode, 2)
        End If
        ' With eight digits, the first two are alpha and only the last six go on to the RGB parse.
        ' Otherwise alpha stays at 255.
        If Len(HexCode) = 8 Then
            rgbAlphaValue = CInt(Val("&h" & Left(HexCode, 2)))
            HexCode = Right(HexCode, 6)
        End If
        If Len(HexCode) <> 6 Then
            Return System.Drawing.Color.FromArgb(0, 0, 0)
        End If
        rgbRedValue = CInt(Val("&h" & Mid(HexCode, 1, 2)))
        rgbGreenValue = CInt(Val("&h" & Mid(HexCode, 3, 2)))
        rgbBlueValue = CInt(Val("&h" & Mid(HexCode, 5, 2)))
        Return System.Drawing.Color.FromArgb(rgbAlphaValue, rgbRedValue, rgbGreenValue, rgbBlueValue)

    End Function

    Public Function GetColorToHexOrName(ByVal CurColor As System.Drawing.Color) As String
        If CurColor.IsNamedColor Then
            Return CurColor.Name
        Else
            Return GetColorToHex(CurColor)
        End If
    End Function

    ''' <summary>
    ''' Writes "&amp;" then AARRGGBB, leaving out the alpha when it is FF, so opaque red is
    ''' "&amp;FF0000". GetHexToColor reads that form back as alpha 255.
    ''' </summary>
    Public Function GetColorToHex(ByVal CurColor As System.Drawing.Color) As String
        With CurColor
            Dim rgbAlphaValue As Integer = .A
            Dim rgbRedValue As Integer = .R
            Dim rgbGreenValue As Integer = .G
            Dim rgbBlueValue As Integer = .B
            Dim HexString As String
            HexString = rgbAlphaValue.ToString("X2")
            If HexString = "FF" Then HexString = ""
            HexString &= rgbRedValue.ToString("X2")
            HexString &= rgbGreenValue.ToString("X2")
            HexString &= rgbBlueValue.ToString("X2")
            Return "&" & HexString
        End With
    End Function

    ''' <summary>
    ''' Returns a tag's value in the unit system the owner uses, and records the unit to display in
    ''' the "charunits" tag. A three-part "units" tag picks its third part when the owner is metric
    ''' and its second part otherwise, and keeps the value. A two-part tag converts the value only
    ''' when its second part is in the other system and a converter for it exists.
    ''' </summary>
    Public Function ConvertValue(ByVal curItem As GCATrait, ByVal Tag As String) As String
        Dim value As Double
        Dim Units As String
        Dim desiredunits As String
        Dim UnitParts() As String
        Dim TagUnits As String
        Dim standardvalue As String
        Dim Converter As UnitValueConversion
        Dim IncludeSpace As Boolean
        If curItem.Owner Is Nothing Then
            Return ""
        End If
        ' The tag is cleared first, so an early return with no units leaves no stale unit from an
        ' earlier call.
        curItem.DeleteTag("charunits")
        desiredunits = ""
        IncludeSpace = False
        If curItem.Owner.IsMetric Then
            IncludeSpace = True
        End If
        standardvalue = curItem.TagItem(Tag)
        value = Val(standardvalue)
        TagUnits = curItem.TagItem("units")
        If TagUnits <> "" Then
            UnitParts = ParseArray(TagUnits, "|", ParserMatch.None)
            If UBound(UnitParts) = 2 Then
                If IncludeSpace = True Then
                    curItem.TagItem("charunits") = UnitParts(2)
                Else
                    curItem.TagItem("charunits") = UnitParts(1)
                End If
                Return standardvalue
            ElseIf UBound(UnitParts) = 1 Then
                desiredunits = UnitParts(1)
            End If
        End If
        ' With no usable units tag, the raw value is returned unchanged and "charunits" stays
        ' empty.
        If desiredunits = "" Then Return standardvalue
        If IncludeSpace Then
            If IsMetricUnit(desiredunits) Then
                curItem.TagItem("charunits") = desiredunits
                Return standardvalue
            End If
            Converter = FindUnitConverter(desiredunits)
            ' An empty SourceUnit means no converter was found. The code then falls through,
            ' records the unit as it stands, and returns the value unconverted.
            If Converter.SourceUnit <> "" Then
                value = ValueConversion(value, Converter)
                curItem.TagItem("charunits") = Converter.DestinationUnit
                Return value.ToString
            End If
        Else
            If IsMetricUnit(desiredunits) = False Then
                curItem.TagItem("charunits") = desiredunits
                Return standardvalue
            End If
            Converter = FindUnitConverter(desiredunits)
            If Converter.SourceUnit <> "" Then
                value = ValueConversion(value, Converter)
                curItem.TagItem("charunits") = Converter.DestinationUnit
                Return value.ToString
            End If
        End If
        curItem.TagItem("charunits") = desiredunits
        Return standardvalue

    End Function

    ''' <summary>
    ''' Conversion is appended directly after the number's text, so with Source 2 and a Conversion
    ''' of "*3" the text given to Evaluate is "2*3".
    ''' </summary>
    Public Function ValueConversion(ByVal Source As Double, ByVal Converter As UnitValueConversion) As Double
        Return Evaluate(Source.ToString & Converter.Conversion)
    End Function

    ''' <summary>
    ''' TraitTypes.Other selects from every item of the character, and any other type selects only
    ''' that type's list. Matches are keyed by CollectionKey, so a duplicate key would make
    ''' Collection.Add throw.
    ''' </summary>
    Public Function SelectCharacterTraits(ByVal Character As GCACharacter, ByVal Selector As TraitSelector) As Collection
        Dim iCollection As SortedTraitCollection
        Dim curCol As New Collection
        Dim curItem As GCATrait
        If Selector.TraitType = TraitTypes.Other Then
            iCollection = Character.Items
        Else
            iCollection = Character.ItemsByType(Selector.TraitType)
        End If
        For Each curItem In iCollection
            If Selector.ItemSatisfiesCriteria(curItem) Then
                curCol.Add(curItem, curItem.CollectionKey)
            End If
        Next curItem
        Return curCol
    End Function

    ''' <summary>
    ''' Does the same for a library's system traits: Other means all items, and results are keyed by
    ''' CollectionKey.
    ''' </summary>
    Public Function SelectLibraryTraits(ByVal Library As GCALibrary, ByVal Selector As TraitSelector) As Collection
        Dim iCollection As SortedSystemTraitCollection
        Dim curCol As New Collection
        Dim curItem As SystemTrait

        If Selector.TraitType = TraitTypes.Other Then
            iCollection = Library.Items
        Else
            iCollection = Library.ItemsByType(Selector.TraitType)
        End If
        For Each curItem In iCollection
            If Selector.ItemSatisfiesCriteria(curItem) Then
                curCol.Add(curItem, curItem.CollectionKey)
            End If
        Next curItem
        Return curCol
    End Function

    ''' <summary>
    ''' ScratchRTF keeps its content between calls and is driven by the RTF_ routines. TmpScratchRTF
    ''' is cleared at the end of each function that uses it.
    ''' </summary>
    Private ScratchRTF As New RichTextBox
    Private TmpScratchRTF As New RichTextBox
    ''' <summary>
    ''' Prepended to text that fails to load as RTF on its own. RTFGetRTF also uses it as the
    ''' starting point for its font substitution.
    ''' </summary>
    Private MinimalRTFHeader As String

    ''' <summary>
    ''' Strips RTF formatting by loading the text into the scratch control and reading back its
    ''' Text. Input with no brace and no backslash is returned untouched, and input that cannot be
    ''' loaded even with the header added is returned as given.
    ''' </summary>
    Public Function RTFtoPlainText(ByVal rtfText As String) As String
        Dim CleanText As String
        Dim RTFHeaderText As String
        If InStr(rtfText, "{") = 0 AndAlso InStr(rtfText, "\") = 0 Then
            Return rtfText
        End If
        ' RichTextBox is the easiest way of removing RTF codes from Rich Text
        If rtfText.StartsWith("{\rtf") Then
            Try
                TmpScratchRTF.Rtf = rtfText
                CleanText = TmpScratchRTF.Text
            Catch nostart As Exception
                RTFHeaderText = MinimalRTFHeader & rtfText
                Try
                    TmpScratchRTF.Rtf = RTFHeaderText
                    CleanText = TmpScratchRTF.Text
                Catch ex As Exception
                    CleanText = rtfText
                End Try
            End Try
        Else
            RTFHeaderText = MinimalRTFHeader & rtfText
            Try
                TmpScratchRTF.Rtf = RTFHeaderText
                CleanText = TmpScratchRTF.Text
            Catch ex As Exception
                CleanText = rtfText
            End Try
        End If
        TmpScratchRTF.Clear()
        Return CleanText
    End Function

    ''' <summary>
    ''' Loads text into the persistent ScratchRTF control in one of three ways. Plain text is set in
    ''' the default font. Text starting with {\rtf is loaded as is, or retried with the header
    ''' prefixed. Any text that still fails to load is set as plain text in the default font.
    ''' </summary>
    Public Sub RTF_SetRTF(ByVal RTFText As String)
        If InStr(RTFText, "{") = 0 AndAlso InStr(RTFText, "\") = 0 Then
            ScratchRTF.Text = RTFText
            ScratchRTF.SelectionStart = 0
            ScratchRTF.SelectionLength = ScratchRTF.Text.Length
            ScratchRTF.SelectionFont = System.Drawing.SystemFonts.DefaultFont()
            Exit Sub
        End If
        ' RichTextBox is the easiest way of removing RTF codes from Rich Text
        Dim minText As String
        If RTFText.StartsWith("{\rtf") Then
            Try
                ScratchRTF.Rtf = RTFText
            Catch nostart As Exception
                minText = MinimalRTFHeader & RTFText
                Try
                    ScratchRTF.Rtf = minText
                Catch ex As Exception
                    ScratchRTF.Text = RTFText
                    ScratchRTF.SelectionStart = 0
                    ScratchRTF.SelectionLength = ScratchRTF.Text.Length
                    ScratchRTF.SelectionFont = System.Drawing.SystemFonts.DefaultFont()
                End Try
            End Try
        Else
            minText = MinimalRTFHeader & RTFText
            Try
                ScratchRTF.Rtf = minText
            Catch ex As Exception
                ScratchRTF.Text = RTFText
                ScratchRTF.SelectionStart = 0
                ScratchRTF.SelectionLength = ScratchRTF.Text.Length
                ScratchRTF.SelectionFont = System.Drawing.SystemFonts.DefaultFont()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns whatever RTF_SetRTF and any RTF_Insert calls have left in ScratchRTF.
    ''' </summary>
    Public Function RTF_GetRTF() As String
        Return ScratchRTF.Rtf
    End Function

    Public Sub RTF_Clear()
        ScratchRTF.Clear()
    End Sub

    ''' <summary>
    ''' InsertionPoint is a character offset into the control's plain text, and the RTF fragment is
    ''' placed there without replacing anything.
    ''' </summary>
    Public Sub RTF_Insert(ByVal InsertionPoint As Integer, ByVal RTFText As String)
        ScratchRTF.SelectionStart = InsertionPoint
        ScratchRTF.SelectionLength = 0
        ScratchRTF.SelectedRtf = RTFText
    End Sub

    ''' <summary>
    ''' Normalises any input, whether plain text, full RTF or an RTF fragment, into a full RTF
    ''' document by loading it into the scratch control, with the same fallbacks as RTF_SetRTF. It
    ''' can also substitute the font named in the header and drop the last \par the control writes.
    ''' </summary>
    Public Function RTFGetRTF(ByVal OriginalText As String, Optional ByVal TrimTrailingParagraph As Boolean = True, Optional ByVal RTFFontName As String = "") As String
        Dim rtfText As String
        Dim minText As String
        Dim ParIdx As Integer
        minText = MinimalRTFHeader
        If RTFFontName <> "" Then
            ' Only the local copy is edited, so MinimalRTFHeader itself keeps the default font
            ' names for later calls.
            ReplaceAll(minText, "MS Sans Serif", RTFFontName)
            ReplaceAll(minText, "Microsoft Sans Serif", RTFFontName)
            ReplaceAll(minText, System.Drawing.SystemFonts.DefaultFont.Name, RTFFontName)
        End If
        If InStr(OriginalText, "{") = 0 AndAlso InStr(OriginalText, "\") = 0 Then
            TmpScratchRTF.Text = OriginalText
            TmpScratchRTF.SelectionStart = 0
            TmpScratchRTF.SelectionLength = TmpScratchRTF.Text.Length
            TmpScratchRTF.SelectionFont = System.Drawing.SystemFonts.DefaultFont()
        ElseIf OriginalText.StartsWith("{\rtf") Then
            Try
                TmpScratchRTF.Rtf = OriginalText
            Catch nostart As Exception
                minText &= OriginalText
                Try
                    TmpScratchRTF.Rtf = minText
                Catch ex As Exception
                    TmpScratchRTF.Text = OriginalText
                    TmpScratchRTF.SelectionStart = 0
                    TmpScratchRTF.SelectionLength = TmpScratchRTF.Text.Length
                    TmpScratchRTF.SelectionFont = System.Drawing.SystemFonts.DefaultFont()
                End Try
            End Try
        Else
            minText &= OriginalText
            Try
                TmpScratchRTF.Rtf = minText
            Catch ex As Exception
                TmpScratchRTF.Text = OriginalText
                TmpScratchRTF.SelectionStart = 0
                TmpScratchRTF.SelectionLength = TmpScratchRTF.Text.Length
                TmpScratchRTF.SelectionFont = System.Drawing.SystemFonts.DefaultFont()
            End Try
        End If
        rtfText = TmpScratchRTF.Rtf
        TmpScratchRTF.Clear()
        If TrimTrailingParagraph Then
            ' The control ends its output with a paragraph mark. Removing the last \par, four
            ' characters, keeps the text from gaining an extra line break when it is inserted or
            ' appended elsewhere.
            ParIdx = InstrBack(-1, rtfText, "\par")
            If ParIdx > 0 Then
                rtfText = Left(rtfText, ParIdx - 1) & Mid(rtfText, ParIdx + 4)
            End If
        End If
        Return rtfText
    End Function

    ''' <summary>
    ''' Both pieces are normalised through RTFGetRTF with the trailing paragraph removed before the
    ''' insertion. This means the inserted text joins the original at InsertionPoint without adding
    ''' a blank line.
    ''' </summary>
    Public Function RTFInsertText(ByVal OriginalRTFText As String, ByVal InsertionPoint As Integer, ByVal InsertRTFText As String, Optional ByVal RTFFontName As String = "") As String
        Dim rtfText As String
        InsertRTFText = RTFGetRTF(InsertRTFText, True, RTFFontName)
        OriginalRTFText = RTFGetRTF(OriginalRTFText, True, RTFFontName)
        TmpScratchRTF.Rtf = OriginalRTFText
        TmpScratchRTF.SelectionStart = InsertionPoint
        TmpScratchRTF.SelectionLength = 0
        TmpScratchRTF.SelectedRtf = InsertRTFText
        rtfText = TmpScratchRTF.Rtf()
        TmpScratchRTF.Clear()
        Return rtfText
    End Function

    ''' <summary>
    ''' Does the same as RTFInsertText with the insertion point at the end of the original text, so
    ''' AppendText follows it directly.
    ''' </summary>
    Public Function RTFAppendText(ByVal OriginalRTFText As String, ByVal AppendText As String, Optional ByVal RTFFontName As String = "") As String
        Dim rtfText As String
        AppendText = RTFGetRTF(AppendText, True, RTFFontName)
        OriginalRTFText = RTFGetRTF(OriginalRTFText, True, RTFFontName)
        TmpScratchRTF.Rtf = OriginalRTFText
        TmpScratchRTF.SelectionStart = TmpScratchRTF.TextLength
        TmpScratchRTF.SelectionLength = 0
        TmpScratchRTF.SelectedRtf = AppendText
        rtfText = TmpScratchRTF.Rtf()
        TmpScratchRTF.Clear()
        Return rtfText
    End Function


End Module
