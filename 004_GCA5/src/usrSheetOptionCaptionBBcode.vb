' Shows a sheet option's prompt in lblPrompt after removing a leading BBcode marker. The display
' format's lead and follow spacing are held as the control's top and bottom Padding. Assigning
' SheetOption sets colors, border, padding and text, then SetHeight makes the control as tall as
' the label plus that padding. A size change of pnlBackground or a font change runs SetHeight
' again.
Option Strict On
Option Explicit On

Public Class usrSheetOptionCaptionBBcode
    Implements Interfaces.ISheetOptionControl
    Private MyOption As New GCA5Engine.SheetOption
    Private PromptText As String = ""

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim sf As New StringFormat
        sf = StringFormat.GenericDefault
        ' FitBlackBox is added to the generic default flags so glyphs may overhang the layout box
        ' instead of being clipped.
        sf.FormatFlags = CType(sf.FormatFlags + StringFormatFlags.FitBlackBox, StringFormatFlags)
        lblPrompt.StringFormat = sf
    End Sub

    Public Event ValueChanged(ByVal sender As Interfaces.ISheetOptionControl) Implements Interfaces.ISheetOptionControl.ValueChanged

    Public Property SheetOption() As GCA5Engine.SheetOption Implements Interfaces.ISheetOptionControl.SheetOption
        Get
            Return MyOption
        End Get
        Set(value As GCA5Engine.SheetOption)
            MyOption = value
            Me.UpdateDisplay()
        End Set
    End Property

    Private Sub RefreshDisplay()
        lblPrompt.Text = PromptText
        Me.Refresh()

    End Sub

    Private Sub UpdateDisplay()
        Me.ForeColor = MyOption.DisplayFormat.ForeColor
        Me.BackColor = MyOption.DisplayFormat.BackColor
        Me.BorderStyle = MyOption.DisplayFormat.BorderStyle
        Me.Padding = New Padding(0, MyOption.DisplayFormat.CaptionLeadSpace, 0, MyOption.DisplayFormat.CaptionFollowSpace)
        PromptText = MyOption.UserPrompt
        ' Markers are matched case-insensitively. Mid is 1-based, so Mid(…,5) drops the 4
        ' characters of "[bb]" and Mid(…,9) drops the 8 of "[bbcode]". Both checks run in turn, so
        ' "[bb][bbcode]Text" ends as "Text".
        If PromptText.ToLower.StartsWith("[bb]") Then
            PromptText = Mid(PromptText, 5)
        End If
        If PromptText.ToLower.StartsWith("[bbcode]") Then
            PromptText = Mid(PromptText, 9)
        End If
        SetHeight()
    End Sub

    Private Sub SetHeight()
        RefreshDisplay()
        ' lblPrompt.Height is read after RefreshDisplay sets the text, so any height the label
        ' takes from its new text is included; Padding.Vertical adds the lead and follow space.
        Me.ClientSize = New Size((ClientSize.Width), lblPrompt.Height + Me.Padding.Vertical)
    End Sub

    Private Sub pnlBackground_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBackground.SizeChanged
        SetHeight()
    End Sub

    Private Sub usrSheetOptionCaption_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        pnlBackground.BackColor = Me.BackColor
        lblPrompt.BackColor = Me.BackColor
    End Sub

    Private Sub usrSheetOptionCaption_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged
        pnlBackground.ForeColor = Me.ForeColor
        lblPrompt.ForeColor = Me.ForeColor
        lblPrompt.Refresh()
    End Sub

    Private Sub usrSheetOptionCaption_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        lblPrompt.Font = Me.Font
        SetHeight()
    End Sub
End Class
