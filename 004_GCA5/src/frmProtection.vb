' Declares the Windows Forms form class, including its designer-managed controls and a Dispose
' override that releases the form's component container. The control fields are declared
' WithEvents, so handler methods can bind to their events through Handles clauses. Private fields
' hold per-form state: a character object, numeric bonuses beside text values, names of the
' current body type and hit table, fonts and row measurements, an image file path and the active
' body item. Public fields expose a loadout manager, a default body image and an unassigned-items
' loadout so callers can read and set them directly.
Imports GCA5Engine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmProtection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base class still runs its own disposal even if releasing
        ' the component container throws.
        Try
            ' Components are released only on an explicit Dispose call (disposing True), not
            ' during finalization, and only if the container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form disposal releases the window handle and the child controls, so it has
            ' to run on every path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls with Handles clauses, and assigning a
    ''' different control to a field moves those handlers onto the new control.
    ''' </summary>
    Friend WithEvents toolbitResetLocations As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitCoy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolbitSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlArmorList As System.Windows.Forms.Panel
    Friend WithEvents blockExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents chkExplainer As System.Windows.Forms.CheckBox
    Friend WithEvents MiserWarningLabel1 As GCA5.MiserWarningLabel
    Friend WithEvents MiserWarningLabel3 As GCA5.MiserWarningLabel
    Friend WithEvents btnImageBrowse As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtBodyDescription As System.Windows.Forms.TextBox
    Friend WithEvents C1DockingTabPage3 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents pnlHitTable As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtHitTableDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveHitTable As System.Windows.Forms.Button
    Friend WithEvents btnCopyHitTable As System.Windows.Forms.Button
    Friend WithEvents btnResetHitTable As System.Windows.Forms.Button
    Friend WithEvents flexHitTable As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmbHitTables As System.Windows.Forms.ComboBox
    Friend WithEvents blockHitTableExplainer As GCA5.MiserOptionsBlock
    Friend WithEvents chkHitLocationsExplainer As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblBodyType As System.Windows.Forms.Label
    Friend WithEvents flexHitNotes As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblOverlapWarning As GCA5.MiserWarningLabel
    Friend WithEvents lblOverlappingFortify As GCA5.MiserWarningLabel
    Friend WithEvents chkFitImage As System.Windows.Forms.CheckBox
    Friend WithEvents lblNoAutocalc As GCA5.MiserAutoHeightLabel
    Friend WithEvents blockExplainerChecks As GCA5.MiserOptionsBlock
    Friend WithEvents chkExplainerChecks As System.Windows.Forms.CheckBox
    Friend WithEvents MiserWarningLabel5 As GCA5.MiserWarningLabel
    Friend WithEvents pnlArmorPane As System.Windows.Forms.Panel
    Friend WithEvents pnlShieldsPane As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlScale As System.Windows.Forms.Panel
    Friend WithEvents MiserWarningLabel4 As GCA5.MiserWarningLabel
    Friend WithEvents MiserWarningLabel6 As GCA5.MiserWarningLabel

#Region "Private Members"

    Private MyChar As GCACharacter

    Private MyDBBonus As Integer
    Private MyDRBonus As Integer
    Private MyOtherDR As String
    Private MyOtherDB As String

    Private MyParryBonus As Integer
    Private MyBlockBonus As Integer

    Private MyBodyTypeName As String
    Private MyCurrentHitTableName As String

    Private DRNotesFont As Font

    Private MyBodyImageFile As String

    Private MyActiveBodyPart As BodyItem

    Private MyInsetLabel As Label

    ''' <summary>
    ''' These three measurements and CaptionFont are declared together, and the fields at the next
    ''' declaration repeat the same set under a Layers prefix, so each set can be measured
    ''' independently.
    ''' </summary>
    Private RowHeight As Integer, LineHeight As Integer, ellipsisWidth As Integer
    Private CaptionFont As Font

    Private LayersRowHeight As Integer, LayersLineHeight As Integer, LayersEllipsisWidth As Integer
    Private LayersCaptionFont As Font
#End Region
#Region "public members"

    ''' <summary>
    ''' These are plain public fields with no property logic, so any caller can replace them at any
    ''' time and nothing validates the values.
    ''' </summary>
    Public AllMyLoadOuts As LoadOutManager
    Public CharacterDefaultBodyImage As ImageReference
    Public CharacterUnassignedItemsLoadout As LoadOut

    ''' <summary>
    ''' This field starts as False and stays False until it is explicitly assigned.
    ''' </summary>
    Private _Canceled As Boolean

#End Region
End Class
