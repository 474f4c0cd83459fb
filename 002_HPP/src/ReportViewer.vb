Imports System.Reflection

''' <summary>
''' Shows the pages of a run report one at a time, drawn as they are laid out for the PDF export.
''' Report keeps the document it was given, so callers can export what the viewer shows.
''' </summary>
Public Class ReportViewer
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
        If oldImage IsNot Nothing Then oldImage.Dispose()
        If pageCount = 0 Then
            lblPage.Text = "No pages"
        Else
            _pageIndex = Math.Max(0, Math.Min(_pageIndex, pageCount - 1))
            lblPage.Text = "Page " & (_pageIndex + 1) & " of " & pageCount
            picPage.Image = drawPage(_document.Pages(_pageIndex), ScreenDpi * _zoom)
        End If
        btnPrevious.Enabled = _pageIndex > 0
        btnNext.Enabled = _pageIndex < pageCount - 1
        pnlPage.AutoScrollPosition = New Point(0, 0)
    End Sub

#Region "Drawing"
    ''' <summary>
    ''' A member of a laid-out page or page item (fields and properties in inches and points, as
    ''' the report engine keeps them), or Nothing when it has no such member.
    ''' </summary>
    Private Shared Function member(ByVal target As Object, ByVal name As String) As Object
        If target Is Nothing Then Return Nothing
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim field As FieldInfo = target.GetType.GetField(name, flags)
        If field IsNot Nothing Then Return field.GetValue(target)
        Dim prop As PropertyInfo = target.GetType.GetProperty(name, flags)
        If prop IsNot Nothing AndAlso prop.GetIndexParameters.Length = 0 Then Return prop.GetValue(target, Nothing)
        Return Nothing
    End Function

    Private Shared Function number(ByVal target As Object, ByVal name As String, ByVal fallback As Single) As Single
        Dim v As Object = member(target, name)
        If v Is Nothing Then Return fallback
        Return CSng(v)
    End Function

    Private Shared Function drawPage(ByVal page As DataDynamics.ActiveReports.Document.Page, ByVal dpi As Single) As Bitmap
        Dim widthIn As Single = number(page, "Width", 8.5F)
        Dim heightIn As Single = number(page, "Height", 11.0F)
        Dim bmp As New Bitmap(CInt(Math.Ceiling(widthIn * dpi)), CInt(Math.Ceiling(heightIn * dpi)))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            Dim items As IEnumerable = TryCast(member(page, "Items"), IEnumerable)
            If items Is Nothing Then
                g.DrawString("This page cannot be shown.", SystemFonts.DefaultFont, Brushes.Black, 10, 10)
            Else
                For Each item As Object In items
                    Try
                        drawItem(g, item, dpi)
                    Catch ex As Exception
                        Trace.WriteLine("ReportViewer: item not drawn: " & ex.Message)
                    End Try
                Next
            End If
            g.DrawRectangle(Pens.Gray, 0, 0, bmp.Width - 1, bmp.Height - 1)
        End Using
        Return bmp
    End Function

    Private Shared Sub drawItem(ByVal g As Graphics, ByVal item As Object, ByVal dpi As Single)
        Dim x As Single = number(item, "X", 0) * dpi, y As Single = number(item, "Y", 0) * dpi
        Dim w As Single = number(item, "W", 0) * dpi, h As Single = number(item, "H", 0) * dpi
        Dim itemColor As Color = Color.Black
        If TypeOf member(item, "Color") Is Color Then itemColor = CType(member(item, "Color"), Color)
        Dim weight As Single = Math.Max(1.0F, number(item, "LineWeight", 1) / 72 * dpi)
        Select Case Convert.ToString(member(item, "Kind"))
            Case "Text"
                drawText(g, item, x, y, w, itemColor, dpi)
            Case "Line"
                Using pen As New Pen(itemColor, weight)
                    g.DrawLine(pen, x, y, x + w, y + h)
                End Using
            Case "Box"
                Using pen As New Pen(itemColor, weight)
                    g.DrawRectangle(pen, Math.Min(x, x + w), Math.Min(y, y + h), Math.Abs(w), Math.Abs(h))
                End Using
            Case "Fill"
                Using brush As New SolidBrush(itemColor)
                    g.FillRectangle(brush, Math.Min(x, x + w), Math.Min(y, y + h), Math.Abs(w), Math.Abs(h))
                End Using
            Case "Image"
                Using picture As Bitmap = imageOf(member(item, "Image"))
                    If picture Is Nothing Then Exit Select
                    Dim state As Drawing2D.GraphicsState = g.Save()
                    g.SetClip(New RectangleF(x, y, w, h))
                    g.DrawImage(picture, number(item, "ImageX", 0) * dpi, number(item, "ImageY", 0) * dpi, number(item, "ImageW", 0) * dpi, number(item, "ImageH", 0) * dpi)
                    g.Restore(state)
                End Using
        End Select
    End Sub

    ''' <summary>
    ''' One line of text whose top left is (x, y), w wide, with its baseline 0.9 of the font size
    ''' below the top, as the PDF export places it.
    ''' </summary>
    Private Shared Sub drawText(ByVal g As Graphics, ByVal item As Object, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal textColor As Color, ByVal dpi As Single)
        Dim text As String = Convert.ToString(member(item, "Text"))
        If String.IsNullOrEmpty(text) Then Exit Sub
        Dim style As Object = member(item, "Style")
        Dim sizePt As Single = number(style, "Size", 10)
        Dim fontStyle As FontStyle = FontStyle.Regular
        If CBool(If(member(style, "Bold"), False)) Then fontStyle = fontStyle Or FontStyle.Bold
        If CBool(If(member(style, "Italic"), False)) Then fontStyle = fontStyle Or FontStyle.Italic
        If CBool(If(member(style, "Underline"), False)) Then fontStyle = fontStyle Or FontStyle.Underline
        Dim family As String = Convert.ToString(If(member(style, "Family"), "Arial"))
        Dim sizePx As Single = Math.Max(1.0F, sizePt / 72 * dpi)
        Dim font As Font
        Try
            font = New Font(family, sizePx, fontStyle, GraphicsUnit.Pixel)
        Catch ex As ArgumentException
            font = New Font(FontFamily.GenericSansSerif, sizePx, fontStyle, GraphicsUnit.Pixel)
        End Try
        Using font
            Dim ascent As Single = font.Size * font.FontFamily.GetCellAscent(fontStyle) / font.FontFamily.GetEmHeight(fontStyle)
            ' The screen font may be wider than the one the layout measured (W), so a wider line
            ' is narrowed to the width it was given.
            Dim measured As Single = g.MeasureString(text, font, PointF.Empty, StringFormat.GenericTypographic).Width
            Dim scaleX As Single = 1
            If measured > w AndAlso w > 0 Then scaleX = w / measured
            Dim state As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(x, y + 0.9F * sizePx - ascent)
            g.ScaleTransform(scaleX, 1)
            Using brush As New SolidBrush(textColor)
                g.DrawString(text, font, brush, 0, 0, StringFormat.GenericTypographic)
            End Using
            g.Restore(state)
        End Using
    End Sub

    ''' <summary>A picture kept as RGB bytes, top row first (Width, Height, Rgb).</summary>
    Private Shared Function imageOf(ByVal picture As Object) As Bitmap
        Dim rgb As Byte() = TryCast(member(picture, "Rgb"), Byte())
        If rgb Is Nothing Then Return Nothing
        Dim width As Integer = CInt(member(picture, "Width")), height As Integer = CInt(member(picture, "Height"))
        If width <= 0 OrElse height <= 0 OrElse rgb.Length < width * height * 3 Then Return Nothing
        Dim bmp As New Bitmap(width, height)
        For row As Integer = 0 To height - 1
            For col As Integer = 0 To width - 1
                Dim i As Integer = (row * width + col) * 3
                bmp.SetPixel(col, row, Color.FromArgb(rgb(i), rgb(i + 1), rgb(i + 2)))
            Next
        Next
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
        _zoom = CSng(Val(cboZoom.Text)) / 100
        If _zoom <= 0 Then _zoom = 1
        showPage()
    End Sub
End Class
