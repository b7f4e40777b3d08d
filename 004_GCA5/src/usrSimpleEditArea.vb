' Designer part of a user control. It disposes its component container before the base control,
' and declares fields for an edited trait, two panel collections, per-panel data keyed by string,
' and a show-all flag.
Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class usrSimpleEditArea
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this sits in Finally, the base disposal still runs if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private pItem As GCA5Engine.GCATrait

    Private KnownPanels As Collection
    Private PanelOrder As Collection
    Private PanelData As Dictionary(Of String, SimpleEditPanelData)
    Private _ShowAllFields As Boolean

End Class
