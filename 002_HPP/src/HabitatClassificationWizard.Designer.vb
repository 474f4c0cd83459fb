<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HabitatClassificationWizard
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
        Me.pnlPages = New System.Windows.Forms.Panel
        Me.pnlWelcome = New System.Windows.Forms.Panel
        Me.btnBrowseSettingsFile = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.lstSettingsFiles = New System.Windows.Forms.ListView
        Me.ColumnHeaderPrjName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderFile = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderDate = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderRuntime = New System.Windows.Forms.ColumnHeader
        Me.optNew = New System.Windows.Forms.RadioButton
        Me.optExisting = New System.Windows.Forms.RadioButton
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkShowTooltips = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.labelDesc = New System.Windows.Forms.Label
        Me.labelTitle = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlPages.SuspendLayout()
        Me.pnlWelcome.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPages
        '
        Me.pnlPages.Controls.Add(Me.pnlWelcome)
        Me.pnlPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPages.Location = New System.Drawing.Point(0, 63)
        Me.pnlPages.Name = "pnlPages"
        Me.pnlPages.Size = New System.Drawing.Size(487, 312)
        Me.pnlPages.TabIndex = 0
        '
        'pnlWelcome
        '
        Me.pnlWelcome.Controls.Add(Me.btnBrowseSettingsFile)
        Me.pnlWelcome.Controls.Add(Me.Label3)
        Me.pnlWelcome.Controls.Add(Me.lstSettingsFiles)
        Me.pnlWelcome.Controls.Add(Me.optNew)
        Me.pnlWelcome.Controls.Add(Me.optExisting)
        Me.pnlWelcome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWelcome.Location = New System.Drawing.Point(0, 0)
        Me.pnlWelcome.Name = "pnlWelcome"
        Me.pnlWelcome.Size = New System.Drawing.Size(487, 312)
        Me.pnlWelcome.TabIndex = 0
        '
        'btnBrowseSettingsFile
        '
        Me.btnBrowseSettingsFile.Location = New System.Drawing.Point(448, 98)
        Me.btnBrowseSettingsFile.Name = "btnBrowseSettingsFile"
        Me.btnBrowseSettingsFile.Size = New System.Drawing.Size(26, 23)
        Me.btnBrowseSettingsFile.TabIndex = 3
        Me.btnBrowseSettingsFile.Text = "..."
        Me.ToolTip.SetToolTip(Me.btnBrowseSettingsFile, "Browse for a habitat classification settings file saved elsewhere.")
        Me.btnBrowseSettingsFile.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(440, 52)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "In this module you classify a land cover dataset into habitat patches." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "The settings of each classification are saved, so that you can start from them again." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "How would you like to proceed?"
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
        Me.lstSettingsFiles.TabIndex = 4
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
        'ColumnHeaderRuntime
        '
        Me.ColumnHeaderRuntime.Text = "Runtime"
        '
        'optNew
        '
        Me.optNew.AutoSize = True
        Me.optNew.Checked = True
        Me.optNew.Location = New System.Drawing.Point(11, 78)
        Me.optNew.Name = "optNew"
        Me.optNew.Size = New System.Drawing.Size(150, 17)
        Me.optNew.TabIndex = 1
        Me.optNew.TabStop = True
        Me.optNew.Text = "Perform a new classification"
        Me.optNew.UseVisualStyleBackColor = True
        '
        'optExisting
        '
        Me.optExisting.AutoSize = True
        Me.optExisting.Location = New System.Drawing.Point(11, 101)
        Me.optExisting.Name = "optExisting"
        Me.optExisting.Size = New System.Drawing.Size(240, 17)
        Me.optExisting.TabIndex = 2
        Me.optExisting.Text = "Import settings from a previous classification  "
        Me.optExisting.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(400, 17)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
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
        Me.Panel1.Location = New System.Drawing.Point(0, 375)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(487, 52)
        Me.Panel1.TabIndex = 1
        '
        'chkShowTooltips
        '
        Me.chkShowTooltips.AutoSize = True
        Me.chkShowTooltips.Checked = True
        Me.chkShowTooltips.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTooltips.Location = New System.Drawing.Point(100, 21)
        Me.chkShowTooltips.Name = "chkShowTooltips"
        Me.chkShowTooltips.Size = New System.Drawing.Size(90, 17)
        Me.chkShowTooltips.TabIndex = 8
        Me.chkShowTooltips.Text = "Show tooltips"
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
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.labelDesc)
        Me.Panel2.Controls.Add(Me.labelTitle)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(487, 63)
        Me.Panel2.TabIndex = 2
        '
        'labelDesc
        '
        Me.labelDesc.BackColor = System.Drawing.Color.Transparent
        Me.labelDesc.Location = New System.Drawing.Point(27, 29)
        Me.labelDesc.Name = "labelDesc"
        Me.labelDesc.Size = New System.Drawing.Size(440, 32)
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
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'HabitatClassificationWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(487, 427)
        Me.Controls.Add(Me.pnlPages)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "HabitatClassificationWizard"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Habitat Priority Planner - Habitat Classification"
        Me.pnlPages.ResumeLayout(False)
        Me.pnlWelcome.ResumeLayout(False)
        Me.pnlWelcome.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPages As System.Windows.Forms.Panel
    Friend WithEvents pnlWelcome As System.Windows.Forms.Panel
    Friend WithEvents btnBrowseSettingsFile As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lstSettingsFiles As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderPrjName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderRuntime As System.Windows.Forms.ColumnHeader
    Friend WithEvents optNew As System.Windows.Forms.RadioButton
    Friend WithEvents optExisting As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkShowTooltips As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents labelDesc As System.Windows.Forms.Label
    Friend WithEvents labelTitle As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
