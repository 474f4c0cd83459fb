<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class HabReport
    Inherits DataDynamics.ActiveReports.ActiveReport3

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Private WithEvents Detail1 As DataDynamics.ActiveReports.Detail
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HabReport))
        Me.Detail1 = New DataDynamics.ActiveReports.Detail
        Me.sReportLandCover = New DataDynamics.ActiveReports.SubReport
        Me.TextBox3 = New DataDynamics.ActiveReports.TextBox
        Me.Label1 = New DataDynamics.ActiveReports.Label
        Me.TextBox4 = New DataDynamics.ActiveReports.TextBox
        Me.Label20 = New DataDynamics.ActiveReports.Label
        Me.TextBox1 = New DataDynamics.ActiveReports.TextBox
        Me.ReportHeader1 = New DataDynamics.ActiveReports.ReportHeader
        Me.Picture1 = New DataDynamics.ActiveReports.Picture
        Me.txtProjectName = New DataDynamics.ActiveReports.TextBox
        Me.txtProjectfile = New DataDynamics.ActiveReports.TextBox
        Me.Label4 = New DataDynamics.ActiveReports.Label
        Me.Label5 = New DataDynamics.ActiveReports.Label
        Me.txtBoxDate = New DataDynamics.ActiveReports.TextBox
        Me.Label6 = New DataDynamics.ActiveReports.Label
        Me.txtLayerName = New DataDynamics.ActiveReports.TextBox
        Me.Label7 = New DataDynamics.ActiveReports.Label
        Me.txtDistUnits = New DataDynamics.ActiveReports.TextBox
        Me.label8 = New DataDynamics.ActiveReports.Label
        Me.txtAreaUnits = New DataDynamics.ActiveReports.TextBox
        Me.Label9 = New DataDynamics.ActiveReports.Label
        Me.Line2 = New DataDynamics.ActiveReports.Line
        Me.Label10 = New DataDynamics.ActiveReports.Label
        Me.Line3 = New DataDynamics.ActiveReports.Line
        Me.chkCoreArea = New DataDynamics.ActiveReports.CheckBox
        Me.chkPA = New DataDynamics.ActiveReports.CheckBox
        Me.chkNearNeigh = New DataDynamics.ActiveReports.CheckBox
        Me.chkProximity = New DataDynamics.ActiveReports.CheckBox
        Me.txtCoreArea = New DataDynamics.ActiveReports.TextBox
        Me.txtNearNeigh = New DataDynamics.ActiveReports.TextBox
        Me.txtProximity = New DataDynamics.ActiveReports.TextBox
        Me.Label11 = New DataDynamics.ActiveReports.Label
        Me.lblCustom = New DataDynamics.ActiveReports.Label
        Me.rtxtCustom = New DataDynamics.ActiveReports.RichTextBox
        Me.lblLayerFile = New DataDynamics.ActiveReports.Label
        Me.Label15 = New DataDynamics.ActiveReports.Label
        Me.txtDate = New DataDynamics.ActiveReports.TextBox
        Me.Line5 = New DataDynamics.ActiveReports.Line
        Me.Label13 = New DataDynamics.ActiveReports.Label
        Me.txtLCRaster = New DataDynamics.ActiveReports.TextBox
        Me.Label14 = New DataDynamics.ActiveReports.Label
        Me.Label16 = New DataDynamics.ActiveReports.Label
        Me.txtValueField = New DataDynamics.ActiveReports.TextBox
        Me.txtNameField = New DataDynamics.ActiveReports.TextBox
        Me.Label17 = New DataDynamics.ActiveReports.Label
        Me.txtMinPatchSize = New DataDynamics.ActiveReports.TextBox
        Me.Label18 = New DataDynamics.ActiveReports.Label
        Me.txtClassType = New DataDynamics.ActiveReports.TextBox
        Me.rtxtClasses = New DataDynamics.ActiveReports.RichTextBox
        Me.Label19 = New DataDynamics.ActiveReports.Label
        Me.PageBreak2 = New DataDynamics.ActiveReports.PageBreak
        Me.rtxtClassesNew = New DataDynamics.ActiveReports.RichTextBox
        Me.PageBreak1 = New DataDynamics.ActiveReports.PageBreak
        Me.Label12 = New DataDynamics.ActiveReports.Label
        Me.Line4 = New DataDynamics.ActiveReports.Line
        Me.ReportFooter1 = New DataDynamics.ActiveReports.ReportFooter
        Me.txtBoxRuntime = New DataDynamics.ActiveReports.TextBox
        CType(Me.TextBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProjectName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProjectfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBoxDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLayerName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDistUnits, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.label8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAreaUnits, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCoreArea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkPA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkNearNeigh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkProximity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCoreArea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNearNeigh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProximity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblLayerFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLCRaster, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtValueField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNameField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMinPatchSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtClassType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBoxRuntime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail1
        '
        Me.Detail1.CanShrink = True
        Me.Detail1.ColumnSpacing = 0.0!
        Me.Detail1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.sReportLandCover, Me.TextBox3, Me.Label1, Me.TextBox4, Me.Label20, Me.TextBox1})
        Me.Detail1.Height = 0.7291667!
        Me.Detail1.KeepTogether = True
        Me.Detail1.Name = "Detail1"
        '
        'sReportLandCover
        '
        Me.sReportLandCover.Border.BottomColor = System.Drawing.Color.Black
        Me.sReportLandCover.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.sReportLandCover.Border.LeftColor = System.Drawing.Color.Black
        Me.sReportLandCover.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.sReportLandCover.Border.RightColor = System.Drawing.Color.Black
        Me.sReportLandCover.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.sReportLandCover.Border.TopColor = System.Drawing.Color.Black
        Me.sReportLandCover.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.sReportLandCover.CloseBorder = False
        Me.sReportLandCover.DataField = "habitatFieldStats"
        Me.sReportLandCover.Height = 0.1875!
        Me.sReportLandCover.Left = 0.25!
        Me.sReportLandCover.Name = "sReportLandCover"
        Me.sReportLandCover.Report = Nothing
        Me.sReportLandCover.ReportName = "SubReport1"
        Me.sReportLandCover.Top = 0.4375!
        Me.sReportLandCover.Width = 6.5625!
        '
        'TextBox3
        '
        Me.TextBox3.Border.BottomColor = System.Drawing.Color.Black
        Me.TextBox3.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox3.Border.LeftColor = System.Drawing.Color.Black
        Me.TextBox3.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox3.Border.RightColor = System.Drawing.Color.Black
        Me.TextBox3.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox3.Border.TopColor = System.Drawing.Color.Black
        Me.TextBox3.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox3.DataField = "landClassName"
        Me.TextBox3.Height = 0.1875!
        Me.TextBox3.Left = 0.25!
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Style = "font-weight: bold; font-style: italic; "
        Me.TextBox3.Text = "TextBox3"
        Me.TextBox3.Top = 0.0!
        Me.TextBox3.Width = 2.5625!
        '
        'Label1
        '
        Me.Label1.Border.BottomColor = System.Drawing.Color.Black
        Me.Label1.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label1.Border.LeftColor = System.Drawing.Color.Black
        Me.Label1.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label1.Border.RightColor = System.Drawing.Color.Black
        Me.Label1.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label1.Border.TopColor = System.Drawing.Color.Black
        Me.Label1.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label1.Height = 0.1875!
        Me.Label1.HyperLink = Nothing
        Me.Label1.Left = 0.25!
        Me.Label1.Name = "Label1"
        Me.Label1.Style = ""
        Me.Label1.Text = "Total features: "
        Me.Label1.Top = 0.1875!
        Me.Label1.Width = 0.9375!
        '
        'TextBox4
        '
        Me.TextBox4.Border.BottomColor = System.Drawing.Color.Black
        Me.TextBox4.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox4.Border.LeftColor = System.Drawing.Color.Black
        Me.TextBox4.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox4.Border.RightColor = System.Drawing.Color.Black
        Me.TextBox4.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox4.Border.TopColor = System.Drawing.Color.Black
        Me.TextBox4.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox4.DataField = "featureCount"
        Me.TextBox4.Height = 0.1875!
        Me.TextBox4.Left = 1.25!
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Style = ""
        Me.TextBox4.Text = "TextBox4"
        Me.TextBox4.Top = 0.1875!
        Me.TextBox4.Width = 0.8125!
        '
        'Label20
        '
        Me.Label20.Border.BottomColor = System.Drawing.Color.Black
        Me.Label20.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label20.Border.LeftColor = System.Drawing.Color.Black
        Me.Label20.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label20.Border.RightColor = System.Drawing.Color.Black
        Me.Label20.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label20.Border.TopColor = System.Drawing.Color.Black
        Me.Label20.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label20.Height = 0.1875!
        Me.Label20.HyperLink = Nothing
        Me.Label20.Left = 2.25!
        Me.Label20.Name = "Label20"
        Me.Label20.Style = ""
        Me.Label20.Text = "Area: "
        Me.Label20.Top = 0.1875!
        Me.Label20.Width = 0.4375!
        '
        'TextBox1
        '
        Me.TextBox1.Border.BottomColor = System.Drawing.Color.Black
        Me.TextBox1.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox1.Border.LeftColor = System.Drawing.Color.Black
        Me.TextBox1.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox1.Border.RightColor = System.Drawing.Color.Black
        Me.TextBox1.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox1.Border.TopColor = System.Drawing.Color.Black
        Me.TextBox1.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.TextBox1.DataField = "landClassArea"
        Me.TextBox1.Height = 0.1875!
        Me.TextBox1.Left = 2.6875!
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Style = ""
        Me.TextBox1.Text = "TextBox1"
        Me.TextBox1.Top = 0.1875!
        Me.TextBox1.Width = 1.4375!
        '
        'ReportHeader1
        '
        Me.ReportHeader1.CanShrink = True
        Me.ReportHeader1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.Picture1, Me.txtProjectName, Me.txtProjectfile, Me.Label4, Me.Label5, Me.txtBoxDate, Me.Label6, Me.txtLayerName, Me.Label7, Me.txtDistUnits, Me.label8, Me.txtAreaUnits, Me.Label9, Me.Line2, Me.Label10, Me.Line3, Me.chkCoreArea, Me.chkPA, Me.chkNearNeigh, Me.chkProximity, Me.txtCoreArea, Me.txtNearNeigh, Me.txtProximity, Me.Label11, Me.lblCustom, Me.rtxtCustom, Me.lblLayerFile, Me.Label15, Me.txtDate, Me.Line5, Me.Label13, Me.txtLCRaster, Me.Label14, Me.Label16, Me.txtValueField, Me.txtNameField, Me.Label17, Me.txtMinPatchSize, Me.Label18, Me.txtClassType, Me.rtxtClasses, Me.Label19, Me.PageBreak2, Me.rtxtClassesNew, Me.PageBreak1, Me.Label12, Me.Line4, Me.txtBoxRuntime})
        Me.ReportHeader1.Height = 8.354168!
        Me.ReportHeader1.Name = "ReportHeader1"
        '
        'Picture1
        '
        Me.Picture1.Border.BottomColor = System.Drawing.Color.Black
        Me.Picture1.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Picture1.Border.LeftColor = System.Drawing.Color.Black
        Me.Picture1.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Picture1.Border.RightColor = System.Drawing.Color.Black
        Me.Picture1.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Picture1.Border.TopColor = System.Drawing.Color.Black
        Me.Picture1.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Picture1.Height = 0.5625!
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.ImageData = CType(resources.GetObject("Picture1.ImageData"), System.IO.Stream)
        Me.Picture1.Left = 0.0!
        Me.Picture1.LineWeight = 0.0!
        Me.Picture1.Name = "Picture1"
        Me.Picture1.PictureAlignment = DataDynamics.ActiveReports.PictureAlignment.TopLeft
        Me.Picture1.Top = 0.0!
        Me.Picture1.Width = 7.0625!
        '
        'txtProjectName
        '
        Me.txtProjectName.Border.BottomColor = System.Drawing.Color.Black
        Me.txtProjectName.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProjectName.Border.LeftColor = System.Drawing.Color.Black
        Me.txtProjectName.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProjectName.Border.RightColor = System.Drawing.Color.Black
        Me.txtProjectName.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProjectName.Border.TopColor = System.Drawing.Color.Black
        Me.txtProjectName.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProjectName.Height = 0.1875!
        Me.txtProjectName.Left = 1.1875!
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Style = ""
        Me.txtProjectName.Text = Nothing
        Me.txtProjectName.Top = 1.0625!
        Me.txtProjectName.Width = 5.0625!
        '
        'txtProjectfile
        '
        Me.txtProjectfile.Border.BottomColor = System.Drawing.Color.Black
        Me.txtProjectfile.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProjectfile.Border.LeftColor = System.Drawing.Color.Black
        Me.txtProjectfile.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProjectfile.Border.RightColor = System.Drawing.Color.Black
        Me.txtProjectfile.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProjectfile.Border.TopColor = System.Drawing.Color.Black
        Me.txtProjectfile.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProjectfile.Height = 0.1875!
        Me.txtProjectfile.Left = 1.625!
        Me.txtProjectfile.Name = "txtProjectfile"
        Me.txtProjectfile.Style = ""
        Me.txtProjectfile.Text = Nothing
        Me.txtProjectfile.Top = 1.3125!
        Me.txtProjectfile.Width = 4.125!
        '
        'Label4
        '
        Me.Label4.Border.BottomColor = System.Drawing.Color.Black
        Me.Label4.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label4.Border.LeftColor = System.Drawing.Color.Black
        Me.Label4.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label4.Border.RightColor = System.Drawing.Color.Black
        Me.Label4.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label4.Border.TopColor = System.Drawing.Color.Black
        Me.Label4.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label4.Height = 0.1875!
        Me.Label4.HyperLink = Nothing
        Me.Label4.Left = 0.25!
        Me.Label4.Name = "Label4"
        Me.Label4.Style = ""
        Me.Label4.Text = "Project Name: "
        Me.Label4.Top = 1.0625!
        Me.Label4.Width = 0.9375!
        '
        'Label5
        '
        Me.Label5.Border.BottomColor = System.Drawing.Color.Black
        Me.Label5.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label5.Border.LeftColor = System.Drawing.Color.Black
        Me.Label5.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label5.Border.RightColor = System.Drawing.Color.Black
        Me.Label5.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label5.Border.TopColor = System.Drawing.Color.Black
        Me.Label5.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label5.Height = 0.1875!
        Me.Label5.HyperLink = Nothing
        Me.Label5.Left = 0.25!
        Me.Label5.Name = "Label5"
        Me.Label5.Style = ""
        Me.Label5.Text = "Project Settings File:"
        Me.Label5.Top = 1.3125!
        Me.Label5.Width = 1.375!
        '
        'txtBoxDate
        '
        Me.txtBoxDate.Border.BottomColor = System.Drawing.Color.Black
        Me.txtBoxDate.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtBoxDate.Border.LeftColor = System.Drawing.Color.Black
        Me.txtBoxDate.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtBoxDate.Border.RightColor = System.Drawing.Color.Black
        Me.txtBoxDate.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtBoxDate.Border.TopColor = System.Drawing.Color.Black
        Me.txtBoxDate.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtBoxDate.Height = 0.1875!
        Me.txtBoxDate.Left = 3.25!
        Me.txtBoxDate.Name = "txtBoxDate"
        Me.txtBoxDate.Style = "text-align: right; font-style: italic; font-size: 9pt; "
        Me.txtBoxDate.Text = Nothing
        Me.txtBoxDate.Top = 0.3125!
        Me.txtBoxDate.Width = 2.8125!
        '
        'Label6
        '
        Me.Label6.Border.BottomColor = System.Drawing.Color.Black
        Me.Label6.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label6.Border.LeftColor = System.Drawing.Color.Black
        Me.Label6.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label6.Border.RightColor = System.Drawing.Color.Black
        Me.Label6.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label6.Border.TopColor = System.Drawing.Color.Black
        Me.Label6.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label6.Height = 0.1875!
        Me.Label6.HyperLink = Nothing
        Me.Label6.Left = 0.25!
        Me.Label6.Name = "Label6"
        Me.Label6.Style = ""
        Me.Label6.Text = "Habitat Layer: "
        Me.Label6.Top = 1.5625!
        Me.Label6.Width = 0.9375!
        '
        'txtLayerName
        '
        Me.txtLayerName.Border.BottomColor = System.Drawing.Color.Black
        Me.txtLayerName.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtLayerName.Border.LeftColor = System.Drawing.Color.Black
        Me.txtLayerName.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtLayerName.Border.RightColor = System.Drawing.Color.Black
        Me.txtLayerName.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtLayerName.Border.TopColor = System.Drawing.Color.Black
        Me.txtLayerName.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtLayerName.Height = 0.1875!
        Me.txtLayerName.Left = 1.1875!
        Me.txtLayerName.Name = "txtLayerName"
        Me.txtLayerName.Style = ""
        Me.txtLayerName.Text = Nothing
        Me.txtLayerName.Top = 1.5625!
        Me.txtLayerName.Width = 5.375!
        '
        'Label7
        '
        Me.Label7.Border.BottomColor = System.Drawing.Color.Black
        Me.Label7.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label7.Border.LeftColor = System.Drawing.Color.Black
        Me.Label7.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label7.Border.RightColor = System.Drawing.Color.Black
        Me.Label7.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label7.Border.TopColor = System.Drawing.Color.Black
        Me.Label7.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label7.Height = 0.1875!
        Me.Label7.HyperLink = Nothing
        Me.Label7.Left = 0.25!
        Me.Label7.Name = "Label7"
        Me.Label7.Style = ""
        Me.Label7.Text = "Analysis Distance Units:"
        Me.Label7.Top = 1.8125!
        Me.Label7.Width = 1.5625!
        '
        'txtDistUnits
        '
        Me.txtDistUnits.Border.BottomColor = System.Drawing.Color.Black
        Me.txtDistUnits.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtDistUnits.Border.LeftColor = System.Drawing.Color.Black
        Me.txtDistUnits.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtDistUnits.Border.RightColor = System.Drawing.Color.Black
        Me.txtDistUnits.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtDistUnits.Border.TopColor = System.Drawing.Color.Black
        Me.txtDistUnits.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtDistUnits.Height = 0.1875!
        Me.txtDistUnits.Left = 1.875!
        Me.txtDistUnits.Name = "txtDistUnits"
        Me.txtDistUnits.Style = ""
        Me.txtDistUnits.Text = Nothing
        Me.txtDistUnits.Top = 1.8125!
        Me.txtDistUnits.Width = 1.0!
        '
        'label8
        '
        Me.label8.Border.BottomColor = System.Drawing.Color.Black
        Me.label8.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.label8.Border.LeftColor = System.Drawing.Color.Black
        Me.label8.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.label8.Border.RightColor = System.Drawing.Color.Black
        Me.label8.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.label8.Border.TopColor = System.Drawing.Color.Black
        Me.label8.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.label8.Height = 0.2!
        Me.label8.HyperLink = Nothing
        Me.label8.Left = 0.25!
        Me.label8.Name = "label8"
        Me.label8.Style = ""
        Me.label8.Text = "Analysis Area Units:"
        Me.label8.Top = 2.0625!
        Me.label8.Width = 1.3125!
        '
        'txtAreaUnits
        '
        Me.txtAreaUnits.Border.BottomColor = System.Drawing.Color.Black
        Me.txtAreaUnits.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtAreaUnits.Border.LeftColor = System.Drawing.Color.Black
        Me.txtAreaUnits.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtAreaUnits.Border.RightColor = System.Drawing.Color.Black
        Me.txtAreaUnits.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtAreaUnits.Border.TopColor = System.Drawing.Color.Black
        Me.txtAreaUnits.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtAreaUnits.Height = 0.1979167!
        Me.txtAreaUnits.Left = 1.5625!
        Me.txtAreaUnits.Name = "txtAreaUnits"
        Me.txtAreaUnits.Style = ""
        Me.txtAreaUnits.Text = Nothing
        Me.txtAreaUnits.Top = 2.0625!
        Me.txtAreaUnits.Width = 1.0!
        '
        'Label9
        '
        Me.Label9.Border.BottomColor = System.Drawing.Color.Black
        Me.Label9.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label9.Border.LeftColor = System.Drawing.Color.Black
        Me.Label9.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label9.Border.RightColor = System.Drawing.Color.Black
        Me.Label9.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label9.Border.TopColor = System.Drawing.Color.Black
        Me.Label9.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label9.Height = 0.1875!
        Me.Label9.HyperLink = Nothing
        Me.Label9.Left = 0.0625!
        Me.Label9.Name = "Label9"
        Me.Label9.Style = "ddo-char-set: 0; font-weight: bold; font-style: italic; font-size: 12pt; "
        Me.Label9.Text = "Project Information"
        Me.Label9.Top = 0.8125!
        Me.Label9.Width = 2.0!
        '
        'Line2
        '
        Me.Line2.Border.BottomColor = System.Drawing.Color.Black
        Me.Line2.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line2.Border.LeftColor = System.Drawing.Color.Black
        Me.Line2.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line2.Border.RightColor = System.Drawing.Color.Black
        Me.Line2.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line2.Border.TopColor = System.Drawing.Color.Black
        Me.Line2.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line2.Height = 0.0!
        Me.Line2.Left = 0.0!
        Me.Line2.LineWeight = 1.0!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 1.0!
        Me.Line2.Width = 6.875!
        Me.Line2.X1 = 0.0!
        Me.Line2.X2 = 6.875!
        Me.Line2.Y1 = 1.0!
        Me.Line2.Y2 = 1.0!
        '
        'Label10
        '
        Me.Label10.Border.BottomColor = System.Drawing.Color.Black
        Me.Label10.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label10.Border.LeftColor = System.Drawing.Color.Black
        Me.Label10.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label10.Border.RightColor = System.Drawing.Color.Black
        Me.Label10.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label10.Border.TopColor = System.Drawing.Color.Black
        Me.Label10.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label10.Height = 0.1979167!
        Me.Label10.HyperLink = Nothing
        Me.Label10.Left = 0.0625!
        Me.Label10.Name = "Label10"
        Me.Label10.Style = "ddo-char-set: 0; font-weight: bold; font-style: italic; font-size: 12pt; "
        Me.Label10.Text = "Analysis"
        Me.Label10.Top = 5.875!
        Me.Label10.Width = 1.0!
        '
        'Line3
        '
        Me.Line3.Border.BottomColor = System.Drawing.Color.Black
        Me.Line3.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line3.Border.LeftColor = System.Drawing.Color.Black
        Me.Line3.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line3.Border.RightColor = System.Drawing.Color.Black
        Me.Line3.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line3.Border.TopColor = System.Drawing.Color.Black
        Me.Line3.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line3.Height = 0.0!
        Me.Line3.Left = 0.0!
        Me.Line3.LineWeight = 1.0!
        Me.Line3.Name = "Line3"
        Me.Line3.Top = 6.0625!
        Me.Line3.Width = 6.875!
        Me.Line3.X1 = 0.0!
        Me.Line3.X2 = 6.875!
        Me.Line3.Y1 = 6.0625!
        Me.Line3.Y2 = 6.0625!
        '
        'chkCoreArea
        '
        Me.chkCoreArea.Border.BottomColor = System.Drawing.Color.Black
        Me.chkCoreArea.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkCoreArea.Border.LeftColor = System.Drawing.Color.Black
        Me.chkCoreArea.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkCoreArea.Border.RightColor = System.Drawing.Color.Black
        Me.chkCoreArea.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkCoreArea.Border.TopColor = System.Drawing.Color.Black
        Me.chkCoreArea.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkCoreArea.Height = 0.1875!
        Me.chkCoreArea.Left = 0.25!
        Me.chkCoreArea.Name = "chkCoreArea"
        Me.chkCoreArea.Style = ""
        Me.chkCoreArea.Text = "Core Area"
        Me.chkCoreArea.Top = 6.375!
        Me.chkCoreArea.Width = 0.8125!
        '
        'chkPA
        '
        Me.chkPA.Border.BottomColor = System.Drawing.Color.Black
        Me.chkPA.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkPA.Border.LeftColor = System.Drawing.Color.Black
        Me.chkPA.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkPA.Border.RightColor = System.Drawing.Color.Black
        Me.chkPA.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkPA.Border.TopColor = System.Drawing.Color.Black
        Me.chkPA.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkPA.Height = 0.1875!
        Me.chkPA.Left = 0.25!
        Me.chkPA.Name = "chkPA"
        Me.chkPA.Style = ""
        Me.chkPA.Text = "Perimeter Area"
        Me.chkPA.Top = 6.625!
        Me.chkPA.Width = 1.125!
        '
        'chkNearNeigh
        '
        Me.chkNearNeigh.Border.BottomColor = System.Drawing.Color.Black
        Me.chkNearNeigh.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkNearNeigh.Border.LeftColor = System.Drawing.Color.Black
        Me.chkNearNeigh.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkNearNeigh.Border.RightColor = System.Drawing.Color.Black
        Me.chkNearNeigh.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkNearNeigh.Border.TopColor = System.Drawing.Color.Black
        Me.chkNearNeigh.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkNearNeigh.Height = 0.1875!
        Me.chkNearNeigh.Left = 3.125!
        Me.chkNearNeigh.Name = "chkNearNeigh"
        Me.chkNearNeigh.Style = ""
        Me.chkNearNeigh.Text = "Nearest Neighbor"
        Me.chkNearNeigh.Top = 6.625!
        Me.chkNearNeigh.Width = 1.3125!
        '
        'chkProximity
        '
        Me.chkProximity.Border.BottomColor = System.Drawing.Color.Black
        Me.chkProximity.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkProximity.Border.LeftColor = System.Drawing.Color.Black
        Me.chkProximity.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkProximity.Border.RightColor = System.Drawing.Color.Black
        Me.chkProximity.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkProximity.Border.TopColor = System.Drawing.Color.Black
        Me.chkProximity.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.chkProximity.Height = 0.1875!
        Me.chkProximity.Left = 3.125!
        Me.chkProximity.Name = "chkProximity"
        Me.chkProximity.Style = ""
        Me.chkProximity.Text = "Proximity"
        Me.chkProximity.Top = 6.375!
        Me.chkProximity.Width = 0.8125!
        '
        'txtCoreArea
        '
        Me.txtCoreArea.Border.BottomColor = System.Drawing.Color.Black
        Me.txtCoreArea.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtCoreArea.Border.LeftColor = System.Drawing.Color.Black
        Me.txtCoreArea.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtCoreArea.Border.RightColor = System.Drawing.Color.Black
        Me.txtCoreArea.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtCoreArea.Border.TopColor = System.Drawing.Color.Black
        Me.txtCoreArea.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtCoreArea.Height = 0.1875!
        Me.txtCoreArea.Left = 1.125!
        Me.txtCoreArea.Name = "txtCoreArea"
        Me.txtCoreArea.Style = ""
        Me.txtCoreArea.Text = Nothing
        Me.txtCoreArea.Top = 6.375!
        Me.txtCoreArea.Width = 1.875!
        '
        'txtNearNeigh
        '
        Me.txtNearNeigh.Border.BottomColor = System.Drawing.Color.Black
        Me.txtNearNeigh.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtNearNeigh.Border.LeftColor = System.Drawing.Color.Black
        Me.txtNearNeigh.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtNearNeigh.Border.RightColor = System.Drawing.Color.Black
        Me.txtNearNeigh.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtNearNeigh.Border.TopColor = System.Drawing.Color.Black
        Me.txtNearNeigh.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtNearNeigh.Height = 0.1875!
        Me.txtNearNeigh.Left = 4.5!
        Me.txtNearNeigh.Name = "txtNearNeigh"
        Me.txtNearNeigh.Style = ""
        Me.txtNearNeigh.Text = Nothing
        Me.txtNearNeigh.Top = 6.625!
        Me.txtNearNeigh.Width = 1.875!
        '
        'txtProximity
        '
        Me.txtProximity.Border.BottomColor = System.Drawing.Color.Black
        Me.txtProximity.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProximity.Border.LeftColor = System.Drawing.Color.Black
        Me.txtProximity.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProximity.Border.RightColor = System.Drawing.Color.Black
        Me.txtProximity.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProximity.Border.TopColor = System.Drawing.Color.Black
        Me.txtProximity.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtProximity.Height = 0.1875!
        Me.txtProximity.Left = 3.9375!
        Me.txtProximity.Name = "txtProximity"
        Me.txtProximity.Style = ""
        Me.txtProximity.Text = Nothing
        Me.txtProximity.Top = 6.375!
        Me.txtProximity.Width = 2.4375!
        '
        'Label11
        '
        Me.Label11.Border.BottomColor = System.Drawing.Color.Black
        Me.Label11.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label11.Border.LeftColor = System.Drawing.Color.Black
        Me.Label11.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label11.Border.RightColor = System.Drawing.Color.Black
        Me.Label11.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label11.Border.TopColor = System.Drawing.Color.Black
        Me.Label11.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label11.Height = 0.1979167!
        Me.Label11.HyperLink = Nothing
        Me.Label11.Left = 0.25!
        Me.Label11.Name = "Label11"
        Me.Label11.Style = "ddo-char-set: 0; font-weight: bold; font-style: italic; font-size: 9.75pt; "
        Me.Label11.Text = "Landscape Analysis"
        Me.Label11.Top = 6.125!
        Me.Label11.Width = 1.0!
        '
        'lblCustom
        '
        Me.lblCustom.Border.BottomColor = System.Drawing.Color.Black
        Me.lblCustom.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.lblCustom.Border.LeftColor = System.Drawing.Color.Black
        Me.lblCustom.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.lblCustom.Border.RightColor = System.Drawing.Color.Black
        Me.lblCustom.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.lblCustom.Border.TopColor = System.Drawing.Color.Black
        Me.lblCustom.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.lblCustom.Height = 0.1875!
        Me.lblCustom.HyperLink = Nothing
        Me.lblCustom.Left = 0.25!
        Me.lblCustom.Name = "lblCustom"
        Me.lblCustom.Style = "ddo-char-set: 0; font-weight: bold; font-style: italic; font-size: 9.75pt; "
        Me.lblCustom.Text = "Custom Analysis"
        Me.lblCustom.Top = 6.9375!
        Me.lblCustom.Width = 1.75!
        '
        'rtxtCustom
        '
        Me.rtxtCustom.AutoReplaceFields = True
        Me.rtxtCustom.BackColor = System.Drawing.Color.Transparent
        Me.rtxtCustom.Border.BottomColor = System.Drawing.Color.Black
        Me.rtxtCustom.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtCustom.Border.LeftColor = System.Drawing.Color.Black
        Me.rtxtCustom.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtCustom.Border.RightColor = System.Drawing.Color.Black
        Me.rtxtCustom.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtCustom.Border.TopColor = System.Drawing.Color.Black
        Me.rtxtCustom.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtCustom.CanShrink = True
        Me.rtxtCustom.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtCustom.ForeColor = System.Drawing.Color.Black
        Me.rtxtCustom.Height = 0.75!
        Me.rtxtCustom.Left = 0.25!
        Me.rtxtCustom.Name = "rtxtCustom"
        Me.rtxtCustom.RTF = resources.GetString("rtxtCustom.RTF")
        Me.rtxtCustom.Top = 7.1875!
        Me.rtxtCustom.Width = 6.5!
        '
        'lblLayerFile
        '
        Me.lblLayerFile.Border.BottomColor = System.Drawing.Color.Black
        Me.lblLayerFile.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.lblLayerFile.Border.LeftColor = System.Drawing.Color.Black
        Me.lblLayerFile.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.lblLayerFile.Border.RightColor = System.Drawing.Color.Black
        Me.lblLayerFile.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.lblLayerFile.Border.TopColor = System.Drawing.Color.Black
        Me.lblLayerFile.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.lblLayerFile.Height = 0.1875!
        Me.lblLayerFile.HyperLink = Nothing
        Me.lblLayerFile.Left = 0.0625!
        Me.lblLayerFile.Name = "lblLayerFile"
        Me.lblLayerFile.Style = "ddo-char-set: 0; font-weight: bold; font-style: italic; font-size: 12pt; "
        Me.lblLayerFile.Text = "Habitat Layer File Properties"
        Me.lblLayerFile.Top = 2.375!
        Me.lblLayerFile.Width = 6.1875!
        '
        'Label15
        '
        Me.Label15.Border.BottomColor = System.Drawing.Color.Black
        Me.Label15.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label15.Border.LeftColor = System.Drawing.Color.Black
        Me.Label15.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label15.Border.RightColor = System.Drawing.Color.Black
        Me.Label15.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label15.Border.TopColor = System.Drawing.Color.Black
        Me.Label15.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label15.Height = 0.1875!
        Me.Label15.HyperLink = Nothing
        Me.Label15.Left = 0.25!
        Me.Label15.Name = "Label15"
        Me.Label15.Style = ""
        Me.Label15.Text = "Date Created: "
        Me.Label15.Top = 2.625!
        Me.Label15.Width = 1.0!
        '
        'txtDate
        '
        Me.txtDate.Border.BottomColor = System.Drawing.Color.Black
        Me.txtDate.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtDate.Border.LeftColor = System.Drawing.Color.Black
        Me.txtDate.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtDate.Border.RightColor = System.Drawing.Color.Black
        Me.txtDate.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtDate.Border.TopColor = System.Drawing.Color.Black
        Me.txtDate.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtDate.Height = 0.1875!
        Me.txtDate.Left = 1.25!
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Style = ""
        Me.txtDate.Text = Nothing
        Me.txtDate.Top = 2.625!
        Me.txtDate.Width = 4.875!
        '
        'Line5
        '
        Me.Line5.Border.BottomColor = System.Drawing.Color.Black
        Me.Line5.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line5.Border.LeftColor = System.Drawing.Color.Black
        Me.Line5.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line5.Border.RightColor = System.Drawing.Color.Black
        Me.Line5.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line5.Border.TopColor = System.Drawing.Color.Black
        Me.Line5.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line5.Height = 0.0!
        Me.Line5.Left = 0.0!
        Me.Line5.LineWeight = 1.0!
        Me.Line5.Name = "Line5"
        Me.Line5.Top = 2.5625!
        Me.Line5.Width = 6.875!
        Me.Line5.X1 = 0.0!
        Me.Line5.X2 = 6.875!
        Me.Line5.Y1 = 2.5625!
        Me.Line5.Y2 = 2.5625!
        '
        'Label13
        '
        Me.Label13.Border.BottomColor = System.Drawing.Color.Black
        Me.Label13.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label13.Border.LeftColor = System.Drawing.Color.Black
        Me.Label13.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label13.Border.RightColor = System.Drawing.Color.Black
        Me.Label13.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label13.Border.TopColor = System.Drawing.Color.Black
        Me.Label13.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label13.Height = 0.1875!
        Me.Label13.HyperLink = Nothing
        Me.Label13.Left = 0.25!
        Me.Label13.Name = "Label13"
        Me.Label13.Style = ""
        Me.Label13.Text = "Land Cover Raster: "
        Me.Label13.Top = 2.875!
        Me.Label13.Width = 1.3125!
        '
        'txtLCRaster
        '
        Me.txtLCRaster.Border.BottomColor = System.Drawing.Color.Black
        Me.txtLCRaster.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtLCRaster.Border.LeftColor = System.Drawing.Color.Black
        Me.txtLCRaster.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtLCRaster.Border.RightColor = System.Drawing.Color.Black
        Me.txtLCRaster.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtLCRaster.Border.TopColor = System.Drawing.Color.Black
        Me.txtLCRaster.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtLCRaster.Height = 0.1875!
        Me.txtLCRaster.Left = 1.5625!
        Me.txtLCRaster.Name = "txtLCRaster"
        Me.txtLCRaster.Style = ""
        Me.txtLCRaster.Text = Nothing
        Me.txtLCRaster.Top = 2.875!
        Me.txtLCRaster.Width = 4.6875!
        '
        'Label14
        '
        Me.Label14.Border.BottomColor = System.Drawing.Color.Black
        Me.Label14.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label14.Border.LeftColor = System.Drawing.Color.Black
        Me.Label14.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label14.Border.RightColor = System.Drawing.Color.Black
        Me.Label14.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label14.Border.TopColor = System.Drawing.Color.Black
        Me.Label14.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label14.Height = 0.1875!
        Me.Label14.HyperLink = Nothing
        Me.Label14.Left = 0.5625!
        Me.Label14.Name = "Label14"
        Me.Label14.Style = ""
        Me.Label14.Text = "Value Field: "
        Me.Label14.Top = 3.125!
        Me.Label14.Width = 0.8125!
        '
        'Label16
        '
        Me.Label16.Border.BottomColor = System.Drawing.Color.Black
        Me.Label16.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label16.Border.LeftColor = System.Drawing.Color.Black
        Me.Label16.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label16.Border.RightColor = System.Drawing.Color.Black
        Me.Label16.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label16.Border.TopColor = System.Drawing.Color.Black
        Me.Label16.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label16.Height = 0.1875!
        Me.Label16.HyperLink = Nothing
        Me.Label16.Left = 3.5!
        Me.Label16.Name = "Label16"
        Me.Label16.Style = ""
        Me.Label16.Text = "Name Field: "
        Me.Label16.Top = 3.125!
        Me.Label16.Width = 0.8125!
        '
        'txtValueField
        '
        Me.txtValueField.Border.BottomColor = System.Drawing.Color.Black
        Me.txtValueField.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtValueField.Border.LeftColor = System.Drawing.Color.Black
        Me.txtValueField.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtValueField.Border.RightColor = System.Drawing.Color.Black
        Me.txtValueField.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtValueField.Border.TopColor = System.Drawing.Color.Black
        Me.txtValueField.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtValueField.Height = 0.1875!
        Me.txtValueField.Left = 1.375!
        Me.txtValueField.Name = "txtValueField"
        Me.txtValueField.Style = ""
        Me.txtValueField.Text = Nothing
        Me.txtValueField.Top = 3.125!
        Me.txtValueField.Width = 1.75!
        '
        'txtNameField
        '
        Me.txtNameField.Border.BottomColor = System.Drawing.Color.Black
        Me.txtNameField.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtNameField.Border.LeftColor = System.Drawing.Color.Black
        Me.txtNameField.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtNameField.Border.RightColor = System.Drawing.Color.Black
        Me.txtNameField.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtNameField.Border.TopColor = System.Drawing.Color.Black
        Me.txtNameField.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtNameField.Height = 0.1875!
        Me.txtNameField.Left = 4.3125!
        Me.txtNameField.Name = "txtNameField"
        Me.txtNameField.Style = ""
        Me.txtNameField.Text = Nothing
        Me.txtNameField.Top = 3.125!
        Me.txtNameField.Width = 1.875!
        '
        'Label17
        '
        Me.Label17.Border.BottomColor = System.Drawing.Color.Black
        Me.Label17.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label17.Border.LeftColor = System.Drawing.Color.Black
        Me.Label17.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label17.Border.RightColor = System.Drawing.Color.Black
        Me.Label17.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label17.Border.TopColor = System.Drawing.Color.Black
        Me.Label17.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label17.Height = 0.1875!
        Me.Label17.HyperLink = Nothing
        Me.Label17.Left = 0.25!
        Me.Label17.Name = "Label17"
        Me.Label17.Style = ""
        Me.Label17.Text = "Minimum Patch Size: "
        Me.Label17.Top = 3.375!
        Me.Label17.Width = 1.4375!
        '
        'txtMinPatchSize
        '
        Me.txtMinPatchSize.Border.BottomColor = System.Drawing.Color.Black
        Me.txtMinPatchSize.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtMinPatchSize.Border.LeftColor = System.Drawing.Color.Black
        Me.txtMinPatchSize.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtMinPatchSize.Border.RightColor = System.Drawing.Color.Black
        Me.txtMinPatchSize.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtMinPatchSize.Border.TopColor = System.Drawing.Color.Black
        Me.txtMinPatchSize.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtMinPatchSize.Height = 0.1875!
        Me.txtMinPatchSize.Left = 1.6875!
        Me.txtMinPatchSize.Name = "txtMinPatchSize"
        Me.txtMinPatchSize.Style = ""
        Me.txtMinPatchSize.Text = Nothing
        Me.txtMinPatchSize.Top = 3.375!
        Me.txtMinPatchSize.Width = 1.875!
        '
        'Label18
        '
        Me.Label18.Border.BottomColor = System.Drawing.Color.Black
        Me.Label18.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label18.Border.LeftColor = System.Drawing.Color.Black
        Me.Label18.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label18.Border.RightColor = System.Drawing.Color.Black
        Me.Label18.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label18.Border.TopColor = System.Drawing.Color.Black
        Me.Label18.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label18.Height = 0.1875!
        Me.Label18.HyperLink = Nothing
        Me.Label18.Left = 0.25!
        Me.Label18.Name = "Label18"
        Me.Label18.Style = ""
        Me.Label18.Text = "Classification Type:  "
        Me.Label18.Top = 3.625!
        Me.Label18.Width = 1.25!
        '
        'txtClassType
        '
        Me.txtClassType.Border.BottomColor = System.Drawing.Color.Black
        Me.txtClassType.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtClassType.Border.LeftColor = System.Drawing.Color.Black
        Me.txtClassType.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtClassType.Border.RightColor = System.Drawing.Color.Black
        Me.txtClassType.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtClassType.Border.TopColor = System.Drawing.Color.Black
        Me.txtClassType.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtClassType.Height = 0.1875!
        Me.txtClassType.Left = 1.5!
        Me.txtClassType.Name = "txtClassType"
        Me.txtClassType.Style = "vertical-align: middle; "
        Me.txtClassType.Text = Nothing
        Me.txtClassType.Top = 3.625!
        Me.txtClassType.Width = 2.25!
        '
        'rtxtClasses
        '
        Me.rtxtClasses.AutoReplaceFields = True
        Me.rtxtClasses.BackColor = System.Drawing.Color.Transparent
        Me.rtxtClasses.Border.BottomColor = System.Drawing.Color.Black
        Me.rtxtClasses.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtClasses.Border.LeftColor = System.Drawing.Color.Black
        Me.rtxtClasses.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtClasses.Border.RightColor = System.Drawing.Color.Black
        Me.rtxtClasses.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtClasses.Border.TopColor = System.Drawing.Color.Black
        Me.rtxtClasses.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtClasses.CanShrink = True
        Me.rtxtClasses.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtClasses.ForeColor = System.Drawing.Color.Black
        Me.rtxtClasses.Height = 1.5625!
        Me.rtxtClasses.Left = 0.25!
        Me.rtxtClasses.Name = "rtxtClasses"
        Me.rtxtClasses.RTF = resources.GetString("rtxtClasses.RTF")
        Me.rtxtClasses.Top = 4.125!
        Me.rtxtClasses.Width = 3.0625!
        '
        'Label19
        '
        Me.Label19.Border.BottomColor = System.Drawing.Color.Black
        Me.Label19.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label19.Border.LeftColor = System.Drawing.Color.Black
        Me.Label19.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label19.Border.RightColor = System.Drawing.Color.Black
        Me.Label19.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label19.Border.TopColor = System.Drawing.Color.Black
        Me.Label19.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label19.Height = 0.1979167!
        Me.Label19.HyperLink = Nothing
        Me.Label19.Left = 0.25!
        Me.Label19.Name = "Label19"
        Me.Label19.Style = ""
        Me.Label19.Text = "Classifications: "
        Me.Label19.Top = 3.875!
        Me.Label19.Width = 1.0!
        '
        'PageBreak2
        '
        Me.PageBreak2.Border.BottomColor = System.Drawing.Color.Black
        Me.PageBreak2.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.PageBreak2.Border.LeftColor = System.Drawing.Color.Black
        Me.PageBreak2.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.PageBreak2.Border.RightColor = System.Drawing.Color.Black
        Me.PageBreak2.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.PageBreak2.Border.TopColor = System.Drawing.Color.Black
        Me.PageBreak2.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.PageBreak2.Height = 0.0625!
        Me.PageBreak2.Left = 0.0!
        Me.PageBreak2.Name = "PageBreak2"
        Me.PageBreak2.Size = New System.Drawing.SizeF(6.5!, 0.0625!)
        Me.PageBreak2.Top = 5.8125!
        Me.PageBreak2.Width = 6.5!
        '
        'rtxtClassesNew
        '
        Me.rtxtClassesNew.AutoReplaceFields = True
        Me.rtxtClassesNew.BackColor = System.Drawing.Color.Transparent
        Me.rtxtClassesNew.Border.BottomColor = System.Drawing.Color.Black
        Me.rtxtClassesNew.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtClassesNew.Border.LeftColor = System.Drawing.Color.Black
        Me.rtxtClassesNew.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtClassesNew.Border.RightColor = System.Drawing.Color.Black
        Me.rtxtClassesNew.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtClassesNew.Border.TopColor = System.Drawing.Color.Black
        Me.rtxtClassesNew.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.rtxtClassesNew.CanShrink = True
        Me.rtxtClassesNew.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtClassesNew.ForeColor = System.Drawing.Color.Black
        Me.rtxtClassesNew.Height = 1.5625!
        Me.rtxtClassesNew.Left = 3.4375!
        Me.rtxtClassesNew.Name = "rtxtClassesNew"
        Me.rtxtClassesNew.RTF = resources.GetString("rtxtClassesNew.RTF")
        Me.rtxtClassesNew.Top = 4.125!
        Me.rtxtClassesNew.Width = 3.0625!
        '
        'PageBreak1
        '
        Me.PageBreak1.Border.BottomColor = System.Drawing.Color.Black
        Me.PageBreak1.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.PageBreak1.Border.LeftColor = System.Drawing.Color.Black
        Me.PageBreak1.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.PageBreak1.Border.RightColor = System.Drawing.Color.Black
        Me.PageBreak1.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.PageBreak1.Border.TopColor = System.Drawing.Color.Black
        Me.PageBreak1.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.PageBreak1.Height = 0.0625!
        Me.PageBreak1.Left = 0.0!
        Me.PageBreak1.Name = "PageBreak1"
        Me.PageBreak1.Size = New System.Drawing.SizeF(6.5!, 0.0625!)
        Me.PageBreak1.Top = 8.0625!
        Me.PageBreak1.Width = 6.5!
        '
        'Label12
        '
        Me.Label12.Border.BottomColor = System.Drawing.Color.Black
        Me.Label12.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label12.Border.LeftColor = System.Drawing.Color.Black
        Me.Label12.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label12.Border.RightColor = System.Drawing.Color.Black
        Me.Label12.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label12.Border.TopColor = System.Drawing.Color.Black
        Me.Label12.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Label12.Height = 0.1875!
        Me.Label12.HyperLink = Nothing
        Me.Label12.Left = 0.0625!
        Me.Label12.Name = "Label12"
        Me.Label12.Style = "ddo-char-set: 0; font-weight: bold; font-style: italic; font-size: 12pt; "
        Me.Label12.Text = "Land Cover Classes"
        Me.Label12.Top = 8.125!
        Me.Label12.Width = 1.875!
        '
        'Line4
        '
        Me.Line4.Border.BottomColor = System.Drawing.Color.Black
        Me.Line4.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line4.Border.LeftColor = System.Drawing.Color.Black
        Me.Line4.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line4.Border.RightColor = System.Drawing.Color.Black
        Me.Line4.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line4.Border.TopColor = System.Drawing.Color.Black
        Me.Line4.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.Line4.Height = 0.0!
        Me.Line4.Left = 0.0!
        Me.Line4.LineWeight = 1.0!
        Me.Line4.Name = "Line4"
        Me.Line4.Top = 8.3125!
        Me.Line4.Width = 6.875!
        Me.Line4.X1 = 0.0!
        Me.Line4.X2 = 6.875!
        Me.Line4.Y1 = 8.3125!
        Me.Line4.Y2 = 8.3125!
        '
        'ReportFooter1
        '
        Me.ReportFooter1.Height = 0.25!
        Me.ReportFooter1.Name = "ReportFooter1"
        '
        'txtBoxRuntime
        '
        Me.txtBoxRuntime.Border.BottomColor = System.Drawing.Color.Black
        Me.txtBoxRuntime.Border.BottomStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtBoxRuntime.Border.LeftColor = System.Drawing.Color.Black
        Me.txtBoxRuntime.Border.LeftStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtBoxRuntime.Border.RightColor = System.Drawing.Color.Black
        Me.txtBoxRuntime.Border.RightStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtBoxRuntime.Border.TopColor = System.Drawing.Color.Black
        Me.txtBoxRuntime.Border.TopStyle = CType(0, DataDynamics.ActiveReports.BorderLineStyle)
        Me.txtBoxRuntime.Height = 0.1875!
        Me.txtBoxRuntime.Left = 3.25!
        Me.txtBoxRuntime.Name = "txtBoxRuntime"
        Me.txtBoxRuntime.Style = "text-align: right; font-style: italic; font-size: 9pt; "
        Me.txtBoxRuntime.Text = Nothing
        Me.txtBoxRuntime.Top = 0.5625!
        Me.txtBoxRuntime.Width = 2.8125!
        '
        'HabReport
        '
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 7.125!
        Me.Sections.Add(Me.ReportHeader1)
        Me.Sections.Add(Me.Detail1)
        Me.Sections.Add(Me.ReportFooter1)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Arial; font-style: normal; text-decoration: none; font-weight: normal; " & _
                    "font-size: 10pt; color: Black; ", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 16pt; font-weight: bold; ", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-size: 14pt; font-weight: bold; font-style: i" & _
                    "talic; ", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 13pt; font-weight: bold; ", "Heading3", "Normal"))
        CType(Me.TextBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProjectName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProjectfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBoxDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLayerName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDistUnits, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.label8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAreaUnits, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCoreArea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkPA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkNearNeigh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkProximity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCoreArea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNearNeigh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProximity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblCustom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblLayerFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLCRaster, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtValueField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNameField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMinPatchSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtClassType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBoxRuntime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Friend WithEvents sReportLandCover As DataDynamics.ActiveReports.SubReport
    Friend WithEvents TextBox3 As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label1 As DataDynamics.ActiveReports.Label
    Friend WithEvents TextBox4 As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label20 As DataDynamics.ActiveReports.Label
    Friend WithEvents TextBox1 As DataDynamics.ActiveReports.TextBox
    Friend WithEvents ReportHeader1 As DataDynamics.ActiveReports.ReportHeader
    Friend WithEvents txtProjectName As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtProjectfile As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label4 As DataDynamics.ActiveReports.Label
    Friend WithEvents Label5 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtBoxDate As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label6 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtLayerName As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label7 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtDistUnits As DataDynamics.ActiveReports.TextBox
    Friend WithEvents label8 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtAreaUnits As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label9 As DataDynamics.ActiveReports.Label
    Friend WithEvents Line2 As DataDynamics.ActiveReports.Line
    Friend WithEvents Label10 As DataDynamics.ActiveReports.Label
    Friend WithEvents Line3 As DataDynamics.ActiveReports.Line
    Friend WithEvents chkCoreArea As DataDynamics.ActiveReports.CheckBox
    Friend WithEvents chkPA As DataDynamics.ActiveReports.CheckBox
    Friend WithEvents chkNearNeigh As DataDynamics.ActiveReports.CheckBox
    Friend WithEvents chkProximity As DataDynamics.ActiveReports.CheckBox
    Friend WithEvents txtCoreArea As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtNearNeigh As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtProximity As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label11 As DataDynamics.ActiveReports.Label
    Friend WithEvents lblCustom As DataDynamics.ActiveReports.Label
    Friend WithEvents rtxtCustom As DataDynamics.ActiveReports.RichTextBox
    Friend WithEvents lblLayerFile As DataDynamics.ActiveReports.Label
    Friend WithEvents Label15 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtDate As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Line5 As DataDynamics.ActiveReports.Line
    Friend WithEvents Label13 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtLCRaster As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label14 As DataDynamics.ActiveReports.Label
    Friend WithEvents Label16 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtValueField As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtNameField As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label17 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtMinPatchSize As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label18 As DataDynamics.ActiveReports.Label
    Friend WithEvents txtClassType As DataDynamics.ActiveReports.TextBox
    Friend WithEvents rtxtClasses As DataDynamics.ActiveReports.RichTextBox
    Friend WithEvents Label19 As DataDynamics.ActiveReports.Label
    Friend WithEvents PageBreak2 As DataDynamics.ActiveReports.PageBreak
    Friend WithEvents rtxtClassesNew As DataDynamics.ActiveReports.RichTextBox
    Friend WithEvents PageBreak1 As DataDynamics.ActiveReports.PageBreak
    Friend WithEvents ReportFooter1 As DataDynamics.ActiveReports.ReportFooter
    Friend WithEvents Label12 As DataDynamics.ActiveReports.Label
    Friend WithEvents Line4 As DataDynamics.ActiveReports.Line
    Friend WithEvents Picture1 As DataDynamics.ActiveReports.Picture
    Friend WithEvents txtBoxRuntime As DataDynamics.ActiveReports.TextBox
End Class
