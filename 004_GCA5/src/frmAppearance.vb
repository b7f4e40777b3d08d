Imports GCA5Engine
''' <summary>
''' Edits the character's appearance: height, weight, age and a description. The values are written
''' to the character on OK; Canceled is True otherwise.
''' </summary>
Public Class frmAppearance

    Private MyChar As GCACharacter
    Public Property Canceled As Boolean = True

    Public Property Character() As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            If MyChar Is Nothing Then Exit Property
            Me.Text = "Appearance - " & MyChar.Name
            txtHeight.Text = MyChar.Height
            txtWeight.Text = MyChar.Weight
            txtAge.Text = MyChar.Age
            txtAppearance.Text = MyChar.Appearance
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        MyChar.Height = txtHeight.Text
        MyChar.Weight = txtWeight.Text
        MyChar.Age = txtAge.Text
        MyChar.Appearance = txtAppearance.Text
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
