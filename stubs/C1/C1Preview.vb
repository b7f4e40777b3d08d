' Stand-in for the third-party ComponentOne print document and preview controls (C1.C1Preview,
' C1.Win.C1Preview), which are not available here. Written from GCA5's calls only. It is no layout
' engine: a document keeps the pages and render objects that code gives it and draws the text of its
' RenderText objects where they were placed; the preview pane shows its pages at the chosen zoom and
' maps points between the pane and the pages; printing sends the pages through System.Drawing.Printing,
' or, with no printer installed, to PNG files, one a page.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Globalization

Namespace C1.C1Preview

    Public Enum UnitTypeEnum
        ''' <summary>1/300 inch; the unit that document coordinates (RU) are kept in.</summary>
        Document
        Pixel
    End Enum

    Public Structure RectangleD
        Public Property X As Double
        Public Property Y As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
            Me.X = x : Me.Y = y : Me.Width = width : Me.Height = height
        End Sub
        Public ReadOnly Property Left As Double
            Get
                Return X
            End Get
        End Property
        Public ReadOnly Property Top As Double
            Get
                Return Y
            End Get
        End Property
        Public Function ToRectangleF() As RectangleF
            Return New RectangleF(CSng(X), CSng(Y), CSng(Width), CSng(Height))
        End Function
    End Structure

    Public Class RenderObject
        Public Property UserData As Object
        Public Property Document As C1PrintDocument
        Public ReadOnly Property Children As New List(Of RenderObject)
        Public ReadOnly Property Fragments As New RenderFragmentCollection
    End Class

    ''' <summary>A render object that shows a line of text.</summary>
    Public Class RenderText
        Inherits RenderObject
        Public Property Text As String = ""
    End Class

    ''' <summary>Where (part of) a render object lies: Bounds relative to the parent fragment, in document units.</summary>
    Public Class RenderFragment
        Public ReadOnly Property RenderObject As RenderObject
        Public Property Bounds As RectangleD
        Public ReadOnly Property Children As New RenderFragmentCollection
        Friend Parent As RenderFragment
        Public Property Document As C1PrintDocument
        Public Property PageIndex As Integer

        Public Sub New(ByVal ro As RenderObject, ByVal bounds As RectangleD)
            RenderObject = ro
            Me.Bounds = bounds
            ro.Fragments.Add(Me)
        End Sub

        Public ReadOnly Property BoundsOnPage As RectangleD
            Get
                If Parent Is Nothing Then Return Bounds
                Dim p = Parent.BoundsOnPage
                Return New RectangleD(p.X + Bounds.X, p.Y + Bounds.Y, Bounds.Width, Bounds.Height)
            End Get
        End Property
    End Class

    Public Class RenderFragmentCollection
        Inherits List(Of RenderFragment)
    End Class

    Public Class Page
        Public ReadOnly Property Fragments As New RenderFragmentCollection
    End Class

    Public Class DocumentInfo
        Public Property Title As String = ""
        Public Property Subject As String = ""
        Public Property Author As String = ""
        Public Property Creator As String = ""
        Public Property Producer As String = ""
        Public Property Company As String = ""
        Public Property CreationTime As DateTime
        Public Property RevisionTime As DateTime
    End Class

    Public Class PageLayout
        Public Property PageSettings As New C1PageSettings
    End Class

    ''' <summary>Paper and margins; margins are lengths such as "0.5in", "12mm" or "36pt".</summary>
    Public Class C1PageSettings
        Public Property TopMargin As Object = "1in"
        Public Property BottomMargin As Object = "1in"
        Public Property LeftMargin As Object = "1in"
        Public Property RightMargin As Object = "1in"
        Public Property Landscape As Boolean
        Friend PaperWidth As Double = 8.5, PaperHeight As Double = 11 ' inches, portrait

        Public Shared Function Inches(ByVal length As Object) As Double
            Dim s = Convert.ToString(length, CultureInfo.InvariantCulture).Trim.ToLowerInvariant
            Dim n = Val(s)
            If s.EndsWith("mm") Then Return n / 25.4
            If s.EndsWith("cm") Then Return n / 2.54
            If s.EndsWith("pt") Then Return n / 72
            Return n
        End Function

        Private Shared Function Hundredths(ByVal length As Object) As Integer
            Return CInt(Math.Round(Inches(length) * 100))
        End Function

        Public Sub AssignFrom(ByVal source As C1PageSettings)
            TopMargin = source.TopMargin : BottomMargin = source.BottomMargin
            LeftMargin = source.LeftMargin : RightMargin = source.RightMargin
            Landscape = source.Landscape
            PaperWidth = source.PaperWidth : PaperHeight = source.PaperHeight
        End Sub

        Public Sub AssignFrom(ByVal source As PageSettings)
            Dim m = source.Margins
            TopMargin = (m.Top / 100).ToString(CultureInfo.InvariantCulture) & "in"
            BottomMargin = (m.Bottom / 100).ToString(CultureInfo.InvariantCulture) & "in"
            LeftMargin = (m.Left / 100).ToString(CultureInfo.InvariantCulture) & "in"
            RightMargin = (m.Right / 100).ToString(CultureInfo.InvariantCulture) & "in"
            Landscape = source.Landscape
            If source.PaperSize IsNot Nothing AndAlso source.PaperSize.Width > 0 Then
                PaperWidth = source.PaperSize.Width / 100 : PaperHeight = source.PaperSize.Height / 100
            End If
        End Sub

        Public Function ToPageSettings() As PageSettings
            Dim ps As New PageSettings With {
                .Landscape = Landscape,
                .Margins = New Margins(Hundredths(LeftMargin), Hundredths(RightMargin), Hundredths(TopMargin), Hundredths(BottomMargin)),
                .PaperSize = New PaperSize("Custom", CInt(PaperWidth * 100), CInt(PaperHeight * 100))}
            Return ps
        End Function

        ''' <summary>Page size in document units (1/300 inch), turned for landscape.</summary>
        Friend ReadOnly Property PageSize As SizeF
            Get
                Dim w = CSng(PaperWidth * 300), h = CSng(PaperHeight * 300)
                Return If(Landscape, New SizeF(h, w), New SizeF(w, h))
            End Get
        End Property
    End Class

    Public Class C1PrintDocument
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property DocumentInfo As New DocumentInfo
        Public ReadOnly Property PageLayout As New PageLayout
        Public ReadOnly Property Pages As New List(Of Page)
        Friend Event Generated As EventHandler

        ''' <summary>Ties every fragment to this document, its page and its parent fragment, and tells the panes showing it.</summary>
        Public Sub Generate()
            ' Unlike the library's Generate, which lays out the document's content into pages,
            ' this one creates no pages. It only links the fragments already placed in Pages, so
            ' callers must fill Pages and set each fragment's bounds before calling it, and the
            ' pages stay exactly as given.
            For i = 0 To Pages.Count - 1
                Link(Pages(i).Fragments, i, Nothing)
            Next
            RaiseEvent Generated(Me, EventArgs.Empty)
        End Sub

        Private Sub Link(ByVal frags As RenderFragmentCollection, ByVal pageIndex As Integer, ByVal parent As RenderFragment)
            For Each f In frags
                f.Document = Me : f.PageIndex = pageIndex : f.Parent = parent
                f.RenderObject.Document = Me
                Link(f.Children, pageIndex, f)
            Next
        End Sub

        ''' <summary>Converts a rectangle from document units to the given unit.</summary>
        Public Function FromRU(ByVal value As RectangleD, ByVal units As UnitTypeEnum, ByVal dpiX As Double, ByVal dpiY As Double) As RectangleD
            If units = UnitTypeEnum.Document Then Return value
            Dim fx = dpiX / 300, fy = dpiY / 300
            Return New RectangleD(value.X * fx, value.Y * fy, value.Width * fx, value.Height * fy)
        End Function

        ''' <summary>Draws a page in document units (1/300 inch): the text of each RenderText in its bounds.</summary>
        Friend Sub DrawPage(ByVal g As Graphics, ByVal index As Integer)
            ' The library draws each object with its own style, images and tables. Here only
            ' RenderText is drawn, always black sans-serif at 37.5 units: at 300 units an inch
            ' that is 0.125 inch, or 9 points. Other render objects draw nothing, though their
            ' child fragments are still visited and drawn.
            Using f As New Font(FontFamily.GenericSansSerif, 37.5F, GraphicsUnit.World) ' 9 points
                DrawFragments(g, Pages(index).Fragments, f)
            End Using
        End Sub

        Private Sub DrawFragments(ByVal g As Graphics, ByVal frags As RenderFragmentCollection, ByVal f As Font)
            For Each fr In frags
                Dim t = TryCast(fr.RenderObject, RenderText)
                If t IsNot Nothing Then g.DrawString(t.Text, f, Brushes.Black, fr.BoundsOnPage.ToRectangleF)
                DrawFragments(g, fr.Children, f)
            Next
        End Sub

        ''' <summary>Asks for a printer and prints every page; True when it was printed. With no printer
        ''' installed, asks for a file and prints each page to a PNG image at 150 dpi: the first to that
        ''' file, the others beside it as name-2.png, name-3.png, ...</summary>
        Public Function PrintDialog() As Boolean
            If Pages.Count = 0 Then Return False
            If PrinterSettings.InstalledPrinters.Count = 0 Then
                Using dlg As New SaveFileDialog With {.Title = "Print to File", .Filter = "PNG images (*.png)|*.png", .FileName = DocumentInfo.Title & ".png"}
                    If dlg.ShowDialog <> DialogResult.OK Then Return False
                    Dim size = PageLayout.PageSettings.PageSize
                    For i = 0 To Pages.Count - 1
                        Using bmp As New Bitmap(CInt(size.Width / 2), CInt(size.Height / 2)), g = Graphics.FromImage(bmp)
                            bmp.SetResolution(150, 150)
                            g.Clear(Color.White)
                            g.ScaleTransform(0.5F, 0.5F)
                            DrawPage(g, i)
                            bmp.Save(If(i = 0, dlg.FileName, IO.Path.ChangeExtension(dlg.FileName, Nothing) & "-" & (i + 1) & ".png"), Imaging.ImageFormat.Png)
                        End Using
                    Next
                End Using
                Return True
            End If
            Using pd As New PrintDocument, dlg As New System.Windows.Forms.PrintDialog With {.Document = pd, .UseEXDialog = True}
                pd.DocumentName = DocumentInfo.Title
                pd.DefaultPageSettings = PageLayout.PageSettings.ToPageSettings
                Dim pageNo = 0
                AddHandler pd.PrintPage, Sub(s, e)
                                             e.Graphics.ScaleTransform(1 / 3.0F, 1 / 3.0F) ' document units to the printer's 1/100 inch
                                             DrawPage(e.Graphics, pageNo)
                                             pageNo += 1
                                             e.HasMorePages = pageNo < Pages.Count
                                         End Sub
                If dlg.ShowDialog <> DialogResult.OK Then Return False
                pd.Print()
                Return True
            End Using
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Generate()
        End Sub
    End Class

End Namespace

Namespace C1.Win.C1Preview

    Public Enum ZoomModeEnum
        Custom
        PageWhole
        PageWidth
    End Enum
    Public Enum PageLayoutEnum
        SinglePage
        FacingPages
    End Enum
    <Flags>
    Public Enum ShowRulersFlags
        None = 0
    End Enum
    <Flags>
    Public Enum HideMarginsFlags
        None = 0
    End Enum
    Public Enum HistorySavedActionsEnum
        None
    End Enum

    Public Class PreviewCursors
        ''' <summary>
        ''' The library supplies a hand-shaped cursor for hovering. This stub gives the default
        ''' arrow, so code that sets it on hover shows no change.
        ''' </summary>
        Public Shared ReadOnly Property HandHover As Cursor = Cursors.Default
    End Class

    ''' <summary>Shows a document's pages one under another (or two side by side), scrolled and zoomed.</summary>
    Public Class C1PreviewPane
        Inherits ScrollableControl

        Private Const Gap As Integer = 10
        Private MyDocument As Object
        Private MyZoom As Single = 1
        Private MyZoomMode As ZoomModeEnum = ZoomModeEnum.Custom
        Private MyLayout As PageLayoutEnum = PageLayoutEnum.SinglePage
        Private Suspended As Integer
        Friend Event PagesChanged As EventHandler
        ' Look settings kept as set.
        Public Property ShowRulers As ShowRulersFlags
        Public Property HideMargins As HideMarginsFlags

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            AutoScroll = True
            BackColor = SystemColors.AppWorkspace
        End Sub

        ''' <summary>Restores layout and drawing when disposed.</summary>
        Public Class LayoutSection
            Implements IDisposable
            Private Pane As C1PreviewPane
            Public Sub New(ByVal pane As C1PreviewPane, ByVal actions As HistorySavedActionsEnum)
                Me.Pane = pane
                pane.Suspended += 1
            End Sub
            Public Sub Dispose() Implements IDisposable.Dispose
                If Pane Is Nothing Then Exit Sub
                Pane.Suspended -= 1
                Pane.Relayout()
                Pane = Nothing
            End Sub
        End Class

        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            Invalidate()
        End Sub

        Private Shared ScreenDpi As SizeF

        Public ReadOnly Property DpiX As Single
            Get
                Return Dpi.Width
            End Get
        End Property

        Public ReadOnly Property DpiY As Single
            Get
                Return Dpi.Height
            End Get
        End Property

        Private Shared ReadOnly Property Dpi As SizeF
            Get
                If ScreenDpi.IsEmpty Then
                    Try
                        Using g = Graphics.FromHwnd(IntPtr.Zero)
                            ScreenDpi = New SizeF(g.DpiX, g.DpiY)
                        End Using
                    Catch ex As Exception
                        ScreenDpi = New SizeF(96, 96)
                    End Try
                End If
                Return ScreenDpi
            End Get
        End Property

        Public ReadOnly Property Busy As Boolean
            Get
                Return Suspended > 0
            End Get
        End Property

        Public Property Document As Object
            Get
                Return MyDocument
            End Get
            Set(ByVal value As Object)
                Dim doc = TryCast(MyDocument, C1.C1Preview.C1PrintDocument)
                If doc IsNot Nothing Then RemoveHandler doc.Generated, AddressOf DocumentGenerated
                MyDocument = value
                doc = TryCast(value, C1.C1Preview.C1PrintDocument)
                If doc IsNot Nothing Then AddHandler doc.Generated, AddressOf DocumentGenerated : doc.Generate()
                Relayout()
                OnPropertyChanged("Document")
            End Set
        End Property

        Private Sub DocumentGenerated(ByVal sender As Object, ByVal e As EventArgs)
            Relayout()
        End Sub

        Friend ReadOnly Property Pages As List(Of C1.C1Preview.Page)
            Get
                Dim doc = TryCast(MyDocument, C1.C1Preview.C1PrintDocument)
                Return If(doc Is Nothing, New List(Of C1.C1Preview.Page), doc.Pages)
            End Get
        End Property

        Friend ReadOnly Property PageSize As SizeF
            Get
                Dim doc = TryCast(MyDocument, C1.C1Preview.C1PrintDocument)
                Return If(doc Is Nothing, New C1.C1Preview.C1PageSettings, doc.PageLayout.PageSettings).PageSize
            End Get
        End Property

        Public Property ZoomFactor As Single
            Get
                Return MyZoom
            End Get
            Set(ByVal value As Single)
                MyZoomMode = ZoomModeEnum.Custom
                SetZoom(value)
            End Set
        End Property

        Public Property ZoomMode As ZoomModeEnum
            Get
                Return MyZoomMode
            End Get
            Set(ByVal value As ZoomModeEnum)
                MyZoomMode = value
                Relayout()
            End Set
        End Property

        Public Property PageLayout As PageLayoutEnum
            Get
                Return MyLayout
            End Get
            Set(ByVal value As PageLayoutEnum)
                MyLayout = value
                Relayout()
            End Set
        End Property

        Private Sub SetZoom(ByVal value As Single)
            value = Math.Max(0.05F, Math.Min(20, value))
            If value = MyZoom Then Relayout() : Exit Sub
            MyZoom = value
            Relayout()
            OnPropertyChanged("ZoomFactor")
        End Sub

        Public Sub DoZoomIn()
            ZoomFactor = MyZoom * 1.25F
        End Sub

        Public Sub DoZoomOut()
            ZoomFactor = MyZoom / 1.25F
        End Sub

        Public Property PreviewScrollPosition As PointF
            Get
                Return New PointF(-AutoScrollPosition.X, -AutoScrollPosition.Y)
            End Get
            Set(ByVal value As PointF)
                AutoScrollPosition = New Point(CInt(value.X), CInt(value.Y))
                Invalidate()
                OnPropertyChanged("PreviewScrollPosition")
            End Set
        End Property

        Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
            MyBase.OnScroll(se)
            Invalidate()
            OnPropertyChanged("PreviewScrollPosition")
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            Invalidate()
            OnPropertyChanged("PreviewScrollPosition")
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If MyZoomMode <> ZoomModeEnum.Custom Then Relayout()
        End Sub

        ''' <summary>Pixels per document unit at the current zoom.</summary>
        Private ReadOnly Property PxPerUnit As Single
            Get
                Return MyZoom * DpiX / 300
            End Get
        End Property

        Private ReadOnly Property PerRow As Integer
            Get
                Return If(MyLayout = PageLayoutEnum.FacingPages, 2, 1)
            End Get
        End Property

        Friend Sub Relayout()
            If Suspended > 0 Then Exit Sub
            Dim ps = PageSize, dpi = DpiX / 300
            If MyZoomMode <> ZoomModeEnum.Custom AndAlso ClientSize.Width > 0 Then
                Dim fitW = (ClientSize.Width - SystemInformation.VerticalScrollBarWidth - Gap * (PerRow + 1)) / (PerRow * ps.Width * dpi)
                Dim fitH = (ClientSize.Height - Gap * 2) / (ps.Height * dpi)
                Dim z = CSng(If(MyZoomMode = ZoomModeEnum.PageWidth, fitW, Math.Min(fitW, fitH)))
                If z > 0 AndAlso z <> MyZoom Then MyZoom = z : OnPropertyChanged("ZoomFactor")
            End If
            Dim rows = (Pages.Count + PerRow - 1) \ PerRow
            AutoScrollMinSize = New Size(CInt(Gap + PerRow * (ps.Width * PxPerUnit + Gap)), CInt(Gap + rows * (ps.Height * PxPerUnit + Gap)))
            Invalidate()
            RaiseEvent PagesChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Where a page lies in client pixels.</summary>
        Friend Function PageRect(ByVal index As Integer) As RectangleF
            Dim ps = PageSize, s = PxPerUnit
            Dim w = ps.Width * s, h = ps.Height * s
            Dim left = Math.Max(Gap, (ClientSize.Width - PerRow * (w + Gap) + Gap) / 2)
            Return New RectangleF(AutoScrollPosition.X + left + (index Mod PerRow) * (w + Gap), AutoScrollPosition.Y + Gap + (index \ PerRow) * (h + Gap), w, h)
        End Function

        ''' <summary>Finds the page under a client point and the point on it in document units; pageIndex is -1 off the pages.</summary>
        Public Function ClientToDocument(ByVal pt As Point, ByRef pageIndex As Integer, ByRef pos As PointF) As Boolean
            For i = 0 To Pages.Count - 1
                Dim r = PageRect(i)
                If r.Contains(pt) Then
                    pageIndex = i
                    pos = New PointF((pt.X - r.X) / PxPerUnit, (pt.Y - r.Y) / PxPerUnit)
                    Return True
                End If
            Next
            pageIndex = -1
            Return False
        End Function

        ''' <summary>Turns a rectangle on a page, in document units, into client pixels.</summary>
        Public Function DocumentToClient(ByVal pageIndex As Integer, ByVal rect As RectangleF) As RectangleF
            Dim r = PageRect(pageIndex), s = PxPerUnit
            Return New RectangleF(r.X + rect.X * s, r.Y + rect.Y * s, rect.Width * s, rect.Height * s)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For i = 0 To Pages.Count - 1
                Dim r = PageRect(i)
                If Not r.IntersectsWith(e.ClipRectangle) Then Continue For
                e.Graphics.FillRectangle(Brushes.Gray, r.X + 3, r.Y + 3, r.Width, r.Height)
                e.Graphics.FillRectangle(Brushes.White, r)
                e.Graphics.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                Dim g = e.Graphics.Save()
                e.Graphics.TranslateTransform(r.X, r.Y)
                e.Graphics.ScaleTransform(PxPerUnit, PxPerUnit)
                CType(MyDocument, C1.C1Preview.C1PrintDocument).DrawPage(e.Graphics, i)
                e.Graphics.Restore(g)
            Next
        End Sub
    End Class

    ''' <summary>Small pictures of the pages of a preview pane; a click scrolls the pane to that page.</summary>
    Public Class C1PreviewThumbnailView
        Inherits ScrollableControl

        Private MyPane As C1PreviewPane
        Public Property UseImageAsThumbnail As Boolean

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            AutoScroll = True
            BackColor = SystemColors.AppWorkspace
        End Sub

        Public Property PreviewPane As C1PreviewPane
            Get
                Return MyPane
            End Get
            Set(ByVal value As C1PreviewPane)
                If MyPane IsNot Nothing Then RemoveHandler MyPane.PagesChanged, AddressOf PaneChanged
                MyPane = value
                If MyPane IsNot Nothing Then AddHandler MyPane.PagesChanged, AddressOf PaneChanged
                PaneChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub PaneChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim n = If(MyPane Is Nothing, 0, MyPane.Pages.Count)
            AutoScrollMinSize = New Size(0, n * (ThumbRect(0).Height + 24) + 8)
            Invalidate()
        End Sub

        Private Function ThumbRect(ByVal index As Integer) As Rectangle
            Dim ps = If(MyPane Is Nothing, New SizeF(2550, 3300), MyPane.PageSize)
            Dim w = Math.Max(20, ClientSize.Width - 24 - SystemInformation.VerticalScrollBarWidth), h = CInt(w * ps.Height / ps.Width)
            Return New Rectangle(12, AutoScrollPosition.Y + 8 + index * (h + 24), w, h)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If MyPane Is Nothing Then Exit Sub
            For i = 0 To MyPane.Pages.Count - 1
                Dim r = ThumbRect(i)
                ' The library's view draws a reduced image of each page. Here every thumbnail is a
                ' blank white box with its page number below, and UseImageAsThumbnail is stored
                ' but never read.
                e.Graphics.FillRectangle(Brushes.White, r)
                e.Graphics.DrawRectangle(Pens.Black, r)
                TextRenderer.DrawText(e.Graphics, CStr(i + 1), Font, New Rectangle(r.X, r.Bottom, r.Width, 20), ForeColor, TextFormatFlags.HorizontalCenter)
            Next
        End Sub

        Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
            MyBase.OnScroll(se)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If MyPane Is Nothing Then Exit Sub
            For i = 0 To MyPane.Pages.Count - 1
                If ThumbRect(i).Contains(e.Location) Then
                    Dim top = MyPane.PageRect(i).Y - MyPane.AutoScrollPosition.Y - 10
                    MyPane.PreviewScrollPosition = New PointF(MyPane.PreviewScrollPosition.X, top)
                End If
            Next
        End Sub
    End Class

End Namespace
