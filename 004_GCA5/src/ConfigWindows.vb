' Remembers where each of the program's windows was placed, how big it was and whether it was
' normal, minimized or maximized, along with a few splitter, view and filter choices for
' particular windows. The values live in auto-properties with start values. SaveSettings copies
' them into a SettingsManager and ReadSettings copies them back out, so one instance holds the
' values between those two calls. Most keys go in the section the caller names and are spelled
' exactly like the property they hold, while the library manager's view and filter options go to a
' fixed "LibraryManager" section. A value comes back from a read only if both methods use the same
' section, the same key and the same typed accessor for it.
Imports GCA5.Interfaces
Imports GCA5Engine

''' <summary>
''' Each window normally has a Location, Size and State triple. Adding a window means declaring the
''' triple here and adding matching lines to both SaveSettings and ReadSettings, because nothing
''' enumerates the properties. Point(0,0) and Size(0,0) are the start values for every location and
''' size, so a zero size is what a window has until a caller or ReadSettings assigns one.
''' </summary>
Public Class ConfigWindows
  ''' <summary>
  ''' Declared first, but written and read next to the library manager group. The order of
  ''' statements in the two methods has no effect; only the key strings tie a property to its stored
  ''' value.
  ''' </summary>
  Public Property ModifiersLocation As Point = New Point(0,0) 
  Public Property ModifiersSize As Size = New Size(0,0) 
  Public Property ModifiersState As FormWindowState = FormWindowState.Normal 

	''' <summary>
	''' EditItemsSimple and EditItemsAdvanced are separate triples with separate keys, so each of
	''' the two edit windows remembers its own place and size.
	''' </summary>
	Public Property EditItemsSimpleLocation As Point = New Point(0,0) 
  Public Property EditItemsSimpleSize As Size = New Size(0,0) 
  Public Property EditItemsSimpleState As FormWindowState = FormWindowState.Normal 

	Public Property EditItemsAdvancedLocation As Point = New Point(0,0) 
  Public Property EditItemsAdvancedSize As Size = New Size(0,0) 
  Public Property EditItemsAdvancedState As FormWindowState = FormWindowState.Normal 

	Public Property AddTagLocation As Point = New Point(0,0) 
  Public Property AddTagSize As Size = New Size(0,0) 
  Public Property AddTagState As FormWindowState = FormWindowState.Normal 

	''' <summary>
	''' Choose and ChooseMulti likewise have distinct keys, such as ChooseLocation versus
	''' ChooseMultiLocation, and share no stored values.
	''' </summary>
	Public Property ChooseLocation As Point = New Point(0,0) 
  Public Property ChooseSize As Size = New Size(0,0) 
  Public Property ChooseState As FormWindowState = FormWindowState.Normal 

	Public Property ChooseMultiLocation As Point = New Point(0,0) 
  Public Property ChooseMultiSize As Size = New Size(0,0) 
  Public Property ChooseMultiState As FormWindowState = FormWindowState.Normal 

	Public Property SelectItemsLocation As Point = New Point(0,0) 
  Public Property SelectItemsSize As Size = New Size(0,0) 
  Public Property SelectItemsState As FormWindowState = FormWindowState.Normal 

	Public Property RecycleBinLocation As Point = New Point(0,0) 
  Public Property RecycleBinSize As Size = New Size(0,0) 
  Public Property RecycleBinState As FormWindowState = FormWindowState.Normal 

	Public Property UIPrefsLocation As Point = New Point(0,0) 
  Public Property UIPrefsSize As Size = New Size(0,0) 
  Public Property UIPrefsState As FormWindowState = FormWindowState.Normal 

	Public Property MainLocation As Point = New Point(0,0) 
  Public Property MainSize As Size = New Size(0,0) 
  Public Property MainState As FormWindowState = FormWindowState.Normal 

  Public Property CampaignLogLocation As Point = New Point(0,0) 
  Public Property CampaignLogSize As Size = New Size(0,0) 
  Public Property CampaignLogState As FormWindowState = FormWindowState.Normal
	''' <summary>
	''' Starts at 250. ReadSettings reads this key with the two-argument IntegerValue, unlike the
	''' protection splitters, so whatever the lookup returns replaces the 250 outright.
	''' </summary>
	Public Property CampaignLogSplitterDistance As Integer = 250

  Public Property CampaignSettingsLocation As Point = New Point(0,0) 
  Public Property CampaignSettingsSize As Size = New Size(0,0) 
  Public Property CampaignSettingsState As FormWindowState = FormWindowState.Normal 

	''' <summary>
	''' Appearance keeps only a location, with no size or state. Its key is saved and read alongside
	''' the campaign log group rather than with the portrait group.
	''' </summary>
	Public Property AppearanceLocation As Point = New Point(0,0) 
  Public Property PortraitLocation As Point = New Point(0,0) 
  Public Property PortraitSize As Size = New Size(0,0) 
  Public Property PortraitState As FormWindowState = FormWindowState.Normal 

  Public Property NotesLocation As Point = New Point(0,0) 
  Public Property NotesSize As Size = New Size(0,0) 
  Public Property NotesState As FormWindowState = FormWindowState.Normal 

	Public Property ProtectionLocation As Point = New Point(0,0) 
  Public Property ProtectionSize As Size = New Size(0,0) 
  Public Property ProtectionState As FormWindowState = FormWindowState.Normal 
  ''' <summary>
  ''' In both methods the three protection pane values sit beside the protection triple. They are
  ''' the only values in their block that are read with the current value passed to IntegerValue, so
  ''' a fresh instance hands 250, 1 and 0 to the lookup.
  ''' </summary>
  Public Property ProtectionLayerPaneSplitterDistance As Integer = 250
  Public Property ProtectionLayerPaneOrientation As Integer = 1
  Public Property ProtectionArmorPaneSplitterDistance As Integer = 0

  Public Property LoadOutManagerLocation As Point = New Point(0,0) 
  Public Property LoadOutManagerSize As Size = New Size(0,0) 
  Public Property LoadOutManagerState As FormWindowState = FormWindowState.Normal 

  Public Property LibraryManagerLocation As Point = New Point(0,0) 
  Public Property LibraryManagerSize As Size = New Size(0,0) 
  Public Property LibraryManagerState As FormWindowState = FormWindowState.Normal
  ''' <summary>
  ''' The library manager view, splitter and filter values below are not stored under the caller's
  ''' section. Both methods hard-code the "LibraryManager" section and drop the prefix from the key;
  ''' for example, LibraryManagerSplitBooksDistance is stored as LibraryManager/SplitBooksDistance.
  ''' </summary>
  Public Property LibraryManagerLibraryView As Integer = 4
  Public Property LibraryManagerBooksView As Integer = 4
  Public Property LibraryManagerAvailableView As Integer = 4
  Public Property LibraryManagerSplitLibraryDistance As Integer = 110
  Public Property LibraryManagerSplitBooksDistance As Integer = 110
  ''' <summary>
  ''' Of the library manager options, only these three Booleans are read with their current value
  ''' passed along. The integer view and split values use the two-argument form, so their 4 and 110
  ''' start values are replaced by whatever the lookup returns.
  ''' </summary>
  Public Property LibraryManagerShowingAvailable As Boolean = False
  Public Property LibraryManagerShowAvailableUserBooks As Boolean = False
  Public Property LibraryManagerShowAvailableSysBooks As Boolean = True

  ''' <summary>
  ''' From here on, the windows follow the plain triple pattern with a Normal start state, except
  ''' Preview and Layers, which start Maximized, and the floater, which has no state.
  ''' </summary>
  Public Property SheetOptionsLocation As Point = New Point(0,0)
  Public Property SheetOptionsSize As Size = New Size(0,0)
  Public Property SheetOptionsState As FormWindowState = FormWindowState.Normal 

  Public Property OptionsLocation As Point = New Point(0,0)
  Public Property OptionsSize As Size = New Size(0,0)
  Public Property OptionsState As FormWindowState = FormWindowState.Normal 

  Public Property PDFsLocation As Point = New Point(0,0)
  Public Property PDFsSize As Size = New Size(0,0)
  Public Property PDFsState As FormWindowState = FormWindowState.Normal

  Public Property CombosLocation As Point = New Point(0,0)
  Public Property CombosSize As Size = New Size(0,0)
  Public Property CombosState As FormWindowState = FormWindowState.Normal

  Public Property PreviewLocation As Point = New Point(0,0)
  Public Property PreviewSize As Size = New Size(0,0)
  ''' <summary>
  ''' Preview and Layers are the only windows whose state starts Maximized instead of Normal.
  ''' ReadSettings passes that current value into IntegerValue for both.
  ''' </summary>
  Public Property PreviewState As FormWindowState = FormWindowState.Maximized

  Public Property LayersLocation As Point = New Point(0,0)
  Public Property LayersSize As Size = New Size(0,0)
  Public Property LayersState As FormWindowState = FormWindowState.Maximized

  Public Property MessagesLocation As Point = New Point(0,0)
  Public Property MessagesSize As Size = New Size(0,0)
  Public Property MessagesState As FormWindowState = FormWindowState.Normal

	Public Property PartyLogLocation As Point = New Point(0,0)
  Public Property PartyLogSize As Size = New Size(0,0)
  Public Property PartyLogState As FormWindowState = FormWindowState.Normal

	Public Property BuildCampaignBookLocation As Point = New Point(0,0)
  Public Property BuildCampaignBookSize As Size = New Size(0,0)
  Public Property BuildCampaignBookState As FormWindowState = FormWindowState.Normal

	Public Property ExportLocation As Point = New Point(0,0)
  Public Property ExportSize As Size = New Size(0,0)
  Public Property ExportState As FormWindowState = FormWindowState.Normal

	Public Property TraitsLocation As Point = New Point(0,0)
  Public Property TraitsSize As Size = New Size(0,0)
  Public Property TraitsState As FormWindowState = FormWindowState.Normal

  Public Property PluginsLocation As Point = New Point(0,0)
  Public Property PluginsSize As Size = New Size(0,0)
  Public Property PluginsState As FormWindowState = FormWindowState.Normal

  Public Property TransformManagerLocation As Point = New Point(0,0)
  Public Property TransformManagerSize As Size = New Size(0,0)
  Public Property TransformManagerState As FormWindowState = FormWindowState.Normal

  Public Property EditModesLocation As Point = New Point(0,0)
  Public Property EditModesSize As Size = New Size(0,0)
  Public Property EditModesState As FormWindowState = FormWindowState.Normal

  Public Property FloaterLocation As Point = New Point(0,0)
   Public Property FloaterSize As Size = New Size(0,0)
   ''' <summary>
   ''' The floater has no FormWindowState. This Boolean is stored with BooleanValue instead of
   ''' IntegerValue, so its key has to be read back with BooleanValue as well.
   ''' </summary>
   Public Property FloaterClosed As Boolean = False
 
   Public Property UnifiedLayoutLocation As Point = New Point(0, 0)
   Public Property UnifiedLayoutSize As Size = New Size(0, 0)
   Public Property UnifiedLayoutState As FormWindowState = FormWindowState.Normal

  Public Property ResyncLocation As Point = New Point(0, 0)
  Public Property ResyncSize As Size = New Size(0, 0)
  Public Property ResyncState As FormWindowState = FormWindowState.Normal

  Public Property SaveAsTemplateLocation As Point = New Point(0, 0)
  Public Property SaveAsTemplateSize As Size = New Size(0, 0)
  Public Property SaveAsTemplateState As FormWindowState = FormWindowState.Normal

	''' <summary>
	''' Writes every property into MyUserSettings through typed indexed setters: PointValue for
	''' locations, SizeValue for sizes, IntegerValue for window states and integer settings, and
	''' BooleanValue for flags. SectionName picks the section for all window keys, so two instances
	''' saved under different section names keep separate geometry. Both instances still write the
	''' same eight "LibraryManager" keys, and the later save overwrites the earlier one.
	''' </summary>
	Public Sub SaveSettings(ByVal SectionName As String, ByVal MyUserSettings As SettingsManager)
    MyUserSettings.PointValue(SectionName, "EditItemsSimpleLocation") = EditItemsSimpleLocation
    MyUserSettings.SizeValue(SectionName, "EditItemsSimpleSize") = EditItemsSimpleSize
    ' FormWindowState is stored as its integer value: a maximized window is written as 2 and a
    ' normal one as 0. ReadSettings assigns the integer back into the enum-typed property.
    MyUserSettings.IntegerValue(SectionName, "EditItemsSimpleState") = EditItemsSimpleState

    MyUserSettings.PointValue(SectionName, "EditItemsAdvancedLocation") = EditItemsAdvancedLocation
    MyUserSettings.SizeValue(SectionName, "EditItemsAdvancedSize") = EditItemsAdvancedSize
    MyUserSettings.IntegerValue(SectionName, "EditItemsAdvancedState") = EditItemsAdvancedState

    MyUserSettings.PointValue(SectionName, "AddTagLocation") = AddTagLocation
    MyUserSettings.SizeValue(SectionName, "AddTagSize") = AddTagSize
    MyUserSettings.IntegerValue(SectionName, "AddTagState") = AddTagState

    MyUserSettings.PointValue(SectionName, "ChooseLocation") = ChooseLocation
    MyUserSettings.SizeValue(SectionName, "ChooseSize") = ChooseSize
    MyUserSettings.IntegerValue(SectionName, "ChooseState") = ChooseState

    MyUserSettings.PointValue(SectionName, "ChooseMultiLocation") = ChooseMultiLocation
    MyUserSettings.SizeValue(SectionName, "ChooseMultiSize") = ChooseMultiSize
    MyUserSettings.IntegerValue(SectionName, "ChooseMultiState") = ChooseMultiState

    MyUserSettings.PointValue(SectionName, "SelectItemsLocation") = SelectItemsLocation
    MyUserSettings.SizeValue(SectionName, "SelectItemsSize") = SelectItemsSize
    MyUserSettings.IntegerValue(SectionName, "SelectItemsState") = SelectItemsState

    MyUserSettings.PointValue(SectionName, "RecycleBinLocation") = RecycleBinLocation
    MyUserSettings.SizeValue(SectionName, "RecycleBinSize") = RecycleBinSize
    MyUserSettings.IntegerValue(SectionName, "RecycleBinState") = RecycleBinState

    MyUserSettings.PointValue(SectionName, "UIPrefsLocation") = UIPrefsLocation
    MyUserSettings.SizeValue(SectionName, "UIPrefsSize") = UIPrefsSize
    MyUserSettings.IntegerValue(SectionName, "UIPrefsState") = UIPrefsState

    ' The main window's triple is stored like any other under SectionName; nothing here treats it
    ' differently.
    MyUserSettings.PointValue(SectionName, "MainLocation") = MainLocation
    MyUserSettings.SizeValue(SectionName, "MainSize") = MainSize
    MyUserSettings.IntegerValue(SectionName, "MainState") = MainState

    ' AppearanceLocation is written with PointValue alone because the class has no size or state
    ' for that window.
    MyUserSettings.PointValue(SectionName, "AppearanceLocation") = AppearanceLocation
    MyUserSettings.PointValue(SectionName, "CampaignLogLocation") = CampaignLogLocation
    MyUserSettings.SizeValue(SectionName, "CampaignLogSize") = CampaignLogSize
    MyUserSettings.IntegerValue(SectionName, "CampaignLogState") = CampaignLogState
    MyUserSettings.IntegerValue(SectionName, "CampaignLogSplitterDistance") = CampaignLogSplitterDistance

    MyUserSettings.PointValue(SectionName, "CampaignSettingsLocation") = CampaignSettingsLocation
    MyUserSettings.SizeValue(SectionName, "CampaignSettingsSize") = CampaignSettingsSize
    MyUserSettings.IntegerValue(SectionName, "CampaignSettingsState") = CampaignSettingsState

    MyUserSettings.PointValue(SectionName, "PortraitLocation") = PortraitLocation
    MyUserSettings.SizeValue(SectionName, "PortraitSize") = PortraitSize
    MyUserSettings.IntegerValue(SectionName, "PortraitState") = PortraitState

    MyUserSettings.PointValue(SectionName, "NotesLocation") = NotesLocation
    MyUserSettings.SizeValue(SectionName, "NotesSize") = NotesSize
    MyUserSettings.IntegerValue(SectionName, "NotesState") = NotesState

    MyUserSettings.PointValue(SectionName, "ProtectionLocation") = ProtectionLocation
    MyUserSettings.SizeValue(SectionName, "ProtectionSize") = ProtectionSize
    MyUserSettings.IntegerValue(SectionName, "ProtectionState") = ProtectionState
    ' The layer pane splitter, layer pane orientation and armor pane splitter are saved as raw
    ' integers. Renaming a key here without renaming it in ReadSettings means the saved value is
    ' never read back.
    MyUserSettings.IntegerValue(SectionName, "ProtectionLayerPaneSplitterDistance") = ProtectionLayerPaneSplitterDistance
    MyUserSettings.IntegerValue(SectionName, "ProtectionLayerPaneOrientation") = ProtectionLayerPaneOrientation
    MyUserSettings.IntegerValue(SectionName, "ProtectionArmorPaneSplitterDistance") = ProtectionArmorPaneSplitterDistance

    MyUserSettings.PointValue(SectionName, "LoadOutManagerLocation") = LoadOutManagerLocation
    MyUserSettings.SizeValue(SectionName, "LoadOutManagerSize") = LoadOutManagerSize
    MyUserSettings.IntegerValue(SectionName, "LoadOutManagerState") = LoadOutManagerState

    MyUserSettings.PointValue(SectionName, "ModifiersLocation") = ModifiersLocation
    MyUserSettings.SizeValue(SectionName, "ModifiersSize") = ModifiersSize
    MyUserSettings.IntegerValue(SectionName, "ModifiersState") = ModifiersState

    ' Only the library manager's geometry goes under SectionName; its view and filter options are
    ' written at the end under the fixed section.
    MyUserSettings.PointValue(SectionName, "LibraryManagerLocation") = LibraryManagerLocation
    MyUserSettings.SizeValue(SectionName, "LibraryManagerSize") = LibraryManagerSize
    MyUserSettings.IntegerValue(SectionName, "LibraryManagerState") = LibraryManagerState

    MyUserSettings.PointValue(SectionName, "SheetOptionsLocation") = SheetOptionsLocation
    MyUserSettings.SizeValue(SectionName, "SheetOptionsSize") = SheetOptionsSize
    MyUserSettings.IntegerValue(SectionName, "SheetOptionsState") = SheetOptionsState

    MyUserSettings.PointValue(SectionName, "OptionsLocation") = OptionsLocation
    MyUserSettings.SizeValue(SectionName, "OptionsSize") = OptionsSize
    MyUserSettings.IntegerValue(SectionName, "OptionsState") = OptionsState

    MyUserSettings.PointValue(SectionName, "CombosLocation") = CombosLocation
    MyUserSettings.SizeValue(SectionName, "CombosSize") = CombosSize
    MyUserSettings.IntegerValue(SectionName, "CombosState") = CombosState

    MyUserSettings.PointValue(SectionName, "PreviewLocation") = PreviewLocation
    MyUserSettings.SizeValue(SectionName, "PreviewSize") = PreviewSize
    MyUserSettings.IntegerValue(SectionName, "PreviewState") = PreviewState

    MyUserSettings.PointValue(SectionName, "LayersLocation") = LayersLocation
    MyUserSettings.SizeValue(SectionName, "LayersSize") = LayersSize
    MyUserSettings.IntegerValue(SectionName, "LayersState") = LayersState

    ' PDFs is saved after Layers, although it is declared before Combos; the order has no effect
    ' on the stored keys.
    MyUserSettings.PointValue(SectionName, "PDFsLocation") = PDFsLocation
    MyUserSettings.SizeValue(SectionName, "PDFsSize") = PDFsSize
    MyUserSettings.IntegerValue(SectionName, "PDFsState") = PDFsState

    MyUserSettings.PointValue(SectionName, "MessagesLocation") = MessagesLocation
    MyUserSettings.SizeValue(SectionName, "MessagesSize") = MessagesSize
    MyUserSettings.IntegerValue(SectionName, "MessagesState") = MessagesState

    MyUserSettings.PointValue(SectionName, "PartyLogLocation") = PartyLogLocation
    MyUserSettings.SizeValue(SectionName, "PartyLogSize") = PartyLogSize
    MyUserSettings.IntegerValue(SectionName, "PartyLogState") = PartyLogState

    MyUserSettings.PointValue(SectionName, "BuildCampaignBookLocation") = BuildCampaignBookLocation
    MyUserSettings.SizeValue(SectionName, "BuildCampaignBookSize") = BuildCampaignBookSize
    MyUserSettings.IntegerValue(SectionName, "BuildCampaignBookState") = BuildCampaignBookState

    MyUserSettings.PointValue(SectionName, "ExportLocation") = ExportLocation
    MyUserSettings.SizeValue(SectionName, "ExportSize") = ExportSize
    MyUserSettings.IntegerValue(SectionName, "ExportState") = ExportState

    MyUserSettings.PointValue(SectionName, "TraitsLocation") = TraitsLocation
    MyUserSettings.SizeValue(SectionName, "TraitsSize") = TraitsSize
    MyUserSettings.IntegerValue(SectionName, "TraitsState") = TraitsState

    MyUserSettings.PointValue(SectionName, "PluginsLocation") = PluginsLocation
    MyUserSettings.SizeValue(SectionName, "PluginsSize") = PluginsSize
    MyUserSettings.IntegerValue(SectionName, "PluginsState") = PluginsState

    MyUserSettings.PointValue(SectionName, "TransformManagerLocation") = TransformManagerLocation
    MyUserSettings.SizeValue(SectionName, "TransformManagerSize") = TransformManagerSize
    MyUserSettings.IntegerValue(SectionName, "TransformManagerState") = TransformManagerState

    MyUserSettings.PointValue(SectionName, "EditModesLocation") = EditModesLocation
    MyUserSettings.SizeValue(SectionName, "EditModesSize") = EditModesSize
    MyUserSettings.IntegerValue(SectionName, "EditModesState") = EditModesState

    MyUserSettings.PointValue(SectionName, "FloaterLocation") = FloaterLocation
    MyUserSettings.SizeValue(SectionName, "FloaterSize") = FloaterSize
    ' FloaterClosed is written with BooleanValue, matching the BooleanValue read in ReadSettings;
    ' there is no FloaterState key.
    MyUserSettings.BooleanValue(SectionName, "FloaterClosed") = FloaterClosed

    MyUserSettings.PointValue(SectionName, "UnifiedLayoutLocation") = UnifiedLayoutLocation
    MyUserSettings.SizeValue(SectionName, "UnifiedLayoutSize") = UnifiedLayoutSize
    MyUserSettings.IntegerValue(SectionName, "UnifiedLayoutState") = UnifiedLayoutState

    MyUserSettings.PointValue(SectionName, "ResyncLocation") = ResyncLocation
    MyUserSettings.SizeValue(SectionName, "ResyncSize") = ResyncSize
    MyUserSettings.IntegerValue(SectionName, "ResyncState") = ResyncState

    ' SaveAsTemplate is the last window written under SectionName; every key after it goes to the
    ' fixed library manager section.
    MyUserSettings.PointValue(SectionName, "SaveAsTemplateLocation") = SaveAsTemplateLocation
    MyUserSettings.SizeValue(SectionName, "SaveAsTemplateSize") = SaveAsTemplateSize
    MyUserSettings.IntegerValue(SectionName, "SaveAsTemplateState") = SaveAsTemplateState

    ' From here on the section is the literal "LibraryManager", not SectionName, so these values
    ' are shared by every section this class is saved under.
    MyUserSettings.IntegerValue("LibraryManager", "LibraryView") = LibraryManagerLibraryView
    MyUserSettings.IntegerValue("LibraryManager", "BooksView") = LibraryManagerBooksView
    MyUserSettings.IntegerValue("LibraryManager", "AvailableView") = LibraryManagerAvailableView
    MyUserSettings.IntegerValue("LibraryManager", "SplitLibraryDistance") = LibraryManagerSplitLibraryDistance
    MyUserSettings.IntegerValue("LibraryManager", "SplitBooksDistance") = LibraryManagerSplitBooksDistance
    ' The two available-book filters are written in Sys-then-User order, the reverse of their
    ' declaration order; only the key strings link them to ReadSettings.
    MyUserSettings.BooleanValue("LibraryManager", "ShowingAvailable") = LibraryManagerShowingAvailable
    MyUserSettings.BooleanValue("LibraryManager", "ShowAvailableSysBooks") = LibraryManagerShowAvailableSysBooks
    MyUserSettings.BooleanValue("LibraryManager", "ShowAvailableUserBooks") = LibraryManagerShowAvailableUserBooks

  End Sub

  ''' <summary>
  ''' Mirrors SaveSettings, assigning each property from the same section and key it was written
  ''' under. Most reads use the two-argument accessors, so the returned value overwrites the start
  ''' value outright. A few reads pass the property's current value as a third argument: the
  ''' protection pane values, the Preview, Layers and PDFs states, and the three library manager
  ''' Booleans. For keys SettingsManager does not hold, the result therefore depends on what the
  ''' lookup returns for each form.
  ''' </summary>
  Public Sub ReadSettings(ByVal SectionName As String, ByVal MyUserSettings As SettingsManager)

    EditItemsSimpleLocation = MyUserSettings.PointValue(SectionName, "EditItemsSimpleLocation")
    EditItemsSimpleSize = MyUserSettings.SizeValue(SectionName, "EditItemsSimpleSize")
    ' IntegerValue returns an integer that is assigned straight into the FormWindowState property,
    ' so 2 becomes Maximized and 0 becomes Normal.
    EditItemsSimpleState = MyUserSettings.IntegerValue(SectionName, "EditItemsSimpleState")

    EditItemsAdvancedLocation = MyUserSettings.PointValue(SectionName, "EditItemsAdvancedLocation")
    EditItemsAdvancedSize = MyUserSettings.SizeValue(SectionName, "EditItemsAdvancedSize")
    EditItemsAdvancedState = MyUserSettings.IntegerValue(SectionName, "EditItemsAdvancedState")

    AddTagLocation = MyUserSettings.PointValue(SectionName, "AddTagLocation")
    AddTagSize = MyUserSettings.SizeValue(SectionName, "AddTagSize")
    AddTagState = MyUserSettings.IntegerValue(SectionName, "AddTagState")

    ChooseLocation = MyUserSettings.PointValue(SectionName, "ChooseLocation")
    ChooseSize = MyUserSettings.SizeValue(SectionName, "ChooseSize")
    ChooseState = MyUserSettings.IntegerValue(SectionName, "ChooseState")

    ChooseMultiLocation = MyUserSettings.PointValue(SectionName, "ChooseMultiLocation")
    ChooseMultiSize = MyUserSettings.SizeValue(SectionName, "ChooseMultiSize")
    ChooseMultiState = MyUserSettings.IntegerValue(SectionName, "ChooseMultiState")

    SelectItemsLocation = MyUserSettings.PointValue(SectionName, "SelectItemsLocation")
    SelectItemsSize = MyUserSettings.SizeValue(SectionName, "SelectItemsSize")
    SelectItemsState = MyUserSettings.IntegerValue(SectionName, "SelectItemsState")

    RecycleBinLocation = MyUserSettings.PointValue(SectionName, "RecycleBinLocation")
    RecycleBinSize = MyUserSettings.SizeValue(SectionName, "RecycleBinSize")
    RecycleBinState = MyUserSettings.IntegerValue(SectionName, "RecycleBinState")

    UIPrefsLocation = MyUserSettings.PointValue(SectionName, "UIPrefsLocation")
    UIPrefsSize = MyUserSettings.SizeValue(SectionName, "UIPrefsSize")
    UIPrefsState = MyUserSettings.IntegerValue(SectionName, "UIPrefsState")

    MainLocation = MyUserSettings.PointValue(SectionName, "MainLocation")
    MainSize = MyUserSettings.SizeValue(SectionName, "MainSize")
    MainState = MyUserSettings.IntegerValue(SectionName, "MainState")

    ' Read from the same section and key as in SaveSettings; AppearanceLocation has no matching
    ' size or state key to read.
    AppearanceLocation = MyUserSettings.PointValue(SectionName, "AppearanceLocation")
    CampaignLogLocation = MyUserSettings.PointValue(SectionName, "CampaignLogLocation")
    CampaignLogSize = MyUserSettings.SizeValue(SectionName, "CampaignLogSize")
    CampaignLogState = MyUserSettings.IntegerValue(SectionName, "CampaignLogState")
    ' This is a two-argument read, so the 250 start value is not handed to the lookup.
    CampaignLogSplitterDistance = MyUserSettings.IntegerValue(SectionName, "CampaignLogSplitterDistance")

    CampaignSettingsLocation = MyUserSettings.PointValue(SectionName, "CampaignSettingsLocation")
    CampaignSettingsSize = MyUserSettings.SizeValue(SectionName, "CampaignSettingsSize")
    CampaignSettingsState = MyUserSettings.IntegerValue(SectionName, "CampaignSettingsState")

    PortraitLocation = MyUserSettings.PointValue(SectionName, "PortraitLocation")
    PortraitSize = MyUserSettings.SizeValue(SectionName, "PortraitSize")
    PortraitState = MyUserSettings.IntegerValue(SectionName, "PortraitState")

    NotesLocation = MyUserSettings.PointValue(SectionName, "NotesLocation")
    NotesSize = MyUserSettings.SizeValue(SectionName, "NotesSize")
    NotesState = MyUserSettings.IntegerValue(SectionName, "NotesState")

    ProtectionLocation = MyUserSettings.PointValue(SectionName, "ProtectionLocation")
    ProtectionSize = MyUserSettings.SizeValue(SectionName, "ProtectionSize")
    ProtectionState = MyUserSettings.IntegerValue(SectionName, "ProtectionState")
    ' Each of these calls passes the property itself, so on a fresh instance the lookup receives
    ' 250, 1 and 0, the values declared on the class.
    ProtectionLayerPaneSplitterDistance = MyUserSettings.IntegerValue(SectionName, "ProtectionLayerPaneSplitterDistance", ProtectionLayerPaneSplitterDistance)
    ProtectionLayerPaneOrientation = MyUserSettings.IntegerValue(SectionName, "ProtectionLayerPaneOrientation", ProtectionLayerPaneOrientation)
    ProtectionArmorPaneSplitterDistance = MyUserSettings.IntegerValue(SectionName, "ProtectionArmorPaneSplitterDistance", ProtectionArmorPaneSplitterDistance)

    LoadOutManagerLocation = MyUserSettings.PointValue(SectionName, "LoadOutManagerLocation")
    LoadOutManagerSize = MyUserSettings.SizeValue(SectionName, "LoadOutManagerSize")
    LoadOutManagerState = MyUserSettings.IntegerValue(SectionName, "LoadOutManagerState")

    ModifiersLocation = MyUserSettings.PointValue(SectionName, "ModifiersLocation")
    ModifiersSize = MyUserSettings.SizeValue(SectionName, "ModifiersSize")
    ModifiersState = MyUserSettings.IntegerValue(SectionName, "ModifiersState")

    ' Library manager geometry is read under SectionName here, while its view and filter options
    ' are read at the end from the fixed section.
    LibraryManagerLocation = MyUserSettings.PointValue(SectionName, "LibraryManagerLocation")
    LibraryManagerSize = MyUserSettings.SizeValue(SectionName, "LibraryManagerSize")
    LibraryManagerState = MyUserSettings.IntegerValue(SectionName, "LibraryManagerState")

    SheetOptionsLocation = MyUserSettings.PointValue(SectionName, "SheetOptionsLocation")
    SheetOptionsSize = MyUserSettings.SizeValue(SectionName, "SheetOptionsSize")
    SheetOptionsState = MyUserSettings.IntegerValue(SectionName, "SheetOptionsState")

    OptionsLocation = MyUserSettings.PointValue(SectionName, "OptionsLocation")
    OptionsSize = MyUserSettings.SizeValue(SectionName, "OptionsSize")
    OptionsState = MyUserSettings.IntegerValue(SectionName, "OptionsState")

    CombosLocation = MyUserSettings.PointValue(SectionName, "CombosLocation")
    CombosSize = MyUserSettings.SizeValue(SectionName, "CombosSize")
    CombosState = MyUserSettings.IntegerValue(SectionName, "CombosState")

    PreviewLocation = MyUserSettings.PointValue(SectionName, "PreviewLocation")
    PreviewSize = MyUserSettings.SizeValue(SectionName, "PreviewSize")
    ' PreviewState and LayersState pass their current value, Maximized on a fresh instance, which
    ' sets these two windows apart from the Normal-start windows read with two arguments.
    PreviewState = MyUserSettings.IntegerValue(SectionName, "PreviewState", PreviewState)

    LayersLocation = MyUserSettings.PointValue(SectionName, "LayersLocation")
    LayersSize = MyUserSettings.SizeValue(SectionName, "LayersSize")
    LayersState = MyUserSettings.IntegerValue(SectionName, "LayersState", LayersState)

    PDFsLocation = MyUserSettings.PointValue(SectionName, "PDFsLocation")
    PDFsSize = MyUserSettings.SizeValue(SectionName, "PDFsSize")
    ' PDFsState also passes its current value, which for PDFs starts as Normal.
    PDFsState = MyUserSettings.IntegerValue(SectionName, "PDFsState", PDFsState)

    MessagesLocation = MyUserSettings.PointValue(SectionName, "MessagesLocation")
    MessagesSize = MyUserSettings.SizeValue(SectionName, "MessagesSize")
    MessagesState = MyUserSettings.IntegerValue(SectionName, "MessagesState")
    ' The party log follows the messages window directly, but it is an independent triple with its
    ' own keys.
    PartyLogLocation = MyUserSettings.PointValue(SectionName, "PartyLogLocation")
    PartyLogSize = MyUserSettings.SizeValue(SectionName, "PartyLogSize")
    PartyLogState = MyUserSettings.IntegerValue(SectionName, "PartyLogState")

    BuildCampaignBookLocation = MyUserSettings.PointValue(SectionName, "BuildCampaignBookLocation")
    BuildCampaignBookSize = MyUserSettings.SizeValue(SectionName, "BuildCampaignBookSize")
    BuildCampaignBookState = MyUserSettings.IntegerValue(SectionName, "BuildCampaignBookState")

    ExportLocation = MyUserSettings.PointValue(SectionName, "ExportLocation")
    ExportSize = MyUserSettings.SizeValue(SectionName, "ExportSize")
    ExportState = MyUserSettings.IntegerValue(SectionName, "ExportState")

    TraitsLocation = MyUserSettings.PointValue(SectionName, "TraitsLocation")
    TraitsSize = MyUserSettings.SizeValue(SectionName, "TraitsSize")
    TraitsState = MyUserSettings.IntegerValue(SectionName, "TraitsState")

    PluginsLocation = MyUserSettings.PointValue(SectionName, "PluginsLocation")
    PluginsSize = MyUserSettings.SizeValue(SectionName, "PluginsSize")
    PluginsState = MyUserSettings.IntegerValue(SectionName, "PluginsState")

    TransformManagerLocation = MyUserSettings.PointValue(SectionName, "TransformManagerLocation")
    TransformManagerSize = MyUserSettings.SizeValue(SectionName, "TransformManagerSize")
    TransformManagerState = MyUserSettings.IntegerValue(SectionName, "TransformManagerState")

    EditModesLocation = MyUserSettings.PointValue(SectionName, "EditModesLocation")
    EditModesSize = MyUserSettings.SizeValue(SectionName, "EditModesSize")
    EditModesState = MyUserSettings.IntegerValue(SectionName, "EditModesState")

    FloaterLocation = MyUserSettings.PointValue(SectionName, "FloaterLocation")
    FloaterSize = MyUserSettings.SizeValue(SectionName, "FloaterSize")
    ' Read with BooleanValue to match how FloaterClosed was saved; the floater has no state key to
    ' read.
    FloaterClosed = MyUserSettings.BooleanValue(SectionName, "FloaterClosed")

    UnifiedLayoutLocation = MyUserSettings.PointValue(SectionName, "UnifiedLayoutLocation")
    UnifiedLayoutSize = MyUserSettings.SizeValue(SectionName, "UnifiedLayoutSize")
    UnifiedLayoutState = MyUserSettings.IntegerValue(SectionName, "UnifiedLayoutState")


    ResyncLocation = MyUserSettings.PointValue(SectionName, "ResyncLocation")
    ResyncSize = MyUserSettings.SizeValue(SectionName, "ResyncSize")
    ResyncState = MyUserSettings.IntegerValue(SectionName, "ResyncState")

    ' SaveAsTemplate is the last window read from SectionName, in step with its position in
    ' SaveSettings.
    SaveAsTemplateLocation = MyUserSettings.PointValue(SectionName, "SaveAsTemplateLocation")
    SaveAsTemplateSize = MyUserSettings.SizeValue(SectionName, "SaveAsTemplateSize")
    SaveAsTemplateState = MyUserSettings.IntegerValue(SectionName, "SaveAsTemplateState")

    ' The fixed "LibraryManager" section is used again here. The integer view and split reads pass
    ' no current value, so their 4 and 110 start values are not handed to the lookup.
    LibraryManagerLibraryView = MyUserSettings.IntegerValue("LibraryManager", "LibraryView")
    LibraryManagerBooksView = MyUserSettings.IntegerValue("LibraryManager", "BooksView")
    LibraryManagerAvailableView = MyUserSettings.IntegerValue("LibraryManager", "AvailableView")
    LibraryManagerSplitLibraryDistance = MyUserSettings.IntegerValue("LibraryManager", "SplitLibraryDistance")
    LibraryManagerSplitBooksDistance = MyUserSettings.IntegerValue("LibraryManager", "SplitBooksDistance")
    ' The three Booleans pass their current values, so a fresh instance hands False, True and
    ' False to the lookup for ShowingAvailable, ShowAvailableSysBooks and ShowAvailableUserBooks.
    LibraryManagerShowingAvailable = MyUserSettings.BooleanValue("LibraryManager", "ShowingAvailable", LibraryManagerShowingAvailable)
    LibraryManagerShowAvailableSysBooks = MyUserSettings.BooleanValue("LibraryManager", "ShowAvailableSysBooks", LibraryManagerShowAvailableSysBooks)
    LibraryManagerShowAvailableUserBooks = MyUserSettings.BooleanValue("LibraryManager", "ShowAvailableUserBooks", LibraryManagerShowAvailableUserBooks)
  End Sub

End Class
