Imports GCA5Engine
''' <summary>
''' Finds traits by name: every library trait and every trait of the character whose name holds
''' the text typed (case ignored) is listed with its type and where it was found.
''' </summary>
Public Class frmSearch

    Private MyChar As GCACharacter
    Public Property Canceled As Boolean = True

    Public Property Character() As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
        End Set
    End Property

    ''' <summary>Lists the library's and the character's traits whose full name contains Text.</summary>
    Public Sub FindTraits(ByVal Text As String)
        lstResults.BeginUpdate()
        lstResults.Items.Clear()
        Dim wanted As String = Text.Trim.ToLower
        If wanted <> "" AndAlso MyChar IsNot Nothing Then
            For Each t As GCATrait In MyChar.Items
                If t.FullNameTL.ToLower.Contains(wanted) Then lstResults.Items.Add("Character: " & ReturnListPrefix(t.ItemType) & ":" & t.FullNameTL)
            Next
            Dim libItems As SortedSystemTraitCollection = MyChar.Library.Items
            For i As Integer = 1 To libItems.Count
                Dim s As SystemTrait = libItems.Item(i)
                If s.FullNameTL.ToLower.Contains(wanted) Then lstResults.Items.Add("Library: " & ReturnListPrefix(s.ItemType) & ":" & s.FullNameTL)
            Next
        End If
        lstResults.EndUpdate()
        lblCount.Text = lstResults.Items.Count & " found"
        Canceled = False
    End Sub

    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFind.Click
        FindTraits(txtFind.Text)
    End Sub
End Class
