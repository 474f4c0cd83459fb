<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatchScenarios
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatchScenarios))
        Me.standardImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnAddScenario = New System.Windows.Forms.Button()
        Me.chkSelectedFeatures = New System.Windows.Forms.CheckBox()
        Me.cbxLandCoverClass = New System.Windows.Forms.ComboBox()
        Me.cbxLandUseLayer = New System.Windows.Forms.ComboBox()
        Me.lstViewScenario = New System.Windows.Forms.ListView()
        Me.colMapLayer = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colUseSelected = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colClass = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colClassName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnDeleteScenarios = New System.Windows.Forms.Button()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.grpScenarios = New System.Windows.Forms.GroupBox()
        Me.grpCreateScenario = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkApplyScenarios = New System.Windows.Forms.CheckBox()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScenarios.SuspendLayout()
        Me.grpCreateScenario.SuspendLayout()
        Me.SuspendLayout()
        '
        'standardImageList
        '
        Me.standardImageList.ImageStream = CType(resources.GetObject("standardImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.standardImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.standardImageList.Images.SetKeyName(0, "Open.bmp")
        Me.standardImageList.Images.SetKeyName(1, "OpenFolder.bmp")
        Me.standardImageList.Images.SetKeyName(2, "Delete.bmp")
        Me.standardImageList.Images.SetKeyName(3, "AddTable.bmp")
        '
        'ToolTip
        '
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Habitat Priority Planner"
        '
        'btnAddScenario
        '
        Me.btnAddScenario.Enabled = False
        Me.btnAddScenario.ImageIndex = 3
        Me.btnAddScenario.Location = New System.Drawing.Point(390, 92)
        Me.btnAddScenario.Name = "btnAddScenario"
        Me.btnAddScenario.Size = New System.Drawing.Size(61, 25)
        Me.btnAddScenario.TabIndex = 25
        Me.btnAddScenario.Text = "Add"
        Me.ToolTip.SetToolTip(Me.btnAddScenario, "Click to add a new land use scenario to the list")
        Me.btnAddScenario.UseVisualStyleBackColor = True
        '
        'chkSelectedFeatures
        '
        Me.chkSelectedFeatures.AutoSize = True
        Me.chkSelectedFeatures.Enabled = False
        Me.chkSelectedFeatures.Location = New System.Drawing.Point(94, 72)
        Me.chkSelectedFeatures.Name = "chkSelectedFeatures"
        Me.chkSelectedFeatures.Size = New System.Drawing.Size(169, 17)
        Me.chkSelectedFeatures.TabIndex = 23
        Me.chkSelectedFeatures.Text = "Use only the selected features"
        Me.ToolTip.SetToolTip(Me.chkSelectedFeatures, "Click to use only the selected features ")
        Me.chkSelectedFeatures.UseVisualStyleBackColor = True
        '
        'cbxLandCoverClass
        '
        Me.cbxLandCoverClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxLandCoverClass.FormattingEnabled = True
        Me.cbxLandCoverClass.Location = New System.Drawing.Point(94, 95)
        Me.cbxLandCoverClass.Name = "cbxLandCoverClass"
        Me.cbxLandCoverClass.Size = New System.Drawing.Size(290, 21)
        Me.cbxLandCoverClass.TabIndex = 21
        Me.ToolTip.SetToolTip(Me.cbxLandCoverClass, "Select the new land cover class.  Only land cover" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "classes selected in a classification will appear " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in this list.")
        '
        'cbxLandUseLayer
        '
        Me.cbxLandUseLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxLandUseLayer.FormattingEnabled = True
        Me.cbxLandUseLayer.Location = New System.Drawing.Point(94, 49)
        Me.cbxLandUseLayer.Name = "cbxLandUseLayer"
        Me.cbxLandUseLayer.Size = New System.Drawing.Size(290, 21)
        Me.cbxLandUseLayer.TabIndex = 20
        Me.ToolTip.SetToolTip(Me.cbxLandUseLayer, resources.GetString("cbxLandUseLayer.ToolTip"))
        '
        'lstViewScenario
        '
        Me.lstViewScenario.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMapLayer, Me.colUseSelected, Me.colClass, Me.colClassName})
        Me.lstViewScenario.FullRowSelect = True
        Me.lstViewScenario.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstViewScenario.Location = New System.Drawing.Point(19, 24)
        Me.lstViewScenario.MultiSelect = False
        Me.lstViewScenario.Name = "lstViewScenario"
        Me.lstViewScenario.Size = New System.Drawing.Size(365, 100)
        Me.lstViewScenario.TabIndex = 27
        Me.ToolTip.SetToolTip(Me.lstViewScenario, "This list contains all selected scenarios." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To remove a scenario, click the scenario" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in the list and click the Delete button." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.lstViewScenario.UseCompatibleStateImageBehavior = False
        Me.lstViewScenario.View = System.Windows.Forms.View.Details
        '
        'colMapLayer
        '
        Me.colMapLayer.Text = "Map Layer"
        Me.colMapLayer.Width = 129
        '
        'colUseSelected
        '
        Me.colUseSelected.Text = "Use Selected"
        Me.colUseSelected.Width = 82
        '
        'colClass
        '
        Me.colClass.Text = "Class"
        Me.colClass.Width = 42
        '
        'colClassName
        '
        Me.colClassName.Text = "Class Name"
        Me.colClassName.Width = 101
        '
        'btnDeleteScenarios
        '
        Me.btnDeleteScenarios.Enabled = False
        Me.btnDeleteScenarios.ImageIndex = 2
        Me.btnDeleteScenarios.Location = New System.Drawing.Point(390, 99)
        Me.btnDeleteScenarios.Name = "btnDeleteScenarios"
        Me.btnDeleteScenarios.Size = New System.Drawing.Size(61, 25)
        Me.btnDeleteScenarios.TabIndex = 26
        Me.btnDeleteScenarios.Text = "Delete"
        Me.ToolTip.SetToolTip(Me.btnDeleteScenarios, "Click to delete selected scenario(s)")
        Me.btnDeleteScenarios.UseVisualStyleBackColor = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.ErrorProvider.ContainerControl = Me
        '
        'grpScenarios
        '
        Me.grpScenarios.Controls.Add(Me.lstViewScenario)
        Me.grpScenarios.Controls.Add(Me.btnDeleteScenarios)
        Me.grpScenarios.Location = New System.Drawing.Point(10, 167)
        Me.grpScenarios.Name = "grpScenarios"
        Me.grpScenarios.Size = New System.Drawing.Size(457, 135)
        Me.grpScenarios.TabIndex = 21
        Me.grpScenarios.TabStop = False
        Me.grpScenarios.Text = "Land Use Scenarios"
        Me.grpScenarios.Visible = False
        '
        'grpCreateScenario
        '
        Me.grpCreateScenario.Controls.Add(Me.Label4)
        Me.grpCreateScenario.Controls.Add(Me.Label2)
        Me.grpCreateScenario.Controls.Add(Me.cbxLandUseLayer)
        Me.grpCreateScenario.Controls.Add(Me.chkSelectedFeatures)
        Me.grpCreateScenario.Controls.Add(Me.btnAddScenario)
        Me.grpCreateScenario.Controls.Add(Me.Label3)
        Me.grpCreateScenario.Controls.Add(Me.cbxLandCoverClass)
        Me.grpCreateScenario.Location = New System.Drawing.Point(10, 33)
        Me.grpCreateScenario.Name = "grpCreateScenario"
        Me.grpCreateScenario.Size = New System.Drawing.Size(457, 128)
        Me.grpCreateScenario.TabIndex = 29
        Me.grpCreateScenario.TabStop = False
        Me.grpCreateScenario.Text = "Create a Land Use Scenario"
        Me.grpCreateScenario.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(421, 26)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Select a change layer and new value.  Click the Add button to place the scenario " & _
            "in the selected list below."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Change layer:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "New value:"
        '
        'chkApplyScenarios
        '
        Me.chkApplyScenarios.AutoSize = True
        Me.chkApplyScenarios.Location = New System.Drawing.Point(10, 10)
        Me.chkApplyScenarios.Name = "chkApplyScenarios"
        Me.chkApplyScenarios.Size = New System.Drawing.Size(233, 17)
        Me.chkApplyScenarios.TabIndex = 28
        Me.chkApplyScenarios.Text = "Create land use change scenarios (optional)"
        Me.chkApplyScenarios.UseVisualStyleBackColor = True
        '
        'PatchScenarios
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpCreateScenario)
        Me.Controls.Add(Me.chkApplyScenarios)
        Me.Controls.Add(Me.grpScenarios)
        Me.Name = "PatchScenarios"
        Me.Size = New System.Drawing.Size(480, 310)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScenarios.ResumeLayout(False)
        Me.grpCreateScenario.ResumeLayout(False)
        Me.grpCreateScenario.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents standardImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents grpScenarios As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddScenario As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkSelectedFeatures As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxLandCoverClass As System.Windows.Forms.ComboBox
    Friend WithEvents cbxLandUseLayer As System.Windows.Forms.ComboBox
    Friend WithEvents lstViewScenario As System.Windows.Forms.ListView
    Friend WithEvents colUseSelected As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMapLayer As System.Windows.Forms.ColumnHeader
    Friend WithEvents colClass As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDeleteScenarios As System.Windows.Forms.Button
    Friend WithEvents chkApplyScenarios As System.Windows.Forms.CheckBox
    Friend WithEvents grpCreateScenario As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents colClassName As System.Windows.Forms.ColumnHeader

End Class
