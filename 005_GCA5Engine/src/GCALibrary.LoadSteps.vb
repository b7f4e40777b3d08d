Imports System.Xml

''' <summary>
''' The steps that finish a library load: per-type lists, categories, symbols, user viewports,
''' the fast file and the settings not set by the books.
''' </summary>
Partial Public Class GCALibrary

    ''' <summary>
    ''' Fills ItemsByType afresh from Items.
    ''' </summary>
    Private Sub RebuildItemsByType()
        ItemsByType = New SystemTraitsByTypeCollection
        For i As Integer = 1 To LastItemType
            ItemsByType.Add(New SortedSystemTraitCollection, "k" & i)
        Next
        For Each Trait As SystemTrait In Items
            If Trait.ItemType >= 1 AndAlso Trait.ItemType <= LastItemType Then ItemsByType(Trait.ItemType).Add(Trait)
        Next
    End Sub

    ''' <summary>
    ''' Drops the categories that no trait of their type uses any more.
    ''' </summary>
    Private Sub LoadLibraryCatCleanup()
        Dim Used As New HashSet(Of String)
        For Each Trait As SystemTrait In Items
            For Each CatName As String In ParseArray(Trait.Category, ",", ParserMatch.None)
                If CatName <> "" Then Used.Add(CStr(Trait.ItemType) & CatName.ToLower)
            Next
        Next
        For i As Integer = Cats.Count To 1 Step -1
            If Not Used.Contains(Cats(i).CollectionKey) Then Cats.Remove(i)
        Next
    End Sub

    ''' <summary>
    ''' Gives each trait the names of the symbols whose criteria it meets.
    ''' </summary>
    Private Sub LoadLibraryBuildSymbolIcons()
        For Each Trait As SystemTrait In Items
            Trait.SymbolNames = New Collection
            For Each Symbol As FlagSymbol In Symbols
                If Trait.ItemType = Symbol.AppliesTo AndAlso Not Trait.SymbolNames.Contains(Symbol.Name) AndAlso Symbol.CriteriaMet(Trait) Then
                    Trait.SymbolNames.Add(Symbol.Name, Symbol.Name)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Gives each trait read from the fast index that has no tags yet the tag list on the fast
    ''' file line its entry points to, then files the traits by type.
    ''' </summary>
    Private Sub ReadFastFile()
        Dim Reader As New FileReader
        Reader.FileOpen(FastFile, 0, False)
        For Each Trait As SystemTrait In Items
            If Trait.TagDictionary.Count > 0 Then Continue For
            Trait.NewTagList(ThreadedFastLoadReader.RestoreLineBreaks(Reader.GetLine(Trait.FilePos)), "")
        Next
        Reader.FileClose()
        RebuildItemsByType()
    End Sub

    ''' <summary>
    ''' Settings kept from an earlier load that no book set follow the current engine options.
    ''' </summary>
    Public Sub CorrectForSavedDefaultSettings()
        For Each SettingName As String In {"DefaultTL", "BasePoints", "DisadLimit", "QuirkLimit", "HasDisadLimit", "HasQuirkLimit", "RuleOf",
                "GlobalRuleOf", "UseDiceAddsConversion", "ModMultPercents", "AllowNonIQOptSpecs", "ModMaxNegPercentLimit", "NoDefaultLevelDiscount",
                "FlagOverspentSkills", "ApplyDBToActiveDefenses", "AllowStackingFortify", "AllowStackingDeflect", "AllowHalfPointSpells",
                "ShowBreak", "ShowMalf", "ShowLC"}
            If CStr(CallByName(Settings, SettingName & "_SetByFile", CallType.Get)) = "" Then
                CallByName(Settings, SettingName, CallType.Let, CallByName(EngineConfig, SettingName, CallType.Get))
            End If
        Next
        For Each Need As String In {"Stats", "Ads", "Skills", "Spells", "Equipment", "Maneuvers"}
            CallByName(Settings, "NeedsDefaultLevel" & Need, CallType.Let, CallByName(EngineConfig, "NeedsDefaultLevel" & Need, CallType.Get))
            CallByName(Settings, "NeedsDefaultValue" & Need, CallType.Let, CallByName(EngineConfig, "NeedsDefaultValue" & Need, CallType.Get))
        Next
    End Sub

    ''' <summary>
    ''' Progress text from the fast load reader threads.
    ''' </summary>
    Public Sub WorkReportCallback(ByVal Message As String)
        WorkPrint(Message, Priority.None)
    End Sub

    ''' <summary>
    ''' Reads the target tag descriptions from targettagdefs.xml in the system data folder:
    ''' "tag" elements anywhere in it. Returns False when the file is missing.
    ''' </summary>
    Private Function XMLReadTargetTagDefs() As Boolean
        AllTargetTags = New SortedTargetTagCollection
        Dim FileName As String = EngineConfig.BaseSystemDataFolder & "targettagdefs.xml"
        If Not FileExists(FileName) Then
            Notify("The 'targettagdefs.xml' file was not found. There will be no information to explain what the various bonus target tags are for.", Priority.None)
            Return False
        End If
        Try
            Using Reader As XmlReader = XmlReader.Create(FileName)
                Do While Reader.Read
                    If Reader.NodeType = XmlNodeType.Element AndAlso Reader.Name = "tag" Then
                        Dim TagLine As New TargetTagRefItem
                        TagLine.XMLRead(Reader)
                        AllTargetTags.Add(TagLine, TagLine.Name)
                    End If
                Loop
            End Using
        Catch ex As Exception
            Notify("XMLReadTargetTagDefs: " & ex.Message, Priority.Red)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Adds the user's viewport definitions from viewportdefinitions.xml in the app data folder,
    ''' replacing built-in ones of the same key. A missing file adds nothing.
    ''' </summary>
    Private Sub XMLReadUserViewportDefinitions()
        Dim FileName As String = EngineConfig.BaseAppDataFolder & "viewportdefinitions.xml"
        If Not FileExists(FileName) Then Exit Sub
        Try
            Using Reader As XmlReader = XmlReader.Create(FileName)
                Do While Reader.Read
                    If Reader.NodeType = XmlNodeType.Element AndAlso Reader.Name = "viewportdefinition" Then
                        Dim Definition As New TraitViewportDefinition
                        Definition.XMLRead(Reader)
                        If ViewportDefinitions.Contains(Definition.CollectionKey) Then ViewportDefinitions.Remove(Definition.CollectionKey)
                        ViewportDefinitions.Add(Definition, Definition.CollectionKey)
                    End If
                Loop
            End Using
        Catch ex As Exception
            Notify("XMLReadUserViewportDefinitions: " & ex.Message, Priority.Red)
        End Try
    End Sub

End Class

Partial Public Class LoadOut
    ''' <summary>
    ''' The DB a shield gives on a facing (1 to 6), as FacingDB.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Index As Integer) As Integer
        Get
            Return FacingDB(Index)
        End Get
    End Property
End Class

Partial Public Class LoadOutManager
    Public ReadOnly Property LoadOut(ByVal Name As String) As LoadOut
        Get
            Return Item(Name)
        End Get
    End Property
End Class

Partial Public Class GCAModifier
    ''' <summary>
    ''' The full name with the sub-modifiers, as FullNameExpanded.
    ''' </summary>
    Default Public ReadOnly Property NameExpanded(ByVal IncludeValue As Boolean) As String
        Get
            Return FullNameExpanded(IncludeValue)
        End Get
    End Property
End Class
