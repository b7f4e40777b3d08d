''' <summary>
''' Handles clicks on the add and filter-clear buttons through handlers with empty bodies, and
''' declares a private collection field.
''' </summary>
Public Class usrFilterBuilder
    Private MyFilters As Collection
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

    End Sub

    Private Sub btnFilterClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilterClear.Click

    End Sub
End Class
