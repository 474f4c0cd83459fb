Option Strict Off
Option Explicit On

Imports System.Text
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Export.Pdf

''' <summary>
''' Report layout for one habitat classification run. createReport fills it from the settings, shows
''' it in a viewer and writes a PDF copy.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class HabitatClassificationReport
    Inherits ActiveReport

#Region "Designer Code"

    ''' <summary>
    ''' InitializeComponent places these controls in three sections: PageHeader1 gets the title,
    ''' logo, start date, runtime and rule, Detail1 gets all project, classification and scenario
    ''' fields, and PageFooter1 gets none.
    ''' </summary>
    Private WithEvents Detail1 As DataDynamics.ActiveReports.Detail
    ''' <summary>
    ''' rtxtOldClasses and rtxtNewClasses sit side by side (left edges 0.448 and 4.042 inches) with
    ''' CanShrink set, and createReport fills them line for line so their rows line up.
    ''' </summary>
    Private WithEvents rtxtOldClasses As DataDynamics.ActiveReports.RichTextBox
    Private WithEvents Label5 As DataDynamics.ActiveReports.Label
    Private WithEvents Label9 As DataDynamics.ActiveReports.Label
    Private WithEvents Label4 As DataDynamics.ActiveReports.Label
    Private WithEvents txtProjectName As DataDynamics.ActiveReports.TextBox
    Private WithEvents txtProjectfile As DataDynamics.ActiveReports.TextBox
    Private WithEvents Line2 As DataDynamics.ActiveReports.Line
    Private WithEvents Label1 As DataDynamics.ActiveReports.Label
    Private WithEvents Line3 As DataDynamics.ActiveReports.Line
    Private WithEvents lblDateCreated As DataDynamics.ActiveReports.Label
    Private WithEvents txtDateCreated As DataDynamics.ActiveReports.TextBox
    Private WithEvents Label7 As DataDynamics.ActiveReports.Label
    Private WithEvents txtBaseDataset As DataDynamics.ActiveReports.TextBox
    Private WithEvents Label6 As DataDynamics.ActiveReports.Label
    Private WithEvents txtMinPatchSize As DataDynamics.ActiveReports.TextBox
    Private WithEvents Label8 As DataDynamics.ActiveReports.Label
    Private WithEvents txtClassificationScheme As DataDynamics.ActiveReports.TextBox
    Private WithEvents Label10 As DataDynamics.ActiveReports.Label
    Private WithEvents rtxtNewClasses As DataDynamics.ActiveReports.RichTextBox
    Private WithEvents Line4 As DataDynamics.ActiveReports.Line
    Private WithEvents Label11 As DataDynamics.ActiveReports.Label
    Private WithEvents rtxtChangeScenarios As DataDynamics.ActiveReports.RichTextBox
    Private WithEvents Label12 As DataDynamics.ActiveReports.Label
    Private WithEvents txtValueField As DataDynamics.ActiveReports.TextBox
    Private WithEvents Label13 As DataDynamics.ActiveReports.Label
    Private WithEvents txtNameField As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' PageHeader1 has CanGrow False, so its height stays at about 0.80 inches whatever text is put
    ''' in the date and runtime boxes.
    ''' </summary>
    Private WithEvents PageHeader1 As DataDynamics.ActiveReports.PageHeader
    Private WithEvents Label2 As DataDynamics.ActiveReports.Label
    Private WithEvents Picture2 As DataDynamics.ActiveReports.Picture
    Private WithEvents Label3 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Both header boxes start as Nothing and only get text in createReport, before Run renders the
    ''' pages.
    ''' </summary>
    Private WithEvents txtBoxDate As DataDynamics.ActiveReports.TextBox
    Private WithEvents txtBoxRuntime As DataDynamics.ActiveReports.TextBox
    Private WithEvents Line1 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' PageFooter1 has zero height and no controls.
    ''' </summary>
    Private WithEvents PageFooter1 As DataDynamics.ActiveReports.PageFooter

    ''' <summary>
    ''' The constructor builds the whole layout through InitializeComponent, so createReport can set
    ''' control text right after New.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the ActiveReports Designer
    'It can be modified using the ActiveReports Designer.
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HabitatClassificationReport))
        Me.Detail1 = New DataDynamics.ActiveReports.Detail
        Me.PageHeader1 = New DataDynamics.ActiveReports.PageHeader
        Me.Label2 = New DataDynamics.ActiveReports.Label
        Me.Picture2 = New DataDynamics.ActiveReports.Picture
        Me.Label3 = New DataDynamics.ActiveReports.Label
        Me.txtBoxDate = New DataDynamics.ActiveReports.TextBox
        Me.txtBoxRuntime = New DataDynamics.ActiveReports.TextBox
        Me.Line1 = New DataDynamics.ActiveReports.Line
        Me.Label5 = New DataDynamics.ActiveReports.Label
        Me.Label9 = New DataDynamics.ActiveReports.Label
        Me.Label4 = New DataDynamics.ActiveReports.Label
        Me.txtProjectName = New DataDynamics.ActiveReports.TextBox
        Me.txtProjectfile = New DataDynamics.ActiveReports.TextBox
        Me.Line2 = New DataDynamics.ActiveReports.Line
        Me.Label1 = New DataDynamics.ActiveReports.Label
        Me.Line3 = New DataDynamics.ActiveReports.Line
        Me.lblDateCreated = New DataDynamics.ActiveReports.Label
        Me.txtDateCreated = New DataDynamics.ActiveReports.TextBox
        Me.Label7 = New DataDynamics.ActiveReports.Label
        Me.txtBaseDataset = New DataDynamics.ActiveReports.TextBox
        Me.Label6 = New DataDynamics.ActiveReports.Label
        Me.txtMinPatchSize = New DataDynamics.ActiveReports.TextBox
        Me.Label8 = New DataDynamics.ActiveReports.Label
        Me.txtClassificationScheme = New DataDynamics.ActiveReports.TextBox
        Me.Label10 = New DataDynamics.ActiveReports.Label
        Me.rtxtOldClasses = New DataDynamics.ActiveReports.RichTextBox
        Me.rtxtNewClasses = New DataDynamics.ActiveReports.RichTextBox
        Me.Line4 = New DataDynamics.ActiveReports.Line
        Me.Label11 = New DataDynamics.ActiveReports.Label
        Me.rtxtChangeScenarios = New DataDynamics.ActiveReports.RichTextBox
        Me.Label12 = New DataDynamics.ActiveReports.Label
        Me.txtValueField = New DataDynamics.ActiveReports.TextBox
        Me.Label13 = New DataDynamics.ActiveReports.Label
        Me.txtNameField = New DataDynamics.ActiveReports.TextBox
        Me.PageFooter1 = New DataDynamics.ActiveReports.PageFooter
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBoxDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBoxRuntime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProjectName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProjectfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDateCreated, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDateCreated, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBaseDataset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMinPatchSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtClassificationScheme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtValueField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNameField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail1
        '
        Me.Detail1.CanShrink = True
        Me.Detail1.ColumnSpacing = 0.0!
        Me.Detail1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.rtxtOldClasses, Me.Label5, Me.Label9, Me.Label4, Me.txtProjectName, Me.txtProjectfile, Me.Line2, Me.Label1, Me.Line3, Me.lblDateCreated, Me.txtDateCreated, Me.Label7, Me.txtBaseDataset, Me.Label6, Me.txtMinPatchSize, Me.Label8, Me.txtClassificationScheme, Me.Label10, Me.rtxtNewClasses, Me.Line4, Me.Label11, Me.rtxtChangeScenarios, Me.Label12, Me.txtValueField, Me.Label13, Me.txtNameField})
        Me.Detail1.Height = 4.749999!
        Me.Detail1.KeepTogether = True
        Me.Detail1.Name = "Detail1"
        '
        'PageHeader1
        '
        Me.PageHeader1.CanGrow = False
        Me.PageHeader1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.Label2, Me.Picture2, Me.Label3, Me.txtBoxDate, Me.txtBoxRuntime, Me.Line1})
        Me.PageHeader1.Height = 0.8020835!
        Me.PageHeader1.Name = "PageHeader1"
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
        'Picture2
        '
        Me.Picture2.Height = 0.563!
        Me.Picture2.HyperLink = Nothing
        Me.Picture2.ImageData = CType(resources.GetObject("Picture2.ImageData"), System.IO.Stream)
        Me.Picture2.Left = 6.542!
        Me.Picture2.Name = "Picture2"
        Me.Picture2.PictureAlignment = DataDynamics.ActiveReports.PictureAlignment.TopRight
        Me.Picture2.SizeMode = DataDynamics.ActiveReports.SizeModes.Zoom
        Me.Picture2.Top = 0.0!
        Me.Picture2.Width = 0.94825!
        '
        'Label3
        '
        Me.Label3.Height = 0.2395833!
        Me.Label3.HyperLink = Nothing
        Me.Label3.Left = 0.0!
        Me.Label3.Name = "Label3"
        Me.Label3.Style = "font-size: 9.75pt; font-style: italic; ddo-char-set: 0"
        Me.Label3.Text = "Habitat Classification Report"
        Me.Label3.Top = 0.321!
        Me.Label3.Width = 2.427083!
        '
        'txtBoxDate
        '
        Me.txtBoxDate.Height = 0.1875!
        Me.txtBoxDate.Left = 3.001!
        Me.txtBoxDate.Name = "txtBoxDate"
        Me.txtBoxDate.Style = "font-size: 9pt; font-style: italic; text-align: right"
        Me.txtBoxDate.Text = Nothing
        Me.txtBoxDate.Top = 0.341!
        Me.txtBoxDate.Width = 3.5415!
        '
        'txtBoxRuntime
        '
        Me.txtBoxRuntime.Height = 0.1875!
        Me.txtBoxRuntime.Left = 3.001!
        Me.txtBoxRuntime.Name = "txtBoxRuntime"
        Me.txtBoxRuntime.Style = "font-size: 9pt; font-style: italic; text-align: right"
        Me.txtBoxRuntime.Text = Nothing
        Me.txtBoxRuntime.Top = 0.5100001!
        Me.txtBoxRuntime.Width = 3.5415!
        '
        'Line1
        '
        Me.Line1.Height = 0.001000017!
        Me.Line1.Left = 0.0!
        Me.Line1.LineWeight = 1.0!
        Me.Line1.Name = "Line1"
        Me.Line1.Top = 0.32!
        Me.Line1.Width = 6.542!
        Me.Line1.X1 = 6.542!
        Me.Line1.X2 = 0.0!
        Me.Line1.Y1 = 0.321!
        Me.Line1.Y2 = 0.32!
        '
        'Label5
        '
        Me.Label5.Height = 0.1875!
        Me.Label5.HyperLink = Nothing
        Me.Label5.Left = 0.1875!
        Me.Label5.Name = "Label5"
        Me.Label5.Style = ""
        Me.Label5.Text = "Project Settings File:"
        Me.Label5.Top = 0.5009998!
        Me.Label5.Width = 1.375!
        '
        'Label9
        '
        Me.Label9.Height = 0.1875!
        Me.Label9.HyperLink = Nothing
        Me.Label9.Left = 0.0!
        Me.Label9.Name = "Label9"
        Me.Label9.Style = "font-size: 12pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.Label9.Text = "Project Information"
        Me.Label9.Top = 0.0!
        Me.Label9.Width = 3.375!
        '
        'Label4
        '
        Me.Label4.Height = 0.1875!
        Me.Label4.HyperLink = Nothing
        Me.Label4.Left = 0.1875!
        Me.Label4.Name = "Label4"
        Me.Label4.Style = ""
        Me.Label4.Text = "Project Name: "
        Me.Label4.Top = 0.2509998!
        Me.Label4.Width = 1.3745!
        '
        'txtProjectName
        '
        Me.txtProjectName.Height = 0.1875!
        Me.txtProjectName.Left = 1.562!
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Text = Nothing
        Me.txtProjectName.Top = 0.2509998!
        Me.txtProjectName.Width = 5.928!
        '
        'txtProjectfile
        '
        Me.txtProjectfile.Height = 0.1875!
        Me.txtProjectfile.Left = 1.5625!
        Me.txtProjectfile.Name = "txtProjectfile"
        Me.txtProjectfile.Text = Nothing
        Me.txtProjectfile.Top = 0.5009998!
        Me.txtProjectfile.Width = 5.9275!
        '
        'Line2
        '
        Me.Line2.Height = 5.960464E-08!
        Me.Line2.Left = 0.0!
        Me.Line2.LineWeight = 1.0!
        Me.Line2.Name = "Line2"
        Me.Line2.Top = 0.1879998!
        Me.Line2.Width = 7.49!
        Me.Line2.X1 = 0.0!
        Me.Line2.X2 = 7.49!
        Me.Line2.Y1 = 0.1879999!
        Me.Line2.Y2 = 0.1879998!
        '
        'Label1
        '
        Me.Label1.Height = 0.1875!
        Me.Label1.HyperLink = Nothing
        Me.Label1.Left = 0.0!
        Me.Label1.Name = "Label1"
        Me.Label1.Style = "font-size: 12pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.Label1.Text = "Habitat Classification Properties"
        Me.Label1.Top = 0.8239998!
        Me.Label1.Width = 3.375!
        '
        'Line3
        '
        Me.Line3.Height = 1.192093E-07!
        Me.Line3.Left = 0.0!
        Me.Line3.LineWeight = 1.0!
        Me.Line3.Name = "Line3"
        Me.Line3.Top = 1.011!
        Me.Line3.Width = 7.49!
        Me.Line3.X1 = 0.0!
        Me.Line3.X2 = 7.49!
        Me.Line3.Y1 = 1.011!
        Me.Line3.Y2 = 1.011!
        '
        'lblDateCreated
        '
        Me.lblDateCreated.Height = 0.1875!
        Me.lblDateCreated.HyperLink = Nothing
        Me.lblDateCreated.Left = 0.1875!
        Me.lblDateCreated.Name = "lblDateCreated"
        Me.lblDateCreated.Style = ""
        Me.lblDateCreated.Text = "Date Created:"
        Me.lblDateCreated.Top = 1.074!
        Me.lblDateCreated.Width = 1.0425!
        '
        'txtDateCreated
        '
        Me.txtDateCreated.Height = 0.1875!
        Me.txtDateCreated.Left = 1.23!
        Me.txtDateCreated.Name = "txtDateCreated"
        Me.txtDateCreated.Text = Nothing
        Me.txtDateCreated.Top = 1.074!
        Me.txtDateCreated.Width = 6.26!
        '
        'Label7
        '
        Me.Label7.Height = 0.1875!
        Me.Label7.HyperLink = Nothing
        Me.Label7.Left = 0.1875!
        Me.Label7.Name = "Label7"
        Me.Label7.Style = ""
        Me.Label7.Text = "Base Data Set:"
        Me.Label7.Top = 1.324!
        Me.Label7.Width = 1.0425!
        '
        'txtBaseDataset
        '
        Me.txtBaseDataset.Height = 0.1875!
        Me.txtBaseDataset.Left = 1.23!
        Me.txtBaseDataset.Name = "txtBaseDataset"
        Me.txtBaseDataset.Text = Nothing
        Me.txtBaseDataset.Top = 1.324!
        Me.txtBaseDataset.Width = 6.26!
        '
        'Label6
        '
        Me.Label6.Height = 0.1875!
        Me.Label6.HyperLink = Nothing
        Me.Label6.Left = 0.1875001!
        Me.Label6.Name = "Label6"
        Me.Label6.Style = ""
        Me.Label6.Text = "Minimum Patch Size:"
        Me.Label6.Top = 1.833002!
        Me.Label6.Width = 1.5205!
        '
        'txtMinPatchSize
        '
        Me.txtMinPatchSize.Height = 0.1875!
        Me.txtMinPatchSize.Left = 1.708!
        Me.txtMinPatchSize.Name = "txtMinPatchSize"
        Me.txtMinPatchSize.Text = "Not Specified"
        Me.txtMinPatchSize.Top = 1.833!
        Me.txtMinPatchSize.Width = 5.782001!
        '
        'Label8
        '
        Me.Label8.Height = 0.1875!
        Me.Label8.HyperLink = Nothing
        Me.Label8.Left = 0.1875002!
        Me.Label8.Name = "Label8"
        Me.Label8.Style = ""
        Me.Label8.Text = "Classification Scheme:"
        Me.Label8.Top = 2.083003!
        Me.Label8.Width = 1.5205!
        '
        'txtClassificationScheme
        '
        Me.txtClassificationScheme.Height = 0.1875!
        Me.txtClassificationScheme.Left = 1.708!
        Me.txtClassificationScheme.Name = "txtClassificationScheme"
        Me.txtClassificationScheme.Text = Nothing
        Me.txtClassificationScheme.Top = 2.083!
        Me.txtClassificationScheme.Width = 5.782!
        '
        'Label10
        '
        Me.Label10.Height = 0.1875!
        Me.Label10.HyperLink = Nothing
        Me.Label10.Left = 0.1875002!
        Me.Label10.Name = "Label10"
        Me.Label10.Style = ""
        Me.Label10.Text = "Classifications:"
        Me.Label10.Top = 2.344003!
        Me.Label10.Width = 1.9685!
        '
        'rtxtOldClasses
        '
        Me.rtxtOldClasses.AutoReplaceFields = True
        Me.rtxtOldClasses.CanShrink = True
        Me.rtxtOldClasses.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtOldClasses.Height = 0.7810001!
        Me.rtxtOldClasses.Left = 0.448!
        Me.rtxtOldClasses.Name = "rtxtOldClasses"
        Me.rtxtOldClasses.RTF = resources.GetString("rtxtOldClasses.RTF")
        Me.rtxtOldClasses.Top = 2.583!
        Me.rtxtOldClasses.Width = 3.541!
        '
        'rtxtNewClasses
        '
        Me.rtxtNewClasses.AutoReplaceFields = True
        Me.rtxtNewClasses.CanShrink = True
        Me.rtxtNewClasses.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtNewClasses.Height = 0.7810001!
        Me.rtxtNewClasses.Left = 4.042!
        Me.rtxtNewClasses.Name = "rtxtNewClasses"
        Me.rtxtNewClasses.RTF = resources.GetString("rtxtNewClasses.RTF")
        Me.rtxtNewClasses.Top = 2.583!
        Me.rtxtNewClasses.Width = 3.4475!
        '
        'Line4
        '
        Me.Line4.Height = 0.001000404!
        Me.Line4.Left = 0.002!
        Me.Line4.LineWeight = 1.0!
        Me.Line4.Name = "Line4"
        Me.Line4.Top = 3.707!
        Me.Line4.Width = 7.488!
        Me.Line4.X1 = 0.002!
        Me.Line4.X2 = 7.49!
        Me.Line4.Y1 = 3.707!
        Me.Line4.Y2 = 3.708!
        '
        'Label11
        '
        Me.Label11.Height = 0.1875!
        Me.Label11.HyperLink = Nothing
        Me.Label11.Left = 0.002!
        Me.Label11.Name = "Label11"
        Me.Label11.Style = "font-size: 12pt; font-style: italic; font-weight: bold; ddo-char-set: 0"
        Me.Label11.Text = "Land Use Change Scenarios"
        Me.Label11.Top = 3.52!
        Me.Label11.Width = 3.375!
        '
        'rtxtChangeScenarios
        '
        Me.rtxtChangeScenarios.AutoReplaceFields = True
        Me.rtxtChangeScenarios.CanShrink = True
        Me.rtxtChangeScenarios.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.rtxtChangeScenarios.Height = 0.8020039!
        Me.rtxtChangeScenarios.Left = 0.1885!
        Me.rtxtChangeScenarios.Name = "rtxtChangeScenarios"
        Me.rtxtChangeScenarios.RTF = resources.GetString("rtxtChangeScenarios.RTF")
        Me.rtxtChangeScenarios.Top = 3.815996!
        Me.rtxtChangeScenarios.Width = 7.3015!
        '
        'Label12
        '
        Me.Label12.Height = 0.1875!
        Me.Label12.HyperLink = Nothing
        Me.Label12.Left = 0.4475!
        Me.Label12.Name = "Label12"
        Me.Label12.Style = ""
        Me.Label12.Text = "Value Field:"
        Me.Label12.Top = 1.574!
        Me.Label12.Width = 0.7825!
        '
        'txtValueField
        '
        Me.txtValueField.Height = 0.1875!
        Me.txtValueField.Left = 1.23!
        Me.txtValueField.Name = "txtValueField"
        Me.txtValueField.Text = Nothing
        Me.txtValueField.Top = 1.574!
        Me.txtValueField.Width = 1.509!
        '
        'Label13
        '
        Me.Label13.Height = 0.1875!
        Me.Label13.HyperLink = Nothing
        Me.Label13.Left = 2.8525!
        Me.Label13.Name = "Label13"
        Me.Label13.Style = ""
        Me.Label13.Text = "Name Field:"
        Me.Label13.Top = 1.574!
        Me.Label13.Width = 0.7825003!
        '
        'txtNameField
        '
        Me.txtNameField.Height = 0.1875!
        Me.txtNameField.Left = 3.635!
        Me.txtNameField.Name = "txtNameField"
        Me.txtNameField.Text = Nothing
        Me.txtNameField.Top = 1.574!
        Me.txtNameField.Width = 1.509!
        '
        'PageFooter1
        '
        Me.PageFooter1.CanShrink = True
        Me.PageFooter1.Height = 0.0!
        Me.PageFooter1.Name = "PageFooter1"
        '
        'HabitatClassificationReport
        '
        Me.MasterReport = False
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 7.49025!
        Me.Sections.Add(Me.PageHeader1)
        Me.Sections.Add(Me.Detail1)
        Me.Sections.Add(Me.PageFooter1)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Arial; font-style: normal; text-decoration: none; font-weight: no" & _
                    "rmal; font-size: 10pt; color: Black; ddo-char-set: 204", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 16pt; font-weight: bold", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-size: 14pt; font-weight: bold; font-style: i" & _
                    "talic", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 13pt; font-weight: bold", "Heading3", "Normal"))
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBoxDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBoxRuntime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProjectName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProjectfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDateCreated, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDateCreated, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBaseDataset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMinPatchSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtClassificationScheme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtValueField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNameField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region

