Imports GCA5Engine

' The plugin contracts of GCA5: the built-in boxes (*_Plugin.vb) and external plugins implement
' them, and modPluginServices finds plugins by the name "GCA5.Interfaces.IBasicPlugin".
Namespace Interfaces

    Public Class GCATypes
        Public Enum ViewBoxType
            TraitBox
            SystemBox
        End Enum
    End Class

    Public Enum RefreshEnum
        RefreshDisplay
        RebuildDisplay
    End Enum

    ''' <summary>Name, description and version, shown in the plugin lists.</summary>
    Public Interface IPluginBase
        Function PluginName() As String
        Function PluginDescription() As String
        Function PluginVersion() As String
    End Interface

    ''' <summary>Every plugin: its sheet options are upgraded and created through these.</summary>
    Public Interface IBasicPlugin
        Inherits IPluginBase
        Sub UpgradeOptions(ByVal Options As SheetOptionsManager)
        Sub CreateOptions(ByVal Options As SheetOptionsManager)
    End Interface

    Public Interface IDisplayUpdater
        Sub UpdateDirtyItems()
        Sub UpdateChangedLists()
        Sub RefreshColors()
    End Interface

    ''' <summary>A plugin shown in a view: options applied, keyed by InstanceKey, redrawn on demand.</summary>
    Public Interface IPlugin
        Inherits IBasicPlugin, IDisplayUpdater
        Sub SetOptions(ByVal Options As SheetOptionsManager)
        Property InstanceKey As String
        Sub RebuildDisplay()
        Sub RefreshDisplay()
    End Interface

    Public Interface IUnifiedViewBase
        Inherits IPlugin
        Property Character As GCACharacter
        Function StartupModes() As String()
        Sub StartupMode(ByVal value As String)
        Function StartupModeValue(ByVal value As String) As String
    End Interface

    Public Interface IUnifiedTraitView
        Property TraitType As TraitTypes
        Sub ClearSelection()
        Function GetSelectedTraits() As SortedTraitCollection
    End Interface

    Public Interface ISystemBox
        Inherits IUnifiedViewBase, IUnifiedTraitView
        Property BorderWidth As Integer
        Property ColumnSpan As Integer
    End Interface

    ''' <summary>A box of the Unified view (frmMain.AddActiveControlToUnified wires its events).</summary>
    Public Interface IUnifiedViewBox
        Inherits ISystemBox
        Event CharacterChanged(ByVal sender As IUnifiedViewBox)
        Event ListChanged(ByVal TraitType As TraitTypes, ByVal sender As IUnifiedViewBox)
        Event TraitsSelected(ByVal sender As IUnifiedViewBox)
        Event SpanChange(ByVal columns As Integer, ByVal sender As IUnifiedViewBox)
        Event ShowOptions(ByVal sender As IUnifiedViewBox)
    End Interface

    Public Interface IPrinterSheet
        Inherits IBasicPlugin
        Event RequestRunSpecificOptions(ByVal sender As IBasicPlugin, ByVal e As DialogOptions_RequestedOptions)
        Function GeneratePrinterDocument(ByVal Party As Party, ByVal PageSettings As C1.C1Preview.C1PageSettings, ByVal Options As SheetOptionsManager) As C1.C1Preview.C1PrintDocument
    End Interface

    Public Interface IExportSheet
        Inherits IBasicPlugin
        Event RequestRunSpecificOptions(ByVal sender As IBasicPlugin, ByVal e As DialogOptions_RequestedOptions)
        Function PreviewOptions(ByVal Options As SheetOptionsManager) As Boolean
        Function SupportedFileTypeFilter() As String
        Function PreferredFilterIndex() As Integer
        Function GenerateExport(ByVal Party As Party, ByVal TargetFilename As String, ByVal Options As SheetOptionsManager) As Boolean
    End Interface

    ''' <summary>A control of usrSheetOptionsPanel that edits one SheetOption.</summary>
    Public Interface ISheetOptionControl
        Event ValueChanged(ByVal sender As ISheetOptionControl)
        Property SheetOption As SheetOption
    End Interface

End Namespace
