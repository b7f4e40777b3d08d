' Moves a trait's data between tag name/value pairs and its typed members. A private setter parses
' one tag at a time into the matching property, a helper routine, the owner's mode tags or the
' general Tags dictionary. The read-only members rebuild tags from that state, either as
' dictionaries or as comma-prefixed "key(value)" strings. The fuller readers skip zero numbers and
' blank strings, but write needscheck and taboofailed as -1 or 0 so the setter's CBool reads them
' back. DR notes live in DRNotes and mode tags in Modes rather than in Tags, so each reader
' decides separately whether to include them.
Option Strict On
Option Explicit On

Imports System.Text

Partial Class GCATrait
    Implements ITaggedObject, ICollectibleObject, IModifiableObject

    '#####################################################################################################################################################################################################################
    '#####################################################################################################################################################################################################################

    '#####################################################################################################################################################################################################################
#Region "Properties & Indexers"

    '================================================================================================================================================================================================================

    Private WriteOnly Property TagItemSet(ByVal Tag As String) As String

        Set(ByVal value As String)
            ' Stores one tag value into the trait, keyed by tag name; callers write
            ' TagItemSet("points") = "5". Known fixed tags are parsed into their typed properties
            ' and leave via Exit Property. Ignored legacy tags are dropped. Everything that
            ' reaches the end of the Select is saved by key, either into every mode or into Tags.
            Dim newTrim As String
            Dim lowTag As String

            If value Is Nothing Then value = ""  ' Redim Preserve and Mid() functions return Nothing if resultant string is to be empty; DRs and vars are especially prone to this.
            ' Every branch stores the trimmed value, so surrounding spaces never reach a property
            ' or tag.
            newTrim = value.Trim

            ' Lowering the key makes matching case-insensitive and makes the keys written here
            ' lower case, e.g. "BasePoints" and "basepoints" hit the same case and the same Tags
            ' entry.
            lowTag = Tag.ToLower

            Select Case lowTag
                Case "name" : Name = newTrim : Exit Property
                Case "nameext" : NameExt = newTrim : Exit Property
                ' These three are split into Name and NameExt by SepNameAndExt. There is no Exit
                ' Property, so the trimmed text is also kept under its own key by the storage step
                ' at the end.
                Case "displayname", "fullname", "fullnametl" 'use name formating, should not be found often.
                    Dim tN, tNE As String
                    tN = ""
                    tNE = ""
                    ' tN and tNE start as empty strings, so Name and NameExt receive "" rather
                    ' than Nothing if SepNameAndExt leaves them unchanged.
                    SepNameAndExt(newTrim, tN, tNE)
                    Name = tN : NameExt = tNE
                Case "parentkey" : ParentKey = newTrim : Exit Property

                ' ChildKeys is an indexed property. The False argument is passed the same way in
                ' TagDictionaryDeep, which reads the value back.
                Case "childkeylist" : ChildKeys(False) = newTrim : Exit Property

                ' Numeric tags follow one pattern. Blank text gives 0. Otherwise CDbl parses with
                ' the current culture and throws InvalidCastException on text that is not a
                ' number, e.g. "abc", and the setter stores nothing.
                Case "basepoints" : If String.IsNullOrWhiteSpace(newTrim) Then BasePoints = 0 Else BasePoints = CDbl(newTrim)
                    Exit Property
                Case "points" : If String.IsNullOrWhiteSpace(newTrim) Then Points = 0 Else Points = CDbl(newTrim)
                    Exit Property

                ' CInt rounds fractional text to the nearest even integer on ties, so "2.5" stores
                ' 2 and "3.5" stores 4.
                Case "baselevel" : If String.IsNullOrWhiteSpace(newTrim) Then BaseLevel = 0 Else BaseLevel = CInt(newTrim)
                    Exit Property
                Case "level" : If String.IsNullOrWhiteSpace(newTrim) Then Level = 0 Else Level = CInt(newTrim)
                    Exit Property

                ' The "type" tag feeds SkillType, which the readers emit again under "type".
                Case "type" : SkillType = newTrim : Exit Property
                Case "score" : If String.IsNullOrWhiteSpace(newTrim) Then Score = 0 Else Score = CDbl(newTrim)
                    Exit Property

                Case "multpoints" : If String.IsNullOrWhiteSpace(newTrim) Then MultPoints = 0 Else MultPoints = CDbl(newTrim)
                    Exit Property
                Case "defpoints" : If String.IsNullOrWhiteSpace(newTrim) Then DefPoints = 0 Else DefPoints = CDbl(newTrim)
                    Exit Property
                Case "bonuspoints" : If String.IsNullOrWhiteSpace(newTrim) Then BonusPoints = 0 Else BonusPoints = CDbl(newTrim)
                    Exit Property
                Case "syspoints" : If String.IsNullOrWhiteSpace(newTrim) Then SysPoints = 0 Else SysPoints = CDbl(newTrim)
                    Exit Property
                Case "extrapoints" : If String.IsNullOrWhiteSpace(newTrim) Then ExtraPoints = 0 Else ExtraPoints = CDbl(newTrim)
                    Exit Property
                Case "apppoints" : If String.IsNullOrWhiteSpace(newTrim) Then AppPoints = 0 Else AppPoints = CDbl(newTrim)
                    Exit Property
                Case "baseapppoints" : If String.IsNullOrWhiteSpace(newTrim) Then BaseAppPoints = 0 Else BaseAppPoints = CDbl(newTrim)
                    Exit Property
                Case "premodspoints" : If String.IsNullOrWhiteSpace(newTrim) Then PreModsPoints = 0 Else PreModsPoints = CDbl(newTrim)
                    Exit Property

                ' CBool accepts "True"/"False" and numeric text, where any nonzero number is True.
                ' The "-1" the readers write comes back True, and "0" comes back False.
                Case "needscheck" : If String.IsNullOrWhiteSpace(newTrim) Then NeedsCheck = False Else NeedsCheck = CBool(newTrim)
                    Exit Property
                Case "taboofailed" : If String.IsNullOrWhiteSpace(newTrim) Then TabooFailed = False Else TabooFailed = CBool(newTrim)
                    Exit Property

                Case "adds" : Adds = newTrim : Exit Property
                Case "creates" : Creates = newTrim : Exit Property

                Case "description" : Description = newTrim : Exit Property

                ' Both lists are dropped here; TagDictionaryDeep rebuilds them from
                ' BonusListCollection and ConditionalListCollection.
                Case "bonuslist"
                    ' Do not import. Should be calculated at export time.
                    Exit Property
                Case "conditionallist"
                    ' Do not import. Should be calculated at export time.
                    Exit Property

                ' Like the two caption tags below, this tag is discarded without being stored
                ' anywhere.
                Case "levelname" ' obsolete, now handled by schema.  If skills need to get the level name, they must set up a variable to store it.
                    Exit Property
                Case "levelcaption"
                    Exit Property
                Case "caption" 'ignore legacy tags
                    Exit Property
                ' The vars text goes to VarBuilder rather than Tags. The readers rebuild it from
                ' Vars as "name=value" pairs joined by ", ".
                Case "vars" : VarBuilder(newTrim) : Exit Property
                ' DR notes are built by CreateDRNotesFromTag and read back through
                ' CreateTagTextFromDRNotes. For that reason this setter never puts a "drnotes" key
                ' in Tags, and TagDictionary can add one without a clash.
                Case "drnotes" : CreateDRNotesFromTag(newTrim) : Exit Property

                ' Only a trait with an owner touches the owner's substitution records; without one
                ' the call is skipped. There is no Exit Property, so the raw text is also stored
                ' under "subsfor" at the end.
                Case "subsfor"
                    If MyOwner IsNot Nothing Then
                        'Change from the old list
                        MyOwner.RemoveSubstitutions(Me)
                        'Create a new record
                        MyOwner.AddSubtitutions(Me, newTrim)
                    End If

                ' These cases only rename the key and fall through. An old "hilite" value is
                ' stored as "highlight", and "reskin" is stored as "displaynameformula".
                Case "hilite" : lowTag = "highlight"
                Case "hiliteme" : lowTag = "highlightme"
                ' The uses count is set on every mode as "uses_sections" and is never stored under
                ' "usescount".
                Case "usescount" : Modes.AllModesSetTag("uses_sections", newTrim) : Exit Property
                Case "reskin" : lowTag = "displaynameformula" ' catch older history.

                ' Unknown tags pass through unchanged to the storage step below.
                Case Else
                    'Just add the tag list
            End Select

            ' Keys listed in the owner's ModeTags are written into every mode through Modes and
            ' not into Tags. Without an owner, every key goes to Tags. TagList reads the mode
            ' values back from Modes.
            If MyOwner IsNot Nothing AndAlso MyOwner.ModeTags.Contains(lowTag) Then
                Modes.AllModesSetTag(lowTag, newTrim)
            Else
                ' Existing keys are overwritten, so the last value set for a tag wins; setting
                ' "notes" to "a" then "b" leaves "b".
                If Tags.ContainsKey(lowTag) Then
                    Tags(lowTag) = newTrim
                Else
                    Tags.Add(lowTag, newTrim)
                End If
            End If
        End Set
    End Property

    '================================================================================================================================================================================================================

    Public ReadOnly Property TagDictionary() As Dictionary(Of String, String)
        Get
            ' A new dictionary is built on each call, so callers can change it without touching
            ' Tags.
            Dim newDict As New Dictionary(Of String, String)

            For Each kvp As KeyValuePair(Of String, String) In Tags
                newDict.Add(kvp.Key, kvp.Value)
            Next
            ' DR notes are kept outside Tags and are added as text only when there is at least
            ' one.
            If DRNotes.Count > 0 Then
                newDict.Add("drnotes", CreateTagTextFromDRNotes)
            End If
            Return newDict
        End Get
    End Property

    '================================================================================================================================================================================================================

    Public ReadOnly Property TagDictionaryExpanded() As Dictionary(Of String, String) Implements ITaggedObject.TagDictionaryExpanded
        Get
            ' Builds a full export dictionary: fixed fields first, then the raw Tags, then drnotes
            ' and vars. Zero numbers and blank strings are left out, so a missing key means 0 or
            ' empty. Dictionary.Add throws ArgumentException on a repeated key, so Tags must not
            ' already hold a fixed key written above, such as "name" or "points".
            Dim retDict As New Dictionary(Of String, String)
            Dim vString As String

            retDict.Add("name", Name)
            If Not String.IsNullOrWhiteSpace(NameExt) Then retDict.Add("nameext", NameExt)

            If Not String.IsNullOrWhiteSpace(SkillType) Then retDict.Add("type", SkillType)

            ' Double.ToString uses the current culture, e.g. 2.5 may become "2,5" where the comma
            ' is the decimal separator. CDbl in TagItemSet reads it back under the same culture.
            If BasePoints <> 0 Then retDict.Add("basepoints", BasePoints.ToString)
            If Points <> 0 Then retDict.Add("points", Points.ToString)

            If BaseLevel <> 0 Then retDict.Add("baselevel", BaseLevel.ToString)
            If Level <> 0 Then retDict.Add("level", Level.ToString)

            If Score <> 0 Then retDict.Add("score", Score.ToString)

            If MultPoints <> 0 Then retDict.Add("multpoints", MultPoints.ToString)
            If DefPoints <> 0 Then retDict.Add("defpoints", DefPoints.ToString)
            If BonusPoints <> 0 Then retDict.Add("bonuspoints", BonusPoints.ToString)
            If SysPoints <> 0 Then retDict.Add("syspoints", SysPoints.ToString)
            If ExtraPoints <> 0 Then retDict.Add("extrapoints", ExtraPoints.ToString)
            If AppPoints <> 0 Then retDict.Add("apppoints", AppPoints.ToString)
            If BaseAppPoints <> 0 Then retDict.Add("baseapppoints", BaseAppPoints.ToString)
            If PreModsPoints <> 0 Then retDict.Add("premodspoints", PreModsPoints.ToString)

            ' Flags are written even when False, as -1 or 0, the values CBool in TagItemSet maps
            ' back to True and False.
            If NeedsCheck Then retDict.Add("needscheck", "-1") Else retDict.Add("needscheck", "0")
            If TabooFailed Then retDict.Add("taboofailed", "-1") Else retDict.Add("taboofailed", "0")

            If Not String.IsNullOrWhiteSpace(Adds) Then retDict.Add("adds", Adds)

            If Not String.IsNullOrWhiteSpace(Creates) Then retDict.Add("creates", Creates)

            If Not String.IsNullOrWhiteSpace(Description) Then retDict.Add("description", Description)

            ' Tags come after the fixed fields, so a key already present throws here rather than
            ' being replaced.
            For Each kvp As KeyValuePair(Of String, String) In Tags
                retDict.Add(kvp.Key, kvp.Value)
            Next

            If DRNotes.Count > 0 Then retDict.Add("drnotes", CreateTagTextFromDRNotes)

            ' Vars are joined as "name=value" with ", " between them; two vars x=1 and y=2 give
            ' "x=1, y=2".
            If Vars.Count > 0 Then
                vString = ""
                For Each aVar As Variable In Vars
                    If vString = "" Then
                        vString = aVar.Name & "=" & aVar.Value
                    Else
                        vString = vString & ", " & aVar.Name & "=" & aVar.Value
                    End If
                Next

                ' A "vars" key copied from Tags is reported through Notify and replaced, so the
                ' value built from Vars is the one returned.
                If retDict.ContainsKey("vars") Then
                    Notify("retDict already contans tag 'vars' from somewhere. Value is '" & retDict("vars") & "'.", Priority.Orange)
                    Notify("    Dupe 'vars' being disposed of in favor of this value: '" & vString & "'.", Priority.Red)
                    retDict.Remove("vars")
                End If
                retDict.Add("vars", vString)
            End If
            Return retDict
        End Get
    End Property

    '================================================================================================================================================================================================================

    Public ReadOnly Property TagDictionaryDeep() As Dictionary(Of String, String)
        ' complicated tags need to be exploded for a truly deep dive.
        Get
            ' Holds the same content as TagDictionaryExpanded plus parentkey, childkeylist,
            ' bonuslist and conditionallist. Here Tags are copied first, so a fixed key already in
            ' Tags makes the later Add throw. nameext is added even when blank. type, adds,
            ' creates and description are compared only with "", which in VB also treats Nothing
            ' as empty.
            Dim newDict As New Dictionary(Of String, String)
            Dim tList As String = ""

            For Each kvp As KeyValuePair(Of String, String) In Tags
                newDict.Add(kvp.Key, kvp.Value)
            Next

            If DRNotes.Count > 0 Then newDict.Add("drnotes", CreateTagTextFromDRNotes)

            newDict.Add("name", Name)
            newDict.Add("nameext", NameExt)
            If BasePoints <> 0 Then newDict.Add("basepoints", BasePoints.ToString)
            If Points <> 0 Then newDict.Add("points", Points.ToString)
            If BaseLevel <> 0 Then newDict.Add("baselevel", BaseLevel.ToString)
            If Level <> 0 Then newDict.Add("level", Level.ToString)
            If Score <> 0 Then newDict.Add("score", Score.ToString)
            If MultPoints <> 0 Then newDict.Add("multpoints", MultPoints.ToString)
            If DefPoints <> 0 Then newDict.Add("defpoints", DefPoints.ToString)
            If BonusPoints <> 0 Then newDict.Add("bonuspoints", BonusPoints.ToString)
            If SysPoints <> 0 Then newDict.Add("syspoints", SysPoints.ToString)
            If ExtraPoints <> 0 Then newDict.Add("extrapoints", ExtraPoints.ToString)
            If AppPoints <> 0 Then newDict.Add("apppoints", AppPoints.ToString)
            If BaseAppPoints <> 0 Then newDict.Add("baseapppoints", BaseAppPoints.ToString)
            If PreModsPoints <> 0 Then newDict.Add("premodspoints", PreModsPoints.ToString)
            If NeedsCheck Then newDict.Add("needscheck", "-1") Else newDict.Add("needscheck", "0")
            If TabooFailed Then newDict.Add("taboofailed", "-1") Else newDict.Add("taboofailed", "0")
            If SkillType <> "" Then newDict.Add("type", SkillType)
            If Adds <> "" Then newDict.Add("adds", Adds)
            If Creates <> "" Then newDict.Add("creates", Creates)
            If Description <> "" Then newDict.Add("description", Description)

            If ParentKey <> "" Then newDict.Add("parentkey", ParentKey)
            If ChildKeys(False) <> "" Then newDict.Add("childkeylist", ChildKeys(False))

            tList = ""
            ' The collection is read from index 1 to Count; items A, B, C give "A, B, C". An empty
            ' collection still produces an empty "bonuslist" entry.
            If BonusListCollection.Count > 0 Then
                tList = BonusListCollection(1)
                For i As Integer = 2 To BonusListCollection.Count
                    tList = tList & ", " & BonusListCollection(i)
                Next
            End If
            ' Any value copied from Tags under this key is removed first, so the rebuilt list
            ' replaces it.
            If newDict.Keys.Contains("bonuslist") Then newDict.Remove("bonuslist")
            newDict.Add("bonuslist", tList)


            tList = ""
            ' The conditional list is built the same way as the bonus list and is always present,
            ' even when empty.
            If ConditionalListCollection.Count > 0 Then
                tList = ConditionalListCollection(1)
                For i As Integer = 2 To ConditionalListCollection.Count
                    tList = tList & ", " & ConditionalListCollection(i)
                Next
            End If
            If newDict.Keys.Contains("conditionallist") Then newDict.Remove("conditionallist")
            newDict.Add("conditionallist", tList)


            If Vars.Count > 0 Then
                ' Variable Tag Builder
                Dim vString As String = ""
                For Each aVar As Variable In Vars
                    If vString = "" Then
                        vString = aVar.Name & "=" & aVar.Value
                    Else
                        vString = vString & ", " & aVar.Name & "=" & aVar.Value
                    End If
                Next
                ' As in TagDictionaryExpanded, a "vars" value from Tags is reported and replaced,
                ' though the second notice here uses Priority.None.
                If newDict.ContainsKey("vars") Then
                    Notify("retDict already contans tag 'vars' from somewhere. Value is '" & newDict("vars") & "'.", Priority.Orange)
                    Notify("    Dupe 'vars' being disposed of in favor of this value: '" & vString & "'.", Priority.None)
                    newDict.Remove("vars")
                End If
                newDict.Add("vars", vString)
            End If

            Return newDict
        End Get
    End Property

    '================================================================================================================================================================================================================

    Public ReadOnly Property DuplicateTagsDeep() As Dictionary(Of String, String)
        'duplicate tags is the WRONG name for this property. It exactly duplicates (more duplication minimizes cascade effects) the TagDictionaryDeep
        Get
            ' Returns a fresh TagDictionaryDeep on each call, so the two properties never share a
            ' dictionary.
            Return TagDictionaryDeep
        End Get
    End Property

    '================================================================================================================================================================================================================

    Public ReadOnly Property TagList() As String
        Get      ' assumes need to compress out mods
            ' Each entry is appended as ",key(value)", so the string starts with a comma, e.g.
            ' ",name(Sword),points(5),needscheck(0),taboofailed(0)". Values are inserted as they
            ' stand.
            Dim retString As New StringBuilder(512)
            Dim vString As String

            retString.Append(",name(" & Name & ")")

            If Not String.IsNullOrWhiteSpace(NameExt) Then retString.Append(",nameext(" & NameExt & ")")

            If Not String.IsNullOrWhiteSpace(SkillType) Then retString.Append(",type(" & SkillType & ")")

            ' Numbers are concatenated with &, which converts them with the current culture, as
            ' ToString does.
            If BasePoints <> 0 Then retString.Append(",basepoints(" & BasePoints & ")")
            If Points <> 0 Then retString.Append(",points(" & Points & ")")

            If BaseLevel <> 0 Then retString.Append(",baselevel(" & BaseLevel & ")")
            If Level <> 0 Then retString.Append(",level(" & Level & ")")

            If Score <> 0 Then retString.Append(",score(" & Score & ")")

            If MultPoints <> 0 Then retString.Append(",multpoints(" & MultPoints & ")")
            If DefPoints <> 0 Then retString.Append(",defpoints(" & DefPoints & ")")
            If BonusPoints <> 0 Then retString.Append(",bonuspoints(" & BonusPoints & ")")
            If SysPoints <> 0 Then retString.Append(",syspoints(" & SysPoints & ")")
            If ExtraPoints <> 0 Then retString.Append(",extrapoints(" & ExtraPoints & ")")
            If AppPoints <> 0 Then retString.Append(",apppoints(" & AppPoints & ")")
            If BaseAppPoints <> 0 Then retString.Append(",baseapppoints(" & BaseAppPoints & ")")
            If PreModsPoints <> 0 Then retString.Append(",premodspoints(" & PreModsPoints & ")")

            If NeedsCheck Then retString.Append(",needscheck(-1)") Else retString.Append(",needscheck(0)")
            If TabooFailed Then retString.Append(",taboofailed(-1)") Else retString.Append(",taboofailed(0)")

            If Not String.IsNullOrWhiteSpace(Adds) Then retString.Append(",adds(" & Adds & ")")

            If Not String.IsNullOrWhiteSpace(Creates) Then retString.Append(",creates(" & Creates & ")")

            If Not String.IsNullOrWhiteSpace(Description) Then retString.Append(",description(" & Description & ")")

            For Each kvp As KeyValuePair(Of String, String) In Tags
                retString.Append("," & kvp.Key & "(" & kvp.Value & ")")
            Next

            If Vars.Count > 0 Then
                vString = ""
                For Each aVar As Variable In Vars
                    If vString = "" Then
                        vString = aVar.Name & "=" & aVar.Value
                    Else
                        vString = vString & ", " & aVar.Name & "=" & aVar.Value
                    End If
                Next
                retString.Append(",vars(" & vString & ")")
            End If
            ' DR notes come after vars here, unlike in the dictionaries. The owner's mode tags
            ' follow; their values live in Modes rather than in Tags.
            If DRNotes.Count > 0 Then retString.Append(",drnotes(" & CreateTagTextFromDRNotes() & ")")
            If MyOwner IsNot Nothing Then
                Dim tValue As String
                For Each cMT As String In MyOwner.ModeTags
                    ' Mode tags with empty values are skipped. With no owner, no mode tags are
                    ' written at all.
                    tValue = Modes.AllModesGetTag(cMT)
                    If tValue <> "" Then
                        retString.Append("," & cMT & "(" & tValue & ")")
                    End If
                Next
            End If
            Return retString.ToString
        End Get
    End Property

    '================================================================================================================================================================================================================

    Public ReadOnly Property TagListNoFill() As String
        Get     ' assumes need to compress out mods
            ' A shorter form with only name, nameext, type, Tags and vars. No points, flags, DR
            ' notes or mode tags are written.
            Dim retString As New StringBuilder(512)
            Dim vString As String

            retString.Append(",name(" & Name & ")")

            If Not String.IsNullOrWhiteSpace(NameExt) Then retString.Append(",nameext(" & NameExt & ")")

            If Not String.IsNullOrWhiteSpace(SkillType) Then retString.Append(",type(" & SkillType & ")")

            For Each kvp As KeyValuePair(Of String, String) In Tags
                retString.Append("," & kvp.Key & "(" & kvp.Value & ")")
            Next
            If Vars.Count > 0 Then
                vString = ""
                For Each aVar As Variable In Vars
                    If vString = "" Then
                        vString = aVar.Name & "=" & aVar.Value
                    Else
                        vString = vString & ", " & aVar.Name & "=" & aVar.Value
                    End If
                Next
                retString.Append(",vars(" & vString & ")")
            End If

            Return retString.ToString
        End Get
    End Property

    '================================================================================================================================================================================================================

    Public ReadOnly Property TagListNoFillValuesOnly() As String
        Get     ' assumes need to compress out mods
            ' Holds the same fields as TagListNoFill but values only, each in parentheses after a
            ' fixed "TagValuesOnly()" prefix, e.g. "TagValuesOnly()(Sword)(Broad)". Without keys,
            ' only position tells values apart, and position shifts with which optional fields are
            ' blank and with the order of Tags.
            Dim retString As New StringBuilder(512)
            Dim vString As String

            retString.Append("TagValuesOnly()(" & Name & ")")

            If Not String.IsNullOrWhiteSpace(NameExt) Then retString.Append("(" & NameExt & ")")

            If Not String.IsNullOrWhiteSpace(SkillType) Then retString.Append("(" & SkillType & ")")

            For Each kvp As KeyValuePair(Of String, String) In Tags
                retString.Append("(" & kvp.Value & ")")
            Next
            ' Vars are joined the same way and appended as one parenthesized group, after the Tags
            ' values.
            If Vars.Count > 0 Then
                vString = ""
                For Each aVar As Variable In Vars
                    If vString = "" Then
                        vString = aVar.Name & "=" & aVar.Value
                    Else
                        vString = vString & ", " & aVar.Name & "=" & aVar.Value
                    End If
                Next
                retString.Append("(" & vString & ")")
            End If

            Return retString.ToString
        End Get
    End Property

#End Region

    '#####################################################################################################################################################################################################################
End Class
