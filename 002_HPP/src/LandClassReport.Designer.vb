<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class LandClassReport
    Inherits DataDynamics.ActiveReports.ActiveReport

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the ActiveReports Designer
    ' It can be modified using the ActiveReports Designer.
    ' Do not modify it using the code editor.
    Private WithEvents Detail1 As DataDynamics.ActiveReports.Detail

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LandClassReport))
        Me.Detail1 = New DataDynamics.ActiveReports.Detail
        Me.sReportFields = New DataDynamics.ActiveReports.SubReport
        Me.Detail1.ColumnSpacing = 0.0!
        Me.Detail1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.sReportFields})
        Me.Detail1.Height = 0.4270833!
        Me.Detail1.Name = "Detail1"
        Me.sReportFields.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.sReportFields.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.sReportFields.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.sReportFields.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.sReportFields.CloseBorder = False
        Me.sReportFields.DataField = "FieldStats"
        Me.sReportFields.Location = CType(resources.GetObject("sReportFields.Location"), System.Drawing.PointF)
        Me.sReportFields.Name = "sReportFields"
        Me.sReportFields.Report = Nothing
        Me.sReportFields.ReportName = "SubReport1"
        Me.sReportFields.Size = New System.Drawing.SizeF(6.0625!, 0.3125!)
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.Sections.Add(Me.Detail1)
    End Sub

    Friend WithEvents sReportFields As DataDynamics.ActiveReports.SubReport

    Private Sub LandClass_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReportStart
        sReportFields.Report = New FieldsReport

    End Sub
End Class
