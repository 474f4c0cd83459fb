<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomAnalysisForm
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
        Me.components = New System.ComponentModel.Container()
        Me.lblAnalysisType = New System.Windows.Forms.Label()
        Me.cboAnalysisType = New System.Windows.Forms.ComboBox()
        Me.lblAnalysisLayer = New System.Windows.Forms.Label()
        Me.cboAnalysisLayer = New System.Windows.Forms.ComboBox()
        Me.chkUseSelected = New System.Windows.Forms.CheckBox()
        Me.lblFieldName = New System.Windows.Forms.Label()
        Me.txtFieldName = New System.Windows.Forms.TextBox()
        Me.lblFieldAlias = New System.Windows.Forms.Label()
        Me.txtFieldAlias = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lblAnalysisType
        '
        Me.lblAnalysisType.AutoSize = True
        Me.lblAnalysisType.Location = New System.Drawing.Point(12, 15)
        Me.lblAnalysisType.Name = "lblAnalysisType"
        Me.lblAnalysisType.Size = New System.Drawing.Size(74, 13)
        Me.lblAnalysisType.TabIndex = 0
        Me.lblAnalysisType.Text = "Analysis type:"
        '
        'cboAnalysisType
        '
        Me.cboAnalysisType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnalysisType.FormattingEnabled = True
        Me.cboAnalysisType.Items.AddRange(New Object() {"Count", "Distance To", "Presence/Absence", "Linear Distance Within", "Polygon Overlay"})
        Me.cboAnalysisType.Location = New System.Drawing.Point(110, 12)
        Me.cboAnalysisType.Name = "cboAnalysisType"
        Me.cboAnalysisType.Size = New System.Drawing.Size(250, 21)
        Me.cboAnalysisType.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cboAnalysisType, "Count: features of the layer lying wholly inside each habitat" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Distance To: distance from each habitat to the nearest feature" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Presence/Absence: whether any feature intersects each habitat" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Linear Distance Within: length of lines inside each habitat" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Polygon Overlay: area and percentage of each habitat covered by polygons")
        '
        'lblAnalysisLayer
        '
        Me.lblAnalysisLayer.AutoSize = True
        Me.lblAnalysisLayer.Location = New System.Drawing.Point(12, 45)
        Me.lblAnalysisLayer.Name = "lblAnalysisLayer"
        Me.lblAnalysisLayer.Size = New System.Drawing.Size(77, 13)
        Me.lblAnalysisLayer.TabIndex = 2
        Me.lblAnalysisLayer.Text = "Analysis layer:"
        '
        'cboAnalysisLayer
        '
        Me.cboAnalysisLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAnalysisLayer.FormattingEnabled = True
        Me.cboAnalysisLayer.Location = New System.Drawing.Point(110, 42)
        Me.cboAnalysisLayer.Name = "cboAnalysisLayer"
        Me.cboAnalysisLayer.Size = New System.Drawing.Size(250, 21)
        Me.cboAnalysisLayer.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboAnalysisLayer, "Feature layer of the map that the analysis measures against")
        '
        'chkUseSelected
        '
        Me.chkUseSelected.AutoSize = True
        Me.chkUseSelected.Enabled = False
        Me.chkUseSelected.Location = New System.Drawing.Point(110, 70)
        Me.chkUseSelected.Name = "chkUseSelected"
        Me.chkUseSelected.Size = New System.Drawing.Size(155, 17)
        Me.chkUseSelected.TabIndex = 4
        Me.chkUseSelected.Text = "Use selected features only"
        Me.chkUseSelected.UseVisualStyleBackColor = True
        '
        'lblFieldName
        '
        Me.lblFieldName.AutoSize = True
        Me.lblFieldName.Location = New System.Drawing.Point(12, 101)
        Me.lblFieldName.Name = "lblFieldName"
        Me.lblFieldName.Size = New System.Drawing.Size(61, 13)
        Me.lblFieldName.TabIndex = 5
        Me.lblFieldName.Text = "Field name:"
        '
        'txtFieldName
        '
        Me.txtFieldName.Location = New System.Drawing.Point(110, 98)
        Me.txtFieldName.MaxLength = 64
        Me.txtFieldName.Name = "txtFieldName"
        Me.txtFieldName.Size = New System.Drawing.Size(250, 20)
        Me.txtFieldName.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.txtFieldName, "Habitat field that receives the result: a letter followed by letters, digits and underscores")
        '
        'lblFieldAlias
        '
        Me.lblFieldAlias.AutoSize = True
        Me.lblFieldAlias.Location = New System.Drawing.Point(12, 131)
        Me.lblFieldAlias.Name = "lblFieldAlias"
        Me.lblFieldAlias.Size = New System.Drawing.Size(56, 13)
        Me.lblFieldAlias.TabIndex = 7
        Me.lblFieldAlias.Text = "Field alias:"
        '
        'txtFieldAlias
        '
        Me.txtFieldAlias.Location = New System.Drawing.Point(110, 128)
        Me.txtFieldAlias.Name = "txtFieldAlias"
        Me.txtFieldAlias.Size = New System.Drawing.Size(250, 20)
        Me.txtFieldAlias.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.txtFieldAlias, "Alias of the field; it starts with HPP_ so that the field is known as a habitat analysis field")
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(204, 164)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(285, 164)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'CustomAnalysisForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(374, 199)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtFieldAlias)
        Me.Controls.Add(Me.lblFieldAlias)
        Me.Controls.Add(Me.txtFieldName)
        Me.Controls.Add(Me.lblFieldName)
        Me.Controls.Add(Me.chkUseSelected)
        Me.Controls.Add(Me.cboAnalysisLayer)
        Me.Controls.Add(Me.lblAnalysisLayer)
        Me.Controls.Add(Me.cboAnalysisType)
        Me.Controls.Add(Me.lblAnalysisType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomAnalysisForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom Analysis"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAnalysisType As System.Windows.Forms.Label
    Friend WithEvents cboAnalysisType As System.Windows.Forms.ComboBox
    Friend WithEvents lblAnalysisLayer As System.Windows.Forms.Label
    Friend WithEvents cboAnalysisLayer As System.Windows.Forms.ComboBox
    Friend WithEvents chkUseSelected As System.Windows.Forms.CheckBox
    Friend WithEvents lblFieldName As System.Windows.Forms.Label
    Friend WithEvents txtFieldName As System.Windows.Forms.TextBox
    Friend WithEvents lblFieldAlias As System.Windows.Forms.Label
    Friend WithEvents txtFieldAlias As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
