' Turns a character into template text in the data-file format and stores that text in a data
' file. MakeTemplateFromCharacter builds one string: header tags, then an adds() list for traits
' that match a library entry, then a single creates() list for the remaining traits plus generated
' bonus traits for attributes and size. WriteTemplateTextToGDF loads the target file into a
' GDFContainer, finds or makes a [Templates] block and a <category> heading, and places the text
' above any trailing comment lines before writing the file back. GetGDFBlockTypeFromBlockName maps
' block heading aliases to one canonical lower-case type name.
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.IO
Imports System.IO.Compression
Imports System.Text.Encoding

Partial Public Module modHelperFunctions
    'Utility Functions for converting (and naming) stuff
#Region "Numeric Functions"


#End Region


#Region "String Functions"

    ''' <summary>
    ''' Builds the template for Options.CurrentCharacter under the name Options.Name. After the
    ''' name, every tag starts with a comma, a line break and a three-space indent, so the result is
    ''' one record spread over continued lines, with no trailing line break.
    ''' </summary>
    Public Function MakeTemplateFromCharacter(ByVal Options As DialogOptions_Templates) As String

        Dim Template As String = ""
        Dim Item As GCATrait
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim M As GCAModifier
        Dim StrTemp As String
        Dim Stuff As Collection
        Dim kk As Integer
        Dim TagList As String
        Dim locName As String, locApp As String, locAddition As Double
        Dim TempTrait As SystemTrait
        Dim TempString As String, ModString As String, SStr As String = ""
        Dim S As String = ""
        Dim t2 As String = ""
        Dim ProcessAddOn As Boolean = True

        Dim ChrName As String = ""
        Dim MyChar As GCACharacter
        MyChar = Options.CurrentCharacter
        ChrName = Options.Name

        ' Stuff collects the traits that will be written out in full inside creates() rather than
        ' referenced by name in adds().
        Stuff = New Collection

        With MyChar
            ' A name containing a double quote is wrapped in braces; otherwise a name containing a
            ' comma is wrapped in quotes; a plain name is written as is.
            If InStr(ChrName, Chr(34)) > 0 Then
                Template = EncloseInBraces(ChrName)
            ElseIf InStr(ChrName, ",") > 0 Then
                Template = EncloseInQuotes(ChrName)
            Else
                Template = ChrName
            End If
            ' displaycost carries the character's current total, while the template's own cost is
            ' fixed at 0.
            Template = Template & "," & vbCrLf & Space(3) & "displaycost(" & CStr(.TotalCost) & ")"
            Template = Template & "," & vbCrLf & Space(3) & "cost(0)"
            Template = Template & "," & vbCrLf & Space(3) & "page(User)"


            ' Description is held as RTF; loading it into a temporary RichTextBox and reading Text
            ' gives the plain text, and Using disposes the control once the tag is written.
            Using RTFFixMe As New System.Windows.Forms.RichTextBox
                RTFFixMe.Rtf = MyChar.Description
                Template = Template & "," & vbCrLf & Space(3) & "description(" & MakeLineBreakSafe(RTFFixMe.Text) & ")"
            End Using

            Template = Template & "," & vbCrLf & Space(3) & "appearance(" & MakeLineBreakSafe(.Appearance) & ")"
            Template = Template & "," & vbCrLf & Space(3) & "race(" & .Race & ")"
            Template = Template & "," & vbCrLf & Space(3) & "noresync(yes)"

            If Options.IncludeBodyType = True Then
                Template = Template & "," & vbCrLf & Space(3) & "bodytype(" & .DefaultBodyType & ")"
            End If
            If Options.IncludeHitTable = True Then
                Template = Template & "," & vbCrLf & Space(3) & "hittable(" & .DefaultHitTable.Name & ")"
            End If
            If Options.Owns = True Then
                Template = Template & "," & vbCrLf & Space(3) & "owns(yes)"
            End If
            If Options.Locks = True Then
                Template = Template & "," & vbCrLf & Space(3) & "locks(yes)"
            End If
            If Options.Hides = True Then
                Template = Template & "," & vbCrLf & Space(3) & "hides(yes)"
            End If
        End With


        ' ProcessAddOn is set True above, so traits that match a library entry go into adds() and
        ' only the others are collected for creates().
        If ProcessAddOn Then

            J = 0
            ' Trait groups 2 through 12 of ItemsByType are walked here; attributes and the size
            ' modifier get their own passes further down.
            For K = 2 To 12
                For Each Item In MyChar.ItemsByType(K)
                    ' The library is searched by full name with extension first, then by name
                    ' only; a result of 0 means no match, and such a trait goes to Stuff.
                    L = MyChar.Library.ItemPositionByNameAndExt(Item.FullName, K, 0)
                    If L = 0 Then L = MyChar.Library.ItemPositionByNameOnly(Item.Name, K, 0)
                    If L > 0 Then
                        TempTrait = MyChar.Library.Items(L)
                        ' A matched library entry whose BuildIcon is above zero is still recreated
                        ' in full instead of being referenced.
                        If TempTrait.BuildIcon > 0 Then
                            Stuff.Add(Item)
                        Else

                            ' J counts adds entries; the first one opens adds( and is written
                            ' without a leading comma, later ones with one.
                            If J = 0 Then
                                Template = Template & "," & vbCrLf & Space(3) & "adds(_" & vbCrLf
                            End If
                            J = J + 1
                            StrTemp = EncloseInBraces(ReturnListPrefix(Item.ItemType) & ":" & Item.FullName)
                            S = StrTemp
                            ' Level suffix: 4 points gives {prefix:Name}=4pts and 0 points gives
                            ' ==0pts for skills and spells; equipment with count 3 gives =3 while
                            ' count 1 adds nothing; any other trait gets =Level only when its cost
                            ' tag contains a slash.
                            Select Case Item.ItemType
                                Case TraitTypes.Skills, TraitTypes.Spells
                                    If Item.Points = 0 Then
                                        S = S & "==0pts"
                                    Else
                                        S = S & "=" & OutNumberShorter(Item.Points) & "pts"
                                    End If
                                Case TraitTypes.Equipment
                                    If Val(Item.TagItem("count")) <> 1 Then
                                        S = S & "=" & Item.TagItem("count")
                                    End If
                                Case Else
                                    If InStr(Item.TagItem("cost"), "/") > 0 Then
                                        S = S & "=" & CStr(Item.Level)
                                    End If
                            End Select
                            If J = 1 Then
                                Template = Template & Space(6) & S
                            Else
                                Template = Template & "," & vbCrLf & Space(6) & S
                            End If

                            SStr = ""
                            ' Each modifier becomes its own tag list prefixed by the modifier name
                            ' (quoted if the name has a comma) and wrapped in braces; the first is
                            ' joined with " with ", later ones with " and ", each on a continued
                            ' line.
                            If Item.Mods.Count > 0 Then

                                For kk = 1 To Item.Mods.Count
                                    M = Item.Mods.Item(kk)
                                    ModString = M.TagListForSavingAsSystemItem(False)
                                    ModString = MakeLineBreakSafe(ModString)
                                    If InStr(M.FullNameOldStyle, ",") > 0 Then
                                        ModString = EncloseInQuotes(M.FullNameOldStyle) & ModString
                                    Else
                                        ModString = M.FullNameOldStyle & ModString
                                    End If
                                    If kk = 1 Then
                                        SStr = " _" & vbCrLf & Space(6) & " with " & EncloseInBraces(ModString)
                                    Else
                                        SStr = SStr & " _" & vbCrLf & Space(6) & " and  " & EncloseInBraces(ModString)
                                    End If
                                Next kk

                                Template = Template & SStr

                            End If

                        End If
                    Else
                        Stuff.Add(Item)
                    End If
                Next Item
            Next K
            ' adds( is closed only if at least one entry opened it.
            If J > 0 Then
                Template = Template & "_" & vbCrLf & Space(3) & ")"
            End If

        Else
            For K = 2 To 12
                For Each Item In MyChar.ItemsByType(K)
                    Stuff.Add(Item)
                Next Item
            Next K

        End If

        ' J is reset and from here counts creates entries across Stuff, the attribute bonuses and
        ' the size adjustment, so all three share one creates( block opened by whichever writes
        ' first.
        J = 0
        For L = 1 To Stuff.Count
            Item = CType(Stuff.Item(L), GCATrait)
            ' Stats and packages are never written into creates().
            If Not (Item.ItemType = TraitTypes.Stats) And Not (Item.ItemType = TraitTypes.Packages) Then
                If J = 0 Then
                    Template = Template & "," & vbCrLf & Space(3) & "creates(_" & vbCrLf
                End If
                J = J + 1
                S = ReturnListPrefix(Item.ItemType) & ":" & Item.FullName
                If InStr(S, ",") > 0 Then
                    S = EncloseInQuotes(S)
                End If
                ' For these types the cost tag's value goes right after the name as a positional
                ' field.
                Select Case Item.ItemType
                    Case TraitTypes.Languages, TraitTypes.Cultures, TraitTypes.Ads, TraitTypes.Perks, TraitTypes.Disads
                        S = S & "," & Item.TagItem("cost")
                    Case TraitTypes.Quirks
                        S = S & "," & Item.TagItem("cost")
                    Case TraitTypes.Features
                        S = S & "," & Item.TagItem("cost")
                End Select
                ' The trait's full tag list follows the name; tags already expressed elsewhere are
                ' removed from it below so they are not written twice.
                ModString = Item.TagListForSavingAsSystemItem(False)
                ModString = MakeLineBreakSafe(ModString)
                Select Case Item.ItemType
                    Case TraitTypes.Languages, TraitTypes.Cultures, TraitTypes.Ads, TraitTypes.Perks, TraitTypes.Disads
                        DeleteTagFromTagString(ModString, "cost")
                    Case TraitTypes.Quirks
                        DeleteTagFromTagString(ModString, "cost")
                    Case TraitTypes.Features
                        DeleteTagFromTagString(ModString, "cost")
                    ' Equipment count is dropped from the tags because it is carried by the =count
                    ' suffix added below.
                    Case TraitTypes.Equipment
                        DeleteTagFromTagString(ModString, "count")
                End Select
                SStr = ""
                Dim b As Boolean = False

                ' Modifiers become an initmods(...) tag: each is name plus tags, braced only when
                ' its tag text contains a double quote, and they are joined with " | " on
                ' continued lines before being appended as the last tag.
                If Item.Mods.Count > 0 Then
                    For kk = 1 To Item.Mods.Count
                        b = False
                        M = Item.Mods.Item(kk)
                        TempString = M.TagListForSavingAsSystemItem(False)
                        TempString = MakeLineBreakSafe(TempString)
                        If InStr(TempString, Chr(34)) > 0 Then b = True
                        If InStr(M.FullNameOldStyle, ",") > 0 Then
                            TempString = EncloseInQuotes(M.FullNameOldStyle) & TempString
                        Else
                            TempString = M.FullNameOldStyle & TempString
                        End If
                        If kk = 1 Then
                            If b Then
                                SStr = EncloseInBraces(TempString)
                            Else
                                SStr = TempString
                            End If
                        ElseIf b = True Then
                            SStr = SStr & " _" & vbCrLf & Space(12) & "| " & EncloseInBraces(TempString)
                        Else
                            SStr = SStr & " _" & vbCrLf & Space(12) & "| " & TempString
                        End If
                    Next kk
                    SStr = (vbCrLf & Space(9) & "initmods( _" & vbCrLf & _
                                      Space(15) & SStr & " _" & vbCrLf & _
                                      Space(9) & ")") & "_ " & vbCrLf & Space(6)

                    ModString = ModString & "," & SStr


                End If
                ' The whole entry is braced before the level suffix, which follows the same rules
                ' as the adds list.
                ModString = EncloseInBraces(S & ModString)

                Select Case Item.ItemType
                    Case TraitTypes.Skills, TraitTypes.Spells
                        If Item.Points = 0 Then
                            ModString = ModString & "==0pts"
                        Else
                            ModString = ModString & "=" & OutNumberShorter(Item.Points) & "pts"
                        End If
                    Case TraitTypes.Equipment
                        If Val(Item.TagItem("count")) <> 1 Then
                            ModString = ModString & "=" & Item.TagItem("count")
                        End If
                    Case Else
                        If InStr(Item.TagItem("cost"), "/") > 0 Then
                            ModString = ModString & "=" & CStr(Item.Level)
                        End If
                End Select
                If J = 1 Then
                    Template = Template & Space(6) & ModString
                Else
                    Template = Template & "," & vbCrLf & Space(6) & ModString
                End If
            End If
        Next L

        ' Each attribute with non-zero points becomes a generated trait: an advantage named
        ' "<attr> Bonus from <character>" for positive points or a disadvantage "Penalty from" for
        ' negative, with the points as its cost.
        For Each Item In MyChar.ItemsByType(TraitTypes.Attributes)
            If Item.Points <> 0 Then

                If J = 0 Then
                    Template = Template & "," & vbCrLf & Space(3) & "creates(_" & vbCrLf
                End If
                J = J + 1
                locName = Item.FullName


                TagList = EncloseInQuotes("ST:" & locName)
                If Item.Points < 0 Then
                    StrTemp = "DI:" & locName & " Penalty from " & ChrName
                Else
                    StrTemp = "AD:" & locName & " Bonus from " & ChrName
                End If
                StrTemp = StrTemp & ", " & Item.Points
                ' The bonus is Level times the Solver result for the step tag, e.g. Level 2 with
                ' step 1 gives gives(+2 to "ST:<attr>"); a "+" is written only when Level is 0 or
                ' more.
                If Item.Level >= 0 Then
                    locAddition = Solver(Item.TagItem("step"), Item)
                    StrTemp = StrTemp & ", gives(+" & OutNumberShorter(Item.Level * locAddition) & " to " & TagList & ")"
                Else
                    locAddition = Solver(Item.TagItem("step"), Item)
                    StrTemp = StrTemp & ", gives(" & OutNumberShorter(Item.Level * locAddition) & " to " & TagList & ")"
                End If

                If J = 1 Then
                    Template = Template & Space(6) & "{" & StrTemp & "}"
                Else
                    Template = Template & "," & vbCrLf & Space(6) & "{" & StrTemp & "}"
                End If

            End If
        Next Item

        ' The size modifier is looked up on the character itself; when found with a non-zero level
        ' it becomes a feature costing 0 that passes its level on, e.g. level -1 gives gives(-1 to
        ' "ST:Size Modifier").
        K = MyChar.ItemPositionByNameAndExt("Size Modifier", 1, 0)
        If K > 0 Then
            Item = MyChar.Items(K)

            If Val(Item.Level) <> 0 Then
                If J = 0 Then
                    Template = Template & "," & vbCrLf & Space(3) & "creates(_" & vbCrLf
                End If
                J = J + 1
                locName = Item.FullName


                TagList = EncloseInQuotes("ST:" & locName)
                StrTemp = "FE:" & locName & " adjustment from " & ChrName


                StrTemp = StrTemp & ", 0"
                If Item.Level >= 0 Then
                    StrTemp = StrTemp & ", gives(+" & CStr(Item.Level) & " to " & TagList & ")"
                Else
                    StrTemp = StrTemp & ", gives(" & CStr(Item.Level) & " to " & TagList & ")"
                End If

                If J = 1 Then
                    Template = Template & Space(6) & "{" & StrTemp & "}"
                Else
                    Template = Template & "," & vbCrLf & Space(6) & "{" & StrTemp & "}"
                End If

            End If
        End If

        ' Closes the shared creates( block if any of the three passes above opened it.
        If J > 0 Then
            Template = Template & "_" & vbCrLf & Space(3) & ")"
        End If


        MakeTemplateFromCharacter = Template


    End Function
    ''' <summary>
    ''' Reduces a block heading to a canonical type name: E is lower-cased, passed to
    ''' RemoveBrackets, then compared in upper case against each alias. The result is lower-cased on
    ''' return, so "Ads" and "ADVANTAGES" both give "advantages", and an unmatched heading gives
    ''' "unknown".
    ''' </summary>
    Public Function GetGDFBlockTypeFromBlockName(ByVal BlockName As String) As String
        Dim E As String
        E = BlockName.ToLower
        RemoveBrackets(E)
        'Is refers to block headings in file. These corespond to specific data that has to come form premade lists in the block.
        'In a file, it will be [Header]
        'So all the heading names here have NO brackets and NO case

        Select Case E.ToUpper
            Case "LANGUAGES", "LANGUAGE", "LANG"
                GetGDFBlockTypeFromBlockName = "LANGUAGES"
            Case "CULTURES", "CULTURE", "CULTURAL FAMILIARITIES"
                GetGDFBlockTypeFromBlockName = "CULTURES"
            Case "FEATURES", "FEATURE"
                GetGDFBlockTypeFromBlockName = "FEATURES"
            Case "STATS", "ATTRIBUTES", "ATTR"
                GetGDFBlockTypeFromBlockName = "ATTRIBUTES"
            Case "ADS", "ADVANTAGES"
                GetGDFBlockTypeFromBlockName = "ADVANTAGES"
            Case "PERKS", "POWERS"
                GetGDFBlockTypeFromBlockName = "PERKS"
            Case "DISADS", "DISADVANTAGES"
                GetGDFBlockTypeFromBlockName = "DISADVANTAGES"
            Case "QUIRKS"
                GetGDFBlockTypeFromBlockName = "QUIRKS"
            Case "SKILLS"
                GetGDFBlockTypeFromBlockName = "SKILLS"
            Case "SPELLS"
                GetGDFBlockTypeFromBlockName = "SPELLS"
            Case "NEWPACKAGES", "TEMPLATES", "META-TRAITS"
                GetGDFBlockTypeFromBlockName = "TEMPLATES"
            Case "EQUIPMENT", "EQUIP", "POSSESSIONS"
                GetGDFBlockTypeFromBlockName = "EQUIPMENT"
            Case "BODY", "BODIES", "BODYS"
                GetGDFBlockTypeFromBlockName = "BODY"
            Case "GROUPS"
                GetGDFBlockTypeFromBlockName = "GROUPS"
            Case "LISTS"
                GetGDFBlockTypeFromBlockName = "LISTS"
            Case "BONUS"
                GetGDFBlockTypeFromBlockName = "BONUS"
            Case "AUTHOR"
                GetGDFBlockTypeFromBlockName = "AUTHOR"
            Case "MODS", "MODIFIERS"
                GetGDFBlockTypeFromBlockName = "MODIFIERS"
            Case "SKILLCOSTS", "SKILLTYPES"
                GetGDFBlockTypeFromBlockName = "SKILLCOSTS"
            Case "SETTINGS"
                GetGDFBlockTypeFromBlockName = "SETTINGS"
            Case "BASICDAMAGE"
                GetGDFBlockTypeFromBlockName = "BASICDAMAGE"
            Case "CONVERTDICE"
                GetGDFBlockTypeFromBlockName = "CONVERTDICE"
            Case "BODYIMAGES"
                GetGDFBlockTypeFromBlockName = "BODYIMAGES"
            Case "ICONS", "SYMBOLS", "SYMBOL", "ICON"
                GetGDFBlockTypeFromBlockName = "SYMBOLS"
            Case "BONUSCLASSES"
                GetGDFBlockTypeFromBlockName = "BONUSCLASSES"
            Case "WIZARDS"
                GetGDFBlockTypeFromBlockName = "WIZARDS"
            Case "HITTABLES"
                GetGDFBlockTypeFromBlockName = "HITTABLES"
            Case Else
                GetGDFBlockTypeFromBlockName = "UNKNOWN"
        End Select

        Return GetGDFBlockTypeFromBlockName.ToLower

    End Function
    Public Function FindASafeInsertionPointInGDFBlock(File As GDFContainer, startingLineNum As Integer) As Integer
        Dim currentLineNum As Integer = startingLineNum
        Dim Line As String = File.Line(currentLineNum)
        Dim Comment As String
        Dim CommentLine As Integer = 0
        Do
            If Line.StartsWith("*") OrElse Line.StartsWith("//") Then
                Comment = Line
                CommentLine = currentLineNum
                currentLineNum = currentLineNum - 1
                Line = File.Line(currentLineNum)
                ' If reading the earlier line sets ErrorState, the search gives up and the
                ' original starting line is used.
                If File.ErrorState Then
                    Return startingLineNum
                End If
            Else
                Return currentLineNum
            End If
        Loop
    End Function
    ''' <summary>
    ''' Writes template text into TargetFile under FileCategory (default "User Items"), always using
    ''' the last [Templates] block and, within it, the last heading matching the category.
    ''' </summary>
    Public Sub WriteTemplateTextToGDF(ByVal TargetFile As String, ByVal TemplateAsText As String, Optional ByVal FileCategory As String = "User Items")

        Dim S As String = ""
        Dim File As New GDFContainer
        Dim BkSafeLine As Integer
        File.ReadFile(TargetFile, False)
        Dim CurrentBlock As GDFBlockInfo
        CurrentBlock = File.GetLastBlockOfMatchingType("templates")
        ' With no Templates block, a new block with its category heading and the text is appended
        ' at the end of the file.
        If CurrentBlock Is Nothing Then
            S = "[Templates]" & vbCrLf
            S = S & "<" & FileCategory & ">" & vbCrLf
            S = S & TemplateAsText
            File.AppendLines(S)
        Else
            Dim CurrentCategory As GDFBlockInfo
            CurrentCategory = CurrentBlock.GetLastMatchingCategory(FileCategory)
            ' The block exists but the category does not: the heading and text go after the
            ' block's last non-comment line.
            If CurrentCategory Is Nothing Then
                S = "<" & FileCategory & ">" & vbCrLf
                S = S & TemplateAsText
                BkSafeLine = FindASafeInsertionPointInGDFBlock(File, CurrentBlock.LastLine)
                File.InsertLinesAfter(S, BkSafeLine)
            Else
                S = TemplateAsText
                ' The category exists: the text goes after that category's last non-comment line,
                ' so it follows the entries already there.
                BkSafeLine = FindASafeInsertionPointInGDFBlock(File, CurrentCategory.LastLine)
                File.InsertLinesAfter(S, BkSafeLine)
            End If

        End If

        ' All changes are made to the in-memory container, and the file is written back only at
        ' this point.
        File.WriteFile()

    End Sub

#End Region


End Module
