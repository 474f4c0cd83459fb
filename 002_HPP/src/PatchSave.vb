' Wizard page that collects where the habitat patch output is saved and which extras go with it: a
' KML file, a PDF report and adding the patch to the map. tryForward loads saved settings into the
' controls the first time it runs and ties the KML option to the ArcGIS version. checkUserInputs
' validates the entries, and the read-only properties hand the values back, with Nothing standing
' for a blank or switched-off output. Browse buttons and clicks in the path boxes open save
' dialogs, and a separate button creates an empty file geodatabase.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports System.IO

Public Class PatchSave
    Inherits System.Windows.Forms.UserControl
    Implements WizardPage

    ''' <summary>
    ''' Set after the first tryForward, so settings are copied into the controls only once and later
    ''' visits keep the user's edits.
    ''' </summary>
    Private _initialized As Boolean = False
    ''' <summary>
    ''' Wizard whose settings seed the controls in tryForward; set in the constructor.
    ''' </summary>
    Private _wizard As HabitatClassificationWizard = Nothing
    ''' <summary>
    ''' Takes the text after the last backslash, e.g. "C:\data\patches.shp" gives "patches.shp".
    ''' With no backslash LastIndexOf returns -1, so the whole text is returned. Blank text gives
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property patchName() As String
        Get
            If txtPatchFile.Text Is Nothing OrElse txtPatchFile.Text.Trim.Length = 0 Then
                Return Nothing
            Else
                Return txtPatchFile.Text.Substring(txtPatchFile.Text.LastIndexOf("\") + 1)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Full path as typed, untrimmed; Nothing when blank or whitespace.
    ''' </summary>
    Public ReadOnly Property patchFile() As String
        Get
            If txtPatchFile.Text Is Nothing OrElse txtPatchFile.Text.Trim.Length = 0 Then
                Return Nothing
            Else
                Return txtPatchFile.Text
            End If
        End Get
    End Property
    ''' <summary>
    ''' Both flags count: tryForward disables the box for ArcGIS below 9.3, and a disabled box reads
    ''' as off even if it is still checked.
    ''' </summary>
    Public ReadOnly Property generateKml() As Boolean
        Get
            Return chkGenerateKml.Enabled AndAlso chkGenerateKml.Checked
        End Get
    End Property
    Public ReadOnly Property kmlFile() As String
        Get
            ' Gives Nothing when KML is off (unchecked or disabled) or the path is blank, so callers
            ' can test for Nothing instead of checking the box.
            If generateKml AndAlso txtKmlFile.Text.Trim.Length > 0 Then
                Return txtKmlFile.Text.Trim
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Unlike generateKml, only the Checked state counts.
    ''' </summary>
    Public ReadOnly Property generateReport() As Boolean
        Get
            Return chkGenerateReport.Checked
        End Get
    End Property
    ''' <summary>
    ''' Trimmed path, or Nothing when the report is off or the path is blank.
    ''' </summary>
    Public ReadOnly Property reportFile() As String
        Get
            If chkGenerateReport.Checked AndAlso txtReportFile.Text.Trim.Length > 0 Then
                Return txtReportFile.Text.Trim
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property addPatchToMap() As Boolean
        Get
            Return chkAddToMap.Checked
        End Get
    End Property
    Public Sub New(ByVal wizard As HabitatClassificationWizard)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _wizard = wizard
    End Sub

    Private Sub btnPickPatchFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickPatchFile.Click
        ' A Nothing or blank result from the browser leaves the current text unchanged.
        Dim strFileName As String = MapUtil.BrowseForOutputName(esriDatasetType.esriDTFeatureClass, Me.ParentForm.Handle)
        If Not strFileName Is Nothing AndAlso strFileName.Trim.Length > 0 Then
            txtPatchFile.Text = strFileName.Trim
        End If
    End Sub

    Public Function checkUserInputs() As Boolean Implements WizardPage.checkUserInputs
        ' Clears marks from an earlier attempt so only the current failure shows; checks stop at
        ' the first one that fails. File.Exists is false for a directory, so the second test only
        ' catches an existing plain file at that path.
        ErrorProvider.Clear()
        If txtPatchFile.Text Is Nothing OrElse txtPatchFile.Text.Trim.Length = 0 Then
            'do a check for null input for Feature File
            ErrorProvider.SetError(txtPatchFile, "Please specify the path/name of the patch file.")
            Return False
        ElseIf System.IO.File.Exists(txtPatchFile.Text) Then
            'do a check for file existance in Feature File
            ErrorProvider.SetError(txtPatchFile, "Feature file already exists.  Please select another name or location.")
            Return False
        ElseIf generateKml AndAlso txtKmlFile.Text.Trim.Length = 0 Then
            'do a check for null input for KML File
            ErrorProvider.SetError(txtKmlFile, "Please specify the path/name for the generated KML file.")
            Return False
        End If
        Return True
    End Function

    Public Sub tryForward() Implements WizardPage.tryForward
        If Not _initialized Then
            ' Setting the Checked values raises the CheckedChanged handlers, which enable or
            ' disable the matching path boxes and buttons.
            If Not _wizard.settings Is Nothing Then
                chkAddToMap.Checked = _wizard.settings.addPatchToMap
                chkGenerateKml.Checked = _wizard.settings.generateKml
                txtKmlFile.Text = _wizard.settings.kmlFile
                chkGenerateReport.Checked = _wizard.settings.generateReport
                txtReportFile.Text = _wizard.settings.reportFile
            End If
            Dim strArcGISVer As String = MapUtil.getArcGISVersion
            ' The version is compared as a number, so "10.0" ranks above "9.3".
            If Val(strArcGISVer) < 9.3 AndAlso chkGenerateKml.Checked Then
                ' Unchecks before the box is disabled, so a saved KML choice does not stay set on
                ' an older version; Val("9.2") gives 9.2, which is below 9.3.
                chkGenerateKml.Checked = False
            End If
            chkGenerateKml.Enabled = Val(strArcGISVer) >= 9.3
            _initialized = True
        End If
    End Sub

    Private Sub btnCreateFileGeodb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateFileGeodb.Click
        Dim oDlg As New SaveFileDialog
        With oDlg
            .InitialDirectory = System.IO.Directory.GetCurrentDirectory
            ' The overwrite prompt is off because an existing name is rejected below with its own
            ' message.
            .OverwritePrompt = False
            .Filter = "File Geodatabase (*.gdb)|*.gdb"
            .FileName = "My.gdb"
        End With
        If oDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' A .gdb is a folder, so both Directory and File are tested. The chosen name is
                ' split into parent folder and geodatabase name for Create. The new geodatabase is
                ' not written into the patch path box.
                If Not Directory.Exists(oDlg.FileName) AndAlso Not File.Exists(oDlg.FileName) Then
                    Dim namePath As String = Path.GetDirectoryName(oDlg.FileName)
                    Dim nameCore As String = Path.GetFileName(oDlg.FileName)
                    Dim workspaceFactory As IWorkspaceFactory
                    workspaceFactory = New FileGDBWorkspaceFactory
                    Dim workspaceName As IWorkspaceName
                    workspaceName = workspaceFactory.Create(namePath, nameCore, Nothing, 0)
                Else
                    MsgBox("Directory or file exists: " + oDlg.FileName, MsgBoxStyle.Exclamation, "Error")
                End If
            Catch ex As System.Exception
                ' Creation errors are reported through AppUtil instead of escaping the click
                ' handler.
                AppUtil.reportException(ex, "An error occurred while creating file geodatabase.", Nothing, Nothing, Nothing)
            End Try
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' In a non-modal parent form, Tab is handled here and moves focus forward through the
        ' page's controls. In a modal form the default key handling is left in place.
        If Not Me.ParentForm.Modal AndAlso e.KeyCode.Equals(Keys.Tab) Then
            e.Handled = True
            Me.ProcessTabKey(True)
        End If
    End Sub

    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            ' Focus rectangles are always drawn when the parent form is not modal.
            If Me.ParentForm.Modal Then
                Return MyBase.ShowFocusCues
            Else
                Return True
            End If
        End Get
    End Property

    Private Sub txtPatchFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPatchFile.Click
        ' Clicking the path box opens the same browser as the button; the handler ignores its
        ' arguments, so Nothing is passed.
        btnPickPatchFile_Click(Nothing, Nothing)
    End Sub

    Private Sub chkGenerateKml_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateKml.CheckedChanged
        ' Turning the box on undoes itself when three things hold: the version string sorts after
        ' "9.3" as text, and the 3D Analyst extension cannot be enabled. Unchecking raises this
        ' handler again, which then only updates the controls below.
        If chkGenerateKml.Checked AndAlso String.Compare(MapUtil.getArcGISVersion, "9.3") = 1 AndAlso Not MapUtil.CheckAndEnableExtension("esri3DAnalystUI.DDDEnvironment") Then
            MsgBox("3D Analyst extension is required for ArcGIS 9.2 to generate KML files.", MsgBoxStyle.Exclamation)
            chkGenerateKml.Checked = False
        End If
        ' The path box and browse button follow the final checked state.
        txtKmlFile.Enabled = chkGenerateKml.Checked
        btnBrowseKmlFile.Enabled = chkGenerateKml.Checked
    End Sub

    Private Sub txtKmlFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKmlFile.Click
        btnBrowseKmlFile_Click(Nothing, Nothing)
    End Sub

    Private Sub btnBrowseKmlFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseKmlFile.Click
        ' Opens only while KML is on; a chosen name replaces the path, and cancelling keeps it.
        If chkGenerateKml.Checked Then
            Dim oDlg As New SaveFileDialog
            With oDlg
                ' Only .kmz names are offered.
                .Filter = "Keyhole Markup Language (KML)|*.kmz"
                .InitialDirectory = IO.Directory.GetCurrentDirectory
            End With
            If oDlg.ShowDialog(Me) = DialogResult.OK Then
                txtKmlFile.Text = oDlg.FileName
            End If
        End If
    End Sub

    Private Sub chkGenerateReport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateReport.CheckedChanged
        ' Same pattern as KML, without the version or extension checks.
        txtReportFile.Enabled = chkGenerateReport.Checked
        btnBrowseReportFile.Enabled = chkGenerateReport.Checked
    End Sub

    Private Sub btnBrowseReportFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseReportFile.Click
        ' As with KML, the dialog opens only while the report is on; cancelling keeps the current
        ' path.
        If chkGenerateReport.Checked Then
            Dim oDlg As New SaveFileDialog
            With oDlg
                .Filter = "Adobe PDF Files (*.pdf)|*.pdf"
                .InitialDirectory = IO.Directory.GetCurrentDirectory
            End With
            If oDlg.ShowDialog(Me) = DialogResult.OK Then
                txtReportFile.Text = oDlg.FileName
            End If
        End If
    End Sub

    Private Sub txtReportFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReportFile.Click
        ' Clicking the report path box opens the report browser.
        btnBrowseReportFile_Click(Nothing, Nothing)
    End Sub

End Class
