<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatchClassification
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatchClassification))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.panelClassification = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optGrouped = New System.Windows.Forms.RadioButton()
        Me.optUnique = New System.Windows.Forms.RadioButton()
        Me.optSimple = New System.Windows.Forms.RadioButton()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.panelClassification)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 57)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(455, 239)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Values"
        '
        'panelClassification
        '
        Me.panelClassification.Location = New System.Drawing.Point(6, 18)
        Me.panelClassification.Name = "panelClassification"
        Me.panelClassification.Size = New System.Drawing.Size(443, 217)
        Me.panelClassification.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optGrouped)
        Me.GroupBox1.Controls.Add(Me.optUnique)
        Me.GroupBox1.Controls.Add(Me.optSimple)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(455, 41)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Classification Type"
        '
        'optGrouped
        '
        Me.optGrouped.AutoSize = True
        Me.optGrouped.Location = New System.Drawing.Point(227, 17)
        Me.optGrouped.Name = "optGrouped"
        Me.optGrouped.Size = New System.Drawing.Size(66, 17)
        Me.optGrouped.TabIndex = 2
        Me.optGrouped.Text = "Grouped"
        Me.ToolTip.SetToolTip(Me.optGrouped, resources.GetString("optGrouped.ToolTip"))
        Me.optGrouped.UseVisualStyleBackColor = True
        '
        'optUnique
        '
        Me.optUnique.AutoSize = True
        Me.optUnique.Location = New System.Drawing.Point(119, 17)
        Me.optUnique.Name = "optUnique"
        Me.optUnique.Size = New System.Drawing.Size(59, 17)
        Me.optUnique.TabIndex = 1
        Me.optUnique.Text = "Unique"
        Me.ToolTip.SetToolTip(Me.optUnique, "The unique classification uses all selected values (classes) as " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "unique habi" & _
                "tats.  This classification maintains each class's " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "original description and value")
        Me.optUnique.UseVisualStyleBackColor = True
        '
        'optSimple
        '
        Me.optSimple.AutoSize = True
        Me.optSimple.Location = New System.Drawing.Point(15, 17)
        Me.optSimple.Name = "optSimple"
        Me.optSimple.Size = New System.Drawing.Size(56, 17)
        Me.optSimple.TabIndex = 0
        Me.optSimple.Text = "Simple"
        Me.ToolTip.SetToolTip(Me.optSimple, "The simple classification changes all selected values " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(classes) to a new, single" & _
                " class called ""habitat"".")
        Me.optSimple.UseVisualStyleBackColor = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.ErrorProvider.ContainerControl = Me
        '
        'ToolTip
        '
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Habitat Priority Planner"
        '
        'PatchClassification
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "PatchClassification"
        Me.Size = New System.Drawing.Size(480, 310)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents panelClassification As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optGrouped As System.Windows.Forms.RadioButton
    Friend WithEvents optUnique As System.Windows.Forms.RadioButton
    Friend WithEvents optSimple As System.Windows.Forms.RadioButton
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

End Class
