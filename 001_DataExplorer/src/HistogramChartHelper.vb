Imports Dundas.Charting.WinControl

''' <summary>
''' Turns the values bound to a data series into a histogram: SegmentIntervalNumber equal intervals
''' over [minimum, maximum] of the values, drawn as a column series on an X axis in the values' own
''' units (so a selection dragged along X reads as field values). The data series is hidden.
''' </summary>
Public Class HistogramChartHelper
    Public ShowPercentOnSecondaryYAxis As Boolean
    Public SegmentIntervalNumber As Integer = 20

    ''' <param name="colors">Red, green and blue of the columns.</param>
    Public Sub CreateHistogram(ByVal chart As Chart, ByVal dataSeriesName As String, ByVal histogramSeriesName As String, ByVal colors As Integer())
        Dim data As Series = chart.Series(dataSeriesName)
        Dim values As New List(Of Double)
        For Each point As DataPoint In data.Points
            values.Add(point.YValues(0))
        Next
        data.Enabled = False
        ' Columns of an earlier histogram are replaced.
        For i As Integer = chart.Series.Count - 1 To 0 Step -1
            If Not chart.Series(i) Is data Then chart.Series.RemoveAt(i)
        Next
        If values.Count = 0 Then Return

        Dim minimum As Double = values.Min()
        Dim width As Double = (values.Max() - minimum) / SegmentIntervalNumber
        If width = 0 Then width = 1
        Dim counts(SegmentIntervalNumber - 1) As Integer
        For Each value As Double In values
            counts(Math.Min(CInt(Math.Floor((value - minimum) / width)), SegmentIntervalNumber - 1)) += 1
        Next

        Dim histogram As Series = chart.Series.Add(histogramSeriesName)
        With histogram
            .Type = SeriesChartType.Column
            .ChartArea = data.ChartArea
            .Color = Color.FromArgb(colors(0), colors(1), colors(2))
            .BorderColor = Color.Black
            .BorderWidth = 1
            .Item("PointWidth") = "1"
        End With
        For i As Integer = 0 To SegmentIntervalNumber - 1
            Dim index As Integer = histogram.Points.AddXY(minimum + (i + 0.5) * width, counts(i))
            histogram.Points(index).ToolTip = Format(minimum + i * width, "0.##") & " - " & Format(minimum + (i + 1) * width, "0.##") & ": " & counts(i)
        Next

        Dim maxCount As Integer = counts.Max()
        With chart.ChartAreas(data.ChartArea)
            .AxisX.Minimum = minimum
            .AxisX.Maximum = minimum + SegmentIntervalNumber * width
            .AxisX.Interval = width * Math.Max(1, SegmentIntervalNumber \ 5)
            .AxisX.Title = histogramSeriesName
            .AxisY.Minimum = 0
            .AxisY.Maximum = maxCount
            .AxisY.Title = "Count"
            If ShowPercentOnSecondaryYAxis Then
                .AxisY2.Enabled = AxisEnabled.True
                .AxisY2.Minimum = 0
                .AxisY2.Maximum = maxCount * 100.0 / values.Count
                .AxisY2.Title = "Percent"
            Else
                .AxisY2.Enabled = AxisEnabled.False
            End If
        End With
    End Sub
End Class
