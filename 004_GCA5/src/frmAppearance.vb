Imports GCA5Engine
''' <summary>
''' Edits the character's appearance: height, weight, age and a description. The values are written
''' to the character on OK; Canceled is True otherwise.
''' </summary>
Public Class frmAppearance
    Inherits Form

    Private MyChar As GCACharacter
    Public Property Canceled As Boolean = True

    Friend WithEvents tblFields As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 4, .Padding = New Padding(6)}
    Friend WithEvents txtHeight As New TextBox With {.Dock = DockStyle.Fill}
    Friend WithEvents txtWeight As New TextBox With {.Dock = DockStyle.Fill}
    Friend WithEvents txtAge As New TextBox With {.Dock = DockStyle.Fill}
    Friend WithEvents txtAppearance As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend WithEvents pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    Friend WithEvents btnCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel}
    Friend WithEvents btnOK As New Button With {.Text = "&OK"}

    Public Sub New()
        Me.Text = "Appearance"
        Me.ClientSize = New Size(420, 300)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        tblFields.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        tblFields.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        For i As Integer = 0 To 2
            tblFields.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Next
        tblFields.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        Dim captions As String() = {"Height", "Weight", "Age", "Appearance"}
        Dim boxes As Control() = {txtHeight, txtWeight, txtAge, txtAppearance}
        For i As Integer = 0 To 3
            tblFields.Controls.Add(New Label With {.Text = captions(i), .AutoSize = True, .Anchor = AnchorStyles.Left Or AnchorStyles.Top, .Margin = New Padding(3, 6, 3, 3)}, 0, i)
            tblFields.Controls.Add(boxes(i), 1, i)
        Next
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        Me.Controls.Add(tblFields)
        Me.Controls.Add(pnlButtons)
        Me.CancelButton = btnCancel
    End Sub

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
