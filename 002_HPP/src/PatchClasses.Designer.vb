<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatchClasses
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
        Me.LandCoverBox = New System.Windows.Forms.GroupBox
        Me.btnGenerateValues = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbxNameField = New System.Windows.Forms.ComboBox
        Me.txtLandCoverDataset = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbxValueField = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnSaveAsTable = New System.Windows.Forms.Button
        Me.btnCompileFromAttributeTable = New System.Windows.Forms.Button
        Me.btnLoadFromLookupTable = New System.Windows.Forms.Button
        Me.lstLandCoverClasses = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.errorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.LandCoverBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LandCoverBox
        '
        Me.LandCoverBox.Controls.Add(Me.btnGenerateValues)
        Me.LandCoverBox.Controls.Add(Me.Label3)
        Me.LandCoverBox.Controls.Add(Me.cbxNameField)
        Me.LandCoverBox.Controls.Add(Me.txtLandCoverDataset)
        Me.LandCoverBox.Controls.Add(Me.Label2)
        Me.LandCoverBox.Controls.Add(Me.cbxValueField)
        Me.LandCoverBox.Controls.Add(Me.Label1)
        Me.LandCoverBox.ForeColor = System.Drawing.Color.Black
        Me.LandCoverBox.Location = New System.Drawing.Point(10, 10)
        Me.LandCoverBox.Name = "LandCoverBox"
        Me.LandCoverBox.Size = New System.Drawing.Size(456, 102)
        Me.LandCoverBox.TabIndex = 8
        Me.LandCoverBox.TabStop = False
        Me.LandCoverBox.Text = "Base Data"
        '
        'btnGenerateValues
        '
        Me.btnGenerateValues.Location = New System.Drawing.Point(340, 68)
        Me.btnGenerateValues.Name = "btnGenerateValues"
        Me.btnGenerateValues.Size = New System.Drawing.Size(110, 23)
        Me.btnGenerateValues.TabIndex = 3
        Me.btnGenerateValues.Text = "Generate Values..."
        Me.ToolTip.SetToolTip(Me.btnGenerateValues, "Create a value (class) field for the specified base dataset " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and generate values based on the unique name foun" & _
                "d " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in the selected description (name) field")
        Me.btnGenerateValues.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Description (name) field:"
        '
        'cbxNameField
        '
        Me.cbxNameField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxNameField.Location = New System.Drawing.Point(144, 70)
        Me.cbxNameField.Name = "cbxNameField"
        Me.cbxNameField.Size = New System.Drawing.Size(190, 21)
        Me.cbxNameField.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.cbxNameField, "Specify the test field in your base dataset representing " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the description (name) of each valu" & _
                "e (class).  The " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "values can also be modified using the options below.")
        '
        'txtLandCoverDataset
        '
        Me.txtLandCoverDataset.Location = New System.Drawing.Point(144, 17)
        Me.txtLandCoverDataset.Name = "txtLandCoverDataset"
        Me.txtLandCoverDataset.ReadOnly = True
        Me.txtLandCoverDataset.Size = New System.Drawing.Size(190, 20)
        Me.txtLandCoverDataset.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Value (class) field:"
        '
        'cbxValueField
        '
        Me.cbxValueField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxValueField.Location = New System.Drawing.Point(144, 43)
        Me.cbxValueField.Name = "cbxValueField"
        Me.cbxValueField.Size = New System.Drawing.Size(190, 21)
        Me.cbxValueField.TabIndex = 1
        Me.ToolTip.SetToolTip(Me.cbxValueField, "Specify the value or class field for the base dataset")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Base dataset:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSaveAsTable)
        Me.GroupBox1.Controls.Add(Me.btnCompileFromAttributeTable)
        Me.GroupBox1.Controls.Add(Me.btnLoadFromLookupTable)
        Me.GroupBox1.Controls.Add(Me.lstLandCoverClasses)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(10, 118)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 178)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Fields"
        '
        'btnSaveAsTable
        '
        Me.btnSaveAsTable.Location = New System.Drawing.Point(340, 148)
        Me.btnSaveAsTable.Name = "btnSaveAsTable"
        Me.btnSaveAsTable.Size = New System.Drawing.Size(110, 23)
        Me.btnSaveAsTable.TabIndex = 3
        Me.btnSaveAsTable.Text = "Save as Table..."
        Me.ToolTip.SetToolTip(Me.btnSaveAsTable, "Save the values (classes) to a file")
        Me.btnSaveAsTable.UseVisualStyleBackColor = True
        '
        'btnCompileFromAttributeTable
        '
        Me.btnCompileFromAttributeTable.Location = New System.Drawing.Point(340, 53)
        Me.btnCompileFromAttributeTable.Name = "btnCompileFromAttributeTable"
        Me.btnCompileFromAttributeTable.Size = New System.Drawing.Size(110, 23)
        Me.btnCompileFromAttributeTable.TabIndex = 2
        Me.btnCompileFromAttributeTable.Text = "Attribute Table..."
        Me.ToolTip.SetToolTip(Me.btnCompileFromAttributeTable, "Compile a list of values (classes) from the attribute " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "table of an existing map layer")
        Me.btnCompileFromAttributeTable.UseVisualStyleBackColor = True
        '
        'btnLoadFromLookupTable
        '
        Me.btnLoadFromLookupTable.Location = New System.Drawing.Point(340, 24)
        Me.btnLoadFromLookupTable.Name = "btnLoadFromLookupTable"
        Me.btnLoadFromLookupTable.Size = New System.Drawing.Size(110, 23)
        Me.btnLoadFromLookupTable.TabIndex = 1
        Me.btnLoadFromLookupTable.Text = "Lookup Table..."
        Me.ToolTip.SetToolTip(Me.btnLoadFromLookupTable, "Load values (classes) from a lookup table")
        Me.btnLoadFromLookupTable.UseVisualStyleBackColor = True
        '
        'lstLandCoverClasses
        '
        Me.lstLandCoverClasses.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLandCoverClasses.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lstLandCoverClasses.FullRowSelect = True
        Me.lstLandCoverClasses.Location = New System.Drawing.Point(17, 24)
        Me.lstLandCoverClasses.MultiSelect = False
        Me.lstLandCoverClasses.Name = "lstLandCoverClasses"
        Me.lstLandCoverClasses.Size = New System.Drawing.Size(317, 147)
        Me.lstLandCoverClasses.TabIndex = 0
        Me.ToolTip.SetToolTip(Me.lstLandCoverClasses, "List of land cover classes.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Double click a class to edit its description.")
        Me.lstLandCoverClasses.UseCompatibleStateImageBehavior = False
        Me.lstLandCoverClasses.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Value"
        Me.ColumnHeader1.Width = 75
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Description"
        Me.ColumnHeader2.Width = 208
        '
        'errorProvider
        '
        Me.errorProvider.ContainerControl = Me
        '
        'PatchClasses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LandCoverBox)
        Me.Name = "PatchClasses"
        Me.Size = New System.Drawing.Size(480, 310)
        Me.LandCoverBox.ResumeLayout(False)
        Me.LandCoverBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LandCoverBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxValueField As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLandCoverDataset As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstLandCoverClasses As System.Windows.Forms.ListView
    Friend WithEvents btnSaveAsTable As System.Windows.Forms.Button
    Friend WithEvents btnCompileFromAttributeTable As System.Windows.Forms.Button
    Friend WithEvents btnLoadFromLookupTable As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbxNameField As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents errorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents btnGenerateValues As System.Windows.Forms.Button
End Class
