' Edits a character's description and notes as rich text in two tabbed RichTextBox controls. The
' character's strings are copied into the boxes when the Character property is set, and copied
' back only when OK is clicked. ActiveRTF names the box that the toolstrip formats; load, tab
' changes and focus changes keep it current, and CheckButtons mirrors the selection's font onto
' the toolstrip. Window placement is restored from and saved to frmMain's window settings, except
' in tablet mode, where the form copies the main window's bounds.
Imports GCA5Engine

Public Class frmNotes

    ''' <summary>
    ''' Target of every formatting handler; load sets it to rtfDescription, then tab changes and box
    ''' focus move it.
    ''' </summary>
    Dim ActiveRTF As RichTextBox

    ''' <summary>
    ''' Starts True and only OK sets it False, so a caller can tell after the form hides whether the
    ''' edits were kept.
    ''' </summary>
    Public Property Canceled As Boolean = True

    Dim MyCharacter As GCACharacter

    ''' <summary>
    ''' Setting this reloads both boxes from the character, which replaces any text already in them.
    ''' </summary>
    Public Property Character As GCACharacter
        Get
            Return MyCharacter
        End Get
        Set(ByVal Value As GCACharacter)
            MyCharacter = Value
            SetTextBoxes()
        End Set
    End Property

    ''' <summary>
    ''' Tab 1 holds the notes and tab 0 the description; a real index change also retargets
    ''' ActiveRTF through SelectedIndexChanged.
    ''' </summary>
    Public WriteOnly Property ShowNotes As Boolean
        Set(ByVal Value As Boolean)
            If Value Then
                tabSections.SelectedIndex = 1
            Else
                tabSections.SelectedIndex = 0
            End If
        End Set
    End Property
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Rtf markup is stored rather than Text so that formatting survives; SetTextBoxes reads
        ' these same strings back.
        MyCharacter.Notes = rtfNotes.Rtf
        MyCharacter.Description = rtfDescription.Rtf

        Canceled = False
        ' Hiding instead of closing keeps the instance and its state for the caller.
        Me.Hide()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The boxes keep their edits, but nothing is copied to the character.
        Me.Hide()
    End Sub

#Region "Location and State"
    Private Sub frmNotes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In tablet mode the form lies exactly over the main window, and saved placement is
        ' ignored.
        If frmMain.DisplayConfig.InTabletMode Then
            Me.WindowState = FormWindowState.Normal
            Me.Location = frmMain.Location
            Me.Size = frmMain.Size
        Else
            Dim NotesSize As Size = frmMain.WindowsConfig.NotesSize
            ' A saved size is applied only when both dimensions are positive, so an unset zero
            ' size keeps the designer's default bounds.
            If NotesSize.Width > 0 AndAlso frmMain.WindowsConfig.NotesSize.Height > 0 Then
                Me.Location = frmMain.WindowsConfig.NotesLocation
                Me.Size = frmMain.WindowsConfig.NotesSize
            End If
            Me.WindowState = frmMain.WindowsConfig.NotesState
        End If
        ActiveRTF = rtfDescription
    End Sub

    Private Sub frmNotes_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Tablet mode skips saving so the borrowed main-window bounds never overwrite the stored
        ' placement.
        If frmMain.DisplayConfig.InTabletMode Then
            Exit Sub
        End If

        frmMain.WindowsConfig.NotesState = Me.WindowState
        ' The state is always saved, but bounds are saved only in Normal state, because minimized
        ' or maximized bounds are not the ones to restore.
        If Me.WindowState = FormWindowState.Normal Then
            frmMain.WindowsConfig.NotesLocation = Me.Location
            frmMain.WindowsConfig.NotesSize = Me.Size
        End If

    End Sub
#End Region

#Region "Toolstrip"

    Private Sub tabSections_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSections.FontChanged
        rtfDescription.Dock = DockStyle.Fill
        rtfNotes.Dock = DockStyle.Fill
    End Sub

    Private Sub tabSections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSections.SelectedIndexChanged
        ' Any index other than 0 or 1 leaves ActiveRTF unchanged.
        Select Case tabSections.SelectedIndex
            Case 0
                ActiveRTF = rtfDescription
            Case 1
                ActiveRTF = rtfNotes
        End Select
    End Sub

    Private Sub rtfDescription_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtfDescription.SelectionChanged, rtfNotes.SelectionChanged
        Dim myRTF As RichTextBox = CType(sender, RichTextBox)
        CheckButtons()
        ' Style buttons work only on a non-empty selection, so they are disabled at a bare caret.
        If myRTF.SelectionLength > 0 Then
            toolbitBold.Enabled = True
            toolbitItalic.Enabled = True
            toolbitUnderline.Enabled = True
            toolbitStrikethru.Enabled = True
        Else
            toolbitBold.Enabled = False
            toolbitItalic.Enabled = False
            toolbitUnderline.Enabled = False
            toolbitStrikethru.Enabled = False
        End If
    End Sub

    Private Sub toolstripBold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitBold.Click
        ' SelectionFont is Nothing when the selection mixes fonts; the toggle is then skipped.
        If ActiveRTF.SelectionFont Is Nothing Then Exit Sub
        ' Xor flips only the bold bit. For example, Bold+Italic becomes Italic, and Italic becomes
        ' Bold+Italic. The whole selection takes the first font's name and size.
        ActiveRTF.SelectionFont = New Font(ActiveRTF.SelectionFont.Name, _
                                                ActiveRTF.SelectionFont.Size, _
                                                ActiveRTF.SelectionFont.Style Xor FontStyle.Bold)
        CheckButtons()
    End Sub

    Private Sub toolstripItalic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitItalic.Click
        If ActiveRTF.SelectionFont Is Nothing Then Exit Sub
        ActiveRTF.SelectionFont = New Font(ActiveRTF.SelectionFont.Name, _
                                                ActiveRTF.SelectionFont.Size, _
                                                ActiveRTF.SelectionFont.Style Xor FontStyle.Italic)
        CheckButtons()
    End Sub

    Private Sub toolstripUnderline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitUnderline.Click
        If ActiveRTF.SelectionFont Is Nothing Then Exit Sub
        ActiveRTF.SelectionFont = New Font(ActiveRTF.SelectionFont.Name, _
                                                ActiveRTF.SelectionFont.Size, _
                                                ActiveRTF.SelectionFont.Style Xor FontStyle.Underline)
        CheckButtons()
    End Sub

    Private Sub toolstripStrikethru_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbitStrikethru.Click
        If ActiveRTF.SelectionFont Is Nothing Then Exit Sub
        ActiveRTF.SelectionFont = New Font(ActiveRTF.SelectionFont.Name, _
                                                ActiveRTF.SelectionFont.Size, _
                                                ActiveRTF.SelectionFont.Style Xor FontStyle.Strikeout)
        CheckButtons()
    End Sub

    Private Sub toolbitFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles toolbitFont.Click, toolbitCurrentFont.Click
        Dim FontDialog As New Windows.Forms.FontDialog
        FontDialog.ShowEffects = True
        FontDialog.ShowColor = True
        FontDialog.FontMustExist = True
        FontDialog.AllowScriptChange = False
        FontDialog.AllowVectorFonts = False
        FontDialog.AllowSimulations = False

        ' Pre-fills the dialog from the current selection, which may be a mixed selection with no
        ' single font.
        FontDialog.Font = ActiveRTF.SelectionFont
        FontDialog.Color = ActiveRTF.SelectionColor

        Dim Result As DialogResult

        ' ShowDialog can throw for listed fonts it cannot return; the catch reports this and
        ' leaves the selection unchanged.
        Try
            Result = FontDialog.ShowDialog(frmMain)
            If Result = Windows.Forms.DialogResult.OK Then
                ActiveRTF.SelectionFont = FontDialog.Font
                ActiveRTF.SelectionColor = FontDialog.Color
                toolbitCurrentFont.Text = FontDialog.Font.Name
            End If
        Catch ex As Exception
            Notify("The font selection dialog is a standard Microsoft dialog. Unfortunately, Microsoft has seen fit to display, and allow you to choose, fonts that do not actually satisify the dialog's own requirements. Therefore, some fonts, such as the one you just chose, are not actually capable of being returned to the requesting program. As a result, it's not possible to know what font you just chose. The font for was not changed..", Priority.Big)
        End Try

    End Sub

    Private Sub toolbitFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles toolbitFontSize.SelectedIndexChanged
        Dim Size As Single
        Dim OldFont As Font = ActiveRTF.SelectionFont
        If OldFont Is Nothing Then Exit Sub
        ' Only sizes from 6 to 96 points apply. For example, a chosen 120 is ignored and the
        ' selection keeps its old size.
        Size = CSng(toolbitFontSize.SelectedItem)
        If Size >= 6 AndAlso Size <= 96 Then
            ActiveRTF.SelectionFont = New Font(OldFont.Name, Size, OldFont.Style)
        End If
    End Sub

    Private Sub CheckButtons()
        Try
            ' For a mixed-font selection SelectionFont is Nothing and this throws; the empty catch
            ' leaves every control from this line down at its previous value.
            toolbitCurrentFont.Text = ActiveRTF.SelectionFont.Name
            toolbitFontSize.Text = CStr(ActiveRTF.SelectionFont.SizeInPoints)
            toolbitBold.Checked = ActiveRTF.SelectionFont.Bold
            toolbitItalic.Checked = ActiveRTF.SelectionFont.Italic
            toolbitUnderline.Checked = ActiveRTF.SelectionFont.Underline
            toolbitStrikethru.Checked = ActiveRTF.SelectionFont.Strikeout
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub SetTextBoxes()
        ' Both fields hold RTF markup as written by btnOK_Click.
        Dim RTF As String = MyCharacter.Notes
        Dim Description As String = MyCharacter.Description

        Try
            ' Text that is not valid RTF makes this throw, so the fallback shows it as plain text;
            ' the next OK then saves it as RTF.
            rtfDescription.Rtf = Description
        Catch ex As Exception
            rtfDescription.Text = Description
        End Try

        Try
            rtfNotes.Rtf = RTF
        Catch ex As Exception
            rtfNotes.Text = RTF
        End Try

    End Sub

    Private Sub rtfDescription_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtfDescription.Enter, rtfNotes.Enter
        ' Clicking into a box makes it the formatting target even when the tab index has not
        ' changed.
        ActiveRTF = CType(sender, RichTextBox)
    End Sub
End Class
