<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatchDataset
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatchDataset))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkUseSelected = New System.Windows.Forms.CheckBox
        Me.optLandCoverExtent = New System.Windows.Forms.RadioButton
        Me.cbxMapLayer = New System.Windows.Forms.ComboBox
        Me.optMapLayerExtent = New System.Windows.Forms.RadioButton
        Me.optMapViewExtent = New System.Windows.Forms.RadioButton
        Me.GroupBox0 = New System.Windows.Forms.GroupBox
        Me.cbxLandCoverDataset = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnSelectLandCoverDataset = New System.Windows.Forms.Button
        Me.standardImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbxPatchSizeUnit = New System.Windows.Forms.ComboBox
        Me.txtMinPatchSize = New System.Windows.Forms.TextBox
        Me.chkLimitPatchSize = New System.Windows.Forms.CheckBox
        Me.errorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox0.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkUseSelected)
        Me.GroupBox1.Controls.Add(Me.optLandCoverExtent)
        Me.GroupBox1.Controls.Add(Me.cbxMapLayer)
        Me.GroupBox1.Controls.Add(Me.optMapLayerExtent)
        Me.GroupBox1.Controls.Add(Me.optMapViewExtent)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(10, 86)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 117)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Analysis Extent"
        '
        'chkUseSelected
        '
        Me.chkUseSelected.AutoSize = True
        Me.chkUseSelected.Enabled = False
        Me.chkUseSelected.Location = New System.Drawing.Point(38, 91)
        Me.chkUseSelected.Name = "chkUseSelected"
        Me.chkUseSelected.Size = New System.Drawing.Size(169, 17)
        Me.chkUseSelected.TabIndex = 4
        Me.chkUseSelected.Text = "Use only the selected features"
        Me.chkUseSelected.UseVisualStyleBackColor = True
        '
        'optLandCoverExtent
        '
        Me.optLandCoverExtent.AutoSize = True
        Me.optLandCoverExtent.Checked = True
        Me.optLandCoverExtent.Location = New System.Drawing.Point(19, 42)
        Me.optLandCoverExtent.Name = "optLandCoverExtent"
        Me.optLandCoverExtent.Size = New System.Drawing.Size(250, 17)
        Me.optLandCoverExtent.TabIndex = 1
        Me.optLandCoverExtent.TabStop = True
        Me.optLandCoverExtent.Text = "Extent of the above selected base dataset layer"
        Me.ToolTip.SetToolTip(Me.optLandCoverExtent, "Choose this option to set the analysis extent to the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "entire extent of your base dataset")
        Me.optLandCoverExtent.UseVisualStyleBackColor = True
        '
        'cbxMapLayer
        '
        Me.cbxMapLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMapLayer.Enabled = False
        Me.cbxMapLayer.Location = New System.Drawing.Point(143, 64)
        Me.cbxMapLayer.Name = "cbxMapLayer"
        Me.cbxMapLayer.Size = New System.Drawing.Size(271, 21)
        Me.cbxMapLayer.TabIndex = 3
        Me.ToolTip.SetToolTip(Me.cbxMapLayer, "Select a map layer to define the analysis extent.")
        '
        'optMapLayerExtent
        '
        Me.optMapLayerExtent.AutoSize = True
        Me.optMapLayerExtent.Location = New System.Drawing.Point(19, 65)
        Me.optMapLayerExtent.Name = "optMapLayerExtent"
        Me.optMapLayerExtent.Size = New System.Drawing.Size(118, 17)
        Me.optMapLayerExtent.TabIndex = 2
        Me.optMapLayerExtent.Text = "Extent of map layer:"
        Me.ToolTip.SetToolTip(Me.optMapLayerExtent, resources.GetString("optMapLayerExtent.ToolTip"))
        Me.optMapLayerExtent.UseVisualStyleBackColor = True
        '
        'optMapViewExtent
        '
        Me.optMapViewExtent.AutoSize = True
        Me.optMapViewExtent.Location = New System.Drawing.Point(19, 19)
        Me.optMapViewExtent.Name = "optMapViewExtent"
        Me.optMapViewExtent.Size = New System.Drawing.Size(169, 17)
        Me.optMapViewExtent.TabIndex = 0
        Me.optMapViewExtent.Text = "Extent of the current map view"
        Me.ToolTip.SetToolTip(Me.optMapViewExtent, "Choose this option to select the current map view as " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "your analysis extent.")
        Me.optMapViewExtent.UseVisualStyleBackColor = True
        '
        'GroupBox0
        '
        Me.GroupBox0.Controls.Add(Me.cbxLandCoverDataset)
        Me.GroupBox0.Controls.Add(Me.Label2)
        Me.GroupBox0.Controls.Add(Me.btnSelectLandCoverDataset)
        Me.GroupBox0.Controls.Add(Me.Label1)
        Me.GroupBox0.ForeColor = System.Drawing.Color.Black
        Me.GroupBox0.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox0.Name = "GroupBox0"
        Me.GroupBox0.Size = New System.Drawing.Size(456, 70)
        Me.GroupBox0.TabIndex = 7
        Me.GroupBox0.TabStop = False
        Me.GroupBox0.Text = "Base Dataset"
        '
        'cbxLandCoverDataset
        '
        Me.cbxLandCoverDataset.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.errorProvider.SetIconAlignment(Me.cbxLandCoverDataset, System.Windows.Forms.ErrorIconAlignment.TopRight)
        Me.errorProvider.SetIconPadding(Me.cbxLandCoverDataset, 34)
        Me.cbxLandCoverDataset.Location = New System.Drawing.Point(94, 19)
        Me.cbxLandCoverDataset.Name = "cbxLandCoverDataset"
        Me.cbxLandCoverDataset.Size = New System.Drawing.Size(271, 21)
        Me.cbxLandCoverDataset.TabIndex = 0
        Me.ToolTip.SetToolTip(Me.cbxLandCoverDataset, "Select the base dataset from the list of available " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "layers in your map.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(245, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Data class fields will be selected on the next page."
        '
        'btnSelectLandCoverDataset
        '
        Me.btnSelectLandCoverDataset.ImageIndex = 1
        Me.btnSelectLandCoverDataset.ImageList = Me.standardImageList
        Me.btnSelectLandCoverDataset.Location = New System.Drawing.Point(371, 17)
        Me.btnSelectLandCoverDataset.Name = "btnSelectLandCoverDataset"
        Me.btnSelectLandCoverDataset.Size = New System.Drawing.Size(26, 23)
        Me.btnSelectLandCoverDataset.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.btnSelectLandCoverDataset, "Browse for a land cover dataset from some directory.")
        Me.btnSelectLandCoverDataset.UseVisualStyleBackColor = True
        Me.btnSelectLandCoverDataset.Visible = False
        '
        'standardImageList
        '
        Me.standardImageList.ImageStream = CType(resources.GetObject("standardImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.standardImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.standardImageList.Images.SetKeyName(0, "Open.bmp")
        Me.standardImageList.Images.SetKeyName(1, "OpenFolder.bmp")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Base dataset:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbxPatchSizeUnit)
        Me.GroupBox2.Controls.Add(Me.txtMinPatchSize)
        Me.GroupBox2.Controls.Add(Me.chkLimitPatchSize)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(10, 209)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(456, 56)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Minimum Habitat Size (optional)"
        '
        'cbxPatchSizeUnit
        '
        Me.cbxPatchSizeUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPatchSizeUnit.Enabled = False
        Me.cbxPatchSizeUnit.Items.AddRange(New Object() {"acres", "hectares"})
        Me.cbxPatchSizeUnit.Location = New System.Drawing.Point(294, 23)
        Me.cbxPatchSizeUnit.Name = "cbxPatchSizeUnit"
        Me.cbxPatchSizeUnit.Size = New System.Drawing.Size(71, 21)
        Me.cbxPatchSizeUnit.TabIndex = 2
        '
        'txtMinPatchSize
        '
        Me.txtMinPatchSize.Enabled = False
        Me.txtMinPatchSize.Location = New System.Drawing.Point(231, 23)
        Me.txtMinPatchSize.Name = "txtMinPatchSize"
        Me.txtMinPatchSize.Size = New System.Drawing.Size(57, 20)
        Me.txtMinPatchSize.TabIndex = 1
        '
        'chkLimitPatchSize
        '
        Me.chkLimitPatchSize.AutoSize = True
        Me.chkLimitPatchSize.Location = New System.Drawing.Point(19, 25)
        Me.chkLimitPatchSize.Name = "chkLimitPatchSize"
        Me.chkLimitPatchSize.Size = New System.Drawing.Size(206, 17)
        Me.chkLimitPatchSize.TabIndex = 0
        Me.chkLimitPatchSize.Text = "Only use habitat patches greater than:"
        Me.ToolTip.SetToolTip(Me.chkLimitPatchSize, "Select this option to limit habitats of a " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "specified size.  Enter minimum size in the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "textb" & _
                    "ox at right and select the appropriate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "area units from the dropdown.")
        Me.chkLimitPatchSize.UseVisualStyleBackColor = True
        '
        'errorProvider
        '
        Me.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.errorProvider.ContainerControl = Me
        '
        'ToolTip
        '
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Habitat Priority Planner"
        '
        'PatchDataset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox0)
        Me.Name = "PatchDataset"
        Me.Size = New System.Drawing.Size(480, 310)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox0.ResumeLayout(False)
        Me.GroupBox0.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optLandCoverExtent As System.Windows.Forms.RadioButton
    Friend WithEvents cbxMapLayer As System.Windows.Forms.ComboBox
    Friend WithEvents optMapLayerExtent As System.Windows.Forms.RadioButton
    Friend WithEvents optMapViewExtent As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox0 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSelectLandCoverDataset As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbxPatchSizeUnit As System.Windows.Forms.ComboBox
    Friend WithEvents txtMinPatchSize As System.Windows.Forms.TextBox
    Friend WithEvents chkLimitPatchSize As System.Windows.Forms.CheckBox
    Friend WithEvents standardImageList As System.Windows.Forms.ImageList
    Friend WithEvents cbxLandCoverDataset As System.Windows.Forms.ComboBox
    Friend WithEvents chkUseSelected As System.Windows.Forms.CheckBox
    Friend WithEvents errorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

End Class
