' Displays one melee mode of a weapon as a single row of text columns, aligned under the designer
' labels, with an optional damage-basis combo box and a bulleted notes label below it.
' AdjustLayout does all the work: it fills the column arrays from the Mode, measures text heights,
' places the combo and notes label, and sets the control's own Width and Height. The Paint handler
' only draws what those arrays already hold, so AdjustLayout must run before painting. The three
' backed property setters, Load, Resize, FontChanged and Rebuild all call AdjustLayout. Combo
' edits write pDamageBasedOn directly and raise ValuesChanged.
Imports GCA5Engine

Public Class usrWeaponModeLineMelee

#Region " Public Events "

  Public Event ValuesChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region " Private Variables "

  Private maxWidth As Integer = 0
  Private LineHeight As Integer = 0
  Private maxLineHeight As Single = 0.0F
  Private tf As New StringFormat
  ''' <summary>
  ''' Extra height of the combo row, including its top and bottom margins; stays zero while the
  ''' combo is hidden.
  ''' </summary>
  Private BasedOnHeights As Integer = 0
  ''' <summary>
  ''' NumCols is the highest array index, not a count: the value 4 gives indices 0 to 4 for mode,
  ''' damage, reach, level and ST, and 5 adds the break column.
  ''' </summary>
  Private NumCols As Integer = 4
  Private ColValues(NumCols) As String
  Private ColLefts(NumCols) As Integer
  Private ColWidths(NumCols) As Integer
  ''' <summary>
  ''' Set while AdjustLayout refills the combo box, so the combo handlers ignore the events that
  ''' programmatic changes fire.
  ''' </summary>
  Private Loading As Boolean = False

#End Region

#Region " Control Code "

  Private MyMode As Mode
  Public Property Mode() As Mode
    Get
      Return MyMode
    End Get
    Set(ByVal value As Mode)
      MyMode = value
      AdjustLayout()
    End Set
  End Property

  Private pShowDamageBasedOn As Boolean = False
  Public Property ShowDamageBasedOn() As Boolean
    Get
      Return pShowDamageBasedOn
    End Get
    Set(ByVal value As Boolean)
      pShowDamageBasedOn = value
      AdjustLayout()
    End Set
  End Property

  Private pDamageBasedOn As String = ""
  Public Property DamageBasedOn() As String
    Get
      Return pDamageBasedOn
    End Get
    Set(ByVal value As String)
      pDamageBasedOn = value
      AdjustLayout()
    End Set
  End Property

#End Region

#Region " Form Code "

  Public Property ModeNumber As Integer = 0
  Public Property BackgroundColor As Color = Color.Black
  Public Property TextColor As Color = Color.Black
  Public Property BorderColor As Color = Color.AliceBlue
  Public Property ShadeColor As Color = Color.AliceBlue
  Public Property ShowBreak As Boolean = False

  Public Sub New()
    InitializeComponent()

    MyMode = New Mode
    NumCols = 4
    ' ShowBreak still holds its False default here, so the arrays get five slots; AdjustLayout
    ' re-sizes them once ShowBreak has been set.
    If ShowBreak Then NumCols += 1
    ReDim ColValues(NumCols)
    ReDim ColLefts(NumCols)
    ReDim ColWidths(NumCols)
  End Sub

  Private Sub usrWeaponModeLineMelee_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
    AdjustLayout()
    Me.Invalidate()
  End Sub

  Private Sub usrWeaponModeLineMelee_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
    Dim TT As Integer = 0

    Dim MaxRight As Integer = lblST.Left + lblST.Width
    Dim RectText As RectangleF
    With e.Graphics
      .Clear(ShadeColor)

      TT = Me.Padding.Top

      Dim TB As New SolidBrush(TextColor)

      Dim CurPoint As New Point(0, TT)
      Dim CurSize As New SizeF(MaxRight, maxLineHeight)
      If pShowDamageBasedOn Then
        CurSize = New SizeF(MaxRight, maxLineHeight + BasedOnHeights)
      End If

      Dim ShadeBrush As New SolidBrush(ShadeColor)
      Dim BorderPen As New Pen(BorderColor, 1)

      .FillRectangle(ShadeBrush, New RectangleF(CurPoint, CurSize))
      ' Subtracting the pen width keeps the 1-pixel border inside the drawn area instead of
      ' clipping its right and bottom edges.
      .DrawRectangle(BorderPen, CSng(CurPoint.X), CSng(CurPoint.Y), Me.Width - BorderPen.Width, CurSize.Height - BorderPen.Width)

      For NN As Integer = 0 To NumCols
        CurPoint = New Point(ColLefts(NN), TT)
        CurSize = New SizeF(ColWidths(NN), maxLineHeight)
        RectText = New RectangleF(CurPoint, CurSize)
        .DrawString(ColValues(NN), Me.Font, TB, RectText, Me.tf)
      Next

      If pShowDamageBasedOn Then
        ' The caption sits in column 0, 6 pixels below the row, beside the combo box that
        ' AdjustLayout places at column 1.
        CurPoint = New Point(ColLefts(0), CInt(TT + maxLineHeight + 6))
        CurSize = New SizeF(ColWidths(0), maxLineHeight)
        RectText = New RectangleF(CurPoint, CurSize)
        .DrawString("Damage Based On", Me.Font, TB, RectText, Me.tf)
      End If

      TB.Dispose()
      ShadeBrush.Dispose()
      BorderPen.Dispose()
    End With
  End Sub

  Private Sub usrWeaponModeLineMelee_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    AdjustLayout()
  End Sub

  Private Sub usrWeaponModeLineMelee_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    AdjustLayout()
    Me.Invalidate()
  End Sub

