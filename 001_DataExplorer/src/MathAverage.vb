''' <summary>
''' Averages of a list of values.
''' </summary>
Public Class MathAverage
    Public Enum enumAverageType
        Median = 1
    End Enum

    ''' <summary>The median: the middle value of the sorted values, or the mean of the two middle ones.</summary>
    Public Shared Function Average(ByVal values As Decimal(), ByVal type As enumAverageType) As Decimal
        Dim sorted As Decimal() = CType(values.Clone(), Decimal())
        System.Array.Sort(sorted)
        Dim middle As Integer = sorted.Length \ 2
        If sorted.Length Mod 2 = 1 Then Return sorted(middle)
        Return (sorted(middle - 1) + sorted(middle)) / 2
    End Function
End Class
