<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LookupTablePicker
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
        Me.lblLookupFile = New System.Windows.Forms.Label()
        Me.txtLookupFile = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lblLayer = New System.Windows.Forms.Label()
        Me.cboLayer = New System.Windows.Forms.ComboBox()
        Me.lblValueField = New System.Windows.Forms.Label()
        Me.cboValueField = New System.Windows.Forms.ComboBox()
        Me.lblNameField = New System.Windows.Forms.Label()
        Me.cboNameField = New System.Windows.Forms.ComboBox()
        Me.lvwValues = New System.Windows.Forms.ListView()
        Me.colValue = New System.Windows.Forms.ColumnHeader()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblLookupFile
        '
        Me.lblLookupFile.AutoSize = True
        Me.lblLookupFile.Location = New System.Drawing.Point(12, 15)
        Me.lblLookupFile.Name = "lblLookupFile"
        Me.lblLookupFile.Size = New System.Drawing.Size(71, 13)
        Me.lblLookupFile.TabIndex = 0
        Me.lblLookupFile.Text = "Lookup table:"
        '
        'txtLookupFile
        '
        Me.txtLookupFile.Location = New System.Drawing.Point(95, 12)
        Me.txtLookupFile.Name = "txtLookupFile"
        Me.txtLookupFile.ReadOnly = True
        Me.txtLookupFile.Size = New System.Drawing.Size(233, 20)
        Me.txtLookupFile.TabIndex = 1
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(334, 10)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'lblLayer
        '
        Me.lblLayer.AutoSize = True
        Me.lblLayer.Location = New System.Drawing.Point(12, 15)
        Me.lblLayer.Name = "lblLayer"
        Me.lblLayer.Size = New System.Drawing.Size(58, 13)
        Me.lblLayer.TabIndex = 3
        Me.lblLayer.Text = "Map layer:"
        '
        'cboLayer
        '
        Me.cboLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLayer.FormattingEnabled = True
        Me.cboLayer.Location = New System.Drawing.Point(95, 12)
        Me.cboLayer.Name = "cboLayer"
        Me.cboLayer.Size = New System.Drawing.Size(314, 21)
        Me.cboLayer.TabIndex = 4
        '
        'lblValueField
        '
        Me.lblValueField.AutoSize = True
        Me.lblValueField.Location = New System.Drawing.Point(12, 45)
        Me.lblValueField.Name = "lblValueField"
        Me.lblValueField.Size = New System.Drawing.Size(62, 13)
        Me.lblValueField.TabIndex = 5
        Me.lblValueField.Text = "Value field:"
        '
        'cboValueField
        '
        Me.cboValueField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboValueField.FormattingEnabled = True
        Me.cboValueField.Location = New System.Drawing.Point(95, 42)
        Me.cboValueField.Name = "cboValueField"
        Me.cboValueField.Size = New System.Drawing.Size(314, 21)
        Me.cboValueField.TabIndex = 6
        '
        'lblNameField
        '
        Me.lblNameField.AutoSize = True
        Me.lblNameField.Location = New System.Drawing.Point(12, 75)
        Me.lblNameField.Name = "lblNameField"
        Me.lblNameField.Size = New System.Drawing.Size(61, 13)
        Me.lblNameField.TabIndex = 7
        Me.lblNameField.Text = "Name field:"
        '
        'cboNameField
        '
        Me.cboNameField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNameField.FormattingEnabled = True
        Me.cboNameField.Location = New System.Drawing.Point(95, 72)
        Me.cboNameField.Name = "cboNameField"
        Me.cboNameField.Size = New System.Drawing.Size(314, 21)
        Me.cboNameField.TabIndex = 8
        '
        'lvwValues
        '
        Me.lvwValues.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colValue, Me.colName})
        Me.lvwValues.FullRowSelect = True
        Me.lvwValues.GridLines = True
        Me.lvwValues.HideSelection = False
        Me.lvwValues.Location = New System.Drawing.Point(15, 105)
        Me.lvwValues.MultiSelect = False
        Me.lvwValues.Name = "lvwValues"
        Me.lvwValues.Size = New System.Drawing.Size(394, 200)
        Me.lvwValues.TabIndex = 9
        Me.lvwValues.UseCompatibleStateImageBehavior = False
        Me.lvwValues.View = System.Windows.Forms.View.Details
        '
        'colValue
        '
        Me.colValue.Text = "Value"
        Me.colValue.Width = 80
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 290
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(12, 318)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(0, 13)
        Me.lblCount.TabIndex = 10
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(253, 313)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(334, 313)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'LookupTablePicker
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(421, 348)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.lvwValues)
        Me.Controls.Add(Me.cboNameField)
        Me.Controls.Add(Me.lblNameField)
        Me.Controls.Add(Me.cboValueField)
        Me.Controls.Add(Me.lblValueField)
        Me.Controls.Add(Me.cboLayer)
        Me.Controls.Add(Me.lblLayer)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtLookupFile)
        Me.Controls.Add(Me.lblLookupFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LookupTablePicker"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lookup Table"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLookupFile As System.Windows.Forms.Label
    Friend WithEvents txtLookupFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblLayer As System.Windows.Forms.Label
    Friend WithEvents cboLayer As System.Windows.Forms.ComboBox
    Friend WithEvents lblValueField As System.Windows.Forms.Label
    Friend WithEvents cboValueField As System.Windows.Forms.ComboBox
    Friend WithEvents lblNameField As System.Windows.Forms.Label
    Friend WithEvents cboNameField As System.Windows.Forms.ComboBox
    Friend WithEvents lvwValues As System.Windows.Forms.ListView
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
