Imports GCA5Engine
''' <summary>
''' Asks for a new tag: its name (typed, or picked from the reference list of known tags, whose
''' description is shown) and its value. A name that the item already has is refused.
''' </summary>
Public Class frmAddTag

    ''' <summary>
    ''' Starts True, so closing the form any other way counts as a cancel. Only OK with a new name
    ''' sets it to False.
    ''' </summary>
    Public Property Canceled As Boolean = True
    ''' <summary>
    ''' btnOK_Click trims and lowercases the name before looking it up, so keys must be lowercase to
    ''' be found unless the dictionary ignores case.
    ''' </summary>
    Public Property ExistingTags As Dictionary(Of String, String)

    Private MyReference As SortedTagRefCollection

    Public Property TagReference() As SortedTagRefCollection
        Get
            Return MyReference
        End Get
        Set(ByVal value As SortedTagRefCollection)
            MyReference = value
            cboName.Items.Clear()
            If MyReference Is Nothing Then Exit Property
            ' The reference collection is indexed from 1.
            For i As Integer = 1 To MyReference.Count
                cboName.Items.Add(MyReference.Item(i).Name)
            Next
        End Set
    End Property

    Public ReadOnly Property TagName() As String
        Get
            ' Returns the raw text, which is neither trimmed nor lowercased as it is for the
            ' duplicate check.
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
            ' There is no Exit For, so when several names match without regard to case, the
            ' description of the last one is shown.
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
        ' Hide, not Close, so the caller can still read TagName, TagValue and Canceled.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.Hide()
    End Sub
End Class
