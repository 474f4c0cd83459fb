<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataExplorerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ChartArea1 As Dundas.Charting.WinControl.ChartArea = New Dundas.Charting.WinControl.ChartArea
        Dim Legend1 As Dundas.Charting.WinControl.Legend = New Dundas.Charting.WinControl.Legend
        Dim Series1 As Dundas.Charting.WinControl.Series = New Dundas.Charting.WinControl.Series
        Dim Title1 As Dundas.Charting.WinControl.Title = New Dundas.Charting.WinControl.Title
        Dim Title2 As Dundas.Charting.WinControl.Title = New Dundas.Charting.WinControl.Title

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataExplorerForm))
        Me.cboFieldNames = New System.Windows.Forms.ComboBox
        Me.grpDataset = New System.Windows.Forms.GroupBox
        Me.cboLayerName = New System.Windows.Forms.ComboBox
        Me.cmdQuery = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtMin = New System.Windows.Forms.TextBox
        Me.cmdSetRange = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.grpHistogram = New System.Windows.Forms.GroupBox
        Me.optZoomIn = New System.Windows.Forms.RadioButton
        Me.optSelect = New System.Windows.Forms.RadioButton
        Me.pnlProgress = New System.Windows.Forms.Panel
        Me.lblProgress = New System.Windows.Forms.Label
        Me.pBar = New System.Windows.Forms.ProgressBar
        Me.chrtHistogram = New Dundas.Charting.WinControl.Chart
        Me.Label13 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblStdDevSel = New System.Windows.Forms.Label
        Me.lblMedianSel = New System.Windows.Forms.Label
        Me.lblMeanSel = New System.Windows.Forms.Label
        Me.lblSumSel = New System.Windows.Forms.Label
        Me.lblMaxSel = New System.Windows.Forms.Label
        Me.lblMinSel = New System.Windows.Forms.Label
        Me.lblCountSel = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblStdDev = New System.Windows.Forms.Label
        Me.lblMedian = New System.Windows.Forms.Label
        Me.lblMean = New System.Windows.Forms.Label
        Me.lblSum = New System.Windows.Forms.Label
        Me.lblMax = New System.Windows.Forms.Label
        Me.lblMin = New System.Windows.Forms.Label
        Me.lblCount = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpStat = New System.Windows.Forms.GroupBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label12 = New System.Windows.Forms.Label
        Me.grpQuery = New System.Windows.Forms.GroupBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdOr = New System.Windows.Forms.Button
        Me.cmdAnd = New System.Windows.Forms.Button
        Me.cmdVerify = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.txtQuery = New System.Windows.Forms.TextBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.standardImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker
        Me.tlStripMain = New System.Windows.Forms.ToolStrip
        Me.btnReduceForm = New System.Windows.Forms.ToolStripButton
        Me.btnRestoreForm = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnHelp = New System.Windows.Forms.ToolStripButton
        Me.grpDataset.SuspendLayout()
        Me.grpHistogram.SuspendLayout()
        Me.pnlProgress.SuspendLayout()
        CType(Me.chrtHistogram, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpStat.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.grpQuery.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboFieldNames
        '
        Me.cboFieldNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFieldNames.FormattingEnabled = True
        Me.cboFieldNames.Location = New System.Drawing.Point(73, 46)
        Me.cboFieldNames.Name = "cboFieldNames"
        Me.cboFieldNames.Size = New System.Drawing.Size(253, 21)
        Me.cboFieldNames.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.cboFieldNames, "Select the field to view in the histogram")
        '
        'grpDataset
        '
        Me.grpDataset.Controls.Add(Me.cboLayerName)
        Me.grpDataset.Controls.Add(Me.cmdQuery)
        Me.grpDataset.Controls.Add(Me.Label9)
        Me.grpDataset.Controls.Add(Me.Label1)
        Me.grpDataset.Controls.Add(Me.cboFieldNames)
        Me.grpDataset.Controls.Add(Me.txtMin)
        Me.grpDataset.Controls.Add(Me.cmdSetRange)
        Me.grpDataset.Controls.Add(Me.Label10)
        Me.grpDataset.Controls.Add(Me.Label11)
        Me.grpDataset.Controls.Add(Me.txtMax)
        Me.grpDataset.Location = New System.Drawing.Point(8, 27)
        Me.grpDataset.Name = "grpDataset"
        Me.grpDataset.Size = New System.Drawing.Size(335, 146)
        Me.grpDataset.TabIndex = 4
        Me.grpDataset.TabStop = False
        Me.grpDataset.Text = "Dataset"
        '
        'cboLayerName
        '
        Me.cboLayerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLayerName.FormattingEnabled = True
        Me.cboLayerName.Location = New System.Drawing.Point(73, 19)
        Me.cboLayerName.Name = "cboLayerName"
        Me.cboLayerName.Size = New System.Drawing.Size(253, 21)
        Me.cboLayerName.TabIndex = 1
        '
        'cmdQuery
        '
        Me.cmdQuery.BackColor = System.Drawing.SystemColors.Control
        Me.cmdQuery.Location = New System.Drawing.Point(193, 111)
        Me.cmdQuery.Name = "cmdQuery"
        Me.cmdQuery.Size = New System.Drawing.Size(133, 23)
        Me.cmdQuery.TabIndex = 6
        Me.cmdQuery.Text = "Add Selection to Query"
        Me.ToolTip.SetToolTip(Me.cmdQuery, "Add the corresponding syntax of the current selection " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in the histogram to the Qu" & _
                "ery Builder.")
        Me.cmdQuery.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Map Layer:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Field:"
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(73, 85)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(93, 20)
        Me.txtMin.TabIndex = 3
        Me.txtMin.Text = "0"
        '
        'cmdSetRange
        '
        Me.cmdSetRange.Location = New System.Drawing.Point(73, 111)
        Me.cmdSetRange.Name = "cmdSetRange"
        Me.cmdSetRange.Size = New System.Drawing.Size(77, 23)
        Me.cmdSetRange.TabIndex = 5
        Me.cmdSetRange.Text = "Update"
        Me.ToolTip.SetToolTip(Me.cmdSetRange, "Apply the mininum/maximum values to the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "histogram selection")
        Me.cmdSetRange.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(16, 88)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(51, 13)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "Minimum:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(173, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(54, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Maximum:"
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(233, 85)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(93, 20)
        Me.txtMax.TabIndex = 4
        Me.txtMax.Text = "0"
        '
        'grpHistogram
        '
        Me.grpHistogram.Controls.Add(Me.optZoomIn)
        Me.grpHistogram.Controls.Add(Me.optSelect)
        Me.grpHistogram.Controls.Add(Me.pnlProgress)
        Me.grpHistogram.Controls.Add(Me.chrtHistogram)
        Me.grpHistogram.Enabled = False
        Me.grpHistogram.Location = New System.Drawing.Point(8, 179)
        Me.grpHistogram.Name = "grpHistogram"
        Me.grpHistogram.Size = New System.Drawing.Size(676, 304)
        Me.grpHistogram.TabIndex = 6
        Me.grpHistogram.TabStop = False
        Me.grpHistogram.Text = "Field Histogram: Use the graph or boxes to select portions of your data"
        '
        'optZoomIn
        '
        Me.optZoomIn.AutoSize = True
        Me.optZoomIn.BackColor = System.Drawing.Color.Gainsboro
        Me.optZoomIn.Location = New System.Drawing.Point(351, 29)
        Me.optZoomIn.Name = "optZoomIn"
        Me.optZoomIn.Size = New System.Drawing.Size(64, 17)
        Me.optZoomIn.TabIndex = 17
        Me.optZoomIn.Text = "Zoom In"
        Me.optZoomIn.UseVisualStyleBackColor = False
        Me.optZoomIn.Visible = False
        '
        'optSelect
        '
        Me.optSelect.AutoSize = True
        Me.optSelect.BackColor = System.Drawing.Color.Gainsboro
        Me.optSelect.Checked = True
        Me.optSelect.Location = New System.Drawing.Point(254, 29)
        Me.optSelect.Name = "optSelect"
        Me.optSelect.Size = New System.Drawing.Size(81, 17)
        Me.optSelect.TabIndex = 16
        Me.optSelect.TabStop = True
        Me.optSelect.Text = "Select Data"
        Me.optSelect.UseVisualStyleBackColor = False
        Me.optSelect.Visible = False
        '
        'pnlProgress
        '
        Me.pnlProgress.BackColor = System.Drawing.SystemColors.MenuBar
        Me.pnlProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProgress.Controls.Add(Me.lblProgress)
        Me.pnlProgress.Controls.Add(Me.pBar)
        Me.pnlProgress.Location = New System.Drawing.Point(302, 134)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(204, 30)
        Me.pnlProgress.TabIndex = 15
        Me.pnlProgress.Visible = False
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(0, 7)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(45, 13)
        Me.lblProgress.TabIndex = 1
        Me.lblProgress.Text = "Label15"
        '
        'pBar
        '
        Me.pBar.ForeColor = System.Drawing.Color.DodgerBlue
        Me.pBar.Location = New System.Drawing.Point(99, 7)
        Me.pBar.Name = "pBar"
        Me.pBar.Size = New System.Drawing.Size(100, 15)
        Me.pBar.TabIndex = 0
        '
        'chrtHistogram
        '
        Me.chrtHistogram.BackColor = System.Drawing.Color.Gainsboro
        Me.chrtHistogram.BackGradientEndColor = System.Drawing.Color.White
        Me.chrtHistogram.BackGradientType = Dundas.Charting.WinControl.GradientType.TopBottom
        Me.chrtHistogram.BorderLineColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(59, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.chrtHistogram.BorderLineStyle = Dundas.Charting.WinControl.ChartDashStyle.Solid
        Me.chrtHistogram.BorderSkin.FrameBackColor = System.Drawing.Color.CornflowerBlue
        Me.chrtHistogram.BorderSkin.FrameBackGradientEndColor = System.Drawing.Color.CornflowerBlue
        Me.chrtHistogram.BorderSkin.FrameBorderStyle = Dundas.Charting.WinControl.ChartDashStyle.Solid
        Me.chrtHistogram.BorderSkin.PageColor = System.Drawing.SystemColors.ActiveCaptionText
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisX.Margin = False
        ChartArea1.AxisX.MinorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisX2.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisX2.MinorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisY.MinorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisY2.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisY2.MinorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.BackColor = System.Drawing.Color.WhiteSmoke
        ChartArea1.BackGradientEndColor = System.Drawing.Color.White
        ChartArea1.BackGradientType = Dundas.Charting.WinControl.GradientType.TopBottom
        ChartArea1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(59, Byte), Integer), CType(CType(105, Byte), Integer))
        ChartArea1.BorderStyle = Dundas.Charting.WinControl.ChartDashStyle.Solid
        ChartArea1.CursorX.UserEnabled = True
        ChartArea1.CursorX.UserSelection = True
        ChartArea1.Name = "Default"
        ChartArea1.ShadowOffset = 3
        Me.chrtHistogram.ChartAreas.Add(ChartArea1)
        Me.chrtHistogram.Cursor = System.Windows.Forms.Cursors.Cross
        Legend1.Alignment = System.Drawing.StringAlignment.Center
        Legend1.BackColor = System.Drawing.Color.White
        Legend1.BackGradientEndColor = System.Drawing.Color.White
        Legend1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(59, Byte), Integer), CType(CType(105, Byte), Integer))
        Legend1.Docking = Dundas.Charting.WinControl.LegendDocking.Top
        Legend1.DockToChartArea = "Default"
        Legend1.Enabled = False
        Legend1.EquallySpacedItems = True
        Legend1.ItemColumnSpacing = 25
        Legend1.Name = "Default"
        Legend1.ShadowOffset = 1
        Me.chrtHistogram.Legends.Add(Legend1)
        Me.chrtHistogram.Location = New System.Drawing.Point(10, 19)
        Me.chrtHistogram.Name = "chrtHistogram"
        Me.chrtHistogram.Palette = Dundas.Charting.WinControl.ChartColorPalette.Dundas
        Series1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(59, Byte), Integer), CType(CType(105, Byte), Integer))
        Series1.Color = System.Drawing.Color.RoyalBlue
        Series1.LegendText = "No Field Selected"
        Series1.Name = "Default"
        Series1.ShowLabelAsValue = True
        Me.chrtHistogram.Series.Add(Series1)
        Me.chrtHistogram.Size = New System.Drawing.Size(657, 279)
        Me.chrtHistogram.TabIndex = 4
        Me.chrtHistogram.Text = "Chart1"
        Title1.Name = "Default Title"
        Title2.Name = "Title1"
        Me.chrtHistogram.Titles.Add(Title1)
        Me.chrtHistogram.Titles.Add(Title2)
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(248, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(57, 13)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Selected"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Panel2.Controls.Add(Me.lblStdDevSel)
        Me.Panel2.Controls.Add(Me.lblMedianSel)
        Me.Panel2.Controls.Add(Me.lblMeanSel)
        Me.Panel2.Controls.Add(Me.lblSumSel)
        Me.Panel2.Controls.Add(Me.lblMaxSel)
        Me.Panel2.Controls.Add(Me.lblMinSel)
        Me.Panel2.Controls.Add(Me.lblCountSel)
        Me.Panel2.Location = New System.Drawing.Point(207, 17)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(99, 96)
        Me.Panel2.TabIndex = 6
        '
        'lblStdDevSel
        '
        Me.lblStdDevSel.Location = New System.Drawing.Point(11, 77)
        Me.lblStdDevSel.Name = "lblStdDevSel"
        Me.lblStdDevSel.Size = New System.Drawing.Size(87, 13)
        Me.lblStdDevSel.TabIndex = 17
        Me.lblStdDevSel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMedianSel
        '
        Me.lblMedianSel.Location = New System.Drawing.Point(11, 65)
        Me.lblMedianSel.Name = "lblMedianSel"
        Me.lblMedianSel.Size = New System.Drawing.Size(87, 13)
        Me.lblMedianSel.TabIndex = 16
        Me.lblMedianSel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMeanSel
        '
        Me.lblMeanSel.Location = New System.Drawing.Point(11, 52)
        Me.lblMeanSel.Name = "lblMeanSel"
        Me.lblMeanSel.Size = New System.Drawing.Size(87, 13)
        Me.lblMeanSel.TabIndex = 15
        Me.lblMeanSel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSumSel
        '
        Me.lblSumSel.Location = New System.Drawing.Point(11, 39)
        Me.lblSumSel.Name = "lblSumSel"
        Me.lblSumSel.Size = New System.Drawing.Size(87, 13)
        Me.lblSumSel.TabIndex = 14
        Me.lblSumSel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMaxSel
        '
        Me.lblMaxSel.Location = New System.Drawing.Point(11, 26)
        Me.lblMaxSel.Name = "lblMaxSel"
        Me.lblMaxSel.Size = New System.Drawing.Size(87, 13)
        Me.lblMaxSel.TabIndex = 13
        Me.lblMaxSel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMinSel
        '
        Me.lblMinSel.Location = New System.Drawing.Point(11, 13)
        Me.lblMinSel.Name = "lblMinSel"
        Me.lblMinSel.Size = New System.Drawing.Size(87, 13)
        Me.lblMinSel.TabIndex = 12
        Me.lblMinSel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCountSel
        '
        Me.lblCountSel.Location = New System.Drawing.Point(11, 0)
        Me.lblCountSel.Name = "lblCountSel"
        Me.lblCountSel.Size = New System.Drawing.Size(87, 13)
        Me.lblCountSel.TabIndex = 11
        Me.lblCountSel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Panel1.Controls.Add(Me.lblStdDev)
        Me.Panel1.Controls.Add(Me.lblMedian)
        Me.Panel1.Controls.Add(Me.lblMean)
        Me.Panel1.Controls.Add(Me.lblSum)
        Me.Panel1.Controls.Add(Me.lblMax)
        Me.Panel1.Controls.Add(Me.lblMin)
        Me.Panel1.Controls.Add(Me.lblCount)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(2, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(199, 96)
        Me.Panel1.TabIndex = 6
        '
        'lblStdDev
        '
        Me.lblStdDev.Location = New System.Drawing.Point(109, 78)
        Me.lblStdDev.Name = "lblStdDev"
        Me.lblStdDev.Size = New System.Drawing.Size(87, 13)
        Me.lblStdDev.TabIndex = 17
        Me.lblStdDev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMedian
        '
        Me.lblMedian.Location = New System.Drawing.Point(109, 65)
        Me.lblMedian.Name = "lblMedian"
        Me.lblMedian.Size = New System.Drawing.Size(87, 13)
        Me.lblMedian.TabIndex = 16
        Me.lblMedian.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMean
        '
        Me.lblMean.Location = New System.Drawing.Point(109, 52)
        Me.lblMean.Name = "lblMean"
        Me.lblMean.Size = New System.Drawing.Size(87, 13)
        Me.lblMean.TabIndex = 15
        Me.lblMean.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSum
        '
        Me.lblSum.Location = New System.Drawing.Point(109, 39)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(87, 13)
        Me.lblSum.TabIndex = 14
        Me.lblSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(109, 26)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(87, 13)
        Me.lblMax.TabIndex = 13
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMin
        '
        Me.lblMin.Location = New System.Drawing.Point(109, 13)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(87, 13)
        Me.lblMin.TabIndex = 12
        Me.lblMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(109, 0)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(87, 13)
        Me.lblCount.TabIndex = 11
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(0, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(101, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Standard Deviation:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(0, 65)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Median:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(0, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Mean:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(0, 39)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Sum:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(0, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Maximum:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(0, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Minimum:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Count:"
        '
        'grpStat
        '
        Me.grpStat.Controls.Add(Me.Panel3)
        Me.grpStat.Location = New System.Drawing.Point(349, 27)
        Me.grpStat.Name = "grpStat"
        Me.grpStat.Size = New System.Drawing.Size(335, 146)
        Me.grpStat.TabIndex = 10
        Me.grpStat.TabStop = False
        Me.grpStat.Text = "Statistics"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Controls.Add(Me.Panel1)
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Location = New System.Drawing.Point(10, 19)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(316, 116)
        Me.Panel3.TabIndex = 14
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.White
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(124, 1)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(74, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "All Features"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpQuery
        '
        Me.grpQuery.Controls.Add(Me.cmdSave)
        Me.grpQuery.Controls.Add(Me.cmdClear)
        Me.grpQuery.Controls.Add(Me.cmdOr)
        Me.grpQuery.Controls.Add(Me.cmdAnd)
        Me.grpQuery.Controls.Add(Me.cmdVerify)
        Me.grpQuery.Controls.Add(Me.cmdApply)
        Me.grpQuery.Controls.Add(Me.txtQuery)
        Me.grpQuery.Controls.Add(Me.lblSelect)
        Me.grpQuery.Location = New System.Drawing.Point(8, 489)
        Me.grpQuery.Name = "grpQuery"
        Me.grpQuery.Size = New System.Drawing.Size(676, 140)
        Me.grpQuery.TabIndex = 12
        Me.grpQuery.TabStop = False
        Me.grpQuery.Text = "Query Builder"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(562, 105)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(105, 23)
        Me.cmdSave.TabIndex = 47
        Me.cmdSave.Text = "Save Result As..."
        Me.ToolTip.SetToolTip(Me.cmdSave, "Create a new layer based on the query results and" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "optionally gene" & _
                "rate a project report.")
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(10, 105)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(50, 23)
        Me.cmdClear.TabIndex = 44
        Me.cmdClear.Text = "Clear"
        Me.ToolTip.SetToolTip(Me.cmdClear, "Clear the existing query")
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdOr
        '
        Me.cmdOr.Location = New System.Drawing.Point(617, 64)
        Me.cmdOr.Name = "cmdOr"
        Me.cmdOr.Size = New System.Drawing.Size(50, 23)
        Me.cmdOr.TabIndex = 43
        Me.cmdOr.Text = "Or"
        Me.ToolTip.SetToolTip(Me.cmdOr, "Insert the query operator 'OR' into the Query Builder")
        Me.cmdOr.UseVisualStyleBackColor = True
        '
        'cmdAnd
        '
        Me.cmdAnd.Location = New System.Drawing.Point(617, 37)
        Me.cmdAnd.Name = "cmdAnd"
        Me.cmdAnd.Size = New System.Drawing.Size(50, 23)
        Me.cmdAnd.TabIndex = 42
        Me.cmdAnd.Text = "And"
        Me.ToolTip.SetToolTip(Me.cmdAnd, "Insert the query operator 'AND' into the Query Builder")
        Me.cmdAnd.UseVisualStyleBackColor = True
        '
        'cmdVerify
        '
        Me.HelpProvider.SetHelpString(Me.cmdVerify, "Test Help String")
        Me.cmdVerify.Location = New System.Drawing.Point(67, 105)
        Me.cmdVerify.Name = "cmdVerify"
        Me.HelpProvider.SetShowHelp(Me.cmdVerify, True)
        Me.cmdVerify.Size = New System.Drawing.Size(50, 23)
        Me.cmdVerify.TabIndex = 45
        Me.cmdVerify.Text = "Verify"
        Me.ToolTip.SetToolTip(Me.cmdVerify, "Verify the query syntax")
        Me.cmdVerify.UseVisualStyleBackColor = True
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(123, 105)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(50, 23)
        Me.cmdApply.TabIndex = 46
        Me.cmdApply.Text = "Apply"
        Me.ToolTip.SetToolTip(Me.cmdApply, "Apply the current query")
        Me.cmdApply.UseVisualStyleBackColor = True
        '
        'txtQuery
        '
        Me.HelpProvider.SetHelpString(Me.txtQuery, "")
        Me.txtQuery.Location = New System.Drawing.Point(9, 37)
        Me.txtQuery.Multiline = True
        Me.txtQuery.Name = "txtQuery"
        Me.HelpProvider.SetShowHelp(Me.txtQuery, True)
        Me.txtQuery.Size = New System.Drawing.Size(602, 62)
        Me.txtQuery.TabIndex = 41
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(6, 18)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(45, 13)
        Me.lblSelect.TabIndex = 10
        Me.lblSelect.Text = "Label10"
        '
        'standardImageList
        '
        Me.standardImageList.ImageStream = CType(resources.GetObject("standardImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.standardImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.standardImageList.Images.SetKeyName(0, "")
        Me.standardImageList.Images.SetKeyName(1, "")
        Me.standardImageList.Images.SetKeyName(2, "help.ico")
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'ToolTip
        '
        Me.ToolTip.AutoPopDelay = 6000
        Me.ToolTip.InitialDelay = 500
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.ReshowDelay = 100
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Habitat Priority Planner - Explore Data"
        '
        'tlStripMain
        '
        Me.tlStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnReduceForm, Me.btnRestoreForm, Me.ToolStripSeparator1, Me.btnHelp})
        Me.tlStripMain.Location = New System.Drawing.Point(0, 0)
        Me.tlStripMain.Name = "tlStripMain"
        Me.tlStripMain.Size = New System.Drawing.Size(692, 25)
        Me.tlStripMain.TabIndex = 13
        Me.tlStripMain.Text = "ToolStrip1"
        '
        'btnReduceForm
        '
        Me.btnReduceForm.Image = CType(resources.GetObject("btnReduceForm.Image"), System.Drawing.Image)
        Me.btnReduceForm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReduceForm.Name = "btnReduceForm"
        Me.btnReduceForm.Size = New System.Drawing.Size(132, 22)
        Me.btnReduceForm.Text = "Reduce Data Explorer"
        Me.btnReduceForm.ToolTipText = "Reduce Data Explorer"
        '
        'btnRestoreForm
        '
        Me.btnRestoreForm.Image = CType(resources.GetObject("btnRestoreForm.Image"), System.Drawing.Image)
        Me.btnRestoreForm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRestoreForm.Name = "btnRestoreForm"
        Me.btnRestoreForm.Size = New System.Drawing.Size(134, 22)
        Me.btnRestoreForm.Text = "Restore Data Explorer"
        Me.btnRestoreForm.ToolTipText = "Maximize Data Explorer"
        Me.btnRestoreForm.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(48, 22)
        Me.btnHelp.Text = "Help"
        Me.btnHelp.ToolTipText = "Help"
        '
        'DataExplorerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 639)
        Me.Controls.Add(Me.grpQuery)
        Me.Controls.Add(Me.grpStat)
        Me.Controls.Add(Me.grpDataset)
        Me.Controls.Add(Me.grpHistogram)
        Me.Controls.Add(Me.tlStripMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "DataExplorerForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Explorer"
        Me.grpDataset.ResumeLayout(False)
        Me.grpDataset.PerformLayout()
        Me.grpHistogram.ResumeLayout(False)
        Me.grpHistogram.PerformLayout()
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        CType(Me.chrtHistogram, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grpStat.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.grpQuery.ResumeLayout(False)
        Me.grpQuery.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlStripMain.ResumeLayout(False)
        Me.tlStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboFieldNames As System.Windows.Forms.ComboBox
    Friend WithEvents grpDataset As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpHistogram As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblStdDev As System.Windows.Forms.Label
    Friend WithEvents lblMedian As System.Windows.Forms.Label
    Friend WithEvents lblMean As System.Windows.Forms.Label
    Friend WithEvents lblSum As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboLayerName As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblStdDevSel As System.Windows.Forms.Label
    Friend WithEvents lblMedianSel As System.Windows.Forms.Label
    Friend WithEvents lblMeanSel As System.Windows.Forms.Label
    Friend WithEvents lblSumSel As System.Windows.Forms.Label
    Friend WithEvents lblMaxSel As System.Windows.Forms.Label
    Friend WithEvents lblMinSel As System.Windows.Forms.Label
    Friend WithEvents lblCountSel As System.Windows.Forms.Label
    Friend WithEvents cmdQuery As System.Windows.Forms.Button
    Friend WithEvents grpStat As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents cmdSetRange As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents grpQuery As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents standardImageList As System.Windows.Forms.ImageList
    Friend WithEvents cmdVerify As System.Windows.Forms.Button
    Friend WithEvents txtQuery As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents pBar As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents optSelect As System.Windows.Forms.RadioButton
    Friend WithEvents optZoomIn As System.Windows.Forms.RadioButton
    Friend WithEvents cmdAnd As System.Windows.Forms.Button
    Friend WithEvents cmdOr As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tlStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents btnReduceForm As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRestoreForm As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chrtHistogram As Dundas.Charting.WinControl.Chart

End Class
