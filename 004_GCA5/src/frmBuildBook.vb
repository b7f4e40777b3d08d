' Holds the declarations and state for a form that builds a book. The fields are WithEvents
' controls plus private state: GCA5Engine system, library and config objects, deleted-trait and
' deleted-modifier collections, per-list column layout arrays, filter and search text, and saved
' file names. The constructor runs InitializeComponent, and Dispose releases the components
' container before the base form.
Imports GCA5Engine
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports GCA5.Interfaces

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBuildBook
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents lblQuirkLimit As System.Windows.Forms.Label
    Friend WithEvents txtQuirkLimit As System.Windows.Forms.TextBox
    Friend WithEvents chkHasDisadLimit As System.Windows.Forms.CheckBox
    Friend WithEvents chkHasQuirkLimit As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents pnlErrors As System.Windows.Forms.Panel
    Friend WithEvents Errors As usrErrorLister
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtCampaignName As System.Windows.Forms.TextBox
    Friend WithEvents blockDefaultCharRules As MiserOptionsBlock
    Friend WithEvents UsrWarningLabel6 As MiserWarningLabel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtRuleOf As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents chkGlobalRuleOf As System.Windows.Forms.CheckBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents chkUseDiceAddsConversion As System.Windows.Forms.CheckBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents chkModMultPercents As System.Windows.Forms.CheckBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents chkAllowNonIQOptSpecs As System.Windows.Forms.CheckBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents chkAllowStackingDeflect As System.Windows.Forms.CheckBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents chkAllowStackingFortify As System.Windows.Forms.CheckBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents chkNoDefaultLevelDiscount As System.Windows.Forms.CheckBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents chkIncludeCampaign As System.Windows.Forms.CheckBox
    Friend WithEvents MiserAutoHeightLabel5 As MiserAutoHeightLabel
    Friend WithEvents chkIncludeRules As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBookToBuild As System.Windows.Forms.Panel
    Friend WithEvents btnChangeBook As System.Windows.Forms.Button
    Friend WithEvents lblBookName As System.Windows.Forms.Label
    Friend WithEvents lblBookLabel As MiserAutoHeightLabel

    ''' <summary>
    ''' These have no initializer, so they hold Nothing until some other code in the class assigns
    ''' them.
    ''' </summary>
    Private MySystem As GCASystem
    Private MyLibrary As GCALibrary

    ''' <summary>
    ''' LibraryColors is created along with the form, while MyEngineConfig starts as Nothing.
    ''' </summary>
    Private LibraryColors As New BoxSettingsTraits
    Private MyEngineConfig As ConfigEngine

    Private DeletedItemsByType As SystemTraitsByTypeCollection

    Private Loading As Boolean = False
    Private SearchBuffer As String = ""

    ''' <summary>
    ''' An upper bound of 4 gives five slots, indices 0 through 4. Widths and lefts are parallel
    ''' arrays with matching indices. The column count starts at 0, and each line defaults to 16
    ''' high.
    ''' </summary>
    Private TraitColWidths(4) As Integer
    Private TraitColLefts(4) As Integer
    Private TraitNumCols As Integer = 0
    Private TraitLineHeight As Integer = 16
    Private ellipsisWidth As Integer = 0

    ''' <summary>
    ''' The deleted-items list has its own five-slot layout, separate from the trait list, so each
    ''' list can be sized on its own.
    ''' </summary>
    Private DeletedColWidths(4) As Integer
    Private DeletedColLefts(4) As Integer
    Private DeletedNumCols As Integer = 0
    Private DeletedLineHeight As Integer = 16


    Private CurTraitList As Integer = 4
    ''' <summary>
    ''' Declared with bound 0, so it starts as a one-element array rather than Nothing.
    ''' </summary>
    Private CurCatSelected(0) As String

    ''' <summary>
    ''' These start as empty strings, so they are never Nothing before their first assignment.
    ''' </summary>
    Private SavedBookFileName As String = ""
    Private SavedLibraryFileName As String = ""

    Private BookAsLibrary As GCALibrary
    Private BookAsLibraryFilename As String = ""

    Private CurrentTraitFilter As String = ""
    Private FilterError As Boolean = False

    Private ModGroups As SortedStringCollection
    Private CurModDisplayCat As String = ""
    Private DeletedMods As SortedModCollection

    ''' <summary>
    ''' An upper bound of 2 gives three slots per array for the modifier lists, compared with five
    ''' for the trait lists.
    ''' </summary>
    Private ModColWidths(2) As Integer
    Private ModColLefts(2) As Integer
    Private ModNumCols As Integer = 0
    Private ModLineHeight As Integer = 16

    Private DeletedModColWidths(2) As Integer
    Private DeletedModColLefts(2) As Integer
    Private DeletedModNumCols As Integer = 0
    Private DeletedModLineHeight As Integer = 16

    Private Refreshing As Boolean = False

    Private IncludeRules As Boolean = False
    Private IncludeCampaign As Boolean = False

    ''' <summary>
    ''' InitializeComponent is the only step here, so any setup the form needs beyond the designer's
    ''' must come from elsewhere.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure MyBase.Dispose still runs even if disposing the components container
        ' throws.
        Try
            ' AndAlso short-circuits, so a Nothing container is skipped on both the disposing and
            ' finalizer paths.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
