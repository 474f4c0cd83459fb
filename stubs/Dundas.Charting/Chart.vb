' Stand-in for the Dundas Chart for Windows Forms (Dundas.Charting.WinControl), written for this project.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Dundas.Charting.WinControl

    ''' <summary>
    ''' A chart control drawn with GDI+: visible chart areas stacked top to bottom, each with its axes,
    ''' grid, column series, value labels, X selection band and cursor line. A mouse drag along X sets
    ''' CursorX.SelectionStart/End in axis values and raises SelectionRangeChanged; on a zoomable X axis the
    ''' drag also zooms, and the "Reset zoom" button raises AxisScrollBarClicked (ZoomReset).
    ''' </summary>
    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private _initializing As Boolean
        Private _dragArea As ChartArea
        Private _dragStartX As Integer
        Private _dragStart As Double
        Private _tip As ToolTip
        Private _tipText As String = ""

        Public Event AxisScrollBarClicked As EventHandler(Of ScrollBarEventArgs)
        Public Event SelectionRangeChanged As EventHandler(Of CursorEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
            ChartAreas = New ChartAreaCollection(Me)
            Series = New SeriesCollection(Me)
            Legends = New ChartCollection(Of Legend)(Me, Function(l) l.Name)
            Titles = New ChartCollection(Of Title)(Me, Function(t) t.Name)
        End Sub

        Public ReadOnly Property ChartAreas As ChartAreaCollection
        Public ReadOnly Property Series As SeriesCollection
        ''' <summary>
        ''' Legends and Titles are only kept as collections here: nothing in this stub draws a
        ''' legend or a title, while the library renders both on the chart.
        ''' </summary>
        Public ReadOnly Property Legends As ChartCollection(Of Legend)
        Public ReadOnly Property Titles As ChartCollection(Of Title)
        ''' <summary>
        ''' BorderSkin is stored but never painted in this stub, unlike the library, which draws the
        ''' chosen skin as a frame around the chart.
        ''' </summary>
        Public ReadOnly Property BorderSkin As BorderSkin = New BorderSkin
        Public Property BackGradientEndColor As Color
        Public Property BackGradientType As GradientType
        Public Property BorderLineColor As Color = Color.Gray
        Public Property BorderLineStyle As ChartDashStyle
        ''' <summary>
        ''' Palette is stored but never read: columns are filled from each series' own Color,
        ''' whereas the library takes the colors of series that set none from the palette.
        ''' </summary>
        Public Property Palette As ChartColorPalette
        Public Property AntiAliasing As AntiAliasing

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Invalidate()
        End Sub

#Region "Layout"
        Private Class AreaLayout
            Public Area As ChartArea
            Public Plot As RectangleF
            Public ResetButton As RectangleF
            Public ShowY2 As Boolean
            Public XLabels, YLabels, Y2Labels As List(Of KeyValuePair(Of Double, String))
            Public XLabelSizes As List(Of SizeF)

            Public Function PX(v As Double) As Single
                Dim a As Axis = Area.AxisX
                Return CSng(Plot.Left + (v - a.ViewMin) / (a.ViewMax - a.ViewMin) * Plot.Width)
            End Function

            Public Function PY(v As Double, secondary As Boolean) As Single
                Dim a As Axis = If(secondary, Area.AxisY2, Area.AxisY)
                Return CSng(Plot.Bottom - (v - a.ViewMin) / (a.ViewMax - a.ViewMin) * Plot.Height)
            End Function

            Public Function XAt(px As Single) As Double
                Dim a As Axis = Area.AxisX
                Dim range As Double = a.ViewMax - a.ViewMin
                Dim v As Double = a.ViewMin + (Math.Max(Plot.Left, Math.Min(Plot.Right, px)) - Plot.Left) / Plot.Width * range
                Return If(range > 0, Math.Round(v, CInt(Math.Max(0, Math.Min(10, 3 - Math.Floor(Math.Log10(range)))))), v)
            End Function

            ''' <summary>The column rectangles of a series' points (Nothing for points outside the view).</summary>
            Public Function Columns(s As Series, slot As Integer, slots As Integer) As RectangleF?()
                Dim w As Double = Area.Spacing * s.PointWidth / slots
                Dim ax As Axis = Area.AxisY
                Dim baseY As Single = PY(Math.Max(ax.ViewMin, Math.Min(ax.ViewMax, 0)), False)
                Return s.Points.Select(Function(p)
                                           Dim y As Double = p.YValue
                                           If Double.IsNaN(y) Then Return CType(Nothing, RectangleF?)
                                           Dim x0 As Double = p.XValue - Area.Spacing * s.PointWidth / 2 + w * slot
                                           Dim l As Single = PX(x0), r As Single = PX(x0 + w)
                                           If r < Plot.Left OrElse l > Plot.Right Then Return CType(Nothing, RectangleF?)
                                           Dim t As Single = PY(y, False)
                                           Return New RectangleF(l, Math.Min(t, baseY), Math.Max(1, r - l), Math.Abs(baseY - t))
                                       End Function).ToArray()
            End Function
        End Class

        Private Shared Function FormatValue(v As Double, stepSize As Double) As String
            Dim decimals As Integer = CInt(Math.Max(0, Math.Min(10, Math.Ceiling(-Math.Log10(If(stepSize > 0, stepSize, 1))) + 1)))
            Return Math.Round(v, decimals).ToString()
        End Function

        Private Shared Function AxisLabels(a As Axis, series As List(Of Series)) As List(Of KeyValuePair(Of Double, String))
            Dim result As New List(Of KeyValuePair(Of Double, String))
            Dim lo As Double = a.ViewMin, hi As Double = a.ViewMax
            If Double.IsNaN(lo) OrElse Double.IsNaN(hi) OrElse hi <= lo Then Return result
            If a.Categorical Then
                For Each p As DataPoint In series.SelectMany(Function(s) s.Points)
                    If p.AxisLabel <> "" AndAlso p.XValue >= lo AndAlso p.XValue <= hi AndAlso Not result.Any(Function(k) k.Key = p.XValue) Then result.Add(New KeyValuePair(Of Double, String)(p.XValue, p.AxisLabel))
                Next
                Return result
            End If
            Dim st As Double = a.StepFor(lo, hi)
            Dim origin As Double = If(a.MinimumSet, a.Minimum, 0)
            Dim v As Double = origin + Math.Ceiling((lo - origin) / st - 0.000001) * st
            Do While v <= hi + st * 0.000001
                result.Add(New KeyValuePair(Of Double, String)(v, FormatValue(v, st)))
                v += st
            Loop
            Return result
        End Function

        Private Function Layouts(g As Graphics) As List(Of AreaLayout)
            Dim result As New List(Of AreaLayout)
            Dim bounds As New RectangleF(4, 4, Width - 8, Height - 8)
            Dim visible As List(Of ChartArea) = ChartAreas.Where(Function(a) a.Visible).ToList()
            For i As Integer = 0 To visible.Count - 1
                Dim a As ChartArea = visible(i)
                a.ReCalc()
                Dim r As New RectangleF(bounds.X, bounds.Y + i * bounds.Height / visible.Count, bounds.Width, bounds.Height / visible.Count)
                Dim ser As List(Of Series) = a.SeriesIn()
                Dim l As New AreaLayout With {.Area = a, .ShowY2 = a.AxisY2.Enabled = AxisEnabled.True}
                l.XLabels = AxisLabels(a.AxisX, ser)
                l.YLabels = AxisLabels(a.AxisY, ser)
                l.Y2Labels = If(l.ShowY2, AxisLabels(a.AxisY2, ser), New List(Of KeyValuePair(Of Double, String)))
                l.XLabelSizes = l.XLabels.Select(Function(k) g.MeasureString(k.Value, a.AxisX.LabelStyle.Font)).ToList()
                Dim angle As Double = a.AxisX.LabelStyle.FontAngle * Math.PI / 180
                Dim xBlock As Single = If(l.XLabelSizes.Count = 0, 0, l.XLabelSizes.Max(Function(s) CSng(Math.Abs(s.Width * Math.Sin(angle)) + s.Height * Math.Cos(angle))))
                If a.AxisX.LabelStyle.OffsetLabels AndAlso angle = 0 AndAlso l.XLabelSizes.Count > 0 Then xBlock *= 2
                Dim titleH As Func(Of Axis, Single) = Function(ax) If(ax.Title <> "", g.MeasureString(ax.Title, ax.TitleFont).Height + 2, 0)
                Dim labelsW As Func(Of List(Of KeyValuePair(Of Double, String)), Axis, Single) = Function(ls, ax) If(ls.Count = 0, 0, ls.Max(Function(k) g.MeasureString(k.Value, ax.LabelStyle.Font).Width))
                Dim left As Single = labelsW(l.YLabels, a.AxisY) + 6 + titleH(a.AxisY)
                Dim right As Single = If(l.ShowY2, labelsW(l.Y2Labels, a.AxisY2) + 6 + titleH(a.AxisY2), 12)
                If angle > 0 AndAlso l.XLabelSizes.Count > 0 Then right = Math.Max(right, CSng(l.XLabelSizes.Last.Width * Math.Cos(angle)))
                Dim bottom As Single = xBlock + 6 + titleH(a.AxisX)
                l.Plot = New RectangleF(r.X + left, r.Y + 12, Math.Max(10, r.Width - left - right), Math.Max(10, r.Height - 12 - bottom))
                If a.AxisX.View.IsZoomed Then
                    Dim sz As SizeF = g.MeasureString("Reset zoom", Font)
                    l.ResetButton = New RectangleF(l.Plot.Right - sz.Width - 6, l.Plot.Top + 2, sz.Width + 4, sz.Height + 2)
                End If
                result.Add(l)
            Next
            Return result
        End Function

        Private Function MeasureLayouts() As List(Of AreaLayout)
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                Return Layouts(g)
            End Using
        End Function
#End Region

#Region "Drawing"
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _initializing OrElse Width < 10 OrElse Height < 10 Then Return
            Dim g As Graphics = e.Graphics
            Dim whole As New Rectangle(0, 0, Width, Height)
            FillBack(g, whole, BackColor, BackGradientEndColor, BackGradientType)
            ' AntiAliasing is compared for equality with Graphics, so the combined value All turns
            ' smoothing off in this stub, while the library anti-aliases graphics for All as well;
            ' text rendering hints are never set here.
            g.SmoothingMode = If(AntiAliasing = AntiAliasing.Graphics, SmoothingMode.AntiAlias, SmoothingMode.None)
            For Each l As AreaLayout In Layouts(g)
                DrawArea(g, l)
            Next
            ' Any style other than NotSet draws a solid one-pixel gray rectangle here, whereas the
            ' library draws the border in the chosen dash style.
            If BorderLineStyle <> ChartDashStyle.NotSet Then
                Using pen As New Pen(BorderLineColor)
                    g.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                End Using
            End If
        End Sub

        Private Shared Sub FillBack(g As Graphics, r As RectangleF, c As Color, endColor As Color, type As GradientType)
            If c.IsEmpty OrElse r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using brush As Brush = If(type = GradientType.TopBottom AndAlso Not endColor.IsEmpty, New LinearGradientBrush(r, c, endColor, LinearGradientMode.Vertical), CType(New SolidBrush(c), Brush))
                g.FillRectangle(brush, r)
            End Using
        End Sub

        Private Sub DrawArea(g As Graphics, l As AreaLayout)
            Dim a As ChartArea = l.Area
            Dim p As RectangleF = l.Plot
            If a.ShadowOffset > 0 Then
                Using shadow As New SolidBrush(Color.FromArgb(60, 0, 0, 0))
                    g.FillRectangle(shadow, p.X + a.ShadowOffset, p.Y + a.ShadowOffset, p.Width, p.Height)
                End Using
            End If
            FillBack(g, p, If(a.BackColor.IsEmpty, Color.White, a.BackColor), a.BackGradientEndColor, a.BackGradientType)
            ' grid lines and axis labels
            For Each k In l.YLabels
                Dim y As Single = l.PY(k.Key, False)
                If a.AxisY.MajorGrid.Enabled Then DrawLine(g, a.AxisY.MajorGrid.LineColor, p.Left, y, p.Right, y)
                DrawText(g, k.Value, a.AxisY.LabelStyle.Font, p.Left - 4, y, StringAlignment.Far, StringAlignment.Center, 0)
            Next
            For Each k In l.Y2Labels
                Dim y As Single = l.PY(k.Key, True)
                If a.AxisY2.MajorGrid.Enabled Then DrawLine(g, a.AxisY2.MajorGrid.LineColor, p.Left, y, p.Right, y)
                DrawText(g, k.Value, a.AxisY2.LabelStyle.Font, p.Right + 4, y, StringAlignment.Near, StringAlignment.Center, 0)
            Next
            Dim angle As Integer = a.AxisX.LabelStyle.FontAngle
            For i As Integer = 0 To l.XLabels.Count - 1
                Dim x As Single = l.PX(l.XLabels(i).Key)
                If a.AxisX.MajorGrid.Enabled AndAlso Not a.AxisX.Categorical Then DrawLine(g, a.AxisX.MajorGrid.LineColor, x, p.Top, x, p.Bottom)
                Dim top As Single = p.Bottom + 4 + If(a.AxisX.LabelStyle.OffsetLabels AndAlso angle = 0 AndAlso i Mod 2 = 1, l.XLabelSizes(i).Height, 0)
                If angle = 0 Then
                    DrawText(g, l.XLabels(i).Value, a.AxisX.LabelStyle.Font, x, top, StringAlignment.Center, StringAlignment.Near, 0)
                Else
                    DrawText(g, l.XLabels(i).Value, a.AxisX.LabelStyle.Font, x, top, StringAlignment.Near, StringAlignment.Center, angle)
                End If
            Next
            ' columns and their labels
            Dim ser As List(Of Series) = a.SeriesIn()
            Dim state As GraphicsState = g.Save()
            g.SetClip(p)
            For k As Integer = 0 To ser.Count - 1
                Dim s As Series = ser(k)
                Dim rects As RectangleF?() = l.Columns(s, k, ser.Count)
                For i As Integer = 0 To rects.Length - 1
                    If Not rects(i).HasValue Then Continue For
                    Dim pt As DataPoint = s.Points(i)
                    Dim r As RectangleF = rects(i).Value
                    ' Any hatch style other than None is drawn with the fixed Percent90 pattern in
                    ' this stub, while the library fills the column with the hatch pattern the
                    ' point names.
                    Using brush As Brush = If(pt.BackHatchStyle <> ChartHatchStyle.None, New HatchBrush(HatchStyle.Percent90, pt.BackGradientEndColor, s.Color), CType(New SolidBrush(s.Color), Brush))
                        g.FillRectangle(brush, r)
                    End Using
                    If s.BorderStyle <> ChartDashStyle.NotSet AndAlso pt.BorderWidth > 0 Then
                        Using pen As New Pen(If(s.BorderColor.IsEmpty, Color.Black, s.BorderColor), pt.BorderWidth)
                            g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                        End Using
                    End If
                Next
            Next
            g.Restore(state)
            For k As Integer = 0 To ser.Count - 1
                Dim rects As RectangleF?() = l.Columns(ser(k), k, ser.Count)
                For i As Integer = 0 To rects.Length - 1
                    Dim pt As DataPoint = ser(k).Points(i)
                    If Not rects(i).HasValue OrElse Not pt.ShowLabelAsValue Then Continue For
                    Dim text As String = FormatValue(pt.YValue, If(pt.YValue = Math.Round(pt.YValue), 1, 0.01))
                    Dim f As Font = If(pt.Font, a.AxisX.LabelStyle.Font)
                    Dim sz As SizeF = g.MeasureString(text, f)
                    Dim r As RectangleF = rects(i).Value
                    Dim lr As New RectangleF(r.X + r.Width / 2 - sz.Width / 2, If(pt.YValue >= 0, r.Top - sz.Height - 1, r.Bottom + 1), sz.Width, sz.Height)
                    If Not pt.LabelBackColor.IsEmpty Then FillBack(g, lr, pt.LabelBackColor, Color.Empty, GradientType.None)
                    g.DrawString(text, f, Brushes.Black, lr.Location)
                Next
            Next
            ' selection band and cursor line
            Dim cur As Cursor = a.CursorX
            If Not Double.IsNaN(cur.SelectionStart) AndAlso Not Double.IsNaN(cur.SelectionEnd) AndAlso cur.SelectionStart <> cur.SelectionEnd Then
                Dim x1 As Single = Math.Max(p.Left, Math.Min(p.Right, l.PX(Math.Min(cur.SelectionStart, cur.SelectionEnd))))
                Dim x2 As Single = Math.Max(p.Left, Math.Min(p.Right, l.PX(Math.Max(cur.SelectionStart, cur.SelectionEnd))))
                Using brush As New SolidBrush(Color.FromArgb(90, 100, 100, 100))
                    g.FillRectangle(brush, x1, p.Top, x2 - x1, p.Height)
                End Using
            End If
            If cur.UserEnabled AndAlso Not Double.IsNaN(cur.Position) Then
                Dim x As Single = l.PX(cur.Position)
                If x >= p.Left AndAlso x <= p.Right Then DrawLine(g, Color.Red, x, p.Top, x, p.Bottom)
            End If
            ' axis lines, titles, border and zoom reset button
            DrawLine(g, Color.Black, p.Left, p.Bottom, p.Right, p.Bottom)
            DrawLine(g, Color.Black, p.Left, p.Top, p.Left, p.Bottom)
            If l.ShowY2 Then DrawLine(g, Color.Black, p.Right, p.Top, p.Right, p.Bottom)
            If a.AxisX.Title <> "" Then DrawText(g, a.AxisX.Title, a.AxisX.TitleFont, p.Left + p.Width / 2, l.Plot.Bottom + (Height - 4 - l.Plot.Bottom) - g.MeasureString(a.AxisX.Title, a.AxisX.TitleFont).Height, StringAlignment.Center, StringAlignment.Near, 0)
            If a.AxisY.Title <> "" Then DrawText(g, a.AxisY.Title, a.AxisY.TitleFont, 4, p.Top + p.Height / 2, StringAlignment.Center, StringAlignment.Near, -90)
            If l.ShowY2 AndAlso a.AxisY2.Title <> "" Then DrawText(g, a.AxisY2.Title, a.AxisY2.TitleFont, Width - 4, p.Top + p.Height / 2, StringAlignment.Center, StringAlignment.Near, 90)
            ' As with the chart border, any style other than NotSet draws a solid line here rather
            ' than the chosen dash style.
            If a.BorderStyle <> ChartDashStyle.NotSet Then
                Using pen As New Pen(a.BorderColor)
                    g.DrawRectangle(pen, p.X, p.Y, p.Width, p.Height)
                End Using
            End If
            If a.AxisX.View.IsZoomed Then
                Dim b As RectangleF = l.ResetButton
                g.FillRectangle(Brushes.WhiteSmoke, b)
                g.DrawRectangle(Pens.Gray, b.X, b.Y, b.Width, b.Height)
                g.DrawString("Reset zoom", Font, Brushes.Black, b.X + 2, b.Y + 1)
            End If
        End Sub

        Private Shared Sub DrawLine(g As Graphics, c As Color, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
            Using pen As New Pen(c)
                g.DrawLine(pen, x1, y1, x2, y2)
            End Using
        End Sub

        ''' <summary>Draws text anchored at (x, y), rotated by angle degrees clockwise about the anchor.</summary>
        Private Shared Sub DrawText(g As Graphics, text As String, f As Font, x As Single, y As Single, h As StringAlignment, v As StringAlignment, angle As Integer)
            Using sf As New StringFormat With {.Alignment = h, .LineAlignment = v}
                Dim state As GraphicsState = g.Save()
                g.TranslateTransform(x, y)
                g.RotateTransform(angle)
                g.DrawString(text, f, Brushes.Black, 0, 0, sf)
                g.Restore(state)
            End Using
        End Sub
#End Region

#Region "Hit test and mouse"
        ''' <summary>The column under the pixel (x, y) of the control, or ChartElementType.Nothing with PointIndex -1.</summary>
        Public Function HitTest(x As Integer, y As Integer) As HitTestResult
            For Each l As AreaLayout In MeasureLayouts()
                Dim ser As List(Of Series) = l.Area.SeriesIn()
                For k As Integer = ser.Count - 1 To 0 Step -1
                    Dim rects As RectangleF?() = l.Columns(ser(k), k, ser.Count)
                    For i As Integer = 0 To rects.Length - 1
                        If rects(i).HasValue AndAlso RectangleF.Intersect(rects(i).Value, l.Plot).Contains(x, y) Then Return New HitTestResult(ChartElementType.DataPoint, ser(k), i)
                    Next
                Next
            Next
            Return New HitTestResult(ChartElementType.Nothing, Nothing, -1)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Invalidate()
            If e.Button <> MouseButtons.Left Then Return
            For Each l As AreaLayout In MeasureLayouts()
                If l.Area.AxisX.View.IsZoomed AndAlso l.ResetButton.Contains(e.X, e.Y) Then
                    Dim args As New ScrollBarEventArgs(ScrollBarButtonType.ZoomReset)
                    RaiseEvent AxisScrollBarClicked(Me, args)
                    If Not args.Handled Then l.Area.AxisX.View.ZoomReset()
                    Return
                End If
                Dim cur As Cursor = l.Area.CursorX
                If l.Plot.Contains(e.X, e.Y) AndAlso (cur.UserSelection OrElse cur.UserEnabled) Then
                    _dragArea = l.Area
                    _dragStartX = e.X
                    _dragStart = l.XAt(e.X)
                    If cur.UserSelection Then cur.SelectionStart = _dragStart : cur.SelectionEnd = _dragStart
                    Return
                End If
            Next
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _dragArea IsNot Nothing Then
                Dim l As AreaLayout = MeasureLayouts().FirstOrDefault(Function(x) x.Area Is _dragArea)
                If l IsNot Nothing AndAlso _dragArea.CursorX.UserSelection Then _dragArea.CursorX.SelectionEnd = If(Math.Abs(e.X - _dragStartX) < 3, _dragStart, l.XAt(e.X))
                Return
            End If
            Dim hit As HitTestResult = HitTest(e.X, e.Y)
            Dim text As String = If(hit.Series Is Nothing, "", hit.Series.Points(hit.PointIndex).ToolTip)
            If text <> _tipText Then
                If _tip Is Nothing Then _tip = New ToolTip
                _tip.SetToolTip(Me, text)
                _tipText = text
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim area As ChartArea = _dragArea
            _dragArea = Nothing
            If area Is Nothing Then Return
            Dim l As AreaLayout = MeasureLayouts().FirstOrDefault(Function(x) x.Area Is area)
            If l Is Nothing Then Return
            Dim endValue As Double = If(Math.Abs(e.X - _dragStartX) < 3, _dragStart, l.XAt(e.X))
            If area.CursorX.UserEnabled Then area.CursorX.Position = endValue
            If Not area.CursorX.UserSelection Then Return
            area.CursorX.SelectionStart = _dragStart
            area.CursorX.SelectionEnd = endValue
            RaiseEvent SelectionRangeChanged(Me, New CursorEventArgs(area, area.AxisX, _dragStart, endValue))
            If area.AxisX.View.Zoomable AndAlso endValue <> _dragStart Then
                area.AxisX.View.Zoom(_dragStart, endValue)
                area.CursorX.SelectionStart = Double.NaN
                area.CursorX.SelectionEnd = Double.NaN
            End If
        End Sub
#End Region

    End Class

End Namespace
