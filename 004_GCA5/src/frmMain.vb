' Declares part of the main window: its menu and toolbar controls, the fields it keeps for display
' and window settings, selection, plugins, print sheets and console, and a shell call for the
' recent-documents list. The controls are declared WithEvents, so their events can be wired to
' handlers elsewhere in the class through Handles clauses. The plugin groups and sheet profiles
' are kept in separate collections, and the print sheets are split between two managers. No method
' bodies appear, so no order of calls is set by this code.
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.C1Preview
Imports C1.C1Preview.Export
Imports System.Math
Imports GCA5.Interfaces
Imports GCA5Engine
Imports System.IO.Compression

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements GCA5Engine.INotify

#Region "Controls"
    ''' <summary>
    ''' Designer-pattern container that holds components owned by the form, so they can be disposed
    ''' together with it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents control here can have its Click or other events bound to a handler declared
    ''' with Handles, without AddHandler calls.
    ''' </summary>
    Friend WithEvents toolbitPreviewEndEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuCharacterTags As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuTraits As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsModifiers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTraitsDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator37 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTraitsCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsCopyTraits As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsCopyMods As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator38 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTraitsHighlight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsHighlightOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsGMSheet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsGMSheetOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsGMSheetOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsBonuses As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsBonusesOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsBonusesOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsParent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsParentAddTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsParentRemoveFrom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTraitsParentAddFlag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsParentRemoveFlag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsComponent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsComponentEnable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsComponentDisable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTraitsNeeds As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsNeedsCheckAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsNeedsCheckSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator41 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuViewMessages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPartyLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusUnspent As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuPartySave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuToolsBuildBook As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator42 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator43 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuFileExport As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A split button has both a default click action and a drop-down list, so export can run
    ''' directly or be picked from its items.
    ''' </summary>
    Friend WithEvents toolbitExport As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripSeparator44 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuHelpUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator45 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Party console control, declared WithEvents like the menu items so its events can be handled
    ''' in this class.
    ''' </summary>
    Friend WithEvents partyDisplay As PartyConsole
    Friend WithEvents menuViewZoomTabletMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator46 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolbitReloadLibrary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator47 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuToolsToolbarLock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitTransformManager As System.Windows.Forms.ToolStripButton
    Friend WithEvents menuViewTransform As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickLoadout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickLoadoutAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickLoadoutRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsLoadoutRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator53 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraitsConvertTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRightClickConvertTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitPreviewSinglePage As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolbitPreviewFacingPages As System.Windows.Forms.ToolStripButton
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Friend so other code in the same assembly can reach the floater window through the form.
    ''' </summary>
    Friend floater As frmFloater

    ''' <summary>
    ''' Preview pane for the sheet, declared WithEvents so its events can be handled in this class.
    ''' </summary>
    Friend WithEvents SheetViewPane As MiserPreviewPane

    ''' <summary>
    ''' Two separate ConfigDisplay references, both Public so code outside the form can read or
    ''' replace either one.
    ''' </summary>
    Public DisplayConfig As ConfigDisplay
    Public DisplayConfigDefaults As ConfigDisplay
    Public WindowsConfig As ConfigWindows
    Private NewbieBox As BoxNewbieInfo
    ''' <summary>
    ''' Untyped ArrayLists hold Object items, so every read must cast to the stored type.
    ''' </summary>
    Private MRUFiles As System.Collections.ArrayList
    Private GCALinks As System.Collections.ArrayList
    ''' <summary>
    ''' Sorted collection of the traits currently selected.
    ''' </summary>
    Private MyCurrentlySelectedItems As GCA5Engine.SortedTraitCollection
    ''' <summary>
    ''' The active box and the one before it are kept as a pair, so the earlier box stays reachable
    ''' after the active one changes.
    ''' </summary>
    Private MyCurrentActiveBox As GCA5.Interfaces.IUnifiedViewBox
    Private MyPreviousActiveBox As GCA5.Interfaces.IUnifiedViewBox

    ''' <summary>
    ''' C1Preview render object last found under the mouse pointer.
    ''' </summary>
    Private _roUnderMouse As RenderObject

    Private _hilitePen As Pen
    ''' <summary>
    ''' Mouse-down flag and the X and Y where the button went down, kept so later mouse events can
    ''' compare against that starting point.
    ''' </summary>
    Private m_Flow_MouseDown As Boolean
    Private m_Flow_MouseDownX As Integer
    Private m_Flow_MouseDownY As Integer

    Private MyUserSettings As GCA5Engine.SettingsManager

    ''' <summary>
    ''' Visual Basic Collections index from one and allow lookup by string key, unlike the
    ''' zero-based ArrayLists above.
    ''' </summary>
    Private Plugins As Microsoft.VisualBasic.Collection
    Private DisabledPlugins As Microsoft.VisualBasic.Collection
    Private DisabledPluginPaths As Microsoft.VisualBasic.Collection
    Private SheetPlugins As Microsoft.VisualBasic.Collection
    Private ExportPlugins As Microsoft.VisualBasic.Collection
    Private ControlPlugins As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Active plugin controls keyed by string, so a duplicate key throws on Add rather than adding
    ''' a second entry.
    ''' </summary>
    Private ActiveControlPlugins As Dictionary(Of String, ActivePluginControl)
    ''' <summary>
    ''' Two separate PrintSheetManager instances, one for control sheets and one for printer sheets.
    ''' </summary>
    Private ControlSheets As PrintSheetManager
    Private PrinterSheets As PrintSheetManager
    ''' <summary>
    ''' Profiles for printer sheets and export sheets are kept in separate collections, with the
    ''' current printer profile held on its own.
    ''' </summary>
    Private PrinterSheetProfiles As Microsoft.VisualBasic.Collection
    Private curPrinterSheetProfile As ProfileName
    Private ExportSheetProfiles As Microsoft.VisualBasic.Collection
    Private MyConsoleManager As GCA5Engine.GMConsoleManager


#End Region

#Region "Constants"
    ''' <summary>
    ''' SHARD_PATH value 2 tells SHAddToRecentDocs that dwData is an ANSI path string.
    ''' </summary>
    Const SHARD_PATH As Long = 2
#End Region

    ''' <summary>
    ''' Ansi marshals dwData as an ANSI string, which matches the ANSI path form selected by
    ''' SHARD_PATH.
    ''' </summary>
    Private Declare Ansi Function SHAddToRecentDocs Lib "shell32" (ByVal dwFlags As Integer, ByVal dwData As String) As Long

End Class
