' Stand-in for DataDynamics ActiveReports (document, data source, PDF export, style rules), written for this project.
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports.Document

    ''' <summary>The pages a report run produced.</summary>
    Public Class Document
        Public ReadOnly Property Pages As List(Of Page) = New List(Of Page)
    End Class

    ''' <summary>One page: its size and the text, lines and pictures on it (inches from the top left corner).</summary>
    Public Class Page
        Friend ReadOnly Items As New List(Of PageItem)

        Friend Sub New(width As Single, height As Single)
            Me.Width = width
            Me.Height = height
        End Sub

        ''' <summary>Paper width in inches.</summary>
        Public ReadOnly Property Width As Single
        ''' <summary>Paper height in inches.</summary>
        Public ReadOnly Property Height As Single

        ''' <summary>Draws the page's items into bounds, scaled from the page size, placed as the PDF export places them.</summary>
        Public Sub Draw(g As Graphics, bounds As RectangleF)
            Dim dpi As Single = bounds.Width / Width
            Dim pageState As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(bounds.X, bounds.Y)
            g.ScaleTransform(1, bounds.Height / Height / dpi)
            For Each it As PageItem In Items
                Dim x As Single = it.X * dpi, y As Single = it.Y * dpi, w As Single = it.W * dpi, h As Single = it.H * dpi
                Select Case it.Kind
                    Case ItemKind.Text
                        DrawText(g, it, x, y, w, dpi)
                    Case ItemKind.Line, ItemKind.Box
                        Using pen As New Pen(it.Color, Math.Max(1.0F, it.LineWeight / 72 * dpi))
                            If it.Kind = ItemKind.Line Then g.DrawLine(pen, x, y, x + w, y + h) Else g.DrawRectangle(pen, Math.Min(x, x + w), Math.Min(y, y + h), Math.Abs(w), Math.Abs(h))
                        End Using
                    Case ItemKind.Image
                        Using picture As Bitmap = it.Image.ToBitmap()
                            Dim state As Drawing2D.GraphicsState = g.Save()
                            g.SetClip(New RectangleF(x, y, w, h))
                            g.DrawImage(picture, it.ImageX * dpi, it.ImageY * dpi, it.ImageW * dpi, it.ImageH * dpi)
                            g.Restore(state)
                        End Using
                End Select
            Next
            g.Restore(pageState)
        End Sub

        ''' <summary>One line of text with its baseline 0.9 of the font size below its top, narrowed to the width W the layout measured when the screen font is wider.</summary>
        Private Shared Sub DrawText(g As Graphics, it As PageItem, x As Single, y As Single, w As Single, dpi As Single)
            If String.IsNullOrEmpty(it.Text) Then Return
            Dim style As FontStyle = If(it.Style.Bold, FontStyle.Bold, FontStyle.Regular) Or If(it.Style.Italic, FontStyle.Italic, FontStyle.Regular)
            Dim sizePx As Single = Math.Max(1.0F, it.Style.Size / 72 * dpi)
            Dim created As Font
            Try
                created = New Font(it.Style.Family, sizePx, style, GraphicsUnit.Pixel)
            Catch ex As ArgumentException
                created = New Font(FontFamily.GenericSansSerif, sizePx, style, GraphicsUnit.Pixel)
            End Try
            Using font As Font = created, brush As New SolidBrush(it.Color)
                Dim ascent As Single = font.Size * font.FontFamily.GetCellAscent(style) / font.FontFamily.GetEmHeight(style)
                Dim measured As Single = g.MeasureString(it.Text, font, PointF.Empty, StringFormat.GenericTypographic).Width
                Dim state As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(x, y + 0.9F * sizePx - ascent)
                If measured > w AndAlso w > 0 Then g.ScaleTransform(w / measured, 1)
                g.DrawString(it.Text, font, brush, 0, 0, StringFormat.GenericTypographic)
                g.Restore(state)
            End Using
        End Sub
    End Class

    Friend Enum ItemKind
        Text
        Line
        Box
        Image
    End Enum

    ''' <summary>A drawn item. A line runs from (X, Y) by (W, H); text is one line whose top left is (X, Y).</summary>
    Friend Class PageItem
        Public Kind As ItemKind
        Public X, Y, W, H As Single
        Public Text As String
        Public Style As TextStyle
        Public Color As Color = Color.Black
        Public LineWeight As Single = 1
        Public Image As RasterImage
        Public ImageX, ImageY, ImageW, ImageH As Single

        Public ReadOnly Property Top As Single
            Get
                Return If(H < 0, Y + H, Y)
            End Get
        End Property

        Public ReadOnly Property Extent As Single
            Get
                Return Math.Abs(H)
            End Get
        End Property

        Public Function Shifted(dx As Single, dy As Single) As PageItem
            Dim c As PageItem = DirectCast(MemberwiseClone(), PageItem)
            c.X += dx : c.Y += dy : c.ImageX += dx : c.ImageY += dy
            Return c
        End Function

        Public Shared Function Line(x As Single, y As Single, w As Single, h As Single, weight As Single, c As Color) As PageItem
            Return New PageItem With {.Kind = ItemKind.Line, .X = x, .Y = y, .W = w, .H = h, .LineWeight = weight, .Color = c}
        End Function

        Public Shared Function Box(x As Single, y As Single, w As Single, h As Single, weight As Single, c As Color) As PageItem
            Return New PageItem With {.Kind = ItemKind.Box, .X = x, .Y = y, .W = w, .H = h, .LineWeight = weight, .Color = c}
        End Function
    End Class

    ''' <summary>A decoded picture: RGB bytes, top row first, composited over white.</summary>
    Friend Class RasterImage
        Public Width, Height As Integer
        Public Rgb As Byte()

        Public Shared Function FromData(data As Byte(), fallback As Image) As RasterImage
            Try
                If data IsNot Nothing AndAlso data.Length > 0 Then
                    Using ms As New MemoryStream(data), bmp As New Bitmap(ms)
                        Return FromBitmap(bmp)
                    End Using
                End If
                If fallback IsNot Nothing Then
                    Using bmp As New Bitmap(fallback)
                        Return FromBitmap(bmp)
                    End Using
                End If
            Catch ex As ArgumentException
                Return Nothing
            End Try
            Return Nothing
        End Function

        Public Function ToBitmap() As Bitmap
            Dim bmp As New Bitmap(Width, Height)
            For y As Integer = 0 To Height - 1
                For x As Integer = 0 To Width - 1
                    Dim i As Integer = (y * Width + x) * 3
                    bmp.SetPixel(x, y, Color.FromArgb(Rgb(i), Rgb(i + 1), Rgb(i + 2)))
                Next
            Next
            Return bmp
        End Function

        Private Shared Function FromBitmap(bmp As Bitmap) As RasterImage
            Dim img As New RasterImage With {.Width = bmp.Width, .Height = bmp.Height, .Rgb = New Byte(bmp.Width * bmp.Height * 3 - 1) {}}
            For y As Integer = 0 To bmp.Height - 1
                For x As Integer = 0 To bmp.Width - 1
                    Dim c As Color = bmp.GetPixel(x, y)
                    Dim i As Integer = (y * bmp.Width + x) * 3
                    img.Rgb(i) = CByte((CInt(c.R) * c.A + 255 * (255 - c.A)) \ 255)
                    img.Rgb(i + 1) = CByte((CInt(c.G) * c.A + 255 * (255 - c.A)) \ 255)
                    img.Rgb(i + 2) = CByte((CInt(c.B) * c.A + 255 * (255 - c.A)) \ 255)
                Next
            Next
            Return img
        End Function
    End Class

    ''' <summary>A text style resolved from CSS-like declarations; PDF output uses the standard Helvetica and Times fonts.</summary>
    Friend Class TextStyle
        Public Family As String = "Arial"
        Public Size As Single = 10
        Public Bold, Italic As Boolean
        Public Color As Color = Color.Black
        Public Align As String = "left"
        Public VAlign As String = "top"

        Public ReadOnly Property LineHeight As Single
            Get
                Return Size * 1.2F / 72
            End Get
        End Property

        Public ReadOnly Property PdfFont As String
            Get
                If Family.ToLowerInvariant().Contains("times") Then Return If(Bold, If(Italic, "Times-BoldItalic", "Times-Bold"), If(Italic, "Times-Italic", "Times-Roman"))
                Return "Helvetica" & If(Bold OrElse Italic, "-" & If(Bold, "Bold", "") & If(Italic, "Oblique", ""), "")
            End Get
        End Property

        Public Shared Function FromCss(css As Dictionary(Of String, String)) As TextStyle
            Dim s As New TextStyle
            Dim v As String = Nothing
            If css.TryGetValue("font-family", v) Then s.Family = v.Split(","c)(0).Trim(" "c, "'"c, """"c)
            If css.TryGetValue("font-size", v) Then
                Dim m As Match = Regex.Match(v, "^\s*([0-9.]+)")
                If m.Success Then s.Size = CSng(Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture))
            End If
            If css.TryGetValue("font-weight", v) Then s.Bold = v.ToLower().StartsWith("bold")
            If css.TryGetValue("font-style", v) Then s.Italic = v.ToLower() = "italic"
            If css.TryGetValue("text-align", v) Then s.Align = v.ToLower()
            If css.TryGetValue("vertical-align", v) Then s.VAlign = v.ToLower()
            If css.TryGetValue("color", v) Then s.Color = ColorTranslator.FromHtml(v)
            Return s
        End Function
    End Class

    Friend Module TextLayout
        ' Widths (1/1000 em) of characters 32 to 126 in Helvetica and Helvetica-Bold; Times is taken as 0.9 of these.
        Private ReadOnly Helvetica As Short() = {278, 278, 355, 556, 556, 889, 667, 191, 333, 333, 389, 584, 278, 333, 278, 278, 556, 556, 556, 556, 556, 556, 556, 556, 556, 556, 278, 278, 584, 584, 584, 556, 1015, 667, 667, 722, 722, 667, 611, 778, 722, 278, 500, 667, 556, 833, 722, 778, 667, 778, 722, 667, 611, 722, 667, 944, 667, 667, 611, 278, 278, 278, 469, 556, 333, 556, 556, 500, 556, 556, 278, 556, 556, 222, 222, 500, 222, 833, 556, 556, 556, 556, 333, 500, 278, 556, 500, 722, 500, 500, 500, 334, 260, 334, 584}
        Private ReadOnly HelveticaBold As Short() = {278, 333, 474, 556, 556, 889, 722, 238, 333, 333, 389, 584, 278, 333, 278, 278, 556, 556, 556, 556, 556, 556, 556, 556, 556, 556, 333, 333, 584, 584, 584, 611, 975, 722, 722, 722, 722, 667, 611, 778, 722, 278, 556, 722, 611, 833, 722, 778, 667, 778, 722, 667, 611, 722, 667, 944, 667, 667, 611, 333, 278, 333, 584, 556, 333, 556, 611, 556, 611, 556, 333, 611, 611, 278, 278, 556, 278, 889, 611, 611, 611, 611, 389, 556, 333, 611, 556, 778, 556, 556, 500, 389, 280, 389, 584}

        ''' <summary>Width of text in points.</summary>
        Public Function Measure(text As String, style As TextStyle) As Single
            Dim font As String = style.PdfFont
            Dim table As Short() = If(style.Bold, HelveticaBold, Helvetica)
            Dim sum As Integer = 0
            For Each c As Char In text
                Dim i As Integer = AscW(c) - 32
                sum += If(i >= 0 AndAlso i < table.Length, table(i), 556)
            Next
            Return sum * style.Size / 1000 * If(font.StartsWith("Times"), 0.9F, 1)
        End Function

        Private Function ExpandTabs(text As String, style As TextStyle) As String
            Dim i As Integer = text.IndexOf(vbTab)
            Do While i >= 0
                Dim before As String = text.Substring(0, i)
                Dim w As Single = Measure(before, style)
                Dim target As Single = CSng((Math.Floor(w / 36) + 1) * 36)
                text = before & New String(" "c, CInt(Math.Max(1, Math.Ceiling((target - w) / Measure(" ", style))))) & text.Substring(i + 1)
                i = text.IndexOf(vbTab)
            Loop
            Return text
        End Function

        Public Function Wrap(text As String, style As TextStyle, maxWidth As Single) As List(Of String)
            Dim lines As New List(Of String)
            For Each para As String In text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
                Dim cur As String = ""
                For Each word As String In Regex.Split(ExpandTabs(para, style), "(?<= )")
                    If cur.Trim() <> "" AndAlso Measure(cur & word.TrimEnd(), style) > maxWidth Then
                        lines.Add(cur.TrimEnd())
                        cur = ""
                    End If
                    cur &= word
                    Do While cur.TrimEnd().Length > 1 AndAlso Measure(cur.TrimEnd(), style) > maxWidth
                        Dim n As Integer = cur.Length - 1
                        Do While n > 1 AndAlso Measure(cur.Substring(0, n), style) > maxWidth
                            n -= 1
                        Loop
                        lines.Add(cur.Substring(0, n))
                        cur = cur.Substring(n)
                    Loop
                Next
                lines.Add(cur.TrimEnd())
            Next
            Return lines
        End Function

        ''' <summary>
        ''' Adds one text item per line wrapped at the width (Y from the box top) and returns the height the lines take.
        ''' Text of a box that cannot grow is not wrapped when wrapping would overflow the box: its lines then run on to the right.
        ''' </summary>
        Public Function Lay(items As List(Of PageItem), text As String, style As TextStyle, x As Single, width As Single, boxHeight As Single, canGrow As Boolean) As Single
            If text = "" Then Return 0
            Dim lines As List(Of String) = Wrap(text, style, width * 72)
            If Not canGrow AndAlso lines.Count * style.LineHeight > Math.Max(boxHeight, style.LineHeight) + 0.001 Then lines = Wrap(text, style, Single.MaxValue)
            Dim lh As Single = style.LineHeight
            Dim total As Single = lines.Count * lh
            Dim y0 As Single = If(total >= boxHeight OrElse style.VAlign <> "middle", 0, (boxHeight - total) / 2)
            For i As Integer = 0 To lines.Count - 1
                If lines(i) = "" Then Continue For
                Dim w As Single = Measure(lines(i), style) / 72
                Dim dx As Single = If(style.Align = "right", width - w, 0)
                items.Add(New PageItem With {.Kind = ItemKind.Text, .X = x + dx, .Y = y0 + i * lh, .W = w, .H = lh, .Text = lines(i), .Style = style, .Color = style.Color})
            Next
            Return total
        End Function

        ''' <summary>Plain text of RTF: paragraphs and line breaks become CR/LF, tabs stay, tables of fonts, colours and the like are dropped.</summary>
        Public Function RtfToText(rtf As String) As String
            If rtf Is Nothing Then Return ""
            If Not rtf.TrimStart().StartsWith("{\rtf") Then Return rtf
            Dim sb As New StringBuilder
            Dim depth As Integer = 0, skipDepth As Integer = -1
            Dim i As Integer = 0
            Do While i < rtf.Length
                Dim c As Char = rtf(i)
                If c = "{"c Then
                    depth += 1
                    If skipDepth < 0 AndAlso Regex.IsMatch(rtf.Substring(i + 1, Math.Min(20, rtf.Length - i - 1)), "^\\(\*|fonttbl|colortbl|stylesheet|info|pict|listtable|listoverridetable)") Then skipDepth = depth
                    i += 1
                ElseIf c = "}"c Then
                    If depth = skipDepth Then skipDepth = -1
                    depth -= 1
                    i += 1
                ElseIf c = "\"c AndAlso i + 1 < rtf.Length Then
                    Dim m As Match = Regex.Match(rtf.Substring(i, Math.Min(40, rtf.Length - i)), "^\\([a-zA-Z]+)(-?\d+)? ?|^\\'([0-9a-fA-F]{2})|^\\(.)", RegexOptions.Singleline)
                    i += m.Length
                    If skipDepth >= 0 Then Continue Do
                    If m.Groups(1).Success Then
                        Select Case m.Groups(1).Value
                            Case "par", "line" : sb.Append(vbCrLf)
                            Case "tab" : sb.Append(vbTab)
                        End Select
                    ElseIf m.Groups(3).Success Then
                        sb.Append(ChrW(Convert.ToInt32(m.Groups(3).Value, 16)))
                    ElseIf m.Groups(4).Success Then
                        Dim s As String = m.Groups(4).Value
                        If s = "~" Then sb.Append(" ") Else If "\{}".Contains(s) Then sb.Append(s)
                    End If
                Else
                    If skipDepth < 0 AndAlso c <> vbCr AndAlso c <> vbLf Then sb.Append(c)
                    i += 1
                End If
            Loop
            Return sb.ToString().TrimEnd(vbCr(0), vbLf(0))
        End Function
    End Module

End Namespace

Namespace DataDynamics.ActiveReports.DataSources

    ''' <summary>Records from an XML file: the nodes RecordsetPattern (XPath) selects in the file FileURL.</summary>
    Public Class XMLDataSource
        Public Property FileURL As String = ""
        Public Property RecordsetPattern As String = ""

        Friend Function Records() As List(Of XmlNode)
            Dim path As String = FileURL
            If Not File.Exists(path) AndAlso IO.Path.DirectorySeparatorChar = "/"c Then path = path.Replace("\"c, "/"c)
            Dim doc As New XmlDocument
            Using s As Stream = File.OpenRead(path)
                doc.Load(s)
            End Using
            Return doc.SelectNodes(RecordsetPattern).Cast(Of XmlNode)().ToList()
        End Function
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Export.Pdf

    ''' <summary>Writes a report document as PDF: one page per document page, standard Type1 fonts (WinAnsi), pictures as RGB images.</summary>
    Public Class PdfExport

        ''' <summary>
        ''' Text is written only in the built-in Helvetica or Times faces that TextStyle.PdfFont
        ''' picks, whatever family the style names, and characters WinAnsi cannot encode print as
        ''' "?"; ActiveReports by default embeds the report's own TrueType fonts instead.
        ''' </summary>
        Public Sub Export(document As Global.DataDynamics.ActiveReports.Document.Document, filePath As String)
            Dim items As List(Of Global.DataDynamics.ActiveReports.Document.PageItem) = document.Pages.SelectMany(Function(p) p.Items).ToList()
            Dim fonts As List(Of String) = items.Where(Function(i) i.Kind = ItemKind.Text).Select(Function(i) i.Style.PdfFont).Distinct().ToList()
            Dim images As List(Of RasterImage) = items.Where(Function(i) i.Kind = ItemKind.Image).Select(Function(i) i.Image).Distinct().ToList()
            Dim firstFont As Integer = 3, firstImage As Integer = 3 + fonts.Count, firstPage As Integer = firstImage + images.Count
            Dim count As Integer = firstPage + document.Pages.Count * 2 - 1
            Dim offsets(count) As Long
            Using out As New MemoryStream
                Dim put As Action(Of String) = Sub(s) out.Write(s.Select(Function(ch) CByte(AscW(ch) And &HFF)).ToArray(), 0, s.Length)
                Dim obj As Action(Of Integer, String) = Sub(n, body)
                                                            offsets(n) = out.Position
                                                            put(n & " 0 obj" & vbLf & body & vbLf & "endobj" & vbLf)
                                                        End Sub
                Dim stream As Action(Of Integer, String, Byte()) = Sub(n, dict, data)
                                                                       offsets(n) = out.Position
                                                                       put(n & " 0 obj" & vbLf & "<< " & dict & " /Length " & data.Length & " >>" & vbLf & "stream" & vbLf)
                                                                       out.Write(data, 0, data.Length)
                                                                       put(vbLf & "endstream" & vbLf & "endobj" & vbLf)
                                                                   End Sub
                put("%PDF-1.4" & vbLf & "%" & ChrW(226) & ChrW(227) & ChrW(207) & ChrW(211) & vbLf)
                obj(1, "<< /Type /Catalog /Pages 2 0 R >>")
                obj(2, "<< /Type /Pages /Kids [" & String.Join(" ", Enumerable.Range(0, document.Pages.Count).Select(Function(k) (firstPage + 2 * k) & " 0 R")) & "] /Count " & document.Pages.Count & " >>")
                For k As Integer = 0 To fonts.Count - 1
                    obj(firstFont + k, "<< /Type /Font /Subtype /Type1 /BaseFont /" & fonts(k) & " /Encoding /WinAnsiEncoding >>")
                Next
                For k As Integer = 0 To images.Count - 1
                    stream(firstImage + k, "/Type /XObject /Subtype /Image /Width " & images(k).Width & " /Height " & images(k).Height & " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /FlateDecode", Zlib(images(k).Rgb))
                Next
                Dim resources As String = "/Resources << /Font << " & String.Join(" ", Enumerable.Range(0, fonts.Count).Select(Function(k) "/F" & (k + 1) & " " & (firstFont + k) & " 0 R")) &
                    " >> /XObject << " & String.Join(" ", Enumerable.Range(0, images.Count).Select(Function(k) "/Im" & (k + 1) & " " & (firstImage + k) & " 0 R")) & " >> >>"
                For k As Integer = 0 To document.Pages.Count - 1
                    Dim page As Global.DataDynamics.ActiveReports.Document.Page = document.Pages(k)
                    obj(firstPage + 2 * k, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & N(page.Width * 72) & " " & N(page.Height * 72) & "] " & resources & " /Contents " & (firstPage + 2 * k + 1) & " 0 R >>")
                    Dim content As String = PageContent(page, fonts, images)
                    stream(firstPage + 2 * k + 1, "", content.Select(Function(ch) CByte(AscW(ch) And &HFF)).ToArray())
                Next
                Dim xref As Long = out.Position
                put("xref" & vbLf & "0 " & (count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For n As Integer = 1 To count
                    put(offsets(n).ToString("0000000000") & " 00000 n " & vbLf)
                Next
                put("trailer" & vbLf & "<< /Size " & (count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                File.WriteAllBytes(filePath, out.ToArray())
            End Using
        End Sub

        Private Shared Function N(v As Double) As String
            Return Math.Round(v, 3).ToString("0.###", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Rgb(c As Color) As String
            Return N(c.R / 255) & " " & N(c.G / 255) & " " & N(c.B / 255)
        End Function

        Private Shared Function PageContent(page As Global.DataDynamics.ActiveReports.Document.Page, fonts As List(Of String), images As List(Of RasterImage)) As String
            Dim sb As New StringBuilder
            Dim px As Func(Of Single, String) = Function(x) N(x * 72)
            Dim py As Func(Of Single, String) = Function(y) N((page.Height - y) * 72)
            For Each it As Global.DataDynamics.ActiveReports.Document.PageItem In page.Items
                Select Case it.Kind
                    Case ItemKind.Text
                        Dim size As Single = it.Style.Size
                        Dim baseline As Single = it.Y + 0.9F * size / 72
                        sb.Append("BT /F").Append(fonts.IndexOf(it.Style.PdfFont) + 1).Append(" ").Append(N(size)).Append(" Tf ").Append(Rgb(it.Color)).Append(" rg ")
                        sb.Append(px(it.X)).Append(" ").Append(py(baseline)).Append(" Td (").Append(Escape(it.Text)).Append(") Tj ET").Append(vbLf)
                    Case ItemKind.Line
                        sb.Append(N(If(it.LineWeight > 0, it.LineWeight, 0.5))).Append(" w ").Append(Rgb(it.Color)).Append(" RG ").Append(px(it.X)).Append(" ").Append(py(it.Y)).Append(" m ")
                        sb.Append(px(it.X + it.W)).Append(" ").Append(py(it.Y + it.H)).Append(" l S").Append(vbLf)
                    Case ItemKind.Box
                        sb.Append(N(it.LineWeight)).Append(" w ").Append(Rgb(it.Color)).Append(" RG ")
                        sb.Append(px(it.X)).Append(" ").Append(py(it.Y + it.H)).Append(" ").Append(N(it.W * 72)).Append(" ").Append(N(it.H * 72)).Append(" re S").Append(vbLf)
                    Case ItemKind.Image
                        sb.Append("q ").Append(px(it.X)).Append(" ").Append(py(it.Y + it.H)).Append(" ").Append(N(it.W * 72)).Append(" ").Append(N(it.H * 72)).Append(" re W n ")
                        sb.Append(N(it.ImageW * 72)).Append(" 0 0 ").Append(N(it.ImageH * 72)).Append(" ").Append(px(it.ImageX)).Append(" ").Append(py(it.ImageY + it.ImageH)).Append(" cm /Im").Append(images.IndexOf(it.Image) + 1).Append(" Do Q").Append(vbLf)
                End Select
            Next
            Return sb.ToString()
        End Function

        ' WinAnsi codes of the characters outside Latin-1 that reports commonly contain.
        Private Shared ReadOnly WinAnsi As Dictionary(Of Char, Integer) = New Integer() {&H20AC, &H201A, &H201E, &H2026, &H2018, &H2019, &H201C, &H201D, &H2022, &H2013, &H2014, &H2122}.Zip(
            {&H80, &H82, &H84, &H85, &H91, &H92, &H93, &H94, &H95, &H96, &H97, &H99}, Function(u, w) New KeyValuePair(Of Char, Integer)(ChrW(u), w)).ToDictionary(Function(k) k.Key, Function(k) k.Value)

        ''' <summary>A PDF literal string body in WinAnsi: \ ( ) escaped, bytes outside printable ASCII written as octal.</summary>
        Private Shared Function Escape(text As String) As String
            Dim sb As New StringBuilder
            For Each c As Char In text
                Dim code As Integer = AscW(c)
                If WinAnsi.ContainsKey(c) Then code = WinAnsi(c) Else If code > 255 OrElse (code >= &H80 AndAlso code < &HA0) Then code = AscW("?"c)
                If c = "\"c OrElse c = "("c OrElse c = ")"c Then
                    sb.Append("\"c).Append(c)
                ElseIf code < 32 OrElse code > 126 Then
                    sb.Append("\"c).Append(Convert.ToString(code, 8).PadLeft(3, "0"c))
                Else
                    sb.Append(ChrW(code))
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>zlib (RFC 1950) compression, as FlateDecode reads it.</summary>
        Private Shared Function Zlib(data As Byte()) As Byte()
            Using ms As New MemoryStream
                ms.WriteByte(&H78) : ms.WriteByte(&H9C)
                Using z As New DeflateStream(ms, CompressionMode.Compress, True)
                    z.Write(data, 0, data.Length)
                End Using
                Dim a As UInteger = 1, b As UInteger = 0
                For Each x As Byte In data
                    a = (a + x) Mod 65521UI
                    b = (b + a) Mod 65521UI
                Next
                Dim adler As UInteger = (b << 16) Or a
                ms.Write({CByte(adler >> 24), CByte((adler >> 16) And &HFF), CByte((adler >> 8) And &HFF), CByte(adler And &HFF)}, 0, 4)
                Return ms.ToArray()
            End Using
        End Function
    End Class

End Namespace

Namespace DDCssLib

    ''' <summary>A named style rule (CSS declarations), optionally based on another rule.</summary>
    Public Class StyleSheetRule
        Friend ReadOnly Css As String
        Friend ReadOnly Name As String
        Friend ReadOnly BaseName As String

        Public Sub New(cssText As String, name As String, Optional baseName As String = "")
            Css = cssText
            Me.Name = name
            Me.BaseName = If(baseName, "")
        End Sub
    End Class

End Namespace
