Imports GCA5Engine
''' <summary>
''' Edits a trait's attack modes: one page per mode, each with the mode's tags in a
''' usrAdvancedEditGrid, edited directly on the mode. Canceled is False when closed with Done, and
''' the caller then recalculates the trait.
''' </summary>
Public Class frmEditModes

    Private MyItem As GCATrait
    Public Property Canceled As Boolean = True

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
