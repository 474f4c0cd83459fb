Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports AR = DataDynamics.ActiveReports

''' <summary>
''' Writes the PDF project report offered after Save Result As: the source layer and its dataset,
''' the query, and the new feature class with its feature count.
''' </summary>
Public Class ProjectReporter
    ''' <summary>
    ''' Builds the report in code rather than from a designer: one detail section holding a title, a
    ''' creation time and a caption/value pair for each row. It then runs the report and exports it
    ''' to pdfFile.
    ''' </summary>
    Public Shared Sub generateProjectReport(ByVal sourceLayerName As String, ByVal newFeatureClassPath As String, ByVal query As String, ByVal pdfFile As String)
        Dim pNewFeatClass As IFeatureClass = MapUtil.ReturnFeatureClass(newFeatureClassPath)
        ' The pairs are (caption, value). The count is left blank when the path does not open as a
        ' feature class, and FeatureCount(Nothing) counts every feature.
        Dim rows As String(,) = {{"Source Layer:", sourceLayerName},
                                 {"Source Dataset:", MapUtil.GetFeatureFileName(sourceLayerName, New AppRef)},
                                 {"Query:", query},
                                 {"New Feature Class:", newFeatureClassPath},
                                 {"Feature Count:", If(pNewFeatClass Is Nothing, "", CStr(pNewFeatClass.FeatureCount(Nothing)))}}
        ' The height leaves 0.75 for the two heading lines plus 0.3 per row; with five rows that
        ' is 0.75 + 1.5 = 2.25.
        Dim detail As New AR.Detail With {.Height = 0.75F + rows.GetLength(0) * 0.3F}
        detail.Controls.Add(New AR.Label With {.Width = 6.5F, .Height = 0.35F, .Text = "Data Explorer Project Report", .Style = "font-size: 16pt; font-weight: bold"})
        detail.Controls.Add(New AR.Label With {.Top = 0.4F, .Width = 6.5F, .Text = "Created: " & Format(Date.Now, "yyyy-MM-dd HH:mm"), .Style = "font-size: 9pt; font-style: italic"})
        For i As Integer = 0 To rows.GetLength(0) - 1
            ' Row i sits at 0.75 + i * 0.3 (row 2 at 1.35). Captions take 1.5 of width, and the
            ' value box runs from 1.6 to 6.5, in line with the title's width.
            detail.Controls.Add(New AR.Label With {.Top = 0.75F + i * 0.3F, .Width = 1.5F, .Text = rows(i, 0), .Style = "font-weight: bold"})
            detail.Controls.Add(New AR.TextBox With {.Left = 1.6F, .Top = 0.75F + i * 0.3F, .Width = 4.9F, .Text = rows(i, 1)})
        Next
        Dim rpt As New AR.ActiveReport
        rpt.Sections.Add(detail)
        ' Run must come before the export, which reads the pages Run puts into rpt.Document.
        rpt.Run()
        Dim pdf As New AR.Export.Pdf.PdfExport
        pdf.Export(rpt.Document, pdfFile)
    End Sub
End Class
