Imports GCA5Engine
''' <summary>
''' Edits the messages the character carries (caption and text, one row each): rows can be added,
''' changed and deleted. The character's Messages are replaced on OK; Canceled is True otherwise.
''' </summary>
Public Class frmCharMessages

    Private MyChar As GCACharacter
    Public Property Canceled As Boolean = True

    Public Property Character() As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            gridMessages.Rows.Clear()
            If MyChar Is Nothing Then Exit Property
            For Each m As Message In MyChar.Messages
                gridMessages.Rows.Add(m.Caption, m.Text)
            Next
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        gridMessages.EndEdit()
        Dim newMessages As New Collection
        For Each row As DataGridViewRow In gridMessages.Rows
            If row.IsNewRow Then Continue For
            Dim m As New Message With {.Caption = CStr(If(row.Cells(0).Value, "")), .Text = CStr(If(row.Cells(1).Value, ""))}
            If m.Caption = "" AndAlso m.Text = "" Then Continue For
            If Not newMessages.Contains(m.CollectionKey) Then newMessages.Add(m, m.CollectionKey)
        Next
        MyChar.Messages = newMessages
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
