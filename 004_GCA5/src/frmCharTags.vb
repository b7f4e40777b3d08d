Imports GCA5Engine
''' <summary>
''' Edits the character's own tags (name and value, one row each): rows can be added, changed and
''' deleted. The character's tags are replaced on OK; Canceled is True otherwise.
''' </summary>
Public Class frmCharTags

    Private MyChar As GCACharacter
    Public Property Canceled As Boolean = True

    Public Property Character() As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            gridTags.Rows.Clear()
            If MyChar Is Nothing Then Exit Property
            For Each kvp As KeyValuePair(Of String, String) In MyChar.TagDictionary
                gridTags.Rows.Add(kvp.Key, kvp.Value)
            Next
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        gridTags.EndEdit()
        Dim newTags As New Dictionary(Of String, String)
        For Each row As DataGridViewRow In gridTags.Rows
            If row.IsNewRow Then Continue For
            ' Tag names are kept lower case and trimmed, as the engine reads them; a blank name is dropped.
            Dim tagName As String = CStr(If(row.Cells(0).Value, "")).Trim.ToLower
            If tagName = "" Then Continue For
            newTags(tagName) = CStr(If(row.Cells(1).Value, ""))
        Next
        MyChar.SetNewTagDictionary(newTags)
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
