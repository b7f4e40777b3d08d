' Shows a character's portrait beneath a drawn title bar, and sizes its own height to fit the
' image. Setting Character, loading, font changes and resizes all run AdjustLayout. AdjustLayout
' measures the title height, loads the picture from the portrait file or from a copy of the
' in-memory image, and sets the control height from the image's aspect ratio. The Layout event
' then places the browse button and info panel using the stored LineHeight. Paint draws the title
' bar from the shared colour profile.
Imports GCA5Engine
Imports System.IO.Directory

Public Class BoxPortrait


    Private maxWidth As Integer = 0
    Private maxHeight As Integer = 0
    ''' <summary>
    ''' These margins are copied from Padding once, when the control is built, so later Padding
    ''' changes do not reach them; Paint uses these, while AdjustLayout reads Padding directly.
    ''' </summary>
    Private MarginLeft As Integer = Padding.Left
    Private MarginTop As Integer = Padding.Top
    Private MarginRight As Integer = Padding.Right
    Private MarginBottom As Integer = Padding.Bottom
    ''' <summary>
    ''' Stays 0 until AdjustLayout first runs; after that it is at least 16 and at least the browse
    ''' button's height, and both Paint and PlaceControls rely on it.
    ''' </summary>
    Private LineHeight As Integer = 0          'height of the title bar
    Public Property Title As String = "Portrait"    'title to display

    Private MyColorProfile As New BoxSettingsForm
    Private MyChar As GCACharacter = Nothing

    Property Character As GCACharacter
        Get
            Return MyChar
        End Get
        Set(ByVal value As GCACharacter)
            MyChar = value
            ' The colour profile is re-read on every character change, so the next paint picks up
            ' the current system colours.
            MyColorProfile = EngineConfig.SystemBoxColors.CharacterFormColors
            AdjustLayout()
            Invalidate()
        End Set
    End Property

    '--------------------------------------------------------------------------
    Private Sub usrPortraitBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        AdjustLayout()
    End Sub

    '--------------------------------------------------------------------------
    Private Sub usrPortraitBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AdjustLayout()
    End Sub

    '--------------------------------------------------------------------------
    Private Sub usrPortraitBox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        AdjustLayout()
    End Sub

    '--------------------------------------------------------------------------
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        frmMain.ShowPortrait()
    End Sub

    '--------------------------------------------------------------------------
    'this is for the layout
    Private Sub usrPortraitBox_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        PlaceControls()
    End Sub

    Private Sub usrPortraitBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'dim some variables
        Dim MyStringFormat As New StringFormat
        Dim y As Integer = 0                         'current location

        'Draw the title level
        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyStringFormat.FormatFlags = StringFormatFlags.NoWrap

        ' Falls back to a default profile so Paint never reads colours from Nothing.
        If MyColorProfile Is Nothing Then MyColorProfile = New BoxSettingsForm

        Dim MyGraphics As Graphics = e.Graphics
        MyGraphics.Clear(MyColorProfile.BackColor)

        y = MarginTop

        Dim MyBrush As New SolidBrush(MyColorProfile.TitleBackColor)
        Dim MyPen As New Pen(MyColorProfile.TitleBorderColor)
        Dim ps As New Point(MarginLeft, y)
        Dim lSize As New SizeF(maxWidth - MarginLeft - MarginRight, LineHeight)
        Dim r1 As New RectangleF(ps, lSize)

        MyGraphics.FillRectangle(MyBrush, r1)
        ' The outline is shrunk by the pen width so its right and bottom edges land inside the
        ' filled area rather than one pixel past it.
        MyGraphics.DrawRectangle(MyPen, MarginLeft, y, lSize.Width - MyPen.Width, lSize.Height - MyPen.Width)

        ps = New Point(MarginLeft, y)
        ' The text rectangle ignores the right margin, so a long title can run slightly wider than
        ' the filled bar.
        lSize = New SizeF(maxWidth - MarginLeft, LineHeight)
        Dim MyRectangle As New RectangleF(ps, lSize)
        MyBrush.Dispose()
        MyBrush = New SolidBrush(MyColorProfile.TitleForeColor)
        Dim MyFont As New Font(Font.FontFamily, Font.Size + 1, FontStyle.Bold)
        MyGraphics.DrawString(Title, MyFont, MyBrush, MyRectangle, MyStringFormat)
        MyFont.Dispose()
        MyBrush.Dispose()
        MyPen.Dispose()
        MyStringFormat.Dispose()
        y += LineHeight + Padding.Bottom + Padding.Top + 1

        ' Each paint resets the picture background to the profile colour, so the White, LightGray
        ' or Red set by AdjustLayout lasts only until the next paint.
        picPicture.BackColor = MyColorProfile.BackColor

    End Sub

    '--------------------------------------------------------------------------
    'This works for the form
    Private Sub AdjustLayout()                'adjusts minimum size
        Dim y As Integer = 0

        Dim MyGraphics As Graphics = CreateGraphics()
        'Set string format so text is not wrapped.
        Dim MyStringFormat As New StringFormat

        MyStringFormat.Alignment = StringAlignment.Near
        MyStringFormat.LineAlignment = StringAlignment.Far
        MyStringFormat.FormatFlags = StringFormatFlags.NoWrap

        'make sure that the client size hasn't changed throug a font change
        maxWidth = ClientSize.Width

        'start with the title
        Dim MySize As SizeF
        ' The fixed text "Portrait" is measured, not Title, so the bar height depends only on the
        ' font.
        MySize = MyGraphics.MeasureString("Portrait", Me.Font, maxWidth, MyStringFormat)
        LineHeight = CInt(MySize.Height)
        ' Example: a 13 px text height against a 23 px button gives LineHeight 23.
        If LineHeight < 16 Then LineHeight = 16
        If LineHeight < btnBrowse.Height Then LineHeight = btnBrowse.Height

        SuspendLayout()

        If MyChar Is Nothing Then
            btnBrowse.Enabled = False
            picPicture.Image = Nothing
            picPicture.BackColor = Color.LightGray
        Else

            btnBrowse.Enabled = True
            ' The portrait file wins over the in-memory image; a file that fails to load leaves an
            ' empty picture on a white background.
            If FileExists(MyChar.Portrait) Then
                Try
                    picPicture.Load(MyChar.Portrait)
                Catch ex As Exception
                    picPicture.Image = Nothing
                End Try
                picPicture.BackColor = Color.White
            ElseIf MyChar.PortraitImage IsNot Nothing Then
                ' A copy, so the box holds its own Bitmap rather than the character's image object.
                Dim bm As New Bitmap(MyChar.PortraitImage)
                ' The old image is released only after the new one is assigned, so the box never
                ' shows a disposed bitmap.
                Dim oldImage As Image = picPicture.Image
                picPicture.Image = bm
                If oldImage IsNot Nothing Then oldImage.Dispose()
            Else
                picPicture.Image = Nothing
                picPicture.BackColor = Color.Red
            End If
        End If

        Dim pSize As Size
        If picPicture.Image Is Nothing Then
            ' With no image, the panel is given a fixed 20 px height.
            pSize = New Size(maxWidth, 20)
        Else
            ' The height scales by width ratio: a 400x300 image at maxWidth 200 gives 300 * (200 /
            ' 400) = 150.
            pSize = New Size(maxWidth, CInt((picPicture.Image.Height) * (maxWidth / picPicture.Image.Width)))
        End If

        pnlInfo.Location = New Point(0, LineHeight)
        pnlInfo.Size = New Size(maxWidth, pSize.Height)

        ' Example: Padding 3 top and bottom, LineHeight 23 and panel 150 give 3 + 3 + 150 + 23 =
        ' 179; only the height changes.
        maxHeight = Padding.Bottom + Padding.Top + pnlInfo.Height + pnlInfo.Top
        Size = New Size(Width, maxHeight)

        MyGraphics.Dispose()
        ResumeLayout()
    End Sub

    '--------------------------------------------------------------------------
    Public Sub PlaceControls()                'Called for placement of controls
        SuspendLayout()

        ' This right-aligns the button at the top edge, inside the title bar.
        btnBrowse.Location = New Point(Me.Width - btnBrowse.Width, 0)
        ' maxWidth is now the full Width, whereas AdjustLayout set it from ClientSize.Width; Paint
        ' uses whichever of the two ran last.
        maxWidth = Width 'For some reason, ClientSize.Width is always one off

        pnlInfo.Location = New Point(0, LineHeight)

        ResumeLayout()
    End Sub

    '--------------------------------------------------------------------------
    Public Sub UpdateYourDirtyItems()             'Used to update every object that's changed
        ' This reloads the picture and recomputes the height before repainting.
        AdjustLayout()
        Invalidate()
    End Sub

    Public Sub RefreshColors()
        ' Only colours are refreshed here; layout and picture are left as they are.
        MyColorProfile = EngineConfig.SystemBoxColors.CharacterFormColors
        Invalidate()
    End Sub

End Class
