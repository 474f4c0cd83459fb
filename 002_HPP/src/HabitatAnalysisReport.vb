Imports DataDynamics.ActiveReports

''' <summary>
''' Report with a header section and a detail section. The header text boxes have no DataField, so
''' they stay blank unless the caller fills them before running the report. Each detail record must
''' supply the landClassName, featureCount, landClassArea and habitatFieldStats fields.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class HabitatAnalysisReport
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' The constructor runs InitializeComponent to build every control and arrange them into the
    ''' report header, detail and report footer sections, in that order. The header text boxes start
    ''' with Text set to Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Designer components are released only on an explicit dispose, not when called from a
    ''' finalizer. The base dispose always runs afterwards.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' InitializeComponent never assigns components, so this check keeps Dispose from calling
        ' into Nothing while the field is still unset.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Data Dynamics ActiveReports Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer. 
    'Do not modify it using the code editor.
    Private WithEvents Detail1 As DataDynamics.ActiveReports.Detail
    ''' <summary>
    ''' Bound through DataField to habitatFieldStats, so each detail record supplies the subreport's
    ''' data.
    ''' </summary>
    Friend WithEvents sReportLandCover As DataDynamics.ActiveReports.SubReport
    ''' <summary>
    ''' These are the detail controls, laid out in two rows per record. TextBox3 (landClassName)
    ''' appears in bold italic at the top. TextBox4 (featureCount) and TextBox1 (landClassArea) sit
    ''' on the second row at 0.1875 inches, captioned by Label1 and Label20.
    ''' </summary>
    Friend WithEvents TextBox3 As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label1 As DataDynamics.ActiveReports.Label
    Friend WithEvents TextBox4 As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label20 As DataDynamics.ActiveReports.Label
    Friend WithEvents TextBox1 As DataDynamics.ActiveReports.TextBox
    Friend WithEvents ReportHeader1 As DataDynamics.ActiveReports.ReportHeader
    ''' <summary>
    ''' The header text boxes from here on are declared Friend, so code in the same assembly can set
    ''' their Text before the report runs.
    ''' </summary>
    Friend WithEvents txtProjectName As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtProjectfile As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label4 As DataDynamics.ActiveReports.Label
    Friend WithEvents Label5 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' txtBoxDate and txtBoxRuntime are stacked and right-aligned under the title, at tops of 0.353
    ''' and 0.552 inches.
    ''' </summary>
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
    ''' <summary>
    ''' No Checked value is set on these four check boxes, so each shows its default state unless
    ''' the caller sets it. chkCoreArea, chkProximity and chkNearNeigh each have a text box to their
    ''' right for a value. chkPA has no matching text box.
    ''' </summary>
    Friend WithEvents chkCoreArea As DataDynamics.ActiveReports.CheckBox
    Friend WithEvents chkPA As DataDynamics.ActiveReports.CheckBox
    Friend WithEvents chkNearNeigh As DataDynamics.ActiveReports.CheckBox
    Friend WithEvents chkProximity As DataDynamics.ActiveReports.CheckBox
    Friend WithEvents txtCoreArea As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtNearNeigh As DataDynamics.ActiveReports.TextBox
    Friend WithEvents txtProximity As DataDynamics.ActiveReports.TextBox
    Friend WithEvents Label11 As DataDynamics.ActiveReports.Label
    Friend WithEvents lblCustom As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' rtxtCustom takes its RTF text from the resource file. AutoReplaceFields lets field
    ''' placeholders in that text be filled in when the report runs. CanShrink lets the box collapse
    ''' below 0.75 inches when its text is shorter.
    ''' </summary>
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
    ''' <summary>
    ''' rtxtClasses and rtxtClassesNew form two side-by-side columns at 4.125 inches. Their left
    ''' edges are at 0.51 and 3.697 inches, and each is 3.0625 inches wide, so they do not overlap.
    ''' </summary>
    Friend WithEvents rtxtClasses As DataDynamics.ActiveReports.RichTextBox
    Friend WithEvents Label19 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' PageBreak2 at 5.8125 inches starts a new page before the Analysis heading at 5.875.
    ''' PageBreak1 at 8.0625 does the same before the Land Cover Classes heading at 8.125. As a
    ''' result, the single header section prints across separate pages.
    ''' </summary>
    Friend WithEvents PageBreak2 As DataDynamics.ActiveReports.PageBreak
    Friend WithEvents rtxtClassesNew As DataDynamics.ActiveReports.RichTextBox
    Friend WithEvents PageBreak1 As DataDynamics.ActiveReports.PageBreak
    Friend WithEvents ReportFooter1 As DataDynamics.ActiveReports.ReportFooter
    Friend WithEvents Label12 As DataDynamics.ActiveReports.Label
    Friend WithEvents Line4 As DataDynamics.ActiveReports.Line
    Friend WithEvents txtBoxRuntime As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Picture2 is an image loaded from resources and zoomed into a 0.948 by 0.563 inch box at the
    ''' top right. Label2, Line1 and Label3 form the title block beside it.
    ''' </summary>
    Private WithEvents Picture2 As DataDynamics.ActiveReports.Picture
    Private WithEvents Label2 As DataDynamics.ActiveReports.Label
    Private WithEvents Line1 As DataDynamics.ActiveReports.Line
    Private WithEvents Label3 As DataDynamics.ActiveReports.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HabitatAnalysisReport))
        Me.Detail1 = New DataDynamics.ActiveReports.Detail
        Me.sReportLandCover = New DataDynamics.ActiveReports.SubReport
        Me.TextBox3 = New DataDynamics.ActiveReports.TextBox
        Me.Label1 = New DataDynamics.ActiveReports.Label
        Me.TextBox4 = New DataDynamics.ActiveReports.TextBox
        Me.Label20 = New DataDynamics.ActiveReports.Label
        Me.TextBox1 = New DataDynamics.ActiveReports.TextBox
        Me.ReportHeader1 = New DataDynamics.ActiveReports.ReportHeader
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
        Me.txtBoxRuntime = New DataDynamics.ActiveReports.TextBox
        Me.Picture2 = New DataDynamics.ActiveReports.Picture
        Me.Label2 = New DataDynamics.ActiveReports.Label
        Me.Line1 = New DataDynamics.ActiveReports.Line
        Me.Label3 = New DataDynamics.ActiveReports.Label
        Me.ReportFooter1 = New DataDynamics.ActiveReports.ReportFooter
        CType(Me.TextBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TextBox3.DataField = "landClassName"
        Me.TextBox3.Height = 0.1875!
        Me.TextBox3.Left = 0.25!
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Style = "font-style: italic; font-weight: bold"
        Me.TextBox3.Text = "TextBox3"
        Me.TextBox3.Top = 0.0!
        Me.TextBox3.Width = 2.5625!
        '
        'Label1
        '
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
        Me.TextBox4.DataField = "featureCount"
        Me.TextBox4.Height = 0.1875!
        Me.TextBox4.Left = 1.25!
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Text = "TextBox4"
        Me.TextBox4.Top = 0.1875!
        Me.TextBox4.Width = 0.8125!
        '
        'Label20
        '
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
        Me.TextBox1.DataField = "landClassArea"
        Me.TextBox1.Height = 0.1875!
        Me.TextBox1.Left = 2.6875!
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Text = "TextBox1"
        Me.TextBox1.Top = 0.1875!
        Me.TextBox1.Width = 1.4375!
        '
        'ReportHeader1
        '
        Me.ReportHeader1.CanShrink = True
        Me.ReportHeader1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.txtProjectName, Me.txtProjectfile, Me.Label4, Me.Label5, Me.txtBoxDate, Me.Label6, Me.txtLayerName, Me.Label7, Me.txtDistUnits, Me.label8, Me.txtAreaUnits, Me.Label9, Me.Line2, Me.Label10, Me.Line3, Me.chkCoreArea, Me.chkPA, Me.chkNearNeigh, Me.chkProximity, Me.txtCoreArea, Me.txtNearNeigh, Me.txtProximity, Me.Label11, Me.lblCustom, Me.rtxtCustom, Me.lblLayerFile, Me.Label15, Me.txtDate, Me.Line5, Me.Label13, Me.txtLCRaster, Me.Label14, Me.Label16, Me.txtValueField, Me.txtNameField, Me.Label17, Me.txtMinPatchSize, Me.Label18, Me.txtClassType, Me.rtxtClasses, Me.Label19, Me.PageBreak2, Me.rtxtClassesNew, Me.PageBreak1, Me.Label12, Me.Line4, Me.txtBoxRuntime, Me.Picture2, Me.Label2, Me.Line1, Me.Label3})
        Me.ReportHeader1.Height = 8.354168!
        Me.ReportHeader1.Name = "ReportHeader1"
        '
        'txtProjectName
        '
        Me.txtProjectName.Height = 0.1875!
        Me.txtProjectName.Left = 1.1875!
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Text = Nothing
        Me.txtProjectName.Top = 1.0625!
        Me.txtProjectName.Width = 5.0625!
        '
        'txtProjectfile
        '
        Me.txtProjectfile.Height = 0.1875!
        Me.txtProjectfile.Left = 1.625!
        Me.txtProjectfile.Name = "txtProjectfile"
        Me.txtProjectfile.Text = Nothing
        Me.txtProjectfile.Top = 1.3125!
        Me.txtProjectfile.Width = 4.125!
        '
        'Label4
        '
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
        Me.txtBoxDate.Height = 0.1875!
        Me.txtBoxDate.Left = 2.875!
        Me.txtBoxDate.Name = "txtBoxDate"
        Me.txtBoxDate.Style = "font-size: 9pt; font-style: italic; text-align: right"
        Me.txtBoxDate.Text = Nothing
        Me.txtBoxDate.Top = 0.353!
        Me.txtBoxDate.Width = 3.1875!
        '
        'Label6
        '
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
        Me.txtLayerName.Height = 0.1875!
        Me.txtLayerName.Left = 1.1875!
        Me.txtLayerName.Name = "txtLayerName"
        Me.txtLayerName.Text = Nothing
        Me.txtLayerName.Top = 1.5625!
        Me.txtLayerName.Width = 5.375!
        '
        'Label7
        '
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
        Me.txtDistUnits.Height = 0.1875!
        Me.txtDistUnits.Left = 1.875!
        Me.txtDistUnits.Name = "txtDistUnits"
        Me.txtDistUnits.Text = Nothing
        Me.txtDistUnits.Top = 1.8125!
        Me.txtDistUnits.Width = 1.0!
        '
        'label8
        '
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
        Me.txtAreaUnits.Height = 0.1979167!
        Me.txtAreaUnits.Left = 1.5625!
        Me.txtAreaUnits.Name = "txtAreaUnits"
        Me.txtAreaUnits.Text = Nothing
        Me.txtAreaUnits.Top = 2.0625!
        Me.txtAreaUnits.Width = 1.0!
        '
        'Label9
        '
        Me.Label9.Height = 0.1875!
        Me.Label9.HyperLink = Nothing
        Me.Label9.Left = 0.0625!
        Me.Label9.Name = "Label9"
        Me.Label9.Style = "font-size: 12pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.Label9.Text = "Project Information"
        Me.Label9.Top = 0.8125!
        Me.Label9.Width = 2.0!
        '
        'Line2
        '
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
        Me.Label10.Height = 0.1979167!
        Me.Label10.HyperLink = Nothing
        Me.Label10.Left = 0.0625!
        Me.Label10.Name = "Label10"
        Me.Label10.Style = "font-size: 12pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.Label10.Text = "Analysis"
        Me.Label10.Top = 5.875!
        Me.Label10.Width = 1.0!
        '
        'Line3
        '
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
        Me.txtCoreArea.Height = 0.1875!
        Me.txtCoreArea.Left = 1.125!
        Me.txtCoreArea.Name = "txtCoreArea"
        Me.txtCoreArea.Text = Nothing
        Me.txtCoreArea.Top = 6.375!
        Me.txtCoreArea.Width = 1.875!
        '
        'txtNearNeigh
        '
        Me.txtNearNeigh.Height = 0.1875!
        Me.txtNearNeigh.Left = 4.5!
        Me.txtNearNeigh.Name = "txtNearNeigh"
        Me.txtNearNeigh.Text = Nothing
        Me.txtNearNeigh.Top = 6.625!
        Me.txtNearNeigh.Width = 1.875!
        '
        'txtProximity
        '
        Me.txtProximity.Height = 0.1875!
        Me.txtProximity.Left = 3.9375!
        Me.txtProximity.Name = "txtProximity"
        Me.txtProximity.Text = Nothing
        Me.txtProximity.Top = 6.375!
        Me.txtProximity.Width = 2.4375!
        '
        'Label11
        '
        Me.Label11.Height = 0.1979167!
        Me.Label11.HyperLink = Nothing
        Me.Label11.Left = 0.25!
        Me.Label11.Name = "Label11"
        Me.Label11.Style = "font-size: 9.75pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.Label11.Text = "Landscape Analysis"
        Me.Label11.Top = 6.125!
        Me.Label11.Width = 1.0!
        '
        'lblCustom
        '
        Me.lblCustom.Height = 0.1875!
        Me.lblCustom.HyperLink = Nothing
        Me.lblCustom.Left = 0.25!
        Me.lblCustom.Name = "lblCustom"
        Me.lblCustom.Style = "font-size: 9.75pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.lblCustom.Text = "Custom Analysis"
        Me.lblCustom.Top = 6.9375!
        Me.lblCustom.Width = 1.75!
        '
        'rtxtCustom
        '
        Me.rtxtCustom.AutoReplaceFields = True
        Me.rtxtCustom.CanShrink = True
        Me.rtxtCustom.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtCustom.Height = 0.75!
        Me.rtxtCustom.Left = 0.25!
        Me.rtxtCustom.Name = "rtxtCustom"
        Me.rtxtCustom.RTF = resources.GetString("rtxtCustom.RTF")
        Me.rtxtCustom.Top = 7.1875!
        Me.rtxtCustom.Width = 6.5!
        '
        'lblLayerFile
        '
        Me.lblLayerFile.Height = 0.1875!
        Me.lblLayerFile.HyperLink = Nothing
        Me.lblLayerFile.Left = 0.0625!
        Me.lblLayerFile.Name = "lblLayerFile"
        Me.lblLayerFile.Style = "font-size: 12pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.lblLayerFile.Text = "Habitat Layer File Properties"
        Me.lblLayerFile.Top = 2.375!
        Me.lblLayerFile.Width = 6.1875!
        '
        'Label15
        '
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
        Me.txtDate.Height = 0.1875!
        Me.txtDate.Left = 1.25!
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Text = Nothing
        Me.txtDate.Top = 2.625!
        Me.txtDate.Width = 4.875!
        '
        'Line5
        '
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
        Me.txtLCRaster.Height = 0.1875!
        Me.txtLCRaster.Left = 1.5625!
        Me.txtLCRaster.Name = "txtLCRaster"
        Me.txtLCRaster.Text = Nothing
        Me.txtLCRaster.Top = 2.875!
        Me.txtLCRaster.Width = 4.6875!
        '
        'Label14
        '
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
        Me.txtValueField.Height = 0.1875!
        Me.txtValueField.Left = 1.375!
        Me.txtValueField.Name = "txtValueField"
        Me.txtValueField.Text = Nothing
        Me.txtValueField.Top = 3.125!
        Me.txtValueField.Width = 1.75!
        '
        'txtNameField
        '
        Me.txtNameField.Height = 0.1875!
        Me.txtNameField.Left = 4.3125!
        Me.txtNameField.Name = "txtNameField"
        Me.txtNameField.Text = Nothing
        Me.txtNameField.Top = 3.125!
        Me.txtNameField.Width = 1.875!
        '
        'Label17
        '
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
        Me.txtMinPatchSize.Height = 0.1875!
        Me.txtMinPatchSize.Left = 1.6875!
        Me.txtMinPatchSize.Name = "txtMinPatchSize"
        Me.txtMinPatchSize.Text = Nothing
        Me.txtMinPatchSize.Top = 3.375!
        Me.txtMinPatchSize.Width = 1.875!
        '
        'Label18
        '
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
        Me.txtClassType.Height = 0.1875!
        Me.txtClassType.Left = 1.5!
        Me.txtClassType.Name = "txtClassType"
        Me.txtClassType.Style = "vertical-align: middle"
        Me.txtClassType.Text = Nothing
        Me.txtClassType.Top = 3.625!
        Me.txtClassType.Width = 2.25!
        '
        'rtxtClasses
        '
        Me.rtxtClasses.AutoReplaceFields = True
        Me.rtxtClasses.CanShrink = True
        Me.rtxtClasses.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtClasses.Height = 1.5625!
        Me.rtxtClasses.Left = 0.5095006!
        Me.rtxtClasses.Name = "rtxtClasses"
        Me.rtxtClasses.RTF = resources.GetString("rtxtClasses.RTF")
        Me.rtxtClasses.Top = 4.125!
        Me.rtxtClasses.Width = 3.0625!
        '
        'Label19
        '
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
        Me.rtxtClassesNew.CanShrink = True
        Me.rtxtClassesNew.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtClassesNew.Height = 1.5625!
        Me.rtxtClassesNew.Left = 3.697!
        Me.rtxtClassesNew.Name = "rtxtClassesNew"
        Me.rtxtClassesNew.RTF = resources.GetString("rtxtClassesNew.RTF")
        Me.rtxtClassesNew.Top = 4.125!
        Me.rtxtClassesNew.Width = 3.0625!
        '
        'PageBreak1
        '
        Me.PageBreak1.Height = 0.0625!
        Me.PageBreak1.Left = 0.0!
        Me.PageBreak1.Name = "PageBreak1"
        Me.PageBreak1.Size = New System.Drawing.SizeF(6.5!, 0.0625!)
        Me.PageBreak1.Top = 8.0625!
        Me.PageBreak1.Width = 6.5!
        '
        'Label12
        '
        Me.Label12.Height = 0.1875!
        Me.Label12.HyperLink = Nothing
        Me.Label12.Left = 0.0625!
        Me.Label12.Name = "Label12"
        Me.Label12.Style = "font-size: 12pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.Label12.Text = "Land Cover Classes"
        Me.Label12.Top = 8.125!
        Me.Label12.Width = 1.875!
        '
        'Line4
        '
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
        'txtBoxRuntime
        '
        Me.txtBoxRuntime.Height = 0.1875!
        Me.txtBoxRuntime.Left = 2.875!
        Me.txtBoxRuntime.Name = "txtBoxRuntime"
        Me.txtBoxRuntime.Style = "font-size: 9pt; font-style: italic; text-align: right"
        Me.txtBoxRuntime.Text = Nothing
        Me.txtBoxRuntime.Top = 0.552!
        Me.txtBoxRuntime.Width = 3.1875!
        '
        'Picture2
        '
        Me.Picture2.Height = 0.563!
        Me.Picture2.ImageData = CType(resources.GetObject("Picture2.ImageData"), System.IO.Stream)
        Me.Picture2.Left = 6.045!
        Me.Picture2.Name = "Picture2"
        Me.Picture2.PictureAlignment = DataDynamics.ActiveReports.PictureAlignment.TopLeft
        Me.Picture2.SizeMode = DataDynamics.ActiveReports.SizeModes.Zoom
        Me.Picture2.Top = 0.0!
        Me.Picture2.Width = 0.9482498!
        '
        'Label2
        '
        Me.Label2.Height = 0.2914168!
        Me.Label2.HyperLink = Nothing
        Me.Label2.Left = 0.0!
        Me.Label2.Name = "Label2"
        Me.Label2.Style = "font-size: 15.75pt; font-weight: bold; ddo-char-set: 0"
        Me.Label2.Text = "Habitat Priority Planner"
        Me.Label2.Top = 0.05!
        Me.Label2.Width = 2.7295!
        '
        'Line1
        '
        Me.Line1.Height = 0.003000021!
        Me.Line1.Left = 0.0!
        Me.Line1.LineWeight = 1.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.32!
        Me.Line1.Width = 6.08!
        Me.Line1.X1 = 6.08!
        Me.Line1.X2 = 0.0!
        Me.Line1.Y1 = 0.323!
        Me.Line1.Y2 = 0.32!
        '
        'Label3
        '
        Me.Label3.Height = 0.2395833!
        Me.Label3.HyperLink = Nothing
        Me.Label3.Left = 0.0!
        Me.Label3.Name = "Label3"
        Me.Label3.Style = "font-size: 9.75pt; font-style: italic; ddo-char-set: 0"
        Me.Label3.Text = "Habitat Analysis Report"
        Me.Label3.Top = 0.321!
        Me.Label3.Width = 2.427083!
        '
        'ReportFooter1
        '
        Me.ReportFooter1.Height = 0.25!
        Me.ReportFooter1.Name = "ReportFooter1"
        '
        'HabitatAnalysisReport
        '
        Me.MasterReport = False
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 7.125!
        Me.Sections.Add(Me.ReportHeader1)
        Me.Sections.Add(Me.Detail1)
        Me.Sections.Add(Me.ReportFooter1)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Arial; font-style: normal; text-decoration: none; font-weight: normal; font-size: 10pt; color: Black", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 16pt; font-weight: bold", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-size: 14pt; font-weight: bold; font-style: italic", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 13pt; font-weight: bold", "Heading3", "Normal"))
        CType(Me.TextBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextBox1, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    ''' <summary>
    ''' Runs each time a detail record is formatted. The designer leaves the subreport's Report as
    ''' Nothing, so without this assignment the land cover subreport has nothing to render. A new
    ''' LandClassReport is created for each record so that one instance is not reused across
    ''' records.
    ''' </summary>
    Private Sub Detail1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail1.Format
        Me.sReportLandCover.Report = New LandClassReport
    End Sub

    ''' <summary>
    ''' Margins are in inches and are applied when the report starts, overriding any page margins
    ''' set before the run.
    ''' </summary>
    Private Sub HabReport_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReportStart
        ' Setting all four margins to 0.75 inches on 8.5 by 11 inch paper leaves 7.0 inches of
        ' width and 9.5 inches of height for content.
        PageSettings.Margins.Bottom = 0.75
        PageSettings.Margins.Left = 0.75
        PageSettings.Margins.Right = 0.75
        PageSettings.Margins.Top = 0.75
    End Sub

End Class
