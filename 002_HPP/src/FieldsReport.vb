''' <summary>
''' Second-level subreport of the analysis report (LandClassReport.sReportFields): one row per
''' FieldStats record of a land class, with the field's statistics.
''' </summary>
Partial Public Class FieldsReport
    Inherits DataDynamics.ActiveReports.ActiveReport

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Text fields carry only True/False counts, folded into the field name, so their numeric
    ''' statistics (left at 0) are not printed.
    ''' </summary>
    Private Sub Detail1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail1.Format
        Dim isTextField As Boolean = txtFieldName.Text IsNot Nothing AndAlso txtFieldName.Text.Contains("True Count:")
        If Not isTextField Then Exit Sub
        For Each statBox As DataDynamics.ActiveReports.TextBox In New DataDynamics.ActiveReports.TextBox() {txtFieldCount, txtFieldMean, txtFieldMedian, txtFieldStdDev, txtFieldMin, txtFieldMax}
            statBox.Text = ""
        Next
    End Sub
End Class
