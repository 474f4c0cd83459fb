' Stand-in for the Dundas Chart for Windows Forms (Dundas.Charting.WinControl), written for this project.
Imports System.Collections.ObjectModel

Namespace Dundas.Charting.WinControl

    Public Enum GradientType
        None
        TopBottom
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Solid
    End Enum

    Public Enum LegendDocking
        Top
    End Enum

    Public Enum ChartColorPalette
        Dundas
    End Enum

    Public Enum AntiAliasing
        None
        Graphics
    End Enum

    Public Enum SeriesChartType
        Column
    End Enum

    Public Enum ScrollBarButtonType
        ZoomReset
    End Enum

    Public Enum ChartElementType
        [Nothing]
        DataPoint
    End Enum

    Public Enum ChartHatchStyle
        None = 0
        Percent90 = 40
    End Enum

    Public Enum AxisEnabled
        Auto
        [True]
        [False]
    End Enum

    ''' <summary>A collection of named chart elements; its string indexer finds an element by name and throws when there is none.</summary>
    Public Class ChartCollection(Of T As Class)
        Inherits Collection(Of T)

        Private ReadOnly _nameOf As Func(Of T, String)
        Private ReadOnly _attach As Action(Of T)
        Friend ReadOnly Owner As Chart

        Friend Sub New(owner As Chart, getName As Func(Of T, String), Optional attach As Action(Of T) = Nothing)
            Me.Owner = owner
            _nameOf = getName
            _attach = attach
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                Dim i As Integer = IndexOf(name)
                If i < 0 Then Throw New ArgumentException("No chart element named '" & name & "' in the collection.")
                Return Items(i)
            End Get
        End Property

        Public Overloads Function IndexOf(name As String) As Integer
            For i As Integer = 0 To Count - 1
                If String.Equals(_nameOf(Items(i)), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            If IndexOf(_nameOf(item)) >= 0 AndAlso _nameOf(item) <> "" Then Throw New ArgumentException("A chart element named '" & _nameOf(item) & "' already exists.")
            MyBase.InsertItem(index, item)
            _attach?.Invoke(item)
            Owner.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner.Invalidate()
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits ChartCollection(Of ChartArea)

        Friend Sub New(owner As Chart)
            MyBase.New(owner, Function(a) a.Name, Sub(a) a.Chart = owner)
        End Sub

        Public Overloads Function Add(name As String) As ChartArea
            Dim area As New ChartArea With {.Name = name}
            Add(area)
            Return area
        End Function
    End Class

    Public Class SeriesCollection
        Inherits ChartCollection(Of Series)

        Friend Sub New(owner As Chart)
            MyBase.New(owner, Function(s) s.Name, Sub(s) s.Chart = owner)
        End Sub

        Public Overloads Function Add(name As String) As Series
            Dim s As New Series With {.Name = name}
            Add(s)
            Return s
        End Function
    End Class

    Public Class BorderSkin
        Public Property FrameBackColor As Color
        Public Property FrameBackGradientEndColor As Color
        Public Property FrameBorderStyle As ChartDashStyle
        Public Property PageColor As Color
    End Class

    Public Class Legend
        Public Property Name As String = ""
        Public Property Alignment As StringAlignment
        Public Property BackColor As Color
        Public Property BackGradientEndColor As Color
        Public Property BorderColor As Color
        Public Property Docking As LegendDocking
        Public Property DockToChartArea As String = ""
        Public Property Enabled As Boolean = True
        Public Property EquallySpacedItems As Boolean
        Public Property ItemColumnSpacing As Integer
        Public Property ShadowOffset As Integer
    End Class

    Public Class Title
        Public Property Name As String = ""
    End Class

    Public Class Grid
        Public Property LineColor As Color = Color.Gray
        Public Property Enabled As Boolean

        Friend Sub New(enabled As Boolean)
            Me.Enabled = enabled
        End Sub
    End Class

    Public Class LabelStyle
        Public Property Font As Font = New Font("Arial", 8)
        Public Property FontAngle As Integer
        Public Property OffsetLabels As Boolean
    End Class

    ''' <summary>The zoomed view of an axis. Zooming is done by the chart when the user drags over a zoomable axis.</summary>
    Public Class AxisDataView
        Friend ReadOnly Axis As Axis
        Friend ZoomMin As Double = Double.NaN
        Friend ZoomMax As Double = Double.NaN

        Friend Sub New(axis As Axis)
            Me.Axis = axis
        End Sub

        Public Property Zoomable As Boolean

        Friend ReadOnly Property IsZoomed As Boolean
            Get
                Return Not Double.IsNaN(ZoomMin)
            End Get
        End Property

        ''' <summary>
        ''' Zoom is Friend in this stub, so code outside this assembly cannot zoom a view; the
        ''' library's AxisDataView.Zoom is public.
        ''' </summary>
        Friend Sub Zoom(a As Double, b As Double)
            ZoomMin = Math.Min(a, b)
            ZoomMax = Math.Max(a, b)
            Axis.Area?.Changed()
        End Sub

        Public Sub ZoomReset()
            ZoomMin = Double.NaN
            ZoomMax = Double.NaN
            Axis.Area?.Changed()
        End Sub
    End Class

    ''' <summary>
    ''' An axis of a chart area. Minimum, Maximum and Interval are automatic (computed by ReCalc or
    ''' drawing) until set; Double.NaN for Minimum/Maximum and 0 for Interval make them automatic again.
    ''' </summary>
    Public Class Axis
        Friend Area As ChartArea
        Friend AutoMin As Double = Double.NaN
        Friend AutoMax As Double = Double.NaN
        Friend Categorical As Boolean
        Private _min As Double = Double.NaN
        Private _max As Double = Double.NaN
        Private _interval As Double

        Friend Sub New(area As ChartArea)
            Me.Area = area
            View = New AxisDataView(Me)
        End Sub

        Public ReadOnly Property MajorGrid As Grid = New Grid(True)
        Public ReadOnly Property MinorGrid As Grid = New Grid(False)
        Public ReadOnly Property LabelStyle As LabelStyle = New LabelStyle
        Public ReadOnly Property View As AxisDataView
        Public Property Margin As Boolean = True
        Public Property LabelsAutoFit As Boolean = True
        Public Property Title As String = ""
        Public Property TitleFont As Font = New Font("Arial", 8)
        Public Property Enabled As AxisEnabled

        Public Property Minimum As Double
            Get
                Return If(Double.IsNaN(_min), AutoMin, _min)
            End Get
            Set(value As Double)
                _min = value
                Area?.Changed()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return If(Double.IsNaN(_max), AutoMax, _max)
            End Get
            Set(value As Double)
                _max = value
                Area?.Changed()
            End Set
        End Property

        ''' <summary>
        ''' Interval can only be set in this stub; the library's Axis.Interval can also be read.
        ''' </summary>
        Public WriteOnly Property Interval As Double
            Set(value As Double)
                _interval = value
                Area?.Changed()
            End Set
        End Property

        Friend ReadOnly Property MinimumSet As Boolean
            Get
                Return Not Double.IsNaN(_min)
            End Get
        End Property

        Friend ReadOnly Property ViewMin As Double
            Get
                Return If(View.IsZoomed, View.ZoomMin, Minimum)
            End Get
        End Property

        Friend ReadOnly Property ViewMax As Double
            Get
                Return If(View.IsZoomed, View.ZoomMax, Maximum)
            End Get
        End Property

        ''' <summary>The label step over a range: the set Interval, 1 for categories, else a round step giving about five labels.</summary>
        Friend Function StepFor(lo As Double, hi As Double) As Double
            If _interval > 0 AndAlso (hi - lo) / _interval <= 200 AndAlso Not (View.IsZoomed AndAlso (hi - lo) / _interval < 2) Then Return _interval
            If Categorical Then Return 1
            Return NiceStep(hi - lo)
        End Function

        Friend Shared Function NiceStep(range As Double) As Double
            If Double.IsNaN(range) OrElse range <= 0 Then Return 1
            Dim raw As Double = range / 5
            Dim mag As Double = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            Dim n As Double = raw / mag
            Return mag * If(n <= 1, 1, If(n <= 2, 2, If(n <= 5, 5, 10)))
        End Function
    End Class

    ''' <summary>The X cursor of a chart area: the selected range and cursor position, in axis values.</summary>
    Public Class Cursor
        Friend ReadOnly Area As ChartArea
        Private _start As Double = Double.NaN
        Private _end As Double = Double.NaN
        Private _position As Double = Double.NaN

        Friend Sub New(area As ChartArea)
            Me.Area = area
        End Sub

        Public Property UserEnabled As Boolean
        Public Property UserSelection As Boolean

        Public Property SelectionStart As Double
            Get
                Return _start
            End Get
            Set(value As Double)
                _start = value
                Area.Changed()
            End Set
        End Property

        Public Property SelectionEnd As Double
            Get
                Return _end
            End Get
            Set(value As Double)
                _end = value
                Area.Changed()
            End Set
        End Property

        Public Property Position As Double
            Get
                Return _position
            End Get
            Set(value As Double)
                _position = value
                Area.Changed()
            End Set
        End Property
    End Class

    Public Class ChartArea
        Friend Chart As Chart
        Friend Spacing As Double = 1
        Private _visible As Boolean = True

        Public Sub New()
            AxisX = New Axis(Me)
            AxisY = New Axis(Me)
            AxisX2 = New Axis(Me)
            AxisY2 = New Axis(Me)
            CursorX = New Cursor(Me)
        End Sub

        Public Property Name As String = ""
        Public ReadOnly Property AxisX As Axis
        Public ReadOnly Property AxisY As Axis
        Public ReadOnly Property AxisX2 As Axis
        Public ReadOnly Property AxisY2 As Axis
        Public ReadOnly Property CursorX As Cursor
        Public Property BackColor As Color
        Public Property BackGradientEndColor As Color
        Public Property BackGradientType As GradientType
        Public Property BorderColor As Color = Color.Black
        Public Property BorderStyle As ChartDashStyle
        Public Property ShadowOffset As Integer

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            Chart?.Invalidate()
        End Sub

        ''' <summary>The enabled series drawn in this area (those naming it, or naming no existing area when this is the first).</summary>
        Friend Function SeriesIn() As List(Of Series)
            If Chart Is Nothing Then Return New List(Of Series)
            Dim first As Boolean = Chart.ChartAreas.IndexOf(Me) = 0
            Return Chart.Series.Where(Function(s) s.Enabled AndAlso (String.Equals(s.ChartArea, Name, StringComparison.OrdinalIgnoreCase) OrElse (first AndAlso Chart.ChartAreas.IndexOf(s.ChartArea) < 0))).ToList()
        End Function

        ''' <summary>Recomputes the automatic axis scales from the points of the area's series.</summary>
        Public Sub ReCalc()
            Dim ser As List(Of Series) = SeriesIn()
            Dim xs As List(Of Double) = ser.SelectMany(Function(s) s.Points.Select(Function(p) p.XValue)).Where(Function(v) Not Double.IsNaN(v)).Distinct().OrderBy(Function(v) v).ToList()
            Spacing = 1
            For i As Integer = 1 To xs.Count - 1
                Spacing = If(i = 1, xs(1) - xs(0), Math.Min(Spacing, xs(i) - xs(i - 1)))
            Next
            AxisX.Categorical = ser.Any(Function(s) s.Points.Any(Function(p) p.AxisLabel <> ""))
            If xs.Count = 0 Then
                AxisX.AutoMin = 0 : AxisX.AutoMax = 1
            Else
                Dim lo As Double = xs.First, hi As Double = xs.Last
                If AxisX.Margin OrElse lo = hi Then lo -= Spacing / 2 : hi += Spacing / 2
                AxisX.AutoMin = lo : AxisX.AutoMax = hi
            End If
            Dim ys As List(Of Double) = ser.SelectMany(Function(s) s.Points.Select(Function(p) p.YValue)).Where(Function(v) Not Double.IsNaN(v)).ToList()
            Dim ylo As Double = Math.Min(0, If(ys.Count = 0, 0, ys.Min())), yhi As Double = Math.Max(0, If(ys.Count = 0, 0, ys.Max()))
            If yhi = ylo Then yhi = ylo + 1
            Dim st As Double = Axis.NiceStep(yhi - ylo)
            AxisY.AutoMin = Math.Floor(ylo / st) * st
            AxisY.AutoMax = Math.Ceiling(yhi / st) * st
            AxisY2.AutoMin = AxisY.Minimum : AxisY2.AutoMax = AxisY.Maximum
        End Sub
    End Class

    Public Class Series
        Friend Chart As Chart
        Private ReadOnly _attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private _enabled As Boolean = True

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Public Property Name As String = ""
        Public Property ChartArea As String = "Default"
        Public Property Type As SeriesChartType = SeriesChartType.Column
        Public Property Color As Color
        Public Property BorderColor As Color
        Public Property BorderWidth As Integer = 1
        Public Property BorderStyle As ChartDashStyle = ChartDashStyle.Solid
        Public Property LegendText As String = ""
        Public Property ShowLabelAsValue As Boolean
        Public ReadOnly Property Points As DataPointCollection

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Changed()
            End Set
        End Property

        ''' <summary>Custom attributes by name; "PointWidth" (column width as a share of the point spacing, default 0.8) is drawn.</summary>
        Default Public Property Item(attributeName As String) As String
            Get
                Dim v As String = Nothing
                Return If(_attributes.TryGetValue(attributeName, v), v, "")
            End Get
            Set(value As String)
                _attributes(attributeName) = value
                Changed()
            End Set
        End Property

        Friend ReadOnly Property PointWidth As Double
            Get
                Dim w As Double
                Return If(Double.TryParse(Me("PointWidth"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, w) AndAlso w > 0, w, 0.8)
            End Get
        End Property

        Friend Sub Changed()
            Chart?.Invalidate()
        End Sub
    End Class

    Public Class DataPoint
        Friend Owner As Series
        Private _endColor As Color
        Private _hatch As ChartHatchStyle
        Private _borderWidth As Integer?
        Private _showValue As Boolean?

        Public Property XValue As Double
        Public Property YValues As Double() = {0.0}
        Public Property AxisLabel As String = ""
        Public Property ToolTip As String = ""
        Public Property LabelBackColor As Color
        Public Property Font As Font

        Friend ReadOnly Property YValue As Double
            Get
                Return If(YValues Is Nothing OrElse YValues.Length = 0, Double.NaN, YValues(0))
            End Get
        End Property

        Public Property BackGradientEndColor As Color
            Get
                Return _endColor
            End Get
            Set(value As Color)
                _endColor = value
                Owner?.Changed()
            End Set
        End Property

        Public Property BackHatchStyle As ChartHatchStyle
            Get
                Return _hatch
            End Get
            Set(value As ChartHatchStyle)
                _hatch = value
                Owner?.Changed()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return If(_borderWidth, If(Owner Is Nothing, 1, Owner.BorderWidth))
            End Get
            Set(value As Integer)
                _borderWidth = value
                Owner?.Changed()
            End Set
        End Property

        Public Property ShowLabelAsValue As Boolean
            Get
                Return If(_showValue, Owner IsNot Nothing AndAlso Owner.ShowLabelAsValue)
            End Get
            Set(value As Boolean)
                _showValue = value
                Owner?.Changed()
            End Set
        End Property
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        Private ReadOnly _series As Series

        Friend Sub New(series As Series)
            _series = series
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As DataPoint)
            item.Owner = _series
            MyBase.InsertItem(index, item)
            _series.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _series.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _series.Changed()
        End Sub

        Public Function AddXY(xValue As Object, yValue As Object) As Integer
            Add(New DataPoint With {.XValue = ToDouble(xValue), .YValues = {ToDouble(yValue)}})
            Return Count - 1
        End Function

        ''' <summary>Replaces the points with one per X value. Text X values become AxisLabels and the X positions 1..n.</summary>
        Public Sub DataBindXY(xValue As IEnumerable, ParamArray yValues() As IEnumerable)
            Dim xs As List(Of Object) = xValue.Cast(Of Object)().ToList()
            Dim ys As List(Of List(Of Object)) = yValues.Select(Function(e) e.Cast(Of Object)().ToList()).ToList()
            Dim categories As Boolean = xs.Any(Function(o) TypeOf o Is String)
            Clear()
            For i As Integer = 0 To xs.Count - 1
                Dim n As Integer = i
                Dim p As New DataPoint With {.XValue = If(categories, i + 1, ToDouble(xs(i))),
                    .YValues = ys.Select(Function(l) If(n < l.Count, ToDouble(l(n)), 0.0)).ToArray()}
                If categories Then p.AxisLabel = CStr(xs(i))
                Add(p)
            Next
        End Sub

        ''' <summary>Replaces the points with one per Y value (Nothing and DBNull skipped), X = 1..n.</summary>
        Public Sub DataBindY(ParamArray yValues() As IEnumerable)
            Dim ys As List(Of List(Of Object)) = yValues.Select(Function(e) e.Cast(Of Object)().Where(Function(o) o IsNot Nothing AndAlso Not TypeOf o Is DBNull).ToList()).ToList()
            Clear()
            If ys.Count = 0 Then Return
            For i As Integer = 0 To ys(0).Count - 1
                Dim n As Integer = i
                Add(New DataPoint With {.XValue = i + 1, .YValues = ys.Select(Function(l) If(n < l.Count, ToDouble(l(n)), 0.0)).ToArray()})
            Next
        End Sub

        Friend Shared Function ToDouble(o As Object) As Double
            If o Is Nothing OrElse TypeOf o Is DBNull Then Return Double.NaN
            If TypeOf o Is DateTime Then Return CDate(o).ToOADate()
            If TypeOf o Is String Then
                Dim d As Double
                Return If(Double.TryParse(CStr(o), d), d, Double.NaN)
            End If
            Return Convert.ToDouble(o, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class HitTestResult
        Friend Sub New(type As ChartElementType, series As Series, pointIndex As Integer)
            ChartElementType = type
            Me.Series = series
            Me.PointIndex = pointIndex
        End Sub

        Public ReadOnly Property ChartElementType As ChartElementType
        Public ReadOnly Property Series As Series
        ''' <summary>Index of the hit point in its series' Points, -1 when no column was hit.</summary>
        Public ReadOnly Property PointIndex As Integer
    End Class

    Public Class CursorEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' The chartArea and axis arguments are ignored and the stub keeps no ChartArea or Axis
        ''' property, whereas the library's CursorEventArgs exposes the chart area and axis that
        ''' raised the event.
        ''' </summary>
        Public Sub New(chartArea As ChartArea, axis As Axis, newSelectionStart As Double, newSelectionEnd As Double)
            Me.NewSelectionStart = newSelectionStart
            Me.NewSelectionEnd = newSelectionEnd
        End Sub

        Public ReadOnly Property NewSelectionStart As Double
        Public ReadOnly Property NewSelectionEnd As Double
    End Class

    Public Class ScrollBarEventArgs
        Inherits EventArgs

        Friend Sub New(buttonType As ScrollBarButtonType)
            Me.ButtonType = buttonType
        End Sub

        Public ReadOnly Property ButtonType As ScrollBarButtonType
        Public Property Handled As Boolean
    End Class

End Namespace
