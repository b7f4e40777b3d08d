' Declares the designer-side half of a Windows Forms user control: the context-menu items, filter
' and category panels, warning labels and checked list box it hosts, the public events it offers
' its container, and private state holding a character, sorted trait and category collections, a
' field list and drag-targeting values. Because the class is Partial, these declarations merge
' with the control's other partial definition into one type, so every field here is reachable from
' that code. Dispose releases the designer component container before handing off to the
' UserControl base.
Imports GCA5Engine
Imports GCA5.Interfaces

Imports System.Drawing.Drawing2D
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally guarantees the base UserControl cleanup still runs even if disposing the
        ' component container throws.
        Try
            ' The container is touched only on explicit disposal, because when disposing is False
            ' managed objects must not be accessed; components also stays Nothing if nothing ever
            ' assigned it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods elsewhere in the class attach to these controls through Handles
    ''' clauses; copying is split into a traits item and a modifiers item under one parent.
    ''' </summary>
    Friend WithEvents mnuRightClickCopy As ToolStripMenuItem
    Friend WithEvents mnuRightClickCopyTraits As ToolStripMenuItem
    Friend WithEvents mnuRightClickCopyMods As ToolStripMenuItem
    Friend WithEvents mnuRightClickPaste As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator30 As ToolStripSeparator
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents Option1ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Option2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Option3ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents pnlWarning As Panel
    Friend WithEvents lblResync As MiserWarningLabel
    Friend WithEvents lblLib As MiserWarningLabel
    Friend WithEvents lblChar As MiserWarningLabel
    Friend WithEvents mnuRightClickLoadout As ToolStripMenuItem
    Friend WithEvents mnuRightClickLoadoutAdd As ToolStripMenuItem
    Friend WithEvents mnuRightClickLoadoutRemove As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator48 As ToolStripSeparator
    Friend WithEvents mnuRightClickLoadoutAddTo As ToolStripMenuItem
    ''' <summary>
    ''' Eight highlight colour items share the right-click menu: yellow, pink, red, green, blue,
    ''' magenta, lime and cyan.
    ''' </summary>
    Friend WithEvents mnuRightClickHighlightYellow As ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightPink As ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightRed As ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightGreen As ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightBlue As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents mnuRightClickHighlightMagenta As ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightLime As ToolStripMenuItem
    Friend WithEvents mnuRightClickHighlightCyan As ToolStripMenuItem
    Friend WithEvents mnurightclickExpand As ToolStripMenuItem
    Friend WithEvents pnlFilter As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents btnClearFilter As Button
    Friend WithEvents btnGear As Button
    Friend WithEvents cmbFilter As ComboBox
    Friend WithEvents pnlCategory As Panel
    Friend WithEvents pnlNoShowCats As Panel
    Friend WithEvents menuLibraryRightClick As ContextMenuStrip
    Friend WithEvents mnuExcludeCats As ToolStripMenuItem
    Friend WithEvents mnuExcludeCatsFromAll As ToolStripMenuItem
    ''' <summary>
    ''' A MiserCheckedListbox, so its items carry check states rather than a plain selection.
    ''' </summary>
    Friend WithEvents mylistCloud As MiserCheckedListbox
    Friend WithEvents btnClearNoShowCats As Button
    Friend WithEvents lblSpacer As Label
    Friend WithEvents mnuRightClickConvertTemplate As ToolStripMenuItem

#Region "Members"

#Region "Events"

#Region "FromLeftList"

    ''' <summary>
    ''' Each event is typed by its own delegate, so subscribers must match that delegate's
    ''' signature; raising an event with no handler attached does nothing.
    ''' </summary>
    Public Event ItemsSelected As ItemsSelectedEventHandler
    Public Event PasteItems As PasteItemsEventHandler
    Public Event CopyItems As CopyItemsEventHandler
    Public Event CopyMods As CopyModsEventHandler
    Public Event IncrementButtonClick As IncrementButtonClickEventHandler
    Public Event DecrementButtonClick As DecrementButtonClickEventHandler
    Public Event EditButtonClick As EditButtonClickEventHandler
    Public Event ModifiersButtonClick As ModifiersButtonClickEventHandler
    Public Event AddButtonClick As AddButtonClickEventHandler
    Public Event RemoveButtonClick As RemoveButtonClickEventHandler
    Public Event HighlightOn As HighlightOnEventHandler
    Public Event HighlightOff As HighlightOffEventHandler
    Public Event GMSheetOn As GMSheetOnEventHandler
    Public Event GMSheetOff As GMSheetOffEventHandler
    Public Event ActivateTraits As ActivateTraitsEventHandler
    Public Event DeActivateTraits As DeActivateTraitsEventHandler
    Public Event EnableComponents As EnableComponentsEventHandler
    Public Event DisableComponents As DisableComponentsEventHandler
    Public Event ParentAddTo As ParentAddToEventHandler
    Public Event ParentRemoveFrom As ParentRemoveFromEventHandler
    Public Event ParentAddFlag As ParentAddFlagEventHandler
    Public Event ParentRemoveFlag As ParentRemoveFlagEventHandler
    Public Event NeedsCheckAll As NeedsCheckAllEventHandler
    Public Event NeedsCheckSelected As NeedsCheckSelectedEventHandler
    Public Event LoadoutAdd As LoadoutAddEventHandler
    Public Event LoadoutRemove As LoadoutRemoveEventHandler
    Public Event HighlightChange As HighlightChangeEventHandler
    Public Event CollapseExpand As CollapseExpandEventHandler
    Public Event ConvertTemplate As ConvertTemplateEventHandler

#End Region 'events bubbling up

#End Region 'Member variables

    ''' <summary>
    ''' Class-level Dim makes these fields Private; reference fields start as Nothing until
    ''' assigned, so code reading them first must expect Nothing.
    ''' </summary>
    Dim LongListName As String
    Dim MyCharacter As GCACharacter
    Dim MyListItems As SortedSystemTraitCollection
    Dim MyCats As SortedCatCollection
    Dim MyTraits As SortedTraitCollection
    ''' <summary>
    ''' An untyped ArrayList, so its items come back as Object and need casting when read.
    ''' </summary>
    Dim Fields As System.Collections.ArrayList
    ''' <summary>
    ''' As a structure, RectangleF defaults to an empty rectangle at the origin with zero width and
    ''' height rather than Nothing.
    ''' </summary>
    Dim MakeChildBox As System.Drawing.RectangleF
    Dim m_DropTargetField As RefField
    ''' <summary>
    ''' Starts as False, the Boolean default, until something sets it.
    ''' </summary>
    Dim _IsEasyDrag As Boolean

#End Region 'members

End Class
