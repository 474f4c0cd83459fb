<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FieldsReport

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the ActiveReports Designer
    ' It can be modified using the ActiveReports Designer.
    ' Do not modify it using the code editor.
    Private WithEvents ReportHeader1 As DataDynamics.ActiveReports.ReportHeader
    Private WithEvents Detail1 As DataDynamics.ActiveReports.Detail
    Private WithEvents ReportFooter1 As DataDynamics.ActiveReports.ReportFooter
    Friend WithEvents lblFieldName As DataDynamics.ActiveReports.Label
    Friend WithEvents lblFieldCount As DataDynamics.ActiveReports.Label
    Friend WithEvents lblFieldMean As DataDynamics.ActiveReports.Label
    Friend WithEvents lblFieldMedian As DataDynamics.ActiveReports.Label
    Friend WithEvents lblFieldStdDev As DataDynamics.ActiveReports.Label
    Friend WithEvents lblFieldMin As DataDynamics.ActiveReports.Label
    Friend WithEvents lblFieldMax As DataDynamics.ActiveReports.Label
    Friend WithEvents txtFieldName As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtFieldCount As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtFieldMean As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtFieldMedian As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtFieldStdDev As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtFieldMin As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtFieldMax As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Line1 As DataDynamics.ActiveReports.Line

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ReportHeader1 = New DataDynamics.ActiveReports.ReportHeader
        Me.Detail1 = New DataDynamics.ActiveReports.Detail
        Me.ReportFooter1 = New DataDynamics.ActiveReports.ReportFooter
        Me.lblFieldName = New DataDynamics.ActiveReports.Label
        Me.lblFieldCount = New DataDynamics.ActiveReports.Label
        Me.lblFieldMean = New DataDynamics.ActiveReports.Label
        Me.lblFieldMedian = New DataDynamics.ActiveReports.Label
        Me.lblFieldStdDev = New DataDynamics.ActiveReports.Label
        Me.lblFieldMin = New DataDynamics.ActiveReports.Label
        Me.lblFieldMax = New DataDynamics.ActiveReports.Label
        Me.txtFieldName = New DataDynamics.ActiveReports.TextBox
        Me.txtFieldCount = New DataDynamics.ActiveReports.TextBox
        Me.txtFieldMean = New DataDynamics.ActiveReports.TextBox
        Me.txtFieldMedian = New DataDynamics.ActiveReports.TextBox
        Me.txtFieldStdDev = New DataDynamics.ActiveReports.TextBox
        Me.txtFieldMin = New DataDynamics.ActiveReports.TextBox
        Me.txtFieldMax = New DataDynamics.ActiveReports.TextBox
        Me.Line1 = New DataDynamics.ActiveReports.Line
        CType(Me.lblFieldName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblFieldCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblFieldMean, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblFieldMedian, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblFieldStdDev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblFieldMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblFieldMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFieldName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFieldCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFieldMean, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFieldMedian, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFieldStdDev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFieldMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFieldMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'ReportHeader1
        '
        Me.ReportHeader1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.lblFieldName, Me.lblFieldCount, Me.lblFieldMean, Me.lblFieldMedian, Me.lblFieldStdDev, Me.lblFieldMin, Me.lblFieldMax, Me.Line1})
        Me.ReportHeader1.Height = 0.21875!
        Me.ReportHeader1.Name = "ReportHeader1"
        '
        'lblFieldName
        '
        Me.lblFieldName.Height = 0.1875!
        Me.lblFieldName.HyperLink = Nothing
        Me.lblFieldName.Left = 0.0!
        Me.lblFieldName.Name = "lblFieldName"
        Me.lblFieldName.Style = "font-size: 9pt; font-weight: bold; text-align: left"
        Me.lblFieldName.Text = "Field"
        Me.lblFieldName.Top = 0.0!
        Me.lblFieldName.Width = 1.45!
        '
        'lblFieldCount
        '
        Me.lblFieldCount.Height = 0.1875!
        Me.lblFieldCount.HyperLink = Nothing
        Me.lblFieldCount.Left = 1.45!
        Me.lblFieldCount.Name = "lblFieldCount"
        Me.lblFieldCount.Style = "font-size: 9pt; font-weight: bold; text-align: right"
        Me.lblFieldCount.Text = "Count"
        Me.lblFieldCount.Top = 0.0!
        Me.lblFieldCount.Width = 0.75!
        '
        'lblFieldMean
        '
        Me.lblFieldMean.Height = 0.1875!
        Me.lblFieldMean.HyperLink = Nothing
        Me.lblFieldMean.Left = 2.2!
        Me.lblFieldMean.Name = "lblFieldMean"
        Me.lblFieldMean.Style = "font-size: 9pt; font-weight: bold; text-align: right"
        Me.lblFieldMean.Text = "Mean"
        Me.lblFieldMean.Top = 0.0!
        Me.lblFieldMean.Width = 0.75!
        '
        'lblFieldMedian
        '
        Me.lblFieldMedian.Height = 0.1875!
        Me.lblFieldMedian.HyperLink = Nothing
        Me.lblFieldMedian.Left = 2.95!
        Me.lblFieldMedian.Name = "lblFieldMedian"
        Me.lblFieldMedian.Style = "font-size: 9pt; font-weight: bold; text-align: right"
        Me.lblFieldMedian.Text = "Median"
        Me.lblFieldMedian.Top = 0.0!
        Me.lblFieldMedian.Width = 0.75!
        '
        'lblFieldStdDev
        '
        Me.lblFieldStdDev.Height = 0.1875!
        Me.lblFieldStdDev.HyperLink = Nothing
        Me.lblFieldStdDev.Left = 3.7!
        Me.lblFieldStdDev.Name = "lblFieldStdDev"
        Me.lblFieldStdDev.Style = "font-size: 9pt; font-weight: bold; text-align: right"
        Me.lblFieldStdDev.Text = "Std. Dev."
        Me.lblFieldStdDev.Top = 0.0!
        Me.lblFieldStdDev.Width = 0.75!
        '
        'lblFieldMin
        '
        Me.lblFieldMin.Height = 0.1875!
        Me.lblFieldMin.HyperLink = Nothing
        Me.lblFieldMin.Left = 4.45!
        Me.lblFieldMin.Name = "lblFieldMin"
        Me.lblFieldMin.Style = "font-size: 9pt; font-weight: bold; text-align: right"
        Me.lblFieldMin.Text = "Minimum"
        Me.lblFieldMin.Top = 0.0!
        Me.lblFieldMin.Width = 0.75!
        '
        'lblFieldMax
        '
        Me.lblFieldMax.Height = 0.1875!
        Me.lblFieldMax.HyperLink = Nothing
        Me.lblFieldMax.Left = 5.2!
        Me.lblFieldMax.Name = "lblFieldMax"
        Me.lblFieldMax.Style = "font-size: 9pt; font-weight: bold; text-align: right"
        Me.lblFieldMax.Text = "Maximum"
        Me.lblFieldMax.Top = 0.0!
        Me.lblFieldMax.Width = 0.75!
        '
        'Line1
        '
        Me.Line1.Height = 0.0!
        Me.Line1.Left = 0.0!
        Me.Line1.LineWeight = 1.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.1875!
        Me.Line1.Width = 5.95!
        Me.Line1.X1 = 0.0!
        Me.Line1.X2 = 5.95!
        Me.Line1.Y1 = 0.1875!
        Me.Line1.Y2 = 0.1875!
        '
        'Detail1
        '
        Me.Detail1.CanShrink = True
        Me.Detail1.ColumnSpacing = 0.0!
        Me.Detail1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.txtFieldName, Me.txtFieldCount, Me.txtFieldMean, Me.txtFieldMedian, Me.txtFieldStdDev, Me.txtFieldMin, Me.txtFieldMax})
        Me.Detail1.Height = 0.1875!
        Me.Detail1.KeepTogether = True
        Me.Detail1.Name = "Detail1"
        '
        'txtFieldName
        '
        Me.txtFieldName.DataField = "fieldName"
        Me.txtFieldName.Height = 0.1875!
        Me.txtFieldName.Left = 0.0!
        Me.txtFieldName.Name = "txtFieldName"
        Me.txtFieldName.Style = "font-size: 9pt; text-align: left"
        Me.txtFieldName.Text = Nothing
        Me.txtFieldName.Top = 0.0!
        Me.txtFieldName.Width = 1.45!
        '
        'txtFieldCount
        '
        Me.txtFieldCount.DataField = "fieldCount"
        Me.txtFieldCount.Height = 0.1875!
        Me.txtFieldCount.Left = 1.45!
        Me.txtFieldCount.Name = "txtFieldCount"
        Me.txtFieldCount.Style = "font-size: 9pt; text-align: right"
        Me.txtFieldCount.Text = Nothing
        Me.txtFieldCount.Top = 0.0!
        Me.txtFieldCount.Width = 0.75!
        '
        'txtFieldMean
        '
        Me.txtFieldMean.DataField = "fieldMean"
        Me.txtFieldMean.Height = 0.1875!
        Me.txtFieldMean.Left = 2.2!
        Me.txtFieldMean.Name = "txtFieldMean"
        Me.txtFieldMean.Style = "font-size: 9pt; text-align: right"
        Me.txtFieldMean.Text = Nothing
        Me.txtFieldMean.Top = 0.0!
        Me.txtFieldMean.Width = 0.75!
        '
        'txtFieldMedian
        '
        Me.txtFieldMedian.DataField = "fieldMedian"
        Me.txtFieldMedian.Height = 0.1875!
        Me.txtFieldMedian.Left = 2.95!
        Me.txtFieldMedian.Name = "txtFieldMedian"
        Me.txtFieldMedian.Style = "font-size: 9pt; text-align: right"
        Me.txtFieldMedian.Text = Nothing
        Me.txtFieldMedian.Top = 0.0!
        Me.txtFieldMedian.Width = 0.75!
        '
        'txtFieldStdDev
        '
        Me.txtFieldStdDev.DataField = "fieldStdDev"
        Me.txtFieldStdDev.Height = 0.1875!
        Me.txtFieldStdDev.Left = 3.7!
        Me.txtFieldStdDev.Name = "txtFieldStdDev"
        Me.txtFieldStdDev.Style = "font-size: 9pt; text-align: right"
        Me.txtFieldStdDev.Text = Nothing
        Me.txtFieldStdDev.Top = 0.0!
        Me.txtFieldStdDev.Width = 0.75!
        '
        'txtFieldMin
        '
        Me.txtFieldMin.DataField = "fieldMin"
        Me.txtFieldMin.Height = 0.1875!
        Me.txtFieldMin.Left = 4.45!
        Me.txtFieldMin.Name = "txtFieldMin"
        Me.txtFieldMin.Style = "font-size: 9pt; text-align: right"
        Me.txtFieldMin.Text = Nothing
        Me.txtFieldMin.Top = 0.0!
        Me.txtFieldMin.Width = 0.75!
        '
        'txtFieldMax
        '
        Me.txtFieldMax.DataField = "fieldMax"
        Me.txtFieldMax.Height = 0.1875!
        Me.txtFieldMax.Left = 5.2!
        Me.txtFieldMax.Name = "txtFieldMax"
        Me.txtFieldMax.Style = "font-size: 9pt; text-align: right"
        Me.txtFieldMax.Text = Nothing
        Me.txtFieldMax.Top = 0.0!
        Me.txtFieldMax.Width = 0.75!
        '
        'ReportFooter1
        '
        Me.ReportFooter1.Height = 0.0625!
        Me.ReportFooter1.Name = "ReportFooter1"
        '
        'FieldsReport
        '
        Me.MasterReport = False
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 5.95!
        Me.Sections.Add(Me.ReportHeader1)
        Me.Sections.Add(Me.Detail1)
        Me.Sections.Add(Me.ReportFooter1)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Arial; font-style: normal; text-decoration: none; font-weight: normal; font-size: 10pt; color: Black", "Normal"))
        CType(Me.lblFieldName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblFieldCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblFieldMean, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblFieldMedian, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblFieldStdDev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblFieldMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblFieldMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFieldName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFieldCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFieldMean, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFieldMedian, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFieldStdDev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFieldMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFieldMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

End Class
