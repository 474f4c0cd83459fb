''' <summary>
''' Sets all four page margins to 0.75 when the report starts, and gives the sReportLandCover
''' subreport a new LandClassReport each time the detail section formats.
''' </summary>
Public Class HabReport

    Private Sub Detail1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail1.Format
        Me.sReportLandCover.Report = New LandClassReport
    End Sub

    Private Sub HabReport_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReportStart
        PageSettings.Margins.Bottom = 0.75
        PageSettings.Margins.Left = 0.75
        PageSettings.Margins.Right = 0.75
        PageSettings.Margins.Top = 0.75

    End Sub
End Class
