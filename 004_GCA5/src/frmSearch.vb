Imports GCA5Engine
''' <summary>
''' Finds traits by name: every library trait and every trait of the character whose name holds
''' the text typed (case ignored) is listed with its type and where it was found.
''' </summary>
Public Class frmSearch
    Inherits Form

    Private MyChar As GCACharacter
    Public Property Canceled As Boolean = True

    Friend WithEvents pnlSearch As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    Friend WithEvents txtFind As New TextBox With {.Width = 260}
    Friend WithEvents btnFind As New Button With {.Text = "&Find"}
    Friend WithEvents lstResults As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Friend WithEvents lblCount As New Label With {.Dock = DockStyle.Bottom, .Height = 22}
    Friend WithEvents btnClose As New Button With {.Text = "&Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.Text = "Find Traits"
        Me.ClientSize = New Size(440, 400)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        pnlSearch.Controls.AddRange(New Control() {txtFind, btnFind})
        Me.Controls.Add(lstResults)
        Me.Controls.Add(pnlSearch)
        Me.Controls.Add(lblCount)
        Me.Controls.Add(btnClose)
        Me.AcceptButton = btnFind
        Me.CancelButton = btnClose
    End Sub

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