#End Region

#Region " Combobox Code "

  Private Sub cmbDamageBasedOn_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDamageBasedOn.LostFocus
    If Loading Then Exit Sub

    Dim N As String = ""

    N = cmbDamageBasedOn.Text
    ' "<default>" is stored as the empty string, meaning no override; an unchanged value returns
    ' early so that no event is raised.
    If N.ToLower = "<default>" Then N = ""
    If pDamageBasedOn = N Then Exit Sub

    pDamageBasedOn = N
    RaiseEvent ValuesChanged(Me, New System.EventArgs())
  End Sub

  Private Sub cmbDamageBasedOn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDamageBasedOn.SelectedIndexChanged
    If Loading Then Exit Sub

    ' Unlike LostFocus, this handler raises ValuesChanged even when the selection matches the
    ' stored value.
    pDamageBasedOn = CStr(cmbDamageBasedOn.SelectedItem)
    If pDamageBasedOn.ToLower = "<default>" Then pDamageBasedOn = ""

    RaiseEvent ValuesChanged(Me, New System.EventArgs())
  End Sub

  Private Sub AdjustLayout()
    ' TR is the index of the last filled column; starting at -1 makes the first increment land on
    ' 0, and it ends equal to NumCols.
    Dim TR As Integer = -1
    Dim X As Integer = 0
    Dim Xm As Integer = 0
    Dim G As System.Drawing.Graphics
    Dim SS As SizeF
    Dim SL As String = ""

    Me.BackColor = ShadeColor

    If MyMode Is Nothing Then MyMode = New Mode

    NumCols = 4
    If ShowBreak Then NumCols += 1
    ReDim ColValues(NumCols)
    ReDim ColLefts(NumCols)
    ReDim ColWidths(NumCols)

    Dim MT As String
    Dim MN As String
    ' When the first mode has no name of its own, it shows the owning item's full name instead.
    If ModeNumber = 1 AndAlso MyMode.Name = "" Then
      MN = MyMode.Owner.FullNameTL
    Else
      MN = MyMode.Name
    End If

    TR += 1
    ColValues(0) = MN
    ColWidths(0) = lblMode.Width
    ColLefts(0) = lblMode.Left

    MT = MyMode.DamageDisplayText
    TR += 1
    ColWidths(1) = lblDamage.Width
    ColLefts(1) = lblDamage.Left
    ColValues(1) = MT

    TR += 1
    ColValues(TR) = MyMode.TagItem("charreach")
    ColWidths(TR) = lblReach.Width
    ColLefts(TR) = lblReach.Left

    TR += 1
    ' For example, skill score 12 and parry score 9 give "12 (9)".
    ColValues(TR) = MyMode.TagItem("charskillscore") & " (" & MyMode.TagItem("charparryscore") & ")"
    ColWidths(TR) = lblLevel.Width
    ColLefts(TR) = lblLevel.Left

    TR += 1
    ColValues(TR) = MyMode.TagItem("charminst")
    ColWidths(TR) = lblST.Width
    ColLefts(TR) = lblST.Left

    If ShowBreak Then
      TR += 1
      ColValues(TR) = MyMode.TagItem("charbreak")
      ColWidths(TR) = lblBreak.Width
      ColLefts(TR) = lblBreak.Left
    End If

    maxWidth = ColLefts(TR) + ColWidths(TR)

    If pShowDamageBasedOn Then
      ' Items.Clear and the Text assignment below would otherwise fire the combo handlers and
      ' overwrite pDamageBasedOn with the list values.
      Loading = True
      cmbDamageBasedOn.Items.Clear()
      cmbDamageBasedOn.Items.Add("<default>")
      cmbDamageBasedOn.Items.Add("ST:Striking ST")
      cmbDamageBasedOn.Items.Add("ST:One Arm Striking ST")
      cmbDamageBasedOn.Items.Add("ST:Two Arm Striking ST")

      If pDamageBasedOn = "" Then
        cmbDamageBasedOn.Text = "<default>"
      Else
        cmbDamageBasedOn.Text = pDamageBasedOn
      End If

      Loading = False
    End If

    tf.Alignment = StringAlignment.Near
    tf.LineAlignment = StringAlignment.Center

    G = Me.CreateGraphics
    ' The sample string has ascenders and descenders, which sets a base line height with a
    ' 17-pixel floor. The loop below then raises maxLineHeight to the tallest wrapped column; a
    ' mode name that wraps to two 15-pixel lines gives 30.
    SS = G.MeasureString("TjpQ pts", Me.Font, maxWidth, Me.tf)
    LineHeight = CInt(SS.Height)
    If LineHeight < 17 Then LineHeight = 17
    maxLineHeight = LineHeight

    For X = 0 To NumCols
      SS = G.MeasureString(ColValues(X), Me.Font, ColWidths(X), Me.tf)
      If maxLineHeight < SS.Height Then maxLineHeight = SS.Height
    Next
    G.Dispose()

    BasedOnHeights = 0

    If pShowDamageBasedOn Then
      cmbDamageBasedOn.Location = New Point(ColLefts(1), CInt(Me.Padding.Top + maxLineHeight + cmbDamageBasedOn.Margin.Top))
      ' The combo stretches from the damage column's left edge to the right edge of the ST column,
      ' index 4.
      cmbDamageBasedOn.Width = ColLefts(4) + ColWidths(4) - cmbDamageBasedOn.Left
      cmbDamageBasedOn.Enabled = True
      cmbDamageBasedOn.Visible = True

      BasedOnHeights = cmbDamageBasedOn.Height + cmbDamageBasedOn.Margin.Top + cmbDamageBasedOn.Margin.Bottom
    Else
      cmbDamageBasedOn.Enabled = False
      cmbDamageBasedOn.Visible = False
    End If

    ' Xm is the running height of the control: padding, text row, the optional combo row, then the
    ' notes added below.
    Xm = CInt(Me.Padding.Top + maxLineHeight + BasedOnHeights + Me.Padding.Bottom)

    'ItemNotes
    If MyMode.ItemNotesCount > 0 Then
      ' Notes are indexed from 1; when the first note is empty, the label is hidden even if later
      ' notes have text.
      If MyMode.ItemNote(1) = "" Then
        lblItemNotes.Text = ""
        lblItemNotes.Visible = False
      Else
        SL = " • " & MyMode.ItemNote(1)
        For X = 2 To MyMode.ItemNotesCount
          ' Each further note goes on its own line with the same bullet prefix.
          SL &= vbLf & " • " & MyMode.ItemNote(X)
        Next
        lblItemNotes.Text = SL
        lblItemNotes.Width = lblST.Left + lblST.Width
        ' The label starts at the bottom padding line rather than below it, and its height is then
        ' added to Xm.
        lblItemNotes.Location = New Point(0, Xm - Me.Padding.Bottom)
        lblItemNotes.BackColor = ShadeColor
        lblItemNotes.ForeColor = TextColor
        lblItemNotes.Visible = True
        lblItemNotes.Enabled = True
        lblItemNotes.Font = Me.Font
        lblItemNotes.Height = lblItemNotes.Height + 1
        Xm += lblItemNotes.Height

      End If
    Else
      ' With no item notes, a non-empty "notes" tag shows a generic pointer to outside references
      ' instead of the tag text.
      If MyMode.TagItem("notes") <> "" Then
        lblItemNotes.Text = " • See item description in book, and/or weapon tables for weapons, for special notes."
        lblItemNotes.Width = lblST.Left + lblST.Width
        lblItemNotes.Location = New Point(0, Xm - Me.Padding.Bottom)
        lblItemNotes.BackColor = ShadeColor
        lblItemNotes.ForeColor = TextColor
        lblItemNotes.Visible = True
        lblItemNotes.Enabled = True
        lblItemNotes.Font = Me.Font
        lblItemNotes.Height = lblItemNotes.Height + 1
        Xm += lblItemNotes.Height
      Else
        lblItemNotes.Text = ""
        lblItemNotes.Visible = False
      End If
    End If

    ' The width follows the right edge of the last column, so it widens by the break column when
    ' ShowBreak is on.
    Me.Width = ColLefts(NumCols) + ColWidths(NumCols) + Me.Margin.Right + lblST.Margin.Right
    Me.Height = Xm
  End Sub

  ''' <summary>
  ''' Needed after changing auto properties such as ShowBreak, ModeNumber or the colors, because
  ''' their setters do not call AdjustLayout.
  ''' </summary>
  Public Sub Rebuild()
    AdjustLayout()
    Me.Invalidate()
  End Sub

#End Region

End Class
