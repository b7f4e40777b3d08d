Imports GCA5Engine
''' <summary>
''' The current character's recycle bin: lists the traits deleted from it and restores the checked
''' ones (GCACharacter.RestoreDeletionCopy). Canceled is False once something was restored.
''' </summary>
Public Class frmRecycleBin

    Private MyChar As GCACharacter
    Public Property Canceled As Boolean = True

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyChar = My.Forms.frmMain.Sys.CurChar
        FillList()
    End Sub

    Private Class DeletedLine
        Public ReadOnly Trait As GCATrait
        Public Sub New(ByVal t As GCATrait)
            Trait = t
        End Sub
        Public Overrides Function ToString() As String
            Return modHelperFunctions.ReturnListPrefix(Trait.ItemType) & ":" & Trait.FullNameTL
        End Function
    End Class

    Private Sub FillList()
        lstDeleted.Items.Clear()
        If MyChar Is Nothing Then Exit Sub
        For Each t As GCATrait In MyChar.DeletedItems
            lstDeleted.Items.Add(New DeletedLine(t))
        Next
    End Sub

    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRestore.Click
        If lstDeleted.CheckedItems.Count = 0 Then Exit Sub
        Dim restore As New List(Of GCATrait)
        For Each d As DeletedLine In lstDeleted.CheckedItems
            restore.Add(d.Trait)
        Next
        For Each t As GCATrait In restore
            MyChar.RestoreDeletionCopy(t)
        Next
        Canceled = False
        FillList()
    End Sub
End Class