#Region "Public Functions and Subs"

    ''' <summary>
    ''' Builds, displays and exports the report in one call. The settings object is only read here,
    ''' never reassigned.
    ''' </summary>
    Public Shared Sub createReport(ByRef settings As HabitatClassificationSettings)
        'initialize and set the report
        Dim rpt_report As New HabitatClassificationReport

        'set the headers of the report
        rpt_report.txtBoxDate.Text = "Start date: " & settings.dateCreated
        ' With Option Strict Off, & turns non-string settings values into text, so these lines
        ' need no explicit conversion.
        rpt_report.txtBoxRuntime.Text = "Processing time: " & settings.processingTime
        ' The project name box shows settings.outputPatchName.
        rpt_report.txtProjectName.Text = settings.outputPatchName
        rpt_report.txtProjectfile.Text = settings.settingsFile

        'set the title information
        rpt_report.txtDateCreated.Text = settings.dateCreated
        rpt_report.txtBaseDataset.Text = settings.landCoverFile
        rpt_report.txtValueField.Text = settings.landCoverValueField
        rpt_report.txtNameField.Text = settings.landCoverNameField
        ' limitPatchSize alone decides whether a size and its units are printed.
        If settings.limitPatchSize Then
            ' The leading "" makes this a string concatenation, so a size of 5 with units "acres"
            ' prints "5 acres".
            rpt_report.txtMinPatchSize.Text = "" & settings.minimalPatchSize & " " & settings.patchSizeUnits
        Else
            ' Matches the designer default, so the text is right even if that default changes.
            rpt_report.txtMinPatchSize.Text = "Not Specified"
        End If
        ' The scheme is printed exactly as stored in settings.classificationType.
        rpt_report.txtClassificationScheme.Text = settings.classificationType

        'get the list of classifications
        Dim classNames As System.Text.StringBuilder = New System.Text.StringBuilder("Original Name (Value)")
        ' Each builder starts with its column heading. For example, a reclassified class "Forest"
        ' with value 41 that becomes "Woodland" with value 4 yields "Original Name (Value)", then
        ' "Forest (41)", and "New Name (Value)", then "Woodland (4)".
        Dim newNames As System.Text.StringBuilder = New System.Text.StringBuilder("New Name (Value)")
        For Each landCover As HabitatClassificationSettings.LandCoverClass In settings.landCoverClasses
            ' Only reclassified classes are listed. Both builders append in the same pass, so row
            ' N of the original column always matches row N of the new column. With no
            ' reclassified classes, only the two header lines appear.
            If landCover.reclassification Then
                ' The line break goes before each row, not after it, so neither column ends with
                ' an empty line.
                classNames.Append(vbNewLine).Append(landCover.className).Append(" (").Append(landCover.classValue).Append(")")
                newNames.Append(vbNewLine).Append(landCover.newName).Append(" (").Append(landCover.newValue).Append(")")
            End If
        Next
        ' Both texts are assigned before Run, because the rendered pages hold whatever the boxes
        ' contain at that point.
        rpt_report.rtxtOldClasses.Text = classNames.ToString
        rpt_report.rtxtNewClasses.Text = newNames.ToString

        'if change scenarios were defined then add them to the report
        If settings.landUseScenarios IsNot Nothing Then
            ' A new builder is made on each call, which the Length check below relies on to tell
            ' the first scenario from later ones.
            Dim changeNames As System.Text.StringBuilder = New System.Text.StringBuilder
            For Each change As HabitatClassificationSettings.LandUseScenario In settings.landUseScenarios

                ' Puts a blank line between scenario blocks but not before the first, because the
                ' builder is still empty then. An empty but non-null scenario list leaves the box
                ' blank rather than showing "Not Specified.".
                If changeNames.Length > 0 Then changeNames.AppendLine.AppendLine()

                ' Each scenario adds three labelled lines (dataset file, original layer name,
                ' change class name), and AppendLine ends each of them with a line break.
                changeNames.Append("Change Dataset: ").AppendLine(change.layerFile)
                changeNames.Append("Original Name: ").AppendLine(change.layerName)
                changeNames.Append("Change Name: ").AppendLine(change.className)
            Next
            ' The assigned text ends with the line break from the last scenario's final
            ' AppendLine.
            rpt_report.rtxtChangeScenarios.Text = changeNames.ToString
        Else
            ' This branch runs only when the scenario list is Nothing, not when it is empty.
            rpt_report.rtxtChangeScenarios.Text = "Not Specified."
        End If

        'create the report
        rpt_report.Run()

        'create the viewer
        Dim rvw_viewer As New ReportViewer
        ' Run has already produced the pages, so the Document given to the viewer below is
        ' complete; the viewer is shown first and gets its content afterwards.
        rvw_viewer.Show()

        'set the viewer of the report to the report view
        rvw_viewer.Report = rpt_report.Document

        'export the report to a pdf file
        Try

            ' The PDF is written to settings.reportFile from the same rendered document the viewer
            ' shows, and an exception from creating or running the exporter goes to the Catch
            ' below.
            Dim pdf As PdfExport = New PdfExport()
            ' Exports the viewer's document, so this only works after the viewer's Report has been
            ' set from the run report.
            pdf.Export(rvw_viewer.Report, settings.reportFile)

        Catch ex As Exception

            ' A failed export is only reported here. The on-screen viewer stays open, and no PDF
            ' is written.
            MsgBox("An Error occurred while exporting to the pdf report." _
                & vbNewLine & "Error: " & ex.ToString, _
                MsgBoxStyle.Critical, "Error Exporting to PDF")
        End Try
    End Sub

#End Region

End Class
