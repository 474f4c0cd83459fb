<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HabitatAnalysisWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HabitatAnalysisWizard))
        Me.tabLandscapeAnalyses = New System.Windows.Forms.TabPage
        Me.grpBoxCore = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkPerimArea = New System.Windows.Forms.CheckBox
        Me.grpNear = New System.Windows.Forms.GroupBox
        Me.chkNearNeigh = New System.Windows.Forms.CheckBox
        Me.optNearCenter = New System.Windows.Forms.RadioButton
        Me.optNearEdge = New System.Windows.Forms.RadioButton
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkProximity = New System.Windows.Forms.CheckBox
        Me.lblProxBuff = New System.Windows.Forms.Label
        Me.txtProxBuff = New System.Windows.Forms.TextBox
        Me.grpCore = New System.Windows.Forms.GroupBox
        Me.chkCoreArea = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblCoreBuff = New System.Windows.Forms.Label
        Me.txtCoreBuff = New System.Windows.Forms.TextBox
        Me.tabctrlHabitatAnalysis = New System.Windows.Forms.TabControl
        Me.tabWelcome = New System.Windows.Forms.TabPage
        Me.btnBrowseSettingsFile = New System.Windows.Forms.Button
        Me.standardImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.lstSettingsFiles = New System.Windows.Forms.ListView
        Me.ColumnHeaderPrjName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderFile = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderDate = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderRuntime = New System.Windows.Forms.ColumnHeader
        Me.optNew = New System.Windows.Forms.RadioButton
        Me.optExisting = New System.Windows.Forms.RadioButton
        Me.tabGeneral = New System.Windows.Forms.TabPage
        Me.MainPanel = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.cboAreaUnits = New System.Windows.Forms.ComboBox
        Me.cboDistanceUnits = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkOverwriteExisting = New System.Windows.Forms.CheckBox
        Me.chkAppendAnalyses = New System.Windows.Forms.CheckBox
        Me.chkPatchUseSelected = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOpenPatchLayer = New System.Windows.Forms.Button
        Me.cboPatchLayerName = New System.Windows.Forms.ComboBox
        Me.tabCustomAnalyses = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnEditCustomAnalysis = New System.Windows.Forms.Button
        Me.lstCustomAnalyses = New System.Windows.Forms.ListView
        Me.ColumnHeaderType = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderLayer = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderUseSelected = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderFieldName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderFieldAlias = New System.Windows.Forms.ColumnHeader
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdClearAnalysis = New System.Windows.Forms.Button
        Me.cmdNewAnalysis = New System.Windows.Forms.Button
        Me.tabOutput = New System.Windows.Forms.TabPage
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtKmlFile = New System.Windows.Forms.TextBox
        Me.btnBrowseKmlFile = New System.Windows.Forms.Button
        Me.chkAddToMap = New System.Windows.Forms.CheckBox
        Me.chkGenerateKml = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cmdOpenWorkingDirectory = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtOutputLocation = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtReportFile = New System.Windows.Forms.TextBox
        Me.btnBrowseReportFile = New System.Windows.Forms.Button
        Me.chkGenerateReport = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkShowTooltips = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.labelDesc = New System.Windows.Forms.Label
        Me.labelTitle = New System.Windows.Forms.Label
        Me.tabLandscapeAnalyses.SuspendLayout()
        Me.grpBoxCore.SuspendLayout()
        Me.grpNear.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.grpCore.SuspendLayout()
        Me.tabctrlHabitatAnalysis.SuspendLayout()
        Me.tabWelcome.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabCustomAnalyses.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabOutput.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabLandscapeAnalyses
        '
        Me.tabLandscapeAnalyses.Controls.Add(Me.grpBoxCore)
        Me.tabLandscapeAnalyses.Location = New System.Drawing.Point(4, 25)
        Me.tabLandscapeAnalyses.Name = "tabLandscapeAnalyses"
        Me.tabLandscapeAnalyses.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLandscapeAnalyses.Size = New System.Drawing.Size(483, 300)
        Me.tabLandscapeAnalyses.TabIndex = 3
        Me.tabLandscapeAnalyses.Text = "Landscape Analysis"
        Me.tabLandscapeAnalyses.UseVisualStyleBackColor = True
        '
        'grpBoxCore
        '
        Me.grpBoxCore.Controls.Add(Me.Label10)
        Me.grpBoxCore.Controls.Add(Me.chkPerimArea)
        Me.grpBoxCore.Controls.Add(Me.grpNear)
        Me.grpBoxCore.Controls.Add(Me.GroupBox8)
        Me.grpBoxCore.Controls.Add(Me.grpCore)
        Me.grpBoxCore.Location = New System.Drawing.Point(11, 14)
        Me.grpBoxCore.Name = "grpBoxCore"
        Me.grpBoxCore.Size = New System.Drawing.Size(463, 284)
        Me.grpBoxCore.TabIndex = 2
        Me.grpBoxCore.TabStop = False
        Me.grpBoxCore.Text = "Landscape Analyses"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(14, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(418, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "To run any of the landscape analyses, check the box and enter associated paramete" & _
            "rs."
        '
        'chkPerimArea
        '
        Me.chkPerimArea.AutoSize = True
        Me.chkPerimArea.Location = New System.Drawing.Point(26, 46)
        Me.chkPerimArea.Name = "chkPerimArea"
        Me.chkPerimArea.Size = New System.Drawing.Size(123, 17)
        Me.chkPerimArea.TabIndex = 0
        Me.chkPerimArea.Text = "Perimeter-Area Ratio"
        Me.ToolTip.SetToolTip(Me.chkPerimArea, "The ratio of the perimeter to the area of a " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "habitat patch is an indicator of " & _
                """edginess"" and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "patch shape, characteristics that affect the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ecological function of the patch.  ")
        Me.chkPerimArea.UseVisualStyleBackColor = True
        '
        'grpNear
        '
        Me.grpNear.Controls.Add(Me.chkNearNeigh)
        Me.grpNear.Controls.Add(Me.optNearCenter)
        Me.grpNear.Controls.Add(Me.optNearEdge)
        Me.grpNear.Location = New System.Drawing.Point(17, 69)
        Me.grpNear.Name = "grpNear"
        Me.grpNear.Size = New System.Drawing.Size(440, 77)
        Me.grpNear.TabIndex = 8
        Me.grpNear.TabStop = False
        Me.grpNear.Text = "                                   "
        Me.ToolTip.SetToolTip(Me.grpNear, "Nearest neighbor calculates the distance from each " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "habitat patch to the closest habitat" & _
                " patch of like type." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The distance can be calculated using the" & _
                " center or edge" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of each habitat patch." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'chkNearNeigh
        '
        Me.chkNearNeigh.AutoSize = True
        Me.chkNearNeigh.Location = New System.Drawing.Point(9, 0)
        Me.chkNearNeigh.Name = "chkNearNeigh"
        Me.chkNearNeigh.Size = New System.Drawing.Size(109, 17)
        Me.chkNearNeigh.TabIndex = 1
        Me.chkNearNeigh.Text = "Nearest Neighbor"
        Me.ToolTip.SetToolTip(Me.chkNearNeigh, "Nearest neighbor calculates the distance from each " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "habitat patch to the closest habitat" & _
                " patch of like type." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The distance can be calculated using the" & _
                " center or edge" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of each habitat patch." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.chkNearNeigh.UseVisualStyleBackColor = True
        '
        'optNearCenter
        '
        Me.optNearCenter.AutoSize = True
        Me.optNearCenter.Checked = True
        Me.optNearCenter.Location = New System.Drawing.Point(17, 24)
        Me.optNearCenter.Name = "optNearCenter"
        Me.optNearCenter.Size = New System.Drawing.Size(123, 17)
        Me.optNearCenter.TabIndex = 7
        Me.optNearCenter.TabStop = True
        Me.optNearCenter.Text = "From center of patch"
        Me.optNearCenter.UseVisualStyleBackColor = True
        '
        'optNearEdge
        '
        Me.optNearEdge.AutoSize = True
        Me.optNearEdge.Location = New System.Drawing.Point(17, 47)
        Me.optNearEdge.Name = "optNearEdge"
        Me.optNearEdge.Size = New System.Drawing.Size(117, 17)
        Me.optNearEdge.TabIndex = 8
        Me.optNearEdge.TabStop = True
        Me.optNearEdge.Text = "From edge of patch"
        Me.optNearEdge.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label5)
        Me.GroupBox8.Controls.Add(Me.chkProximity)
        Me.GroupBox8.Controls.Add(Me.lblProxBuff)
        Me.GroupBox8.Controls.Add(Me.txtProxBuff)
        Me.GroupBox8.Location = New System.Drawing.Point(17, 218)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(440, 55)
        Me.GroupBox8.TabIndex = 6
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "                     "
        Me.ToolTip.SetToolTip(Me.GroupBox8, "Proximity calculates the percentage of the area " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of a user-defined buffer around ea" & _
                "ch habitat patch " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "that is covered by habitat patches of a lik" & _
                "e type.")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Buffer distance:"
        '
        'chkProximity
        '
        Me.chkProximity.AutoSize = True
        Me.chkProximity.Location = New System.Drawing.Point(9, 0)
        Me.chkProximity.Name = "chkProximity"
        Me.chkProximity.Size = New System.Drawing.Size(67, 17)
        Me.chkProximity.TabIndex = 4
        Me.chkProximity.Text = "Proximity"
        Me.ToolTip.SetToolTip(Me.chkProximity, "Proximity applies and external buffer to habitat patches " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to define the area of simila" & _
                "r habitats within the defined " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "buffer. May be time intensive to proc" & _
                "ess for large areas!")
        Me.chkProximity.UseVisualStyleBackColor = True
        '
        'lblProxBuff
        '
        Me.lblProxBuff.AutoSize = True
        Me.lblProxBuff.Location = New System.Drawing.Point(221, 24)
        Me.lblProxBuff.Name = "lblProxBuff"
        Me.lblProxBuff.Size = New System.Drawing.Size(38, 13)
        Me.lblProxBuff.TabIndex = 4
        Me.lblProxBuff.Text = "meters"
        '
        'txtProxBuff
        '
        Me.txtProxBuff.Location = New System.Drawing.Point(115, 21)
        Me.txtProxBuff.Name = "txtProxBuff"
        Me.txtProxBuff.Size = New System.Drawing.Size(100, 20)
        Me.txtProxBuff.TabIndex = 5
        '
        'grpCore
        '
        Me.grpCore.Controls.Add(Me.chkCoreArea)
        Me.grpCore.Controls.Add(Me.Label4)
        Me.grpCore.Controls.Add(Me.lblCoreBuff)
        Me.grpCore.Controls.Add(Me.txtCoreBuff)
        Me.grpCore.Location = New System.Drawing.Point(17, 155)
        Me.grpCore.Name = "grpCore"
        Me.grpCore.Size = New System.Drawing.Size(440, 57)
        Me.grpCore.TabIndex = 5
        Me.grpCore.TabStop = False
        Me.grpCore.Text = "                       "
        Me.ToolTip.SetToolTip(Me.grpCore, "Core area calculates the area remaining in a habitat" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "patch after an interior buffer i" & _
                "s applied using the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "specified distance.")
        '
        'chkCoreArea
        '
        Me.chkCoreArea.AutoSize = True
        Me.chkCoreArea.Location = New System.Drawing.Point(9, 0)
        Me.chkCoreArea.Name = "chkCoreArea"
        Me.chkCoreArea.Size = New System.Drawing.Size(73, 17)
        Me.chkCoreArea.TabIndex = 2
        Me.chkCoreArea.Text = "Core Area"
        Me.ToolTip.SetToolTip(Me.chkCoreArea, "Core area applies an internal buffer to your habitat " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "patches and defines the remaining" & _
                " area after buffer " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "application.  May be time intensive to proce" & _
                "ss for " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "large areas!")
        Me.chkCoreArea.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Buffer distance:"
        '
        'lblCoreBuff
        '
        Me.lblCoreBuff.AutoSize = True
        Me.lblCoreBuff.Location = New System.Drawing.Point(221, 24)
        Me.lblCoreBuff.Name = "lblCoreBuff"
        Me.lblCoreBuff.Size = New System.Drawing.Size(38, 13)
        Me.lblCoreBuff.TabIndex = 2
        Me.lblCoreBuff.Text = "meters"
        '
        'txtCoreBuff
        '
        Me.txtCoreBuff.Location = New System.Drawing.Point(115, 21)
        Me.txtCoreBuff.Name = "txtCoreBuff"
        Me.txtCoreBuff.Size = New System.Drawing.Size(100, 20)
        Me.txtCoreBuff.TabIndex = 3
        '
        'tabctrlHabitatAnalysis
        '
        Me.tabctrlHabitatAnalysis.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tabctrlHabitatAnalysis.Controls.Add(Me.tabWelcome)
        Me.tabctrlHabitatAnalysis.Controls.Add(Me.tabGeneral)
        Me.tabctrlHabitatAnalysis.Controls.Add(Me.tabLandscapeAnalyses)
        Me.tabctrlHabitatAnalysis.Controls.Add(Me.tabCustomAnalyses)
        Me.tabctrlHabitatAnalysis.Controls.Add(Me.tabOutput)
        Me.tabctrlHabitatAnalysis.Location = New System.Drawing.Point(-3, 36)
        Me.tabctrlHabitatAnalysis.Multiline = True
        Me.tabctrlHabitatAnalysis.Name = "tabctrlHabitatAnalysis"
        Me.tabctrlHabitatAnalysis.SelectedIndex = 0
        Me.tabctrlHabitatAnalysis.Size = New System.Drawing.Size(491, 329)
        Me.tabctrlHabitatAnalysis.TabIndex = 0
        '
        'tabWelcome
        '
        Me.tabWelcome.Controls.Add(Me.btnBrowseSettingsFile)
        Me.tabWelcome.Controls.Add(Me.Label3)
        Me.tabWelcome.Controls.Add(Me.lstSettingsFiles)
        Me.tabWelcome.Controls.Add(Me.optNew)
        Me.tabWelcome.Controls.Add(Me.optExisting)
        Me.tabWelcome.Location = New System.Drawing.Point(4, 25)
        Me.tabWelcome.Name = "tabWelcome"
        Me.tabWelcome.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWelcome.Size = New System.Drawing.Size(483, 300)
        Me.tabWelcome.TabIndex = 5
        Me.tabWelcome.Text = "Welcome"
        Me.tabWelcome.UseVisualStyleBackColor = True
        '
        'btnBrowseSettingsFile
        '
        Me.btnBrowseSettingsFile.ImageIndex = 1
        Me.btnBrowseSettingsFile.ImageList = Me.standardImageList
        Me.btnBrowseSettingsFile.Location = New System.Drawing.Point(448, 98)
        Me.btnBrowseSettingsFile.Name = "btnBrowseSettingsFile"
        Me.btnBrowseSettingsFile.Size = New System.Drawing.Size(26, 23)
        Me.btnBrowseSettingsFile.TabIndex = 7
        Me.btnBrowseSettingsFile.UseVisualStyleBackColor = True
        '
        'standardImageList
        '
        Me.standardImageList.ImageStream = CType(resources.GetObject("standardImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.standardImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.standardImageList.Images.SetKeyName(0, "Open.bmp")
        Me.standardImageList.Images.SetKeyName(1, "OpenFolder.bmp")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(461, 52)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "In this module you can use the habitat patch file created in the Habitat Classifi" & _
            "cation module in a " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "variety of different analyses." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "How" & _
            " would you like to proceed?"
        '
        'lstSettingsFiles
        '
        Me.lstSettingsFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderPrjName, Me.ColumnHeaderFile, Me.ColumnHeaderDate, Me.ColumnHeaderRuntime})
        Me.lstSettingsFiles.FullRowSelect = True
        Me.lstSettingsFiles.HideSelection = False
        Me.lstSettingsFiles.Location = New System.Drawing.Point(30, 124)
        Me.lstSettingsFiles.MultiSelect = False
        Me.lstSettingsFiles.Name = "lstSettingsFiles"
        Me.lstSettingsFiles.Size = New System.Drawing.Size(444, 170)
        Me.lstSettingsFiles.TabIndex = 5
        Me.lstSettingsFiles.UseCompatibleStateImageBehavior = False
        Me.lstSettingsFiles.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderPrjName
        '
        Me.ColumnHeaderPrjName.Text = "Name"
        Me.ColumnHeaderPrjName.Width = 103
        '
        'ColumnHeaderFile
        '
        Me.ColumnHeaderFile.Text = "Settings File"
        Me.ColumnHeaderFile.Width = 194
        '
        'ColumnHeaderDate
        '
        Me.ColumnHeaderDate.Text = "Date"
        Me.ColumnHeaderDate.Width = 119
        '
        'optNew
        '
        Me.optNew.AutoSize = True
        Me.optNew.Checked = True
        Me.optNew.Location = New System.Drawing.Point(11, 78)
        Me.optNew.Name = "optNew"
        Me.optNew.Size = New System.Drawing.Size(133, 17)
        Me.optNew.TabIndex = 3
        Me.optNew.TabStop = True
        Me.optNew.Text = "Perform a new analysis"
        Me.optNew.UseVisualStyleBackColor = True
        '
        'optExisting
        '
        Me.optExisting.AutoSize = True
        Me.optExisting.Location = New System.Drawing.Point(11, 101)
        Me.optExisting.Name = "optExisting"
        Me.optExisting.Size = New System.Drawing.Size(214, 17)
        Me.optExisting.TabIndex = 4
        Me.optExisting.Text = "Import settings from a previous analysis  "
        Me.optExisting.UseVisualStyleBackColor = True
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.MainPanel)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 25)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGeneral.Size = New System.Drawing.Size(483, 300)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General"
        Me.tabGeneral.UseVisualStyleBackColor = True
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.Label6)
        Me.MainPanel.Controls.Add(Me.GroupBox5)
        Me.MainPanel.Controls.Add(Me.GroupBox1)
        Me.MainPanel.Location = New System.Drawing.Point(-1, 0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(487, 294)
        Me.MainPanel.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 246)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(454, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Please specify at least one landscape analysis or one custom analysis from the n" & _
            "ext two pages."
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cboAreaUnits)
        Me.GroupBox5.Controls.Add(Me.cboDistanceUnits)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 148)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(463, 86)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Units"
        '
        'cboAreaUnits
        '
        Me.cboAreaUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAreaUnits.FormattingEnabled = True
        Me.cboAreaUnits.Items.AddRange(New Object() {"acres", "hectares"})
        Me.cboAreaUnits.Location = New System.Drawing.Point(112, 48)
        Me.cboAreaUnits.Name = "cboAreaUnits"
        Me.cboAreaUnits.Size = New System.Drawing.Size(121, 21)
        Me.cboAreaUnits.TabIndex = 5
        Me.ToolTip.SetToolTip(Me.cboAreaUnits, "The area units selected will be applied " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to all area-related functions in thi" & _
                "s analysis.")
        '
        'cboDistanceUnits
        '
        Me.cboDistanceUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDistanceUnits.FormattingEnabled = True
        Me.cboDistanceUnits.Items.AddRange(New Object() {"meters", "feet", "kilometers", "miles"})
        Me.cboDistanceUnits.Location = New System.Drawing.Point(112, 21)
        Me.cboDistanceUnits.Name = "cboDistanceUnits"
        Me.cboDistanceUnits.Size = New System.Drawing.Size(121, 21)
        Me.cboDistanceUnits.TabIndex = 4
        Me.ToolTip.SetToolTip(Me.cboDistanceUnits, "The distance units selected will be applied " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to all distance functions in this pr" & _
                "oject.")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 51)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Area units:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Distance units:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkOverwriteExisting)
        Me.GroupBox1.Controls.Add(Me.chkAppendAnalyses)
        Me.GroupBox1.Controls.Add(Me.chkPatchUseSelected)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnOpenPatchLayer)
        Me.GroupBox1.Controls.Add(Me.cboPatchLayerName)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(463, 128)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Habitat Patches"
        '
        'chkOverwriteExisting
        '
        Me.chkOverwriteExisting.AutoSize = True
        Me.chkOverwriteExisting.Enabled = False
        Me.chkOverwriteExisting.Location = New System.Drawing.Point(112, 94)
        Me.chkOverwriteExisting.Name = "chkOverwriteExisting"
        Me.chkOverwriteExisting.Size = New System.Drawing.Size(144, 17)
        Me.chkOverwriteExisting.TabIndex = 6
        Me.chkOverwriteExisting.Text = "Overwrite analysis results"
        Me.ToolTip.SetToolTip(Me.chkOverwriteExisting, "This box will re-run and overwrite a designated analysis.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Analysis report (if select" & _
                "ed) will only contain current " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "analyses not previous.")
        Me.chkOverwriteExisting.UseVisualStyleBackColor = True
        '
        'chkAppendAnalyses
        '
        Me.chkAppendAnalyses.AutoSize = True
        Me.chkAppendAnalyses.Enabled = False
        Me.chkAppendAnalyses.Location = New System.Drawing.Point(112, 71)
        Me.chkAppendAnalyses.Name = "chkAppendAnalyses"
        Me.chkAppendAnalyses.Size = New System.Drawing.Size(303, 17)
        Me.chkAppendAnalyses.TabIndex = 5
        Me.chkAppendAnalyses.Text = "Append analysis (without removing existing analysis results)"
        Me.ToolTip.SetToolTip(Me.chkAppendAnalyses, "This box appends additional specified analyses to the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "habitat layer.  Will not remove e" & _
                "xisting analyses.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Analysis report (if selected) will only con" & _
                "tain current " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "analyses not previous.")
        Me.chkAppendAnalyses.UseVisualStyleBackColor = True
        '
        'chkPatchUseSelected
        '
        Me.chkPatchUseSelected.AutoSize = True
        Me.chkPatchUseSelected.Location = New System.Drawing.Point(112, 48)
        Me.chkPatchUseSelected.Name = "chkPatchUseSelected"
        Me.chkPatchUseSelected.Size = New System.Drawing.Size(151, 17)
        Me.chkPatchUseSelected.TabIndex = 3
        Me.chkPatchUseSelected.Text = "Use selected features only"
        Me.ToolTip.SetToolTip(Me.chkPatchUseSelected, "Check this box if you would like to use only the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "selected features in your habitat" & _
                " patch layer.")
        Me.chkPatchUseSelected.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Habitats layer:"
        '
        'btnOpenPatchLayer
        '
        Me.btnOpenPatchLayer.ImageIndex = 1
        Me.btnOpenPatchLayer.ImageList = Me.standardImageList
        Me.btnOpenPatchLayer.Location = New System.Drawing.Point(408, 19)
        Me.btnOpenPatchLayer.Name = "btnOpenPatchLayer"
        Me.btnOpenPatchLayer.Size = New System.Drawing.Size(26, 23)
        Me.btnOpenPatchLayer.TabIndex = 3
        Me.btnOpenPatchLayer.UseVisualStyleBackColor = True
        '
        'cboPatchLayerName
        '
        Me.cboPatchLayerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPatchLayerName.FormattingEnabled = True
        Me.ErrorProvider.SetIconPadding(Me.cboPatchLayerName, 34)
        Me.cboPatchLayerName.Location = New System.Drawing.Point(112, 21)
        Me.cboPatchLayerName.Name = "cboPatchLayerName"
        Me.cboPatchLayerName.Size = New System.Drawing.Size(290, 21)
        Me.cboPatchLayerName.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.cboPatchLayerName, "Select a habitat layer.")
        '
        'tabCustomAnalyses
        '
        Me.tabCustomAnalyses.Controls.Add(Me.GroupBox2)
        Me.tabCustomAnalyses.Location = New System.Drawing.Point(4, 25)
        Me.tabCustomAnalyses.Name = "tabCustomAnalyses"
        Me.tabCustomAnalyses.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCustomAnalyses.Size = New System.Drawing.Size(483, 300)
        Me.tabCustomAnalyses.TabIndex = 1
        Me.tabCustomAnalyses.Text = "Custom Analysis"
        Me.tabCustomAnalyses.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnEditCustomAnalysis)
        Me.GroupBox2.Controls.Add(Me.lstCustomAnalyses)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cmdClearAnalysis)
        Me.GroupBox2.Controls.Add(Me.cmdNewAnalysis)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(463, 280)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Custom Analyses (optional)"
        '
        'btnEditCustomAnalysis
        '
        Me.btnEditCustomAnalysis.Location = New System.Drawing.Point(395, 91)
        Me.btnEditCustomAnalysis.Name = "btnEditCustomAnalysis"
        Me.btnEditCustomAnalysis.Size = New System.Drawing.Size(62, 23)
        Me.btnEditCustomAnalysis.TabIndex = 3
        Me.btnEditCustomAnalysis.Text = "Edit..."
        Me.btnEditCustomAnalysis.UseVisualStyleBackColor = True
        '
        'lstCustomAnalyses
        '
        Me.lstCustomAnalyses.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderType, Me.ColumnHeaderLayer, Me.ColumnHeaderUseSelected, Me.ColumnHeaderFieldName, Me.ColumnHeaderFieldAlias})
        Me.lstCustomAnalyses.FullRowSelect = True
        Me.lstCustomAnalyses.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstCustomAnalyses.Location = New System.Drawing.Point(17, 62)
        Me.lstCustomAnalyses.Name = "lstCustomAnalyses"
        Me.lstCustomAnalyses.Size = New System.Drawing.Size(372, 212)
        Me.lstCustomAnalyses.TabIndex = 1
        Me.lstCustomAnalyses.UseCompatibleStateImageBehavior = False
        Me.lstCustomAnalyses.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderType
        '
        Me.ColumnHeaderType.Text = "Type"
        Me.ColumnHeaderType.Width = 80
        '
        'ColumnHeaderLayer
        '
        Me.ColumnHeaderLayer.Text = "Layer"
        Me.ColumnHeaderLayer.Width = 120
        '
        'ColumnHeaderUseSelected
        '
        Me.ColumnHeaderUseSelected.Text = "Use Selected"
        Me.ColumnHeaderUseSelected.Width = 80
        '
        'ColumnHeaderFieldName
        '
        Me.ColumnHeaderFieldName.Text = "Field Name"
        Me.ColumnHeaderFieldName.Width = 80
        '
        'ColumnHeaderFieldAlias
        '
        Me.ColumnHeaderFieldAlias.Text = "Field Alias"
        Me.ColumnHeaderFieldAlias.Width = 100
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(363, 26)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "In addition to the four landscape analyses, you can define custom analyses." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To begin, click the Ne" & _
            "w... button."
        '
        'cmdClearAnalysis
        '
        Me.cmdClearAnalysis.Location = New System.Drawing.Point(395, 251)
        Me.cmdClearAnalysis.Name = "cmdClearAnalysis"
        Me.cmdClearAnalysis.Size = New System.Drawing.Size(62, 23)
        Me.cmdClearAnalysis.TabIndex = 4
        Me.cmdClearAnalysis.Text = "Delete"
        Me.cmdClearAnalysis.UseVisualStyleBackColor = True
        '
        'cmdNewAnalysis
        '
        Me.cmdNewAnalysis.Location = New System.Drawing.Point(395, 62)
        Me.cmdNewAnalysis.Name = "cmdNewAnalysis"
        Me.cmdNewAnalysis.Size = New System.Drawing.Size(62, 23)
        Me.cmdNewAnalysis.TabIndex = 2
        Me.cmdNewAnalysis.Text = "New..."
        Me.cmdNewAnalysis.UseVisualStyleBackColor = True
        '
        'tabOutput
        '
        Me.tabOutput.Controls.Add(Me.GroupBox6)
        Me.tabOutput.Controls.Add(Me.GroupBox4)
        Me.tabOutput.Controls.Add(Me.GroupBox3)
        Me.tabOutput.Location = New System.Drawing.Point(4, 25)
        Me.tabOutput.Name = "tabOutput"
        Me.tabOutput.Padding = New System.Windows.Forms.Padding(3)
        Me.tabOutput.Size = New System.Drawing.Size(483, 300)
        Me.tabOutput.TabIndex = 4
        Me.tabOutput.Text = "Output"
        Me.tabOutput.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label13)
        Me.GroupBox6.Controls.Add(Me.txtKmlFile)
        Me.GroupBox6.Controls.Add(Me.btnBrowseKmlFile)
        Me.GroupBox6.Controls.Add(Me.chkAddToMap)
        Me.GroupBox6.Controls.Add(Me.chkGenerateKml)
        Me.GroupBox6.Location = New System.Drawing.Point(11, 78)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(460, 108)
        Me.GroupBox6.TabIndex = 18
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Output Options"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(48, 73)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 13)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "KML file:"
        '
        'txtKmlFile
        '
        Me.txtKmlFile.BackColor = System.Drawing.SystemColors.Window
        Me.ErrorProvider.SetIconPadding(Me.txtKmlFile, 34)
        Me.txtKmlFile.Location = New System.Drawing.Point(112, 70)
        Me.txtKmlFile.Name = "txtKmlFile"
        Me.txtKmlFile.ReadOnly = True
        Me.txtKmlFile.Size = New System.Drawing.Size(292, 20)
        Me.txtKmlFile.TabIndex = 3
        Me.ToolTip.SetToolTip(Me.txtKmlFile, "Full path and file name for the generated KML document.")
        '
        'btnBrowseKmlFile
        '
        Me.btnBrowseKmlFile.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnBrowseKmlFile.Enabled = False
        Me.btnBrowseKmlFile.ImageIndex = 1
        Me.btnBrowseKmlFile.ImageList = Me.standardImageList
        Me.btnBrowseKmlFile.Location = New System.Drawing.Point(410, 68)
        Me.btnBrowseKmlFile.Name = "btnBrowseKmlFile"
        Me.btnBrowseKmlFile.Size = New System.Drawing.Size(26, 23)
        Me.btnBrowseKmlFile.TabIndex = 4
        Me.ToolTip.SetToolTip(Me.btnBrowseKmlFile, "Browse for a KML file name and location.")
        Me.btnBrowseKmlFile.UseVisualStyleBackColor = True
        '
        'chkAddToMap
        '
        Me.chkAddToMap.AutoSize = True
        Me.chkAddToMap.Checked = True
        Me.chkAddToMap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddToMap.Location = New System.Drawing.Point(17, 24)
        Me.chkAddToMap.Name = "chkAddToMap"
        Me.chkAddToMap.Size = New System.Drawing.Size(203, 17)
        Me.chkAddToMap.TabIndex = 1
        Me.chkAddToMap.Text = "Add output habitat patch layer to map"
        Me.chkAddToMap.UseVisualStyleBackColor = True
        '
        'chkGenerateKml
        '
        Me.chkGenerateKml.AutoSize = True
        Me.chkGenerateKml.Location = New System.Drawing.Point(17, 47)
        Me.chkGenerateKml.Name = "chkGenerateKml"
        Me.chkGenerateKml.Size = New System.Drawing.Size(373, 17)
        Me.chkGenerateKml.TabIndex = 2
        Me.chkGenerateKml.Text = "Generate KML for viewing in Google Earth/Map (Available for ArcGIS 9.3)"
        Me.ToolTip.SetToolTip(Me.chkGenerateKml, "This option requires ArcGIS 9.2 with 3D Analyst extension or ArcGIS 9.3.")
        Me.chkGenerateKml.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdOpenWorkingDirectory)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.txtOutputLocation)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 14)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(463, 58)
        Me.GroupBox4.TabIndex = 17
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Output Habitat Analysis Patch File"
        '
        'cmdOpenWorkingDirectory
        '
        Me.cmdOpenWorkingDirectory.ImageIndex = 1
        Me.cmdOpenWorkingDirectory.ImageList = Me.standardImageList
        Me.cmdOpenWorkingDirectory.Location = New System.Drawing.Point(410, 19)
        Me.cmdOpenWorkingDirectory.Name = "cmdOpenWorkingDirectory"
        Me.cmdOpenWorkingDirectory.Size = New System.Drawing.Size(26, 23)
        Me.cmdOpenWorkingDirectory.TabIndex = 13
        Me.ToolTip.SetToolTip(Me.cmdOpenWorkingDirectory, "Browse for an output layer name and location.")
        Me.cmdOpenWorkingDirectory.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Output layer:"
        '
        'txtOutputLocation
        '
        Me.txtOutputLocation.BackColor = System.Drawing.SystemColors.Window
        Me.ErrorProvider.SetIconPadding(Me.txtOutputLocation, 34)
        Me.txtOutputLocation.Location = New System.Drawing.Point(112, 21)
        Me.txtOutputLocation.Name = "txtOutputLocation"
        Me.txtOutputLocation.ReadOnly = True
        Me.txtOutputLocation.Size = New System.Drawing.Size(292, 20)
        Me.txtOutputLocation.TabIndex = 12
        Me.ToolTip.SetToolTip(Me.txtOutputLocation, "The output habitat file to be created which will" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "be a copy of the original habitat f" & _
                "ile with newly " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "appended fields reflecting the analyses" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "chosen.  It must be saved in a fi" & _
                "le geodatabase.")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtReportFile)
        Me.GroupBox3.Controls.Add(Me.btnBrowseReportFile)
        Me.GroupBox3.Controls.Add(Me.chkGenerateReport)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 192)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(460, 86)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Project Report"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(48, 50)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 13)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Report file:"
        '
        'txtReportFile
        '
        Me.txtReportFile.BackColor = System.Drawing.SystemColors.Window
        Me.ErrorProvider.SetIconPadding(Me.txtReportFile, 34)
        Me.txtReportFile.Location = New System.Drawing.Point(112, 47)
        Me.txtReportFile.Name = "txtReportFile"
        Me.txtReportFile.ReadOnly = True
        Me.txtReportFile.Size = New System.Drawing.Size(292, 20)
        Me.txtReportFile.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.txtReportFile, "Full path and file name for the generated project report.")
        '
        'btnBrowseReportFile
        '
        Me.btnBrowseReportFile.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnBrowseReportFile.ImageIndex = 1
        Me.btnBrowseReportFile.ImageList = Me.standardImageList
        Me.btnBrowseReportFile.Location = New System.Drawing.Point(410, 45)
        Me.btnBrowseReportFile.Name = "btnBrowseReportFile"
        Me.btnBrowseReportFile.Size = New System.Drawing.Size(26, 23)
        Me.btnBrowseReportFile.TabIndex = 3
        Me.ToolTip.SetToolTip(Me.btnBrowseReportFile, "Browse for a PDF file name and location.")
        Me.btnBrowseReportFile.UseVisualStyleBackColor = True
        '
        'chkGenerateReport
        '
        Me.chkGenerateReport.AutoSize = True
        Me.chkGenerateReport.Checked = True
        Me.chkGenerateReport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateReport.Location = New System.Drawing.Point(17, 24)
        Me.chkGenerateReport.Name = "chkGenerateReport"
        Me.chkGenerateReport.Size = New System.Drawing.Size(140, 17)
        Me.chkGenerateReport.TabIndex = 0
        Me.chkGenerateReport.Text = "Generate analysis report"
        Me.ToolTip.SetToolTip(Me.chkGenerateReport, "Generate a report for the analyses in Portable " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Document Format (PDF).")
        Me.chkGenerateReport.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(400, 17)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'ToolTip
        '
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Habitat Priority Planner - Habitat Analysis"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(228, 17)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(75, 23)
        Me.cmdBack.TabIndex = 4
        Me.cmdBack.Text = "< Back"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(309, 17)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(75, 23)
        Me.cmdNext.TabIndex = 5
        Me.cmdNext.Text = "Next >"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(12, 17)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 23)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkShowTooltips)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.cmdBack)
        Me.Panel1.Controls.Add(Me.cmdHelp)
        Me.Panel1.Controls.Add(Me.cmdCancel)
        Me.Panel1.Controls.Add(Me.cmdNext)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 371)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(487, 52)
        Me.Panel1.TabIndex = 7
        '
        'chkShowTooltips
        '
        Me.chkShowTooltips.AutoSize = True
        Me.chkShowTooltips.Checked = True
        Me.chkShowTooltips.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTooltips.Location = New System.Drawing.Point(100, 21)
        Me.chkShowTooltips.Name = "chkShowTooltips"
        Me.chkShowTooltips.Size = New System.Drawing.Size(63, 17)
        Me.chkShowTooltips.TabIndex = 8
        Me.chkShowTooltips.Text = "Tooltips"
        Me.chkShowTooltips.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(487, 1)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Label11"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.labelDesc)
        Me.Panel2.Controls.Add(Me.labelTitle)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(487, 63)
        Me.Panel2.TabIndex = 8
        '
        'labelDesc
        '
        Me.labelDesc.BackColor = System.Drawing.Color.Transparent
        Me.labelDesc.Location = New System.Drawing.Point(27, 29)
        Me.labelDesc.Name = "labelDesc"
        Me.labelDesc.Size = New System.Drawing.Size(344, 32)
        Me.labelDesc.TabIndex = 1
        Me.labelDesc.Text = "Label1"
        '
        'labelTitle
        '
        Me.labelTitle.AutoSize = True
        Me.labelTitle.BackColor = System.Drawing.Color.Transparent
        Me.labelTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.labelTitle.Location = New System.Drawing.Point(8, 14)
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.Size = New System.Drawing.Size(45, 13)
        Me.labelTitle.TabIndex = 0
        Me.labelTitle.Text = "Label1"
        '
        'HabitatAnalysisWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(487, 423)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.tabctrlHabitatAnalysis)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "HabitatAnalysisWizard"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Habitat Priority Planner - Habitat Analysis"
        Me.tabLandscapeAnalyses.ResumeLayout(False)
        Me.grpBoxCore.ResumeLayout(False)
        Me.grpBoxCore.PerformLayout()
        Me.grpNear.ResumeLayout(False)
        Me.grpNear.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.grpCore.ResumeLayout(False)
        Me.grpCore.PerformLayout()
        Me.tabctrlHabitatAnalysis.ResumeLayout(False)
        Me.tabWelcome.ResumeLayout(False)
        Me.tabWelcome.PerformLayout()
        Me.tabGeneral.ResumeLayout(False)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabCustomAnalyses.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tabOutput.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabctrlHabitatAnalysis As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tabCustomAnalyses As System.Windows.Forms.TabPage
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOpenPatchLayer As System.Windows.Forms.Button
    Friend WithEvents cboPatchLayerName As System.Windows.Forms.ComboBox
    Friend WithEvents standardImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboDistanceUnits As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdClearAnalysis As System.Windows.Forms.Button
    Friend WithEvents cmdNewAnalysis As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lstCustomAnalyses As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderLayer As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFieldName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderUseSelected As System.Windows.Forms.ColumnHeader
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents grpBoxCore As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents lblProxBuff As System.Windows.Forms.Label
    Friend WithEvents txtProxBuff As System.Windows.Forms.TextBox
    Friend WithEvents grpCore As System.Windows.Forms.GroupBox
    Friend WithEvents lblCoreBuff As System.Windows.Forms.Label
    Friend WithEvents txtCoreBuff As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkProximity As System.Windows.Forms.CheckBox
    Friend WithEvents chkCoreArea As System.Windows.Forms.CheckBox
    Friend WithEvents grpNear As System.Windows.Forms.GroupBox
    Friend WithEvents chkNearNeigh As System.Windows.Forms.CheckBox
    Friend WithEvents optNearCenter As System.Windows.Forms.RadioButton
    Friend WithEvents optNearEdge As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboAreaUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkPerimArea As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkPatchUseSelected As System.Windows.Forms.CheckBox
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents tabOutput As System.Windows.Forms.TabPage
    Friend WithEvents chkAddToMap As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtOutputLocation As System.Windows.Forms.TextBox
    Friend WithEvents cmdOpenWorkingDirectory As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtReportFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseReportFile As System.Windows.Forms.Button
    Friend WithEvents chkGenerateReport As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents tabWelcome As System.Windows.Forms.TabPage
    Friend WithEvents lstSettingsFiles As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderPrjName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents optNew As System.Windows.Forms.RadioButton
    Friend WithEvents optExisting As System.Windows.Forms.RadioButton
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents labelDesc As System.Windows.Forms.Label
    Friend WithEvents labelTitle As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAppendAnalyses As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseSettingsFile As System.Windows.Forms.Button
    Friend WithEvents chkOverwriteExisting As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnHeaderFieldAlias As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnEditCustomAnalysis As System.Windows.Forms.Button
    Friend WithEvents chkShowTooltips As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnHeaderRuntime As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtKmlFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseKmlFile As System.Windows.Forms.Button
    Friend WithEvents chkGenerateKml As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tabLandscapeAnalyses As System.Windows.Forms.TabPage
End Class
