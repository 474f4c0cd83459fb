''' <summary>
''' Writes the PDF project report offered after Save Result As.
''' </summary>
Public Class ProjectReporter
    Public Shared Sub generateProjectReport(ByVal sourceLayerName As String, ByVal newFeatureClassPath As String, ByVal query As String, ByVal pdfFile As String)
        Throw New NotImplementedException("ProjectReporter.generateProjectReport")
    End Sub
End Class
