' Adds more of the options form's fields: check boxes, text boxes, labels, panels and a combo box
' for display, formatting and explanation settings, plus the form's working state. That state is
' the selected character, the party, a collection of character options with the one currently
' selected, a PDF path string, a book lookup by string key, and two public profile collections.
' Many settings come in pairs, a plain check box and a chkChar counterpart such as chkShowBreak
' and chkCharShowBreak, so a change to one setting usually touches both.
Imports GCA5Engine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any Handles clause on them is rewired whenever
    ''' a field is assigned a new control, so each one must be set before its events are expected.
    ''' </summary>
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents chkExplainHideResync As System.Windows.Forms.CheckBox
    Friend WithEvents chkExplainHideHitLocations As System.Windows.Forms.CheckBox
    Friend WithEvents chkExplainHideEditModes As System.Windows.Forms.CheckBox
    Friend WithEvents Panel37 As System.Windows.Forms.Panel
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents chkExplainHideProtectOptions As System.Windows.Forms.CheckBox
    Friend WithEvents chkPDFDoubleClick As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The format text boxes sit beside the check boxes of the same name, txtFormatDollars with
    ''' chkFormatDollars and txtFormatWeights with chkFormatWeights, so edits to one of a pair
    ''' usually need the other.
    ''' </summary>
    Friend WithEvents pnlFormats As System.Windows.Forms.Panel
    Friend WithEvents txtFormatDollars As System.Windows.Forms.TextBox
    Friend WithEvents chkFormatDollars As System.Windows.Forms.CheckBox
    Friend WithEvents chkFormatWeights As System.Windows.Forms.CheckBox
    Friend WithEvents txtFormatWeights As System.Windows.Forms.TextBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents chkCharFlagOverspent As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlagOverspentSkills As System.Windows.Forms.CheckBox
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents chkShowBreak As System.Windows.Forms.CheckBox
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents chkShowMalf As System.Windows.Forms.CheckBox
    Friend WithEvents Label83 As System.Windows.Forms.Label
    ''' <summary>
    ''' The chkChar check boxes repeat chkShowBreak, chkShowMalf, chkShowLC and
    ''' chkApplyDBToActiveDefenses under a separate name.
    ''' </summary>
    Friend WithEvents chkCharShowBreak As System.Windows.Forms.CheckBox
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents chkCharShowMalf As System.Windows.Forms.CheckBox
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents chkShowLC As System.Windows.Forms.CheckBox
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents chkCharShowLC As System.Windows.Forms.CheckBox
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents pnlCatOverrideOnHighlight As System.Windows.Forms.Panel
    Friend WithEvents cmbHighlightCatOverride As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' These controls are project types from the GCA5 namespace rather than standard Windows Forms
    ''' controls.
    ''' </summary>
    Friend WithEvents MiserAutoHeightLabel1 As GCA5.MiserAutoHeightLabel
    Friend WithEvents chkApplyFormatsToLibraryLists As System.Windows.Forms.CheckBox
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents chkShowLibraryEQLC As System.Windows.Forms.CheckBox
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents blockWindow As GCA5.MiserOptionsBlock
    Friend WithEvents chkApplyDBToActiveDefenses As System.Windows.Forms.CheckBox
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents chkCharApplyDBToActiveDefenses As System.Windows.Forms.CheckBox
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents chkPDFNoHand As System.Windows.Forms.CheckBox
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents chkAllowMiniModes As System.Windows.Forms.CheckBox
    Friend WithEvents MiserWarningLabel6 As GCA5.MiserWarningLabel
    Friend WithEvents MiserWarningLabel7 As GCA5.MiserWarningLabel
    Friend WithEvents chkVerboseTemplateProcessing As System.Windows.Forms.CheckBox
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents chkShowEquipmentDisplayNameTL As System.Windows.Forms.CheckBox
    Friend WithEvents Label96 As System.Windows.Forms.Label

    ''' <summary>
    ''' Holds the character chosen in the form; nothing in this part sets or clears it.
    ''' </summary>
    Private MySelectedChar As GCACharacter
    Private MyParty As Party
    ''' <summary>
    ''' Typed as Microsoft.VisualBasic.Collection, whose items are untyped and indexed from 1, so
    ''' each item read back must be cast.
    ''' </summary>
    Private MyCharOptions As Collection
    ''' <summary>
    ''' Set alongside MySelectedChar and separate from MyCharOptions.
    ''' </summary>
    Private MySelectedCharOptions As CharacterOptions

    Private MyPDFBin As String
    Private MyBooks As Dictionary(Of String, BookRef)
    ''' <summary>
    ''' Public and untyped Collection, so code outside the form can read or replace these profile
    ''' lists.
    ''' </summary>
    Public PrinterSheetProfiles As Collection
    Public ExportSheetProfiles As Collection
End Class
