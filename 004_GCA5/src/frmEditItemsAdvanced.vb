Imports GCA5Engine
''' <summary>
''' The advanced editor: one page per item (trait or modifier) with all its tags in a
''' usrAdvancedEditGrid, where tags are edited, added and removed directly on the item. CurTab is
''' the page shown first and the one shown last; Canceled is False when closed with Done.
''' </summary>
Public Class frmEditItemsAdvanced

    Private MyItems As Collection
    Public Property Canceled As Boolean = True

    Public Property CurTab() As Integer
        Get
            Return MyCurTab
        End Get
        Set(ByVal value As Integer)
            MyCurTab = value
            If value >= 0 AndAlso value < tabItems.TabPages.Count Then tabItems.SelectedIndex = value
        End Set
    End Property
    Private MyCurTab As Integer = 0

    ''' <summary>The items (ITaggedObject: traits or modifiers) to edit.</summary>
    Public Property Items() As Collection
        Get
            Return MyItems
        End Get
        Set(ByVal value As Collection)
            MyItems = value
            tabItems.TabPages.Clear()
            If MyItems Is Nothing Then Exit Property
            For Each itm As Object In MyItems
                Dim page As New TabPage(CStr(itm.FullNameTL))
                Dim grid As New usrAdvancedEditGrid With {.Dock = DockStyle.Fill}
                page.Controls.Add(grid)
                tabItems.TabPages.Add(page)
                grid.EditItem = CType(itm, ITaggedObject)
            Next
            CurTab = MyCurTab
        End Set
    End Property

    Private Sub tabItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabItems.SelectedIndexChanged
        MyCurTab = tabItems.SelectedIndex
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Canceled = False
        Me.Hide()
    End Sub
End Class
