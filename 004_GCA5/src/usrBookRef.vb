Imports System.IO
Imports GCA5Engine
Imports GCA5Engine.modConstants
Imports GCA5Engine.modTools


Public Class usrBookRef

    ''' <summary>
    ''' False matches the designer, where pnlLastPage and pnlNext start hidden.
    ''' </summary>
    Private ShowingMore As Boolean = False          'We hide several fields by default.

    Private PDFFound As Boolean = False             'Is the primary PDF file found?
    Private NextPDFFound As Boolean = False         'Is the secondary PDF file found?


    Private MyBook As BookRef
    Private MyPDFBin As String                      'This is where we will look for PDFs.

    Public Property Book() As BookRef
        Get
            Return MyBook
        End Get
        Set(ByVal value As BookRef)
            MyBook = value

            ' ValidatePDF reads MyBook.PDF and NextPDF, so a book must be set here, never Nothing.
            ValidatePDF()
            UpdateFields()
        End Set
    End Property

    Public Property Expanded() As Boolean
        Get
            Return ShowingMore
        End Get
        Set(ByVal value As Boolean)
            ShowingMore = value
            Expand()
        End Set
    End Property

    Public Property PDFBin() As String
        Get
            Return MyPDFBin
        End Get
        Set(ByVal value As String)
            MyPDFBin = value
            ' Only the found state depends on the bin. The stored paths keep their %path% token,
            ' so the fields need no refresh.
            ValidatePDF()
        End Set
    End Property

    ''' <summary>
    ''' AdjustLayout sets Height, which can raise Layout again. It settles because the second pass
    ''' computes the same height.
    ''' </summary>
    Private Sub usrBookRef_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        'This isn't always being called. Still investigating, but in the meantime
        'I need the layout adjusted more frequently.
        AdjustLayout()
    End Sub

    Private Sub btnMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMore.Click
        'Toggles the visibility of the less-used fields.
        ShowingMore = If(ShowingMore, False, True)
        Expand()
    End Sub

    Private Sub btnBrowsePDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowsePDF.Click
        'Let the user select a new PDF file.

        Dim strPath As String
        Dim dgFileOpen As New OpenFileDialog

        dgFileOpen.InitialDirectory = MyPDFBin
        dgFileOpen.Filter = "PDF Files (*.pdf)|*.pdf|All files (*.*)|*.*"

        dgFileOpen.FilterIndex = 1
        dgFileOpen.Multiselect = False
        ' This puts the process's current directory back after the dialog closes.
        dgFileOpen.RestoreDirectory = True

        If dgFileOpen.ShowDialog(frmMain) = System.Windows.Forms.DialogResult.OK Then
            strPath = dgFileOpen.FileName
            ' A file inside the bin folder is stored with the %path% token, so ValidatePDF
            ' resolves it again if the bin changes later. Any other folder, or a prefix that
            ' differs only in case, keeps the full path.
            If strPath.StartsWith(MyPDFBin) Then
                strPath = Replace(strPath, MyPDFBin, "%path%\")
            End If
            MyBook.PDF = strPath
            ValidatePDF()
            UpdateFields()
        End If

    End Sub

    Private Sub btnBrowseNextPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseNextPDF.Click
        'Let the user select a new NextPDF file.

        Dim strPath As String
        Dim dgFileOpen As New OpenFileDialog

        dgFileOpen.InitialDirectory = MyPDFBin
        dgFileOpen.Filter = "PDF Files (*.pdf)|*.pdf|All files (*.*)|*.*"

        dgFileOpen.FilterIndex = 1
        dgFileOpen.Multiselect = False
        dgFileOpen.RestoreDirectory = True

        If dgFileOpen.ShowDialog(frmMain) = System.Windows.Forms.DialogResult.OK Then
            strPath = dgFileOpen.FileName
            If strPath.StartsWith(MyPDFBin) Then
                strPath = Replace(strPath, MyPDFBin, "%path%\")
            End If
            MyBook.NextPDF = strPath
            ValidatePDF()
            UpdateFields()
        End If

    End Sub

    Private Sub txtOffset_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOffset.TextChanged
        'The textbox for the offset value has been changed.


        'Make sure that the book has been loaded before
        'trying to set some values based on the controls.
        If MyBook Is Nothing Then Exit Sub

        ' Only text that reads as a whole Integer is taken, so an empty box, a lone minus sign or
        ' a value too large for an Integer leaves the book and the box as they are. UpdateFields
        ' then writes that number back into the box.
        Dim intOffset As Integer
        If Not Integer.TryParse(txtOffset.Text, intOffset) Then Exit Sub
        MyBook.Offset = intOffset
        UpdateFields()

    End Sub

    Private Sub txtLastPage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLastPage.TextChanged
        'The textbox for the page value has been changed.


        'Make sure that the book has been loaded before
        'trying to set some values based on the controls.
        If MyBook Is Nothing Then Exit Sub

        Dim intLastPage As Integer
        If Not Integer.TryParse(txtLastPage.Text, intLastPage) Then Exit Sub
        MyBook.LastPage = intLastPage
        UpdateFields()

    End Sub

    Private Sub txtNextOffset_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNextOffset.TextChanged
        'The textbox for the next offset value has been changed.


        'Make sure that the book has been loaded before
        'trying to set some values based on the controls.
        If MyBook Is Nothing Then Exit Sub

        Dim intNextOffset As Integer
        If Not Integer.TryParse(txtNextOffset.Text, intNextOffset) Then Exit Sub
        MyBook.NextOffset = intNextOffset
        UpdateFields()

    End Sub

    Private Sub linkURL_LinkClicked(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim uriAddress As String

        uriAddress = CStr(e.Link.LinkData)
        System.Diagnostics.Process.Start(uriAddress)

    End Sub

    Private Sub lblLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLink.Click
        'Go to the web site running on the default browser of the computer.
        If MyBook IsNot Nothing AndAlso MyBook.URL.Trim <> "" Then
            System.Diagnostics.Process.Start(MyBook.URL)
        End If
    End Sub

    'Constructor
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Initialize my Book member variable.
        MyBook = New BookRef

        'Get the default PDF Bin
        MyPDFBin = EngineConfig.UserPDFBin

    End Sub

    'Private methods.

    Private Sub ValidatePDF()
        'Find the PDF files and change the graphical status.

        Dim strPDFBin As String = MyPDFBin
        Dim strPDF As String

        strPDF = MyBook.PDF
        ReplaceAll(strPDF, "%path%", strPDFBin)

        If FileExists(strPDF) Then

            PDFFound = True
            picPDFFound.Image = New System.Drawing.Bitmap(My.Resources.alpha_24_tick)
            ' The control's own red or green background shows only as the 3-pixel border left
            ' around the panels, so it frames the whole entry with the found or missing state.
            Me.BackColor = Color.Green
            pnlBookHeader.BackColor = Color.Honeydew
        Else
            PDFFound = False
            picPDFFound.Image = New System.Drawing.Bitmap(My.Resources.alpha_24_cross)
            Me.BackColor = Color.Red
            pnlBookHeader.BackColor = Color.MistyRose
        End If

        strPDF = MyBook.NextPDF
        ' An empty NextPDF means no continuation file, so no icon is shown at all rather than a
        ' cross.
        If strPDF.Trim = "" Then
            NextPDFFound = False
            picNextPDFFound.Image = Nothing
        Else
            ReplaceAll(strPDF, "%path%", strPDFBin)
            If FileExists(strPDF) Then
                NextPDFFound = True
                picNextPDFFound.Image = New System.Drawing.Bitmap(My.Resources.alpha_24_tick)
            Else
                NextPDFFound = False
                picNextPDFFound.Image = New System.Drawing.Bitmap(My.Resources.alpha_24_cross)
            End If
        End If


    End Sub


    Private Sub UpdateFields()
        'Update the contents of all the form fields based on the MyBook object.
        lblBook.Text = MyBook.Name
        lblCode.Text = MyBook.Code
        lblLink.Text = MyBook.URL

        txtPDF.Text = MyBook.PDF
        txtOffset.Text = CStr(MyBook.Offset)
        txtLastPage.Text = CStr(MyBook.LastPage)

        txtNextPDF.Text = MyBook.NextPDF
        txtNextOffset.Text = CStr(MyBook.NextOffset)
    End Sub

    Private Sub Expand()
        'Expand or contract the line depending on the user selection.

        If ShowingMore Then
            pnlLastPage.Visible = True
            pnlNext.Visible = True
            btnMore.Image = New System.Drawing.Bitmap(My.Resources.alpha_16_indicate_sort_up_gray)
        Else
            pnlLastPage.Visible = False
            pnlNext.Visible = False
            btnMore.Image = New System.Drawing.Bitmap(My.Resources.alpha_16_indicate_sort_down_gray)
        End If
        AdjustLayout()
    End Sub

    Private Sub AdjustLayout()
        'Danger! Recursion ahead!
        'The link prevents this control from being fully contained in the
        'Home control, so the positioning of this control gets adjusted to 
        'maintain resizing. Some more investigation is in order later to 
        'figure out why that is exactly.
        Dim YPos As Integer = pnlPDF.Bottom + 3

        ' These panels are made visible here as well as in Expand, so a layout pass matches
        ' ShowingMore either way.
        If ShowingMore Then
            pnlLastPage.Visible = True
            pnlNext.Visible = True
            YPos = pnlNext.Bottom + 3
        End If

        If MyBook IsNot Nothing Then

            'Set the bolding and underlining of the Web page link.
            Dim LinkStyle As FontStyle
            ' Nothing gives FontStyle.Regular (0). Adding Underline works like Or because the
            ' flags share no bits: Bold 1 + Underline 4 = 5.
            LinkStyle = Nothing
            If EngineConfig.PDFBoldLinks Then LinkStyle = FontStyle.Bold
            If EngineConfig.PDFUnderlineLinks Then LinkStyle += FontStyle.Underline
            If lblLink.Font.Name <> Font.Name OrElse lblLink.Font.Size <> Font.Size OrElse lblLink.Font.Style <> LinkStyle Then
                lblLink.Font = New Font(Font.Name, Font.Size, LinkStyle)
            End If

            'Set the color of the PDF link.
            lblLink.ForeColor = EngineConfig.PDFLinkColor

            If MyBook.URL <> "" Then
                ' The panels sit flush with no gap (32, 58, 84, 113), so the 3 added for spacing
                ' is taken back here.
                pnlLink.Top = YPos - 3
                ' A width limit with height 0 lets the auto-sized label wrap a long URL onto more
                ' lines. The panel height then follows the label's bottom.
                lblLink.MaximumSize = New Size(pnlLink.Width - lblLink.Left - lblLink.Margin.Right, 0)
                pnlLink.Height = lblLink.Bottom + lblLink.Margin.Bottom
                pnlLink.Visible = True
                YPos = pnlLink.Bottom + 3
            Else
                pnlLink.Visible = False
            End If
        End If
        ' With everything collapsed and no link, pnlPDF ends at 58, so YPos is 61 and the height
        ' is 64.
        Me.Height = YPos + 3

    End Sub

    ''' <summary>
    ''' This does the same as setting PDFBin.
    ''' </summary>
    Public Sub BinChanged(ByVal NewBin As String)
        'Take note that a new bin was selected and then inform that user
        'of the results of the search.
        MyPDFBin = NewBin
        ValidatePDF()
    End Sub

End Class
