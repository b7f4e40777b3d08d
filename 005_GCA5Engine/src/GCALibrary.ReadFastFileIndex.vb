' Rebuilds the library's in-memory data from a line-based fast index file that must be read
' strictly in the order it was written: a version line, then traits, modifiers, wizards,
' categories, groups, lists, skill types, damage tables, bodies, body images, hit tables, symbols,
' stored strings, bonus classes and finally settings. The trait and modifier blocks are sliced out
' as line arrays and parsed on two background threads. While those threads run, the main thread
' skips past those blocks and parses every later section itself. Both threads are joined before
' the method reports success.
Partial Public Class GCALibrary
  ''' <summary>
  ''' Compared against the first line of the index; any other value makes the load return False
  ''' before any section is parsed.
  ''' </summary>
  Private Const FastFileVersion As String = "524"

  '(re)set fast file variables
  Private Function ReadFastFileIndex() As Boolean
    ' Every target collection is replaced or cleared before the version check, so a rejected index
    ' leaves the library empty rather than holding stale data from an earlier load.
    Items = New SortedSystemTraitCollection
    Cats = New SortedCatCollection
    Mods = New SortedModCollection
    Groups = New GroupsManager
    Lists = New GroupedListManager
    BonusClasses = New Collection
    Wizards = New SortedSystemTraitCollection
    HitTables = New Collection
    SkillTypes.Clear()
    BasicDamageList.Clear()
    DamageBreaks.Clear()
    BodyImageReferences = New Collection
    Symbols = New Collection
    StoredStrings = New Dictionary(Of String, String)
    Bodies = New Collection

    Dim Reader As New FileReader
    Reader.FileOpen(FastFileIndex, 0, False)

    'make sure the index version matches the version that this was compiled for
    If FastFileVersion <> Reader.FileNextLine Then
      Return False
    End If


    ' Val reads only a leading number, so a blank or non-numeric count line yields zero and the
    ' section is treated as empty.
    Dim TraitCount As Integer = CInt(Val(Reader.FileNextLine))
    Notify("Reading " & TraitCount & " Traits.", Priority.None)
    WorkPrint("Reading " & TraitCount & " Traits.", Priority.None)

    ' Each trait takes exactly nine lines. For example, 100 traits at a next-line index of 2 make
    ' a 900-line block, and reading resumes at index 902.
    Dim LinesPerTrait As Long = 9
    Dim TraitLines As Long = TraitCount * LinesPerTrait
    Dim TraitLineIndex As Long = Reader.NextLineIndex
    Dim TraitLines_a() As String = Reader.GetLines(TraitLineIndex, TraitLineIndex + TraitLines)
    ' The trait reader gets its own copy of the block's lines, so its thread never touches the
    ' shared FileReader position that the main thread keeps advancing.
    Dim TraitReader As New ThreadedFastLoadReader(Me, LibraryItemType.Traits, TraitCount, TraitLines, TraitLines_a, AddressOf WorkReportCallback)
    Dim TraitThread As New Threading.Thread(AddressOf TraitReader.ProcessLinesThread)
    TraitThread.Start()
    ' Skips the main reader past the trait block so the next line read is the modifier count, not
    ' trait data.
    Reader.SetNextLineIndex(TraitLineIndex + TraitLines)

    'load modifiers
    Dim ModifierCount As Integer = Val(Reader.FileNextLine)
    Notify("Reading " & ModifierCount & " Modifiers.", Priority.None)
    WorkPrint("Reading " & ModifierCount & " Modifiers.", Priority.None)

    'setup threaded fast load thread
    Dim dummy(0) As String
    ' Five lines per modifier, so 40 modifiers make a 200-line block handed to the second thread
    ' and skipped here.
    Dim LinesPerModifier As Long = 5
    Dim ModifierLines As Long = ModifierCount * LinesPerModifier
    Dim ModifierIndex As Long = Reader.NextLineIndex
    dummy = Reader.GetLines(ModifierIndex, ModifierIndex + ModifierLines)
    Dim ModifierReader As New ThreadedFastLoadReader(Me, LibraryItemType.Modifiers, ModifierCount, ModifierLines, dummy, AddressOf WorkReportCallback)
    Dim ModifierThread As New Threading.Thread(AddressOf ModifierReader.ProcessLinesThread)
    ModifierThread.Start()
    Reader.SetNextLineIndex(ModifierIndex + ModifierLines)


    'load wizard list
    Dim s As String
    Dim i As Integer
    Dim WizardCount As Integer = CInt(Val(Reader.FileNextLine))
    Notify("Reading " & WizardCount & " Wizards.", Priority.None)
    WorkPrint("Reading " & WizardCount & " Wizards.", Priority.None)
    Dim t As SystemTrait
    ' Each wizard is three lines: key, item type, and a tag list parsed by NewTagList.
    For i = 1 To WizardCount
      t = New SystemTrait
      t.IDKey = Val(Reader.FileNextLine)
      t.ItemType = Val(Reader.FileNextLine)
      s = Reader.FileNextLine
      t.NewTagList(s, "")
      Wizards.Add(t)
    Next

    'load categories
    Dim CatCount As Integer

    s = Reader.FileNextLine
    CatCount = Val(s)
    Notify("Reading " & CatCount & " Categories.", Priority.None)
    WorkPrint("Reading " & CatCount & " Categories.", Priority.None)
    Dim c As Category
    ' Each category is three lines: name, code, item type.
    For i = 1 To CatCount
      c = New Category
      s = Reader.FileNextLine
      c.Name = s
      s = Reader.FileNextLine
      c.Code = s
      s = Reader.FileNextLine
      c.ItemType = Val(s)
      Cats.Add(c)
    Next

    'load groups
    Dim GroupCount As Integer
    Dim tc As Collection
    s = Reader.FileNextLine
    GroupCount = Val(s)
    Notify("Reading " & GroupCount & " Groups.", Priority.None)
    WorkPrint("Reading " & GroupCount & " Groups.", Priority.None)
    ' All group names come first, and each group's members follow afterwards. The names are kept
    ' in tc so the member blocks can be matched to groups in the same order.
    tc = New Collection
    For i = 1 To GroupCount
      s = Reader.FileNextLine
      tc.Add(s)
      Groups.NewGroup(s)
    Next
    Dim ListName As String
    Dim g As Group
    Dim r As RefItem
    Dim k As Integer
    ' Each member block is a count followed by three lines per RefItem, so a count of 2 consumes
    ' seven lines in total.
    For Each ListName In tc
      g = Groups(ListName)
      s = Reader.FileNextLine
      k = CInt(Val(s))
      For i = 1 To k
        r = New RefItem
        s = Reader.FileNextLine
        r.Name = s
        s = Reader.FileNextLine
        r.NameExt = s
        s = Reader.FileNextLine
        r.ItemType = Val(s)
        g.Add(r)
      Next
    Next

    'load lists
    Dim ListCount As Integer
    s = Reader.FileNextLine
    ListCount = Val(s)
    Notify("Reading " & ListCount & " Lists.", Priority.None)
    WorkPrint("Reading " & ListCount & " Lists.", Priority.None)
    ' Lists use the same names-then-members layout as groups, but each entry is a single line.
    tc = New Collection
    For i = 1 To ListCount
      s = Reader.FileNextLine
      tc.Add(s)
      Lists.NewGroup(s)
    Next
    Dim l As GroupedList
    For Each ListName In tc
      l = Lists(ListName)
      s = Reader.FileNextLine
      k = CInt(Val(s))
      For i = 1 To k
        s = Reader.FileNextLine
        l.Add(s)
      Next
    Next

    'load skill types
    Dim c2 As SkillCosts
    s = Reader.FileNextLine
    Dim SkillCount As Integer = Val(s)
    Notify("Reading " & SkillCount & " Skill Types.", Priority.None)
    WorkPrint("Reading " & SkillCount & " Skill Types.", Priority.None)
    ' Each skill type is eight lines. The two flags are true only when the line equals "true"
    ' ignoring case; any other text gives False.
    For i = 1 To SkillCount
      c2 = New SkillCosts
      s = Reader.FileNextLine
      c2.Name = s
      s = Reader.FileNextLine
      c2.Costs = s
      s = Reader.FileNextLine
      c2.BaseAdj = CInt(Val(s))
      s = Reader.FileNextLine
      c2.Adds = s
      s = Reader.FileNextLine
      c2.DefaultStat = s
      s = Reader.FileNextLine
      c2.RelName = s
      s = Reader.FileNextLine
      If s.ToLower = "true" Then
        c2.ZeroPointsOkay = True
      Else
        c2.ZeroPointsOkay = False
      End If
      s = Reader.FileNextLine
      If s.ToLower = "true" Then
        c2.SubZero = True
      Else
        c2.SubZero = False
      End If
      SkillTypes.Add(c2)
    Next

    'load basic damage list
    Dim b As BasicDamage
    s = Reader.FileNextLine
    Dim BasicDamageCount As Integer = CInt(Val(s))
    Notify("Reading " & BasicDamageCount & " Basic Damage List items.", Priority.None)
    WorkPrint("Reading " & BasicDamageCount & " Basic Damage List items.", Priority.None)
    ' Each basic damage row is five lines: a strength value, then thrust and swing base and add
    ' strings.
    For i = 1 To BasicDamageCount
      b = New BasicDamage
      s = Reader.FileNextLine
      b.ST = CInt(Val(s))
      s = Reader.FileNextLine
      b.THBase = s
      s = Reader.FileNextLine
      b.THAdd = s
      s = Reader.FileNextLine
      b.SWBase = s
      s = Reader.FileNextLine
      b.SWAdd = s
      Me.BasicDamageList.Add(b)
    Next

    'load damage breaks
    Dim d As DamageBreak
    s = Reader.FileNextLine
    ' BasicDamageCount is reused here as the count for damage conversions, and again below for
    ' bodies and body images.
    BasicDamageCount = Val(s)
    Notify("Reading " & BasicDamageCount & " Damage Conversions.", Priority.None)
    WorkPrint("Reading " & BasicDamageCount & " Damage Conversions.", Priority.None)
    For i = 1 To BasicDamageCount
      d = New DamageBreak
      s = Reader.FileNextLine
      d.Break = CInt(Val(s))
      s = Reader.FileNextLine
      d.AddDice = CInt(Val(s))
      s = Reader.FileNextLine
      d.Subtract = CInt(Val(s))
      Me.DamageBreaks.Add(d)
    Next

    Dim b2 As Body
    s = Reader.FileNextLine
    BasicDamageCount = Val(s)
    Notify("Reading " & BasicDamageCount & " Bodies.", Priority.None)
    WorkPrint("Reading " & BasicDamageCount & " Bodies.", Priority.None)
    For i = 1 To BasicDamageCount
      b2 = New Body
      s = Reader.FileNextLine
      b2.Name = s
      s = Reader.FileNextLine
      b2.Description = s
      ' Bodies are keyed by CollectionKey, and a VB Collection raises an error on a duplicate key,
      ' which would abort the load. The body's part lines follow its count and are each passed to
      ' AddBodyFromDataFile under this body's name.
      Bodies.Add(b2, b2.CollectionKey)
      Dim k2 As Integer
      s = Reader.FileNextLine
      k = CInt(Val(s))
      For k2 = 1 To k
        s = Reader.FileNextLine
        AddBodyFromDataFile(s, b2.Name, "")
      Next
    Next

    'load body image references
    Dim b3 As BodyImage
    s = Reader.FileNextLine
    BasicDamageCount = Val(s)
    Notify("Reading " & BasicDamageCount & " Body Images.", Priority.None)
    WorkPrint("Reading " & BasicDamageCount & " Body Images.", Priority.None)
    For i = 1 To BasicDamageCount
      b3 = New BodyImage
      s = Reader.FileNextLine
      b3.BodyType = s
      s = Reader.FileNextLine
      b3.FileName = s
      Me.BodyImageReferences.Add(b3, b3.CollectionKey)
    Next

    'load hittables
    Dim h As HitLocationTable
    s = Reader.FileNextLine
    Dim HitTableCount As Integer = Val(s)
    Notify("Reading " & HitTableCount & " Hit Tables.", Priority.None)
    WorkPrint("Reading " & HitTableCount & " Hit Tables.", Priority.None)
    ' Each hit table is a name line, a description line, then two counted sublists, local hits and
    ' parent hits. Both sublists are fed through AddHitTableFromDataFile with the table's name.
    For i = 1 To HitTableCount
      h = New HitLocationTable
      s = Reader.FileNextLine
      h.Name = s
      s = Reader.FileNextLine
      h.Description = s
      Me.HitTables.Add(h, h.CollectionKey)
      'load local hits
      Dim k2 As Integer
      s = Reader.FileNextLine
      k = CInt(Val(s))
      For k2 = 1 To k
        s = Reader.FileNextLine
        AddHitTableFromDataFile(s, h.Name, "")
      Next

      'load parent hits
      s = Reader.FileNextLine
      k = CInt(Val(s))
      For k2 = 1 To k
        s = Reader.FileNextLine
        AddHitTableFromDataFile(s, h.Name, "")
      Next

    Next

    'load symbols/flags
    Dim f As FlagSymbol
    s = Reader.FileNextLine
    Dim SymbolCount As Integer = Val(s)
    Notify("Reading " & SymbolCount & " Symbols/Flags.", Priority.None)
    WorkPrint("Reading " & SymbolCount & " Symbols/Flags.", Priority.None)
    For i = 1 To SymbolCount
      f = New FlagSymbol
      s = Reader.FileNextLine
      f.Name = s
      s = Reader.FileNextLine
      f.FileName = s
      s = Reader.FileNextLine
      f.Criteria = s
      ' The image is looked up in the user image folder first and the system folder second. A
      ' missing file or one that fails to load gets the cross bitmap, so every symbol ends up with
      ' an image. A notice is shown only in verbose mode.
      Dim fileloc As String = EngineConfig.UserImageBin & f.FileName
      If FileExists(fileloc) Then
        Try
          f.Image = Drawing.Image.FromFile(fileloc)
        Catch e2 As Exception
          If EngineConfig.CurrentlyVerbose Then
            Notify("ReadFastFile: " & FormatString(My.Resources.Image_SymbolReferenceBad, fileloc), Priority.Red)
          End If
          f.Image = New Drawing.Bitmap(My.Resources.alpha_16_cross)
        End Try
      Else
        fileloc = EngineConfig.SystemImageBin & f.FileName
        If FileExists(fileloc) Then
          Try
            f.Image = Drawing.Image.FromFile(fileloc)
          Catch e2 As Exception
            If EngineConfig.CurrentlyVerbose Then
              Notify("ReadFastFile: " & FormatString(My.Resources.Image_SymbolReferenceBad, fileloc), Priority.Red)
            End If
            f.Image = New Drawing.Bitmap(My.Resources.alpha_16_cross)
          End Try
        Else
          If EngineConfig.CurrentlyVerbose Then
            Notify("ReadFastFile: " & FormatString(My.Resources.Image_SymbolReferenceNotFound, fileloc), Priority.Red)
          End If
          f.Image = New Drawing.Bitmap(My.Resources.alpha_16_cross)
        End If
      End If
      ' Symbols are keyed by name, so two symbols with the same name would raise an error here.
      Me.Symbols.Add(f, f.Name)
    Next

    'load stored strings
    s = Reader.FileNextLine
    Dim skey As String
    Dim sval As String
    Dim StringCount As Integer = Val(s)
    Notify("Reading " & StringCount & " Stored Strings.", Priority.None)
    WorkPrint("Reading " & StringCount & " Stored Strings.", Priority.None)
    ' Each stored string is a key line followed by a value line. Dictionary.Add throws on a
    ' repeated key.
    For i = 1 To StringCount
      s = Reader.FileNextLine
      skey = s
      s = Reader.FileNextLine
      sval = s
      Me.StoredStrings.Add(skey, sval)
    Next

    'read bonus class list
    Dim b4 As BonusClass
    s = Reader.FileNextLine
    Dim BonusClassCount As Integer = CInt(Val(s))
    Notify("Reading " & BonusClassCount & " Bonus Classes.", Priority.None)
    WorkPrint("Reading " & BonusClassCount & " Bonus Classes.", Priority.None)
    For i = 1 To BonusClassCount
      b4 = New BonusClass
      s = Reader.FileNextLine
      ' A bonus class is added only if its line parses. A line that fails still uses up its slot,
      ' so the lines after it stay aligned.
      If b4.CreateClassFromString(s) Then
        BonusClasses.Add(b4, b4.CollectionKey)
      End If
    Next

    'read settings
    Notify("Reading Settings.", Priority.None)
    WorkPrint("Reading Settings.", Priority.None)
    ' Settings reads the rest of the index through the same reader, so it must run after all the
    ' sections above and before the file is closed.
    Settings.ReadFromFastFile(Reader)
    Reader.FileClose()

    ' Both joins wait for the trait and modifier threads to finish. This way their parsed results
    ' are complete before the method returns True.
    TraitThread.Join()
    ModifierThread.Join()

    Return True
  End Function

End Class
