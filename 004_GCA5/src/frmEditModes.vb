Imports GCA5Engine
''' <summary>
''' Edits a trait's attack modes: one page per mode, each with the mode's tags in a
''' usrAdvancedEditGrid, edited directly on the mode. Canceled is False when closed with Done, and
''' the caller then recalculates the trait.
''' </summary>
Public Class frmEditModes
    Inherits Form

    Private MyItem As GCATrait
    Public Property Canceled As Boolean = True

    Friend WithEvents tabModes As New TabControl With {.Dock = DockStyle.Fill}
    Friend WithEvents lblNoModes As New Label With {.Dock = DockStyle.Fill, .Text = "This trait has no modes.", .TextAlign = ContentAlignment.MiddleCenter, .Visible = False}
    Friend WithEvents pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    Friend WithEvents btnCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel}
    Friend WithEvents btnOK As New Button With {.Text = "&Done"}

    Public Sub New()
        Me.Text = "Edit Modes"
        Me.ClientSize = New Size(560, 440)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        Me.Controls.Add(tabModes)
        Me.Controls.Add(lblNoModes)
        Me.Controls.Add(pnlButtons)
        Me.CancelButton = btnCancel
    End Sub

    Public Property Item() As GCATrait
        Get
            Return MyItem
        End Get
        Set(ByVal value As GCATrait)
            MyItem = value
            tabModes.TabPages.Clear()
            If MyItem Is Nothing Then Exit Property
            Me.Text = "Edit Modes - " & MyItem.FullNameTL
            For i As Integer = 1 To MyItem.Modes.Count
                Dim m As Mode = MyItem.Modes.Mode(i)
                Dim page As New TabPage(If(m.Name = "", "Mode " & i, m.Name))
                Dim grid As New usrAdvancedEditGrid With {.Dock = DockStyle.Fill}
                page.Controls.Add(grid)
                tabModes.TabPages.Add(page)
                grid.EditItem = m
            Next
            lblNoModes.Visible = tabModes.TabPages.Count = 0
            tabModes.Visible = Not lblNoModes.Visible
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Hide()
    End Sub
End Class
