' Turns lines read from data files into library objects. Body and hit-table lines go to a named
' Body or HitLocationTable in Bodies or HitTables, which is created the first time a section name
' appears. Wizard and trait lines are first rewritten by the Return...TagList functions from the
' positional file form into a tag list that starts with name(...). They are then stored as
' SystemTrait entries in Wizards or Items. When a collection reports ErrorCode 1 after an Add, the
' earlier entry under the same key is removed and the new one added, so the last file read wins.
' For Items, the earlier entry's categories are carried over, and CheckForNewCats then registers
' every category the item ends up with.
#Region "Option Statements"

Option Strict Off
Option Explicit On
Option Compare Binary

#End Region

Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Math
Imports GCA5Engine.Constants
Imports System.Enum


Partial Public Class GCALibrary

#Region "Class Data"

#End Region


#Region "Class Functions"
    ''' <summary>
    ''' Routes one body-section line to the Body named by ActiveBody, creating that Body on first
    ''' use so that later lines from the same section accumulate on it.
    ''' </summary>
    Public Sub AddBodyFromDataFile(ByVal LineToAdd As String, _
                                  ByVal ActiveBody As String, _
                                  Optional ByVal CurrentFileBeingProcessed As String = "")
        ' A line outside any body section has nowhere to go, so it is dropped. The only sign of it
        ' is a verbose-mode message followed by the raw line.
        If ActiveBody = "" Then
            If EngineConfig.CurrentlyVerbose Then _
                modUIAssistance.WorkPrintAndNotify(Indent() & "[Body] block: Reading a body line without having defined an active Body. " _
                    & "Use a <Section> to specify the body to receive the body parts. Line is being ignored.", _
                                            Priority.Red)
            If EngineConfig.CurrentlyVerbose Then _
                modUIAssistance.WorkPrintAndNotify(Indent() & LineToAdd, Priority.None)

            Exit Sub
        End If

        Dim ThisBody As Body
        Dim SomethingAdded As Boolean = False
        Dim ActiveBodyLC As String

        ' Lookup uses the lowercased section name, so "Humanoid" and "humanoid" reach the same
        ' Body when the stored key matches that lowercase form. A new Body keeps the name as
        ' written and is added under its own CollectionKey.
        ActiveBodyLC = ActiveBody.ToLower
        If Bodies.Contains(ActiveBodyLC) Then
            ThisBody = CType(Bodies.Item(ActiveBodyLC), Body)
        Else
            ThisBody = New Body
            ThisBody.Name = ActiveBody
            Bodies.Add(Item:=ThisBody, Key:=ThisBody.CollectionKey)
        End If

        ' AddTaggedData reports whether it recognised the line. A False result only produces a
        ' verbose warning, and the Body is left as it was, with no exception raised.
        SomethingAdded = ThisBody.AddTaggedData(LineToAdd)
        If Not SomethingAdded Then
            If EngineConfig.CurrentlyVerbose Then _
                modUIAssistance.WorkPrintAndNotify(Indent() & "[Body] block: Body '" & ActiveBody & "' includes a line that does not appear to be of known types: a description or a bodypart. Line is being ignored.", _
                                                 Priority.Red)
            If EngineConfig.CurrentlyVerbose Then _
                modUIAssistance.WorkPrintAndNotify(Indent() & LineToAdd, Priority.None)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as AddBodyFromDataFile, but for hit location tables: the line goes to the table
    ''' named by the current section, and the table is created in HitTables on first use.
    ''' </summary>
    Public Sub AddHitTableFromDataFile(ByVal LineToAdd As String, _
                                  ByVal ActiveHitTable As String, _
                                  Optional ByVal CurrentFileBeingProcessed As String = "")
        If ActiveHitTable = "" Then
            If EngineConfig.CurrentlyVerbose Then _
                modUIAssistance.WorkPrintAndNotify(Indent() & "[HitTables] block: Reading a hit location table line without having defined an active table. " _
                    & "Use a <Section> to specify the table to receive the data. Line is being ignored.", _
                                            Priority.Red)
            If EngineConfig.CurrentlyVerbose Then _
                modUIAssistance.WorkPrintAndNotify(Indent() & LineToAdd, Priority.None)

            Exit Sub
        End If

        Dim ThisHitTable As HitLocationTable
        Dim SomethingAdded As Boolean = False
        Dim ActiveHitTableLC As String

        ' Lookup is by lowercased name; a table created here is stored under its CollectionKey,
        ' and its Name keeps the original casing.
        ActiveHitTableLC = ActiveHitTable.ToLower
        If HitTables.Contains(ActiveHitTableLC) Then
            ThisHitTable = CType(HitTables.Item(ActiveHitTableLC), HitLocationTable)
        Else
            ThisHitTable = New HitLocationTable
            ThisHitTable.Name = ActiveHitTable
            HitTables.Add(Item:=ThisHitTable, Key:=ThisHitTable.CollectionKey)
        End If

        ' Unrecognised lines are skipped after an optional verbose warning, so one bad line does
        ' not stop the rest of the table from loading.
        SomethingAdded = ThisHitTable.AddTaggedData(LineToAdd)
        If Not SomethingAdded Then
            If EngineConfig.CurrentlyVerbose Then _
                modUIAssistance.WorkPrintAndNotify(Indent() & "[HitTables] block: HitTable '" & ActiveHitTable & "' includes a line that does not appear to be of known types: description, roll, or note. Line is being ignored.", _
                                                 Priority.Red)
            If EngineConfig.CurrentlyVerbose Then _
                modUIAssistance.WorkPrintAndNotify(Indent() & LineToAdd, Priority.None)
        End If

    End Sub

    ''' <summary>
    ''' Builds a SystemTrait for a wizard line and stores it in Wizards. The type comes from the
    ''' category name, and the stat converter is used, so the second field is kept as written rather
    ''' than wrapped as cost or type.
    ''' </summary>
    Public Sub AddWizardFromDataFile(ByVal LineToAdd As String, ByVal CurrentCategory As String, Optional ByVal CurrentFileBeingProcessed As String = "")
        Dim ItemType As Integer
        Dim ItemTags As String = ""

        ItemTags = ReturnStatTagList(LineToAdd)  ' Returns General Tag List with Stat conversion
        ItemType = modHelperFunctions.GetListToUseFromName(CurrentCategory)

        Dim NewItem As SystemTrait
        NewItem = New SystemTrait
        NewItem.ItemType = ItemType
        ' Each trait gets a fresh IDKey and this library as Owner before its tags are loaded.
        NewItem.IDKey = NewKey()
        NewItem.Owner = Me
        NewItem.NewTagList(ItemTags, "")

        ItemTags = ItemTags.ToLower
        NewItem.BuildIcon = 0

        ' The key is read before Add so that, on a collision, the earlier entry can be removed
        ' under that same key.
        Dim NewItemKey As String = NewItem.CollectionKey
        Wizards.Add(NewItem)
        NewItem.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Created.}")
        ' ErrorCode 1 after Add means the entry was not stored because the key was taken. The
        ' earlier wizard is removed and the new one re-added, and the touch list records both
        ' Created and Replaced.
        If Wizards.ErrorCode = 1 Then
            Wizards.Remove(NewItemKey)
            Wizards.Add(NewItem)
            NewItem.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Replaced:}" & " Item replaced previously loaded version.")
        End If
    End Sub

    ''' <summary>
    ''' Converts one trait line into a SystemTrait in Items. inNow selects the item type and the tag
    ''' converter, and FileVersion is not read here. If a trait with the same key already exists, it
    ''' is replaced, and the categories of both are merged.
    ''' </summary>
    Public Sub AddItemFromDataFile(ByVal inNow As Integer, ByVal LineToAdd As String, ByVal CurrentCategory As String, Optional ByVal FileVersion As Integer = 3, Optional ByVal CurrentFileBeingProcessed As String = "")
        Dim ItemType As Integer
        Dim ItemTags As String = ""
        Dim ChildList As String

        ' HandleChildList takes LineToAdd ByRef and cuts the #childlist(...) part out of it, so
        ' the converters below never see that block. It is only called when the marker is present,
        ' because it assumes the marker exists.
        If InStr(1, LCase(LineToAdd), "#childlist(") = 0 Then
        Else
            ChildList = HandleChildList(LineToAdd)
        End If

        ' Advantage-like types use ReturnAdTagList, where a bare second field becomes cost(...);
        ' skills use ReturnSkillTagList, where it becomes type(...). If inNow matches no case,
        ' ItemType stays 0 and ItemTags stays empty.
        Select Case inNow
            Case MyItemTypes.inStats
                ItemType = ItemTypes.Stat
                ItemTags = ReturnStatTagList(LineToAdd)  ' Returns General Tag List with Stat conversion
            Case MyItemTypes.inAttributes
                ItemType = ItemTypes.Attribute
                ItemTags = ReturnAdTagList(LineToAdd)
            Case MyItemTypes.inAdvantages
                ItemType = ItemTypes.Advantage
                ItemTags = ReturnAdTagList(LineToAdd)
            Case MyItemTypes.inVantages
                ItemType = ItemTypes.Vantage
                ItemTags = ReturnAdTagList(LineToAdd)
            Case MyItemTypes.inTAs
                ItemType = ItemTypes.TA
                ItemTags = ReturnAdTagList(LineToAdd)
            Case MyItemTypes.inPTs
                ItemType = ItemTypes.PT
                ItemTags = ReturnAdTagList(LineToAdd)
            Case MyItemTypes.inDisads
                ItemType = ItemTypes.Disad
                ItemTags = ReturnAdTagList(LineToAdd)
            Case MyItemTypes.inQuirks
                ItemType = ItemTypes.Quirk
                ItemTags = ReturnAdTagList(LineToAdd)
            Case MyItemTypes.inSkills
                ItemType = ItemTypes.Skill
                ItemTags = ReturnSkillTagList(LineToAdd)
            Case MyItemTypes.inSpells
                ItemType = ItemTypes.Spell
                ItemTags = ReturnSpellTagList(LineToAdd)
            Case MyItemTypes.inEquipment
                ItemType = ItemTypes.Equipment
                ItemTags = ReturnEquipmentTagList(LineToAdd)
            Case MyItemTypes.inSettings
                ItemType = ItemTypes.Setting
                ItemTags = ReturnAdTagList(LineToAdd)
        End Select


        Dim NewItem As SystemTrait
        NewItem = New SystemTrait
        NewItem.ItemType = ItemType
        NewItem.IDKey = NewKey()
        NewItem.Owner = Me
        ' Placeholders in the file are turned into real line breaks before NewTagList reads the
        ' tags, so tag values hold actual CR/LF characters.
        ReplaceAll(ItemTags, "<CRLF>", vbCrLf)
        ReplaceAll(ItemTags, "<CR>", vbCr)
        ReplaceAll(ItemTags, "<LF>", vbLf)
        NewItem.NewTagList(ItemTags, "")
        ' thiswasclonedfrom and originaldeleted are marker tags. Each is written to the touch list
        ' and then deleted, so it does not remain on the stored item.
        If NewItem.TagItem("thiswasclonedfrom") <> "" Then
            NewItem.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Cloned:}" & " '" & _
                                      NewItem.TagItem("thiswasclonedfrom") & "'.")
            NewItem.DeleteTag("thiswasclonedfrom")
        End If
        If NewItem.TagItem("originaldeleted") <> "" Then
            NewItem.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Deleted:}" & " previous instance: '" & _
                                      NewItem.TagItem("originaldeleted") & "'.")
            NewItem.DeleteTag("originaldeleted")
        End If

        ' The lowercased copy is only used for the case-insensitive build-icon checks below; the
        ' item's tags were already set from the original casing.
        ItemTags = ItemTags.ToLower
        NewItem.BuildIcon = 0
        ' BuildIcon 1 marks items with #build, #edit or #input. The select1/#choice test that
        ' follows runs afterwards and can raise the value to 2, so 2 wins when both kinds of
        ' marker occur.
        If InStr(1, ItemTags, "#build") > 0 Then
            NewItem.BuildIcon = 1
        ElseIf InStr(1, ItemTags, "#edit") > 0 Then
            NewItem.BuildIcon = 1
        ElseIf InStr(1, ItemTags, "#input") > 0 Then
            NewItem.BuildIcon = 1
        End If
        If InStr(1, ItemTags, ",select1(") > 0 Then
            NewItem.BuildIcon = 2
        ElseIf InStr(1, ItemTags, "#choice") > 0 Then
            NewItem.BuildIcon = 2
        End If
        ' A select( or select1( anywhere after the first triggers( also gives 2. The search runs
        ' from that position to the end of the string, so the match need not lie inside the
        ' triggers tag. InStr's position is used as a Boolean here, so any non-zero position
        ' counts as found.
        If NewItem.BuildIcon <> 2 Then
            Dim HitAt As Integer = InStr(1, ItemTags, "triggers(")
            If HitAt > 0 Then
                If InStr(HitAt, ItemTags, "select(") Then
                    NewItem.BuildIcon = 2
                ElseIf InStr(HitAt, ItemTags, "select1(") Then
                    NewItem.BuildIcon = 2
                End If
            End If
        End If

        ' Spells with no type tag default to IQ/H before display values are computed, so the cost
        ' display always has a type to work from.
        If NewItem.ItemType = ItemTypes.Spell Then If NewItem.TagItem("type") = "" Then NewItem.TagItem("type") = "IQ/H"

        ' The display cost is cached for every item, but the display weight is cached only for
        ' equipment.
        NewItem.ListDisplayCost = ReturnListDisplayCost(NewItem)
        If ItemType = ItemTypes.Equipment Then NewItem.ListDisplayWeight = ReturnListDisplayWeight(NewItem)
        Dim NewItemKey As String = NewItem.CollectionKey
        Items.Add(NewItem)
        NewItem.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Created.}")
        ' On a collision, the categories of the earlier item are read while it is still in Items,
        ' which is why the read comes before Remove. Each of them is inserted into the new item's
        ' cat list, followed by CurrentCategory. For example, old cat "A,B", new cat "C" and
        ' section "D" give a list that contains A, B, C and D.
        If Items.ErrorCode = 1 Then
            Dim PiecesOfCat() As String
            ReDim PiecesOfCat(0)
            PiecesOfCat = ParseArray(Items.Item(NewItemKey).TagItem("cat"), ",", ParserMatch.None)
            Dim TempCatList As String = NewItem.TagItem("cat")
            ' The loop starts at 1, as in CheckForNewCats, so element 0 of the ParseArray result
            ' is not read.
            For i As Integer = 1 To UBound(PiecesOfCat)
                InsertItemIntoList(PiecesOfCat(i), TempCatList)
            Next i
            InsertItemIntoList(CurrentCategory, TempCatList)
            NewItem.TagItem("cat") = TempCatList
            Items.Remove(NewItemKey)
            Items.Add(NewItem)
            NewItem.AddTouchListEntry(CurrentFileBeingProcessed, "{\b\cf2 Replaced:}" & " Item replaced previously loaded version.")
        Else
            ' For a first-time item, CurrentCategory may be a comma list. For example, "Melee,
            ' Combat" is split, and each piece is inserted into the item's own cat list.
            Dim CatList As String = NewItem.TagItem("cat")
            If InStr(CurrentCategory, ",") > 0 Then
                Dim PiecesOfCat() As String
                ReDim PiecesOfCat(0)
                PiecesOfCat = ParseArray(CurrentCategory, ",", ParserMatch.None)
                For i As Integer = 1 To UBound(PiecesOfCat)
                    InsertItemIntoList(PiecesOfCat(i), CatList)
                Next i
            Else
                InsertItemIntoList(CurrentCategory, CatList)
            End If
            NewItem.TagItem("cat") = CatList
        End If
        ' Runs on both paths, so every category the stored item carries is offered to Cats.
        CheckForNewCats(NewItem.TagItem("cat"), NewItem.ItemType)
    End Sub

    ''' <summary>
    ''' Builds a Category for every name in the comma list, with the given ItemType and an empty
    ''' Code, and passes each to Cats.Add. Existing names are not checked here; whatever happens to
    ''' a repeated name is left to Cats.Add.
    ''' </summary>
    Public Sub CheckForNewCats(ByVal NewCatList As String, ByVal ItemType As Integer)
        Dim i As Integer
        Dim TheseCats() As String
        ReDim TheseCats(0)
        TheseCats = ParseArray(NewCatList, ",", ParserMatch.None)
        For i = 1 To UBound(TheseCats)
            Dim NewCat As Category

            NewCat = New Category
            NewCat.Name = TheseCats(i)
            NewCat.Code = ""
            NewCat.ItemType = ItemType
            Cats.Add(NewCat)
        Next i
    End Sub

    ''' <summary>
    ''' Converts an advantage-style line to the modern form. For example, "Combat Reflexes", 15,
    ''' page(B43) with no name extension becomes name(Combat Reflexes),cost(15),page(B43). Any
    ''' newmode(...) tags are then expanded into mode data appended at the end.
    ''' </summary>
    Public Function ReturnAdTagList(ByVal tmpLine As String) As String

        Dim i As Integer
        Dim Name As String = ""
        Dim NameExt As String = ""
        Dim TempString As String
        Dim RealString As String
        Dim ReturnString As String = ""

        Dim St As New StringBuilder(512)
        Dim Parse As New Parser
        ' Matching parsing keeps commas inside braces, parentheses and quotes within their field,
        ' so a tag such as page(B1, B2) stays one field.
        Parse.ParseWithMatching(tmpLine, ",", ParserMatch.BracesParensQuotes)
        TempString = Parse.Field(1)
        RemoveQuotes(TempString)
        RemoveBraces(TempString)
        ' SepNameAndExt splits field 1 into Name and NameExt. nameext is written only when an
        ' extension was found.
        SepNameAndExt(TempString, Name, NameExt)
        St.Append("name(" & Name & ")")         'required to be first in modern list
        If NameExt <> "" Then St.Append(",nameext(" & NameExt & ")")
        For i = 2 To Parse.NumFields()                      'write out the remaining fields, testing for cost
            If i = 2 Then                                   'test for costtag
                TempString = Parse.Field(i)
                If InStr(TempString, "(") Then              'found a paren, it must be a new tag
                    St.Append("," & Trim(Parse.Field(i)))
                Else                                        '2nd field does not contain parens: must be simple costtag
                    St.Append(",cost(" & Trim(Parse.Field(i)) & ")")
                End If
            Else                                            'beyond cost tag, just write whatever you find
                St.Append("," & Trim(Parse.Field(i)))
            End If
        Next i
        ReturnString = St.ToString
        'Now process any modes
        If InStr(ReturnString, "newmode(") Then
            Dim MB As New ModeBuilder
            MB.Init()
            Do
                TempString = ReturnTagValueExtractingTag(ReturnString, "newmode")
                If TempString = "" Then Exit Do
                RealString = ReturnGenericTagList(TempString)
                MB.AddMode(RealString)
            Loop
            ReturnString = ReturnString & MB.ModeList
            MB = Nothing
        End If

        Return ReturnString

    End Function

    ''' <summary>
    ''' Same as ReturnAdTagList except that field 2 gets no special treatment. A bare second value
    ''' is appended as it stands instead of being wrapped in cost(...).
    ''' </summary>
    Public Function ReturnStatTagList(ByVal tmpLine As String) As String

        Dim i As Integer
        Dim Name As String = ""
        Dim NameExt As String = ""
        Dim TempString As String
        Dim RealString As String
        Dim ReturnString As String = ""

        Dim St As New StringBuilder(512)
        Dim Parse As New Parser
        Parse.ParseWithMatching(tmpLine, ",", ParserMatch.BracesParensQuotes)
        TempString = Parse.Field(1)
        RemoveQuotes(TempString)
        RemoveBraces(TempString)
        SepNameAndExt(TempString, Name, NameExt)
        St.Append("name(" & Name & ")")         'required to be first in modern list
        If NameExt <> "" Then St.Append(",nameext(" & NameExt & ")")
        For i = 2 To Parse.NumFields()                      'write out the remaining fields
            St.Append("," & Trim(Parse.Field(i)))
        Next i
        ReturnString = St.ToString
        'Now process any modes
        If InStr(ReturnString, "newmode(") Then
            Dim MB As New ModeBuilder
            MB.Init()
            Do
                TempString = ReturnTagValueExtractingTag(ReturnString, "newmode")
                If TempString = "" Then Exit Do
                RealString = ReturnGenericTagList(TempString)
                MB.AddMode(RealString)
            Loop
            ReturnString = ReturnString & MB.ModeList
            MB = Nothing
        End If

        Return ReturnString

    End Function

    ''' <summary>
    ''' Skill lines carry the difficulty in field 2. For example, Broadsword, DX/A becomes
    ''' name(Broadsword),type(DX/A), while a second field that contains "(" is kept as an ordinary
    ''' tag.
    ''' </summary>
    Public Function ReturnSkillTagList(ByVal tmpLine As String) As String

        Dim i As Integer
        Dim Name As String = ""
        Dim NameExt As String = ""
        Dim TempString As String
        Dim RealString As String
        Dim ReturnString As String = ""

        Dim St As New StringBuilder(512)
        Dim Parse As New Parser
        Parse.ParseWithMatching(tmpLine, ",", ParserMatch.BracesParensQuotes)
        TempString = Parse.Field(1)
        RemoveQuotes(TempString)
        RemoveBraces(TempString)
        SepNameAndExt(TempString, Name, NameExt)
        St.Append("name(" & Name & ")")         'required to be first in modern list
        If NameExt <> "" Then St.Append(",nameext(" & NameExt & ")")
        For i = 2 To Parse.NumFields()                      'write out the remaining fields, testing for type
            If i = 2 Then                                   'test for typetag
                TempString = Parse.Field(i)
                If InStr(TempString, "(") Then              'found a paren, it must be a new tag
                    St.Append("," & Trim(Parse.Field(i)))
                Else                                        '2nd field does not contain parens: must be simple typetag
                    St.Append(",type(" & Trim(Parse.Field(i)) & ")")
                End If
            Else                                            'beyond type tag, just write whatever you find
                St.Append("," & Trim(Parse.Field(i)))
            End If
        Next i
        ReturnString = St.ToString
        'Now process any modes
        If InStr(ReturnString, "newmode(") Then
            Dim MB As New ModeBuilder
            MB.Init()
            Do
                TempString = ReturnTagValueExtractingTag(ReturnString, "newmode")
                If TempString = "" Then Exit Do
                RealString = ReturnGenericTagList(TempString)
                MB.AddMode(RealString)
            Loop
            ReturnString = ReturnString & MB.ModeList
            MB = Nothing
        End If

        Return ReturnString

    End Function

    ''' <summary>
    ''' Spell conversion passes every field after the name through unchanged. A missing type is
    ''' filled in later by AddItemFromDataFile.
    ''' </summary>
    Public Function ReturnSpellTagList(ByVal tmpLine As String) As String

        Dim i As Integer
        Dim Name As String = ""
        Dim NameExt As String = ""
        Dim TempString As String
        Dim RealString As String
        Dim ReturnString As String = ""

        Dim St As New StringBuilder(512)
        Dim Parse As New Parser
        Parse.ParseWithMatching(tmpLine, ",", ParserMatch.BracesParensQuotes)
        TempString = Parse.Field(1)
        RemoveQuotes(TempString)
        RemoveBraces(TempString)
        SepNameAndExt(TempString, Name, NameExt)
        St.Append("name(" & Name & ")")         'required to be first in modern list
        If NameExt <> "" Then St.Append(",nameext(" & NameExt & ")")
        For i = 2 To Parse.NumFields()                      'write out the remaining fields
            St.Append("," & Trim(Parse.Field(i)))
        Next i
        ReturnString = St.ToString
        'Now process any modes
        If InStr(ReturnString, "newmode(") Then
            Dim MB As New ModeBuilder
            MB.Init()
            Do
                TempString = ReturnTagValueExtractingTag(ReturnString, "newmode")
                If TempString = "" Then Exit Do
                RealString = ReturnGenericTagList(TempString)
                MB.AddMode(RealString)
            Loop
            ReturnString = ReturnString & MB.ModeList
            MB = Nothing
        End If

        Return ReturnString

    End Function

    ''' <summary>
    ''' Equipment conversion also passes every field after the name through unchanged, and it
    ''' expands modes the same way as the other converters.
    ''' </summary>
    Public Function ReturnEquipmentTagList(ByVal tmpLine As String) As String

        Dim i As Integer
        Dim Name As String = ""
        Dim NameExt As String = ""
        Dim TempString As String
        Dim RealString As String
        Dim ReturnString As String = ""

        Dim St As New StringBuilder(512)
        Dim Parse As New Parser
        Parse.ParseWithMatching(tmpLine, ",", ParserMatch.BracesParensQuotes)
        TempString = Parse.Field(1)
        RemoveQuotes(TempString)
        RemoveBraces(TempString)
        SepNameAndExt(TempString, Name, NameExt)
        St.Append("name(" & Name & ")")         'required to be first in modern list
        If NameExt <> "" Then St.Append(",nameext(" & NameExt & ")")

        For i = 2 To Parse.NumFields()                      'write out the remaining fields
            St.Append("," & Trim(Parse.Field(i)))
        Next i

        ReturnString = St.ToString
        'Now process any modes
        If InStr(ReturnString, "newmode(") Then
            Dim MB As New ModeBuilder
            MB.Init()
            Do
                TempString = ReturnTagValueExtractingTag(ReturnString, "newmode")
                If TempString = "" Then Exit Do
                RealString = ReturnGenericTagList(TempString)
                MB.AddMode(RealString)
            Loop
            ReturnString = ReturnString & MB.ModeList
            MB = Nothing
        End If

        Return ReturnString

    End Function

    ''' <summary>
    ''' Same name and nameext handling as the other converters, but with no cost or type wrapping
    ''' and no newmode expansion. The mode loops use it for each mode value, so it cannot recurse
    ''' into further modes.
    ''' </summary>
    Public Function ReturnGenericTagList(ByVal tmpLine As String) As String

        Dim i As Integer
        Dim Name As String = ""
        Dim NameExt As String = ""
        Dim TempString As String
        Dim RealString As String
        Dim ReturnString As String = ""

        Dim St As New StringBuilder(512)
        Dim Parse As New Parser
        Parse.ParseWithMatching(tmpLine, ",", ParserMatch.BracesParensQuotes)
        TempString = Parse.Field(1)
        RemoveQuotes(TempString)
        RemoveBraces(TempString)
        SepNameAndExt(TempString, Name, NameExt)
        St.Append("name(" & Name & ")")
        If NameExt <> "" Then St.Append(",nameext(" & NameExt & ")")
        For i = 2 To Parse.NumFields()
            St.Append("," & Trim(Parse.Field(i)))
        Next i
        ReturnString = St.ToString
        Return ReturnString

    End Function

    ''' <summary>
    ''' Cuts the first #childlist(...) block out of InText, which is ByRef, and returns the block's
    ''' inner text. The caller must make sure the marker is present: with TempInt at 0, Left would
    ''' be asked for a negative length and would throw.
    ''' </summary>
    Public Function HandleChildList(ByRef InText As String) As String
        Dim TempString As String
        Dim TempInt As Integer
        Dim ChildList As String
        Dim Remainder As String
        Dim RightSide As String
        Dim TempText As String

        TempText = InText
        TempInt = InStr(1, LCase(TempText), "#childlist(")

        'assemble the top line contents up to the embedded list.
        TempString = Trim(Left(TempText, TempInt - 1))        'TempString now holds the pre-childlist contents 

        ' "#childlist(" is 11 characters long. For a marker found at position 7, Mid starts at 18,
        ' the first character after the opening parenthesis, so Remainder begins with the list
        ' contents.
        Remainder = Mid(TempText, TempInt + 11)               'split out this childlist, starting at its opening paren
        TempInt = PMatch2(Remainder, MatchContainers.BracesParensQuotes)   'find the end of the childlist
        ' The text after the closing position, trimmed, is kept as RightSide, and the text before
        ' it becomes the child list.
        RightSide = Trim(Mid(Remainder, TempInt + 1))          'Remainder is the "left" split: RightSide is the "Right" split. 
        Remainder = Trim(Left(Remainder, TempInt - 1))
        ChildList = Remainder

        ' The line is rebuilt from the text before the marker and the text after the block. The
        ' separating comma before the marker, if there is one, stays in TempString.
        InText = TempString & RightSide
        Return ChildList
    End Function

#End Region

End Class
