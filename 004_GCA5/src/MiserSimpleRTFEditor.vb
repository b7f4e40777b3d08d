' A user control that wraps a RichTextBox with a toolbar for bold, italic, text color and font.
' Toolbar clicks call the Apply and Pick methods, which change the font or color of the current
' selection in rtfBox and then give it focus back. Selection changes flow back through
' RefreshFont, which updates the font label and the bold and italic check marks. CurrentFont and
' CurrentTextColor carry the last picked font and color between the pickers, the apply methods and
' the color bar painted on the split button. Every text change in the box is raised again as
' ContentsChanged.
Option Explicit On 

Public Class MiserSimpleRTFEditor
    Inherits System.Windows.Forms.UserControl

#Region "Designer stuff"
    ''' <summary>
    ''' Raised on every TextChanged of rtfBox, so it fires for typing and for RTF or Text
    ''' assignments alike.
    ''' </summary>
    Public Event ContentsChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Fallback shown when the selection has no single font, and the font the font dialog opens
    ''' with.
    ''' </summary>
    Private CurrentFont As Font
    ''' <summary>
    ''' Owned by this control: RefreshFont replaces it and disposes the previous one.
    ''' </summary>
    Private LabelFont As Font
    ''' <summary>
    ''' Painted as the bar on the color split button and applied by ApplyColor; it starts as red.
    ''' </summary>
    Private CurrentTextColor As Color = Color.Red

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("Shows the edit toolbar if TRUE, else the toolbar is hidden."), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.Bindable(True), _
     System.ComponentModel.SettingsBindable(True)> _
    Public Property ShowToolbar() As Boolean
        Get
            Return MyShowToolbar
        End Get
        Set(ByVal Value As Boolean)
            MyShowToolbar = Value
            ' The toolbar is shown or hidden at once, not on the next layout.
            FixToolbar()
        End Set
    End Property
    Private MyShowToolbar As Boolean = True

    <System.ComponentModel.Description("The RTF text being edited."), _
     System.ComponentModel.Category("Data"), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.Bindable(True), _
     System.ComponentModel.SettingsBindable(True)> _
     Public Property RTF() As String
        Get
            Return (rtfBox.Rtf)
        End Get
        Set(ByVal Value As String)
            ' RichTextBox throws when Value is not valid RTF, so such a string is loaded as plain
            ' text and any markup shows up literally.
            Try
                rtfBox.Rtf = Value
            Catch ex As Exception
                rtfBox.Text = Value
            End Try
        End Set
    End Property

    <System.ComponentModel.Description("The plain text version of the contents."), _
     System.ComponentModel.Category("Data"), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.Bindable(True), _
     System.ComponentModel.SettingsBindable(True)> _
    Public Overrides Property Text() As String
        Get
            ' Assigning to the property name sets the return value, so this returns the box's
            ' plain text.
            Text = rtfBox.Text
        End Get
        Set(ByVal Value As String)
            rtfBox.Text = Value
        End Set
    End Property

