Imports GCA5Engine
''' <summary>
''' Applies a randomized template of the current character's library: the template is added with
''' every choice it asks for made at random (the character is flagged RANDOMIZING while it is
''' added). With CreateNew, the given number of new characters is made first, each getting the
''' template; otherwise the template goes to the current character.
''' </summary>
Public Class frmRandomChar

    Public Property CreateNew As Boolean = False
    Public Property Canceled As Boolean = True

    Private Class TemplateLine
        Public ReadOnly Trait As SystemTrait
        Public Sub New(ByVal t As SystemTrait)
            Trait = t
        End Sub
        Public Overrides Function ToString() As String
            Return Trait.FullNameTL
        End Function
    End Class

    Private Sub frmRandomChar_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        pnlCount.Visible = CreateNew
        Dim chr As GCACharacter = My.Forms.frmMain.Sys.CurChar
        If chr Is Nothing Then Exit Sub
        Dim libItems As SortedSystemTraitCollection = chr.Library.Items
        For i As Integer = 1 To libItems.Count
            If libItems.Item(i).ItemType = TraitTypes.Templates Then lstTemplates.Items.Add(New TemplateLine(libItems.Item(i)))
        Next
        If lstTemplates.Items.Count > 0 Then lstTemplates.SelectedIndex = 0
    End Sub

    ''' <summary>Adds the template to the character with every choice made at random.</summary>
    Private Shared Sub ApplyTemplate(ByVal chr As GCACharacter, ByVal Template As SystemTrait)
        chr.Flags = chr.Flags Or GCACHARACTER_FLAGS.RANDOMIZING
        Try
            chr.AddItemFromSystem(Template.CollectionKey, "")
        Finally
            chr.Flags = chr.Flags And Not GCACHARACTER_FLAGS.RANDOMIZING
        End Try
        chr.Calculate()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim line As TemplateLine = TryCast(lstTemplates.SelectedItem, TemplateLine)
        If line Is Nothing Then
            MsgBox("Please select a template.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim main As frmMain = My.Forms.frmMain
        Me.Cursor = Cursors.WaitCursor
        If CreateNew Then
            Dim libraryFile As String = main.Sys.CurChar.Library.LibraryFile
            For i As Integer = 1 To CInt(numCount.Value)
                If main.CharacterNew(libraryFile) > 0 Then ApplyTemplate(main.Sys.CurChar, line.Trait)
            Next
        Else
            ApplyTemplate(main.Sys.CurChar, line.Trait)
        End If
        Me.Cursor = Cursors.Default
        Canceled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Canceled = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
