Imports GCA5Engine
''' <summary>
''' Asks for a new tag: its name (typed, or picked from the reference list of known tags, whose
''' description is shown) and its value. A name that the item already has is refused.
''' </summary>
Public Class frmAddTag
    Inherits Form

    Public Property Canceled As Boolean = True
    Public Property ExistingTags As Dictionary(Of String, String)

    Friend WithEvents lblName As New Label With {.Text = "Tag name", .AutoSize = True, .Location = New Point(8, 10)}
    Friend WithEvents cboName As New ComboBox With {.Location = New Point(90, 6), .Width = 260, .AutoCompleteMode = AutoCompleteMode.SuggestAppend, .AutoCompleteSource = AutoCompleteSource.ListItems}
    Friend WithEvents lblValue As New Label With {.Text = "Value", .AutoSize = True, .Location = New Point(8, 40)}
    Friend WithEvents txtValue As New TextBox With {.Location = New Point(90, 36), .Width = 260}
    Friend WithEvents lblHelp As New Label With {.Location = New Point(8, 66), .Size = New Size(342, 60)}
    Friend WithEvents btnOK As New Button With {.Text = "&OK", .Location = New Point(194, 132)}
    Friend WithEvents btnCancel As New Button With {.Text = "&Cancel", .Location = New Point(275, 132), .DialogResult = DialogResult.Cancel}

    Private MyReference As SortedTagRefCollection

    Public Sub New()
        Me.Text = "Add Tag"
        Me.ClientSize = New Size(360, 166)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.Controls.AddRange(New Control() {lblName, cboName, lblValue, txtValue, lblHelp, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Public Property TagReference() As SortedTagRefCollection
        Get
            Return MyReference
        End Get
        Set(ByVal value As SortedTagRefCollection)
            MyReference = value
            cboName.Items.Clear()
            If MyReference Is Nothing Then Exit Property
            For i As Integer = 1 To MyReference.Count
                cboName.Items.Add(MyReference.Item(i).Name)
            Next
        End Set
    End Property

    Public ReadOnly Property TagName() As String
        Get
            Return cboName.Text
        End Get
    End Property

    Public ReadOnly Property TagValue() As String
        Get
            Return txtValue.Text
        End Get
    End Property

    Private Sub cboName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboName.TextChanged, cboName.SelectedIndexChanged
        lblHelp.Text = ""
        If MyReference Is Nothing Then Exit Sub
        For i As Integer = 1 To MyReference.Count
            If MyReference.Item(i).Name.ToLower = cboName.Text.Trim.ToLower Then lblHelp.Text = MyReference.Item(i).Description
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim newName As String = cboName.Text.Trim.ToLower
        If ExistingTags IsNot Nothing AndAlso ExistingTags.ContainsKey(newName) Then
            MsgBox("This item already has a tag named '" & newName & "'. Edit that tag instead.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Canceled = False
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Hide()
    End Sub
End Class