#End Region

  Private Sub toolBoldButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolBoldButton.Click
    ApplyBold()
  End Sub

  Private Sub toolItalicButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolItalicButton.Click
    ApplyItalic()
  End Sub

  Private Sub toolColorSplit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolColorSplit.Click
    'apply currently selected color
    ApplyColor()
  End Sub

  ''' <summary>
  ''' Opening the drop-down shows the color picker form rather than a menu.
  ''' </summary>
  Private Sub toolColorSplit_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolColorSplit.DropDownOpening
    'show the picker
    PickAndChangeColor()
  End Sub


  Private Sub toolColorSplit_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles toolColorSplit.Paint
    Dim g As Graphics = e.Graphics

    Dim myBrush As New SolidBrush(CurrentTextColor)
    Dim NonDropDownW As Integer = Me.toolColorSplit.DropDownButtonWidth
    Dim myHeight As Int32 = 4

    ' Centers a 16 by 4 bar in the part left of the arrow, at the bottom of a centered 16-pixel
    ' square: width 40, arrow 11, height 22 gives x = (40-11-16)\2 = 6 and y = 22-(22-16)\2-4 =
    ' 15.
    Dim myPoint As New Point(0 + ((toolColorSplit.Width - NonDropDownW - 16) \ 2), toolColorSplit.Height - ((toolColorSplit.Height - 16) \ 2) - myHeight)
    Dim myRect As New Rectangle(myPoint, New Size(16, myHeight))

    g.FillRectangle(myBrush, myRect)
    ' A new brush is made and freed on each paint, so color changes need no cleanup.
    myBrush.Dispose()

  End Sub

  Private Sub toolFontButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolFontButton.Click
    PickAndChangeFont()
  End Sub

  Private Sub toolFontLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolFontLabel.Click
    PickAndChangeFont()
  End Sub

  Private Sub rtfBox_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfBox.SelectionChanged
    ' SelectionFont is Nothing when the selection mixes fonts, so the label falls back to
    ' CurrentFont.
    If (rtfBox.SelectionFont Is Nothing) Then
      RefreshFont(CurrentFont)
    Else
      RefreshFont(rtfBox.SelectionFont)
    End If
  End Sub

  Private Sub rtfBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfBox.TextChanged
    RaiseEvent ContentsChanged(Me, New System.EventArgs)
  End Sub

  Sub New()
    MyBase.New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    CurrentFont = New System.Drawing.Font(MyBase.Font, Nothing)
    ' With no argument, RefreshFont shows CurrentFont.
    RefreshFont()

  End Sub

  Private Sub FixToolbar()
    If Me.MyShowToolbar Then
      Me.ToolBar.Show()
    Else
      Me.ToolBar.Hide()
    End If
  End Sub

  Private Sub RefreshFont(Optional ByVal ActiveFont As Font = Nothing)
    If (ActiveFont Is Nothing) Then ActiveFont = CurrentFont

    ' The size keeps up to two decimals: 9.75 gives "9.75pt Arial" and 12 gives "12pt Arial".
    Me.toolFontLabel.Text = Format$(ActiveFont.Size, "#0.##") & "pt " & ActiveFont.Name
    Dim oldLabelFont As Font = LabelFont
    ' The label previews the face at a fixed 10 points. The old font is disposed only after the
    ' label has the new one.
    LabelFont = New Font(ActiveFont.Name, 10)
    Me.toolFontLabel.Font = LabelFont
    If Not oldLabelFont Is Nothing Then oldLabelFont.Dispose()
    If (ActiveFont.Bold) Then
      Me.toolBoldButton.Checked = True
    Else
      Me.toolBoldButton.Checked = False
    End If

    If (ActiveFont.Italic) Then
      Me.toolItalicButton.Checked = True
    Else
      Me.toolItalicButton.Checked = False
    End If

  End Sub

  Private Sub PickAndChangeColor()
    'use a special form to select a color
    Dim dropPoint As New Point(Me.toolColorSplit.Bounds.Left, Me.toolColorSplit.Bounds.Bottom)
    ' Places the picker just below the split button in screen coordinates.
    Dim p As Point = Me.PointToScreen(dropPoint)

    Using CPic As New frmColorPicker
      CPic.Color = CurrentTextColor
      CPic.Font = MyBase.Font
      CPic.Location = p
      CPic.ShowDialog(frmMain)

      ' Cancel leaves both CurrentTextColor and the text unchanged.
      If CPic.Canceled Then Return

      CurrentTextColor = CPic.Color
      ApplyColor()
    End Using
  End Sub

  Private Sub PickAndChangeFont()
    'show the font dialog
    Dim fntDlg As New System.Windows.Forms.FontDialog
    fntDlg.ShowEffects = True               'user can change color, underline, italic from dialog
    fntDlg.FontMustExist = True             'font must exist or error is given (can't fail silently)
    fntDlg.Font = CurrentFont     'set the currently selected font to the dialog
    'set the minimum and maximum sizes to something that the user would want
    fntDlg.MaxSize = 99
    ' Sizes offered are limited to the 6 to 99 point range.
    fntDlg.MinSize = 6

    Try
      ' Any result other than Cancel is taken as a choice and applied to the selection.
      If (fntDlg.ShowDialog <> System.Windows.Forms.DialogResult.Cancel) Then
        'set the current font to what was selected
        Try
          CurrentFont = fntDlg.Font
        Catch ex As Exception
        End Try
        Me.rtfBox.SelectionFont = CurrentFont
      End If
    Catch ex As Exception
      ' If the dialog throws, the box's base font becomes current and is applied to the selection.
      CurrentFont = rtfBox.Font
      Me.rtfBox.SelectionFont = CurrentFont
    End Try
    fntDlg.Dispose()

    ' This runs on every path, so the label matches CurrentFont even after a cancel.
    RefreshFont()   'refresh the toolbar based on the new fonts
    rtfBox.Focus()
  End Sub

  Private Sub ApplyBold()
    With rtfBox

      ' A selection with mixed fonts is left alone, since there is no single style to toggle.
      If (Not .SelectionFont Is Nothing) Then
        ' Toggle the Bold style.
        Dim fntstl As System.Drawing.FontStyle
        Dim fnt As Font = .SelectionFont
        If .SelectionFont.Bold Then
          ' Subtracting is safe because this branch runs only when the flag is set. For example,
          ' Bold Or Italic (3) minus Bold (1) leaves Italic (2).
          fntstl = fnt.Style - System.Drawing.FontStyle.Bold
        Else
          fntstl = fnt.Style + System.Drawing.FontStyle.Bold
        End If
        ' The new font keeps the family and size, so only the style changes.
        .SelectionFont = New Font(fnt.FontFamily, fnt.Size, fntstl)

      End If
    End With
    rtfBox.Focus()
  End Sub

  Private Sub ApplyItalic()
    With rtfBox

      If Not .SelectionFont Is Nothing Then
        ' Toggle the Italic style.
        Dim fntstl As System.Drawing.FontStyle
        Dim fnt As Font = .SelectionFont
        If .SelectionFont.Italic Then
          ' Same toggle as in ApplyBold: the flag is subtracted only when present and added only
          ' when absent.
          fntstl = fnt.Style - System.Drawing.FontStyle.Italic
        Else
          fntstl = fnt.Style + System.Drawing.FontStyle.Italic
        End If
        .SelectionFont = New Font(fnt.FontFamily, fnt.Size, fntstl)

      End If
    End With

    rtfBox.Focus()

  End Sub

  Private Sub ApplyColor()
    With rtfBox
      ' With no text selected, this sets the color for text typed next at the caret.
      .SelectionColor = CurrentTextColor
    End With
    rtfBox.Focus()
  End Sub

  'other stuff
  Sub Clear()
    Me.rtfBox.Clear()
  End Sub

  Sub SelectAll()
    Me.rtfBox.SelectAll()
  End Sub

  ''' <summary>
  ''' Gives callers direct access to the inner box for anything the wrapper does not expose.
  ''' </summary>
  Function RichTextBox() As RichTextBox
    Return rtfBox
  End Function
End Class
