<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatchSave
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatchSave))
        Me.txtPatchFile = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnCreateFileGeodb = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnPickPatchFile = New System.Windows.Forms.Button
        Me.standardImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.chkAddToMap = New System.Windows.Forms.CheckBox
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.txtKmlFile = New System.Windows.Forms.TextBox
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnBrowseKmlFile = New System.Windows.Forms.Button
        Me.chkGenerateKml = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtReportFile = New System.Windows.Forms.TextBox
        Me.btnBrowseReportFile = New System.Windows.Forms.Button
        Me.chkGenerateReport = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPatchFile
        '
        Me.txtPatchFile.BackColor = System.Drawing.SystemColors.Window
        Me.ErrorProvider.SetIconPadding(Me.txtPatchFile, 34)
        Me.txtPatchFile.Location = New System.Drawing.Point(115, 43)
        Me.txtPatchFile.Name = "txtPatchFile"
        Me.txtPatchFile.ReadOnly = True
        Me.txtPatchFile.Size = New System.Drawing.Size(284, 20)
        Me.txtPatchFile.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.txtPatchFile, "Full path and name to save the completed" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "habitat patch layer.  The " & _
                "data set must be " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "saved to a file geodatabase.")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCreateFileGeodb)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtPatchFile)
        Me.GroupBox1.Controls.Add(Me.btnPickPatchFile)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(457, 82)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Output Habitat Patch Layer"
        '
        'btnCreateFileGeodb
        '
        Me.btnCreateFileGeodb.Location = New System.Drawing.Point(236, 14)
        Me.btnCreateFileGeodb.Name = "btnCreateFileGeodb"
        Me.btnCreateFileGeodb.Size = New System.Drawing.Size(163, 23)
        Me.btnCreateFileGeodb.TabIndex = 12
        Me.btnCreateFileGeodb.Text = "Create File Geodatabase..."
        Me.ToolTip.SetToolTip(Me.btnCreateFileGeodb, "Click this button to create a file geodatabase at " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "your specified location.")
        Me.btnCreateFileGeodb.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Output layer:"
        '
        'btnPickPatchFile
        '
        Me.btnPickPatchFile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnPickPatchFile.ImageIndex = 1
        Me.btnPickPatchFile.ImageList = Me.standardImageList
        Me.btnPickPatchFile.Location = New System.Drawing.Point(405, 41)
        Me.btnPickPatchFile.Name = "btnPickPatchFile"
        Me.btnPickPatchFile.Size = New System.Drawing.Size(26, 23)
        Me.btnPickPatchFile.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.btnPickPatchFile, "Browse for a patch layer name and location.")
        Me.btnPickPatchFile.UseVisualStyleBackColor = True
        '
        'standardImageList
        '
        Me.standardImageList.ImageStream = CType(resources.GetObject("standardImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.standardImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.standardImageList.Images.SetKeyName(0, "Open.bmp")
        Me.standardImageList.Images.SetKeyName(1, "OpenFolder.bmp")
        '
        'chkAddToMap
        '
        Me.chkAddToMap.AutoSize = True
        Me.chkAddToMap.Checked = True
        Me.chkAddToMap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAddToMap.Location = New System.Drawing.Point(18, 19)
        Me.chkAddToMap.Name = "chkAddToMap"
        Me.chkAddToMap.Size = New System.Drawing.Size(203, 17)
        Me.chkAddToMap.TabIndex = 4
        Me.chkAddToMap.Text = "Add output habitat patch layer to map"
        Me.chkAddToMap.UseVisualStyleBackColor = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'txtKmlFile
        '
        Me.txtKmlFile.BackColor = System.Drawing.SystemColors.Window
        Me.ErrorProvider.SetIconPadding(Me.txtKmlFile, 34)
        Me.txtKmlFile.Location = New System.Drawing.Point(115, 65)
        Me.txtKmlFile.Name = "txtKmlFile"
        Me.txtKmlFile.ReadOnly = True
        Me.txtKmlFile.Size = New System.Drawing.Size(284, 20)
        Me.txtKmlFile.TabIndex = 10
        Me.ToolTip.SetToolTip(Me.txtKmlFile, "Full path and file name for the generated KML document.")
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Habitat Priority Planner"
        '
        'btnBrowseKmlFile
        '
        Me.btnBrowseKmlFile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnBrowseKmlFile.Enabled = False
        Me.btnBrowseKmlFile.ImageIndex = 1
        Me.btnBrowseKmlFile.ImageList = Me.standardImageList
        Me.btnBrowseKmlFile.Location = New System.Drawing.Point(405, 63)
        Me.btnBrowseKmlFile.Name = "btnBrowseKmlFile"
        Me.btnBrowseKmlFile.Size = New System.Drawing.Size(26, 23)
        Me.btnBrowseKmlFile.TabIndex = 11
        Me.ToolTip.SetToolTip(Me.btnBrowseKmlFile, "Browse for a KML file name and location.")
        Me.btnBrowseKmlFile.UseVisualStyleBackColor = True
        '
        'chkGenerateKml
        '
        Me.chkGenerateKml.AutoSize = True
        Me.chkGenerateKml.Location = New System.Drawing.Point(18, 42)
        Me.chkGenerateKml.Name = "chkGenerateKml"
        Me.chkGenerateKml.Size = New System.Drawing.Size(373, 17)
        Me.chkGenerateKml.TabIndex = 3
        Me.chkGenerateKml.Text = "Generate KML for viewing in Google Earth/Map (Available for ArcGIS 9.3)"
        Me.ToolTip.SetToolTip(Me.chkGenerateKml, "This option requires ArcGIS 9.2 with 3D Analyst extension or ArcGIS 9.3.")
        Me.chkGenerateKml.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.chkGenerateKml)
        Me.GroupBox2.Controls.Add(Me.txtKmlFile)
        Me.GroupBox2.Controls.Add(Me.btnBrowseKmlFile)
        Me.GroupBox2.Controls.Add(Me.chkAddToMap)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 98)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(457, 99)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Output Options"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(59, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "KML file:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.txtReportFile)
        Me.GroupBox3.Controls.Add(Me.btnBrowseReportFile)
        Me.GroupBox3.Controls.Add(Me.chkGenerateReport)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 203)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(460, 86)
        Me.GroupBox3.TabIndex = 17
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
        'PatchSave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "PatchSave"
        Me.Size = New System.Drawing.Size(480, 310)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnPickPatchFile As System.Windows.Forms.Button
    Friend WithEvents txtPatchFile As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents standardImageList As System.Windows.Forms.ImageList
    Friend WithEvents chkAddToMap As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnCreateFileGeodb As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGenerateKml As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtKmlFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseKmlFile As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtReportFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseReportFile As System.Windows.Forms.Button
    Friend WithEvents chkGenerateReport As System.Windows.Forms.CheckBox

End Class
