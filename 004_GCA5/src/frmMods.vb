Imports GCA5Engine
''' <summary>
''' Edits the modifiers of one or more traits: one page per trait, each holding the library's
''' modifiers and the trait's applied ones (usrClassicModLists), with the trait's cost shown below.
''' Modifiers are added and removed on the trait as the user works; Canceled tells whether the
''' dialog was closed with Done.
''' </summary>
Public Class frmMods

    Private MyItems As Collection
    Public Property Canceled As Boolean = True

    ''' <summary>The traits (GCATrait) whose modifiers are edited.</summary>
    Public Property Items() As Collection
        Get
            Return MyItems
        End Get
        Set(ByVal value As Collection)
            MyItems = value
            tabItems.TabPages.Clear()
            If MyItems Is Nothing Then Exit Property
            For Each itm As GCATrait In MyItems
                ' Sized now: Mono leaves a page 200x100 until the dialog shows, too short for the
                ' applied list to select the trait's new modifiers as it fills.
                Dim page As New TabPage(itm.FullNameTL) With {.Tag = itm, .Size = tabItems.DisplayRectangle.Size}
                Dim lists As New usrClassicModLists With {.Dock = DockStyle.Fill}
                page.Controls.Add(lists)
                tabItems.TabPages.Add(page)
                lists.Character = itm.Owner
                lists.Owner = itm
                AddHandler lists.ItemsSelected, AddressOf Lists_Changed
                AddHandler lists.Leave, AddressOf Lists_Changed
            Next
            ShowCost()
        End Set
    End Property

    Private Sub ShowCost()
        If tabItems.SelectedTab Is Nothing Then
            lblCost.Text = ""
        Else
            Dim itm As GCATrait = DirectCast(tabItems.SelectedTab.Tag, GCATrait)
            lblCost.Text = itm.FullNameTL & ": " & itm.TagItem("points") & " points"
        End If
    End Sub

    Private Sub Lists_Changed(ByVal sender As Object, ByVal e As EventArgs)
        ShowCost()
    End Sub

    Private Sub Lists_Changed(ByVal sender As Object)
        ShowCost()
    End Sub

    Private Sub tabItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabItems.SelectedIndexChanged
        ShowCost()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frmMods_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        btnOK.Left = pnlBottom.ClientSize.Width - btnOK.Width - 8
    End Sub
End Class
