''' <summary>
''' Shows the pages of a run report one at a time, drawn as they are laid out for the PDF export.
''' Report keeps the document it was given, so callers can export what the viewer shows.
''' </summary>
Public Class ReportViewer
    ''' <summary>
    ''' Nothing shows "No pages" and disables both buttons.
    ''' </summary>
    Private _document As DataDynamics.ActiveReports.Document.Document
    Private _pageIndex As Integer = 0
    Private _zoom As Single = 1.0F
    Private Const ScreenDpi As Single = 96.0F

    Public Sub New()
        InitializeComponent()
        cboZoom.SelectedIndex = cboZoom.FindStringExact("100%")
    End Sub

    Public Property Report() As DataDynamics.ActiveReports.Document.Document
        Get
            Return _document
        End Get
        Set(ByVal value As DataDynamics.ActiveReports.Document.Document)
            _document = value
            _pageIndex = 0
            showPage()
        End Set
    End Property

    Private ReadOnly Property pageCount() As Integer
        Get
            If _document Is Nothing Then Return 0
            Return _document.Pages.Count
        End Get
    End Property

    Private Sub showPage()
        Dim oldImage As Image = picPage.Image
        picPage.Image = Nothing
        ' The old bitmap is disposed only after it is detached from the picture box, so each page
        ' change frees the previous one.
        If oldImage IsNot Nothing Then oldImage.Dispose()
        If pageCount = 0 Then
            lblPage.Text = "No pages"
        Else
            ' Kept inside the document; for example, index 5 with 3 pages becomes 2, and any index
            ' becomes 0 when the document is replaced.
            _pageIndex = Math.Max(0, Math.Min(_pageIndex, pageCount - 1))
            lblPage.Text = "Page " & (_pageIndex + 1) & " of " & pageCount
            picPage.Image = drawPage(_document.Pages(_pageIndex), ScreenDpi * _zoom)
        End If
        btnPrevious.Enabled = _pageIndex > 0
        btnNext.Enabled = _pageIndex < pageCount - 1
        ' Each new page or zoom starts at the top left of the scroll area.
        pnlPage.AutoScrollPosition = New Point(0, 0)
    End Sub

#Region "Drawing"
    Private Shared Function drawPage(ByVal page As DataDynamics.ActiveReports.Document.Page, ByVal dpi As Single) As Bitmap
        ' The page size is in inches, so an 8.5 by 11 inch page at 96 dpi and 100% gives 816 by
        ' 1056 pixels, and 1224 by 1584 at 150%.
        Dim bmp As New Bitmap(CInt(Math.Ceiling(page.Width * dpi)), CInt(Math.Ceiling(page.Height * dpi)))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            page.Draw(g, New RectangleF(0, 0, bmp.Width, bmp.Height))
            ' The gray frame is drawn after the page, one pixel inside the bitmap's edges.
            g.DrawRectangle(Pens.Gray, 0, 0, bmp.Width - 1, bmp.Height - 1)
        End Using
        Return bmp
    End Function
#End Region

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        _pageIndex -= 1
        showPage()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        _pageIndex += 1
        showPage()
    End Sub

    Private Sub cboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
        ' Val reads the leading number, so "150%" gives 1.5; text without a number gives 0, which
        ' resets the zoom to 1.
        _zoom = CSng(Val(cboZoom.Text)) / 100
        If _zoom <= 0 Then _zoom = 1
        showPage()
    End Sub
End Class
