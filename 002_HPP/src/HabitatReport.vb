''' <summary>
''' Plain data holder with no behaviour: a report holds land-class entries, each carrying its name,
''' feature count, area and summary statistics for named fields.
''' </summary>
Public Class HabitatReport
    Public Class LandClassReport
        Public Class FieldStats
            Public fieldMin As Double
            Public fieldMax As Double
            Public fieldMean As Double
            Public fieldMedian As Double
            Public fieldStdDev As Double
            Public fieldCount As Integer
            Public fieldName As String
        End Class       'FieldStats
        ''' <summary>
        ''' Arrays stay Nothing until callers size and fill them, so check for Nothing before
        ''' indexing.
        ''' </summary>
        Public habitatFieldStats() As FieldStats
        Public landClassName As String
        Public featureCount As Integer
        Public landClassArea As Double
    End Class       'LandClassReport
    Public landClassReports() As LandClassReport
End Class       'HabitatReport
