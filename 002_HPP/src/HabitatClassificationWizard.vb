Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The habitat classification wizard: a welcome step that picks saved settings (or none), then the
''' pages PatchDataset, PatchClasses, PatchClassification, PatchScenarios and PatchSave. Finish runs
''' the classification and saves its settings under "Patch Settings".
''' </summary>
Public Class HabitatClassificationWizard

    ''' <summary>
    ''' One serializer is shared by every instance for saving, for loading and for the error dump,
    ''' because building an XmlSerializer is costly.
    ''' </summary>
    Private Shared _xmlSerializer As New XmlSerializer(GetType(HabitatClassificationSettings))

    Public _pApp As IApplication
    ''' <summary>
    ''' The focus map is taken once, when the wizard is constructed.
    ''' </summary>
    Public map As IMap
    ''' <summary>The settings chosen on the welcome step, or Nothing for a new classification.</summary>
    Public settings As HabitatClassificationSettings
    ''' <summary>
    ''' Each page receives the wizard in its constructor and is replaced by a new instance whenever
    ''' createPages runs again.
    ''' </summary>
    Public datasetPage As PatchDataset
    Public classesPage As PatchClasses
    Public classificationPage As PatchClassification
    Public scenariosPage As PatchScenarios
    Public savePage As PatchSave

    ''' <summary>The welcome panel at index 0, then the five pages in order.</summary>
    Private _pages() As Control
    Private _current As Integer
    ''' <summary>
    ''' True once any step after the welcome step has been shown since the pages were last made;
    ''' checkWelcome rebuilds the pages only when this is set.
    ''' </summary>
    Private _pagesEntered As Boolean
    ''' <summary>The settings file the current pages were made for (Nothing: new classification).</summary>
    Private _pagesSettingsFile As String
    ''' <summary>
    ''' These arrays are indexed like _pages (0 is the welcome step, then the five pages), and
    ''' showPage and cmdHelp index them by _current, so their lengths must match _pages.
    ''' </summary>
    Private _pageTitles() As String = {"Welcome to the Habitat Classification module", "Land cover dataset", _
        "Land cover classes", "Classification scheme", "Land use change scenarios (optional)", "Outputs"}
    Private _pageDescs() As String = {"This module will guide you through the habitat classification process.", _
        "Select the land cover dataset, the analysis extent and the minimal patch size.", _
        "Select the value and name fields of the land cover classes and review their names.", _
        "Choose the land cover classes that make up habitat and how they are grouped.", _
        "Areas of map layers that change to another land cover class before the classification.", _
        "Define the output habitat patch layer, the KML file and the report."}
    Private _pageHelps() As String = {"index.html#classification", "index.html#classification", "index.html#classification", _
        "index.html#classification", "index.html#classification", "index.html#classification"}

    ''' <summary>
    ''' The order matters: createPages needs the controls from InitializeComponent, and showPage
    ''' needs _pages to exist.
    ''' </summary>
    Public Sub New(ByVal app As IApplication)
        InitializeComponent()
        _pApp = app
        map = CType(app.Document, IMxDocument).FocusMap
        createPages()
        listClassificationSettings()
        showPage(0)
    End Sub

    ''' <summary>Builds new settings from the pages on every call.</summary>
    Public ReadOnly Property classificationSettings() As HabitatClassificationSettings
        Get
            ' Each read produces a new instance with a fresh timestamp and a fresh unique file
            ' name, so tryClassify reads the property once and uses that one instance both to
            ' classify and to save.
            Dim result As New HabitatClassificationSettings()
            With result
                .landCoverDataset = datasetPage.landCoverDataset
                .landCoverFile = datasetPage.landCoverFile
                ' When the dataset page gives no file, the file is looked up from the map layer
                ' with that name.
                If .landCoverFile Is Nothing Then .landCoverFile = MapUtil.getLayerFileName(datasetPage.landCoverDataset, _pApp)
                .analysisExtent = datasetPage.analysisExtent
                .extentMapLayerName = datasetPage.extentMapLayerName
                .extentMapLayerFile = MapUtil.getLayerFileName(datasetPage.extentMapLayerName, _pApp)
                .extentMapLayerUseSelected = datasetPage.extentMapLayerUseSelected
                .limitPatchSize = datasetPage.limitPatchSize
                .minimalPatchSize = datasetPage.minimalPatchSize
                .patchSizeUnits = datasetPage.patchSizeUnit
                .landCoverValueField = classesPage.landCoverValueField
                .landCoverNameField = classesPage.landCoverNameField
                .classificationType = classificationPage.classificationType
                .landCoverClasses = classificationPage.landCoverClasses
                .landUseScenarios = scenariosPage.landUseScenarios
                .outputPatchName = savePage.patchName
                .outputPatchFile = savePage.patchFile
                .addPatchToMap = savePage.addPatchToMap
                .generateKml = savePage.generateKml
                .kmlFile = savePage.kmlFile
                .generateReport = savePage.generateReport
                .reportFile = savePage.reportFile
                .dateCreated = Format(Date.Now, "yyyy-MM-dd HH:mm")
                Dim settingsFolder As String = AppUtil.getAppDocumentPath("Patch Settings")
                ' The name is unique at the moment of reading. For example, with outputPatchName
                ' "Patches" and Patches.xml already present, the result is Patches_1.xml; the file
                ' is written only after classification succeeds.
                .settingsFile = settingsFolder & "\" & AppUtil.getUniqueFileName(settingsFolder, .outputPatchName, ".xml")
            End With
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Makes the five pages afresh (dropping any earlier ones and their map handlers), so that they
    ''' restore from the current settings when first entered.
    ''' </summary>
    Private Sub createPages()
        ' datasetPage is Nothing only on the first call. On later calls the old pages leave the
        ' panel and are disposed; the loop starts at 1 so the welcome panel, which belongs to the
        ' form, is kept.
        If datasetPage IsNot Nothing Then
            ' The handlers come off before disposal so the discarded pages stop receiving map
            ' events.
            removeMapHandlers()
            For i As Integer = 1 To _pages.Length - 1
                pnlPages.Controls.Remove(_pages(i))
                _pages(i).Dispose()
            Next
        End If
        datasetPage = New PatchDataset(Me)
        classesPage = New PatchClasses(Me)
        classificationPage = New PatchClassification(Me)
        scenariosPage = New PatchScenarios(Me)
        savePage = New PatchSave(Me)
        ' The order in this array sets the order of the wizard's steps.
        _pages = New Control() {pnlWelcome, datasetPage, classesPage, classificationPage, scenariosPage, savePage}
        For i As Integer = 1 To _pages.Length - 1
            _pages(i).Dock = DockStyle.Fill
            _pages(i).Visible = False
            pnlPages.Controls.Add(_pages(i))
        Next
        _pagesEntered = False
        ' The tooltip delay is applied again so that the new pages' ToolTips follow the checkbox.
        chkShowTooltips_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub removeMapHandlers()
        datasetPage.removeMapHandlers()
        scenariosPage.removeMapHandlers()
    End Sub

    ''' <summary>
    ''' Only the indexed step is visible. Reaching any page marks the pages as entered, and the last
    ''' step turns Next into Finish.
    ''' </summary>
    Private Sub showPage(ByVal index As Integer)
        _current = index
        For i As Integer = 0 To _pages.Length - 1
            _pages(i).Visible = (i = index)
        Next
        If index > 0 Then _pagesEntered = True
        labelTitle.Text = _pageTitles(index)
        labelDesc.Text = _pageDescs(index)
        cmdBack.Enabled = index > 0
        If index = _pages.Length - 1 Then cmdNext.Text = "Finish" Else cmdNext.Text = "Next >"
    End Sub

    ''' <summary>
    ''' The welcome step is checked here and each other step by its own page. An exception is
    ''' reported and counts as invalid input, so the step does not advance.
    ''' </summary>
    Private Function checkUserInputs() As Boolean
        Try
            If _current = 0 Then Return checkWelcome()
            Return CType(_pages(_current), WizardPage).checkUserInputs()
        Catch ex As Exception
            AppUtil.reportException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads the chosen settings file into settings (Nothing for a new classification). When the
    ''' choice differs from the one the visited pages were made for, the pages are made afresh.
    ''' </summary>
    Private Function checkWelcome() As Boolean
        ErrorProvider.Clear()
        Dim settingsFile As String = Nothing
        Dim loaded As HabitatClassificationSettings = Nothing
        If optExisting.Checked Then
            If lstSettingsFiles.SelectedItems.Count <> 1 Then
                ErrorProvider.SetError(lstSettingsFiles, "Please select a habitat classification settings file.")
                Return False
            End If
            ' SubItems(1) holds the file path, as addSettingsItem fills it. This load reports
            ' errors, so a bad file stops the wizard on the welcome step with a message.
            settingsFile = lstSettingsFiles.SelectedItems(0).SubItems(1).Text
            loaded = loadClassificationSettings(settingsFile, True)
            If loaded Is Nothing Then Return False
        End If
        settings = loaded
        ' For example, after visiting pages made for A.xml, going back and choosing B.xml (or a
        ' new classification) rebuilds the pages, while choosing A.xml again keeps the edits. VB
        ' treats Nothing and "" as equal here.
        If _pagesEntered AndAlso settingsFile <> _pagesSettingsFile Then createPages()
        ' Recorded even when no page was entered, so the next comparison is made against this
        ' choice.
        _pagesSettingsFile = settingsFile
        Return True
    End Function

    ''' <summary>
    ''' Classification runs first and the settings are saved only if it succeeds. The cursor is
    ''' restored on both paths, and DialogResult is set to OK before Close so FormClosing skips its
    ''' confirmation.
    ''' </summary>
    Private Sub tryClassify()
        Dim newSettings As HabitatClassificationSettings = Nothing
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            newSettings = classificationSettings
            AbstractHabitatClassifier.createHabitatPatches(newSettings, _pApp, Me.Handle.ToInt32)
            saveClassificationSettings(newSettings, newSettings.settingsFile)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' If building the settings threw, there is nothing to dump; otherwise the settings'
            ' XML is appended to the error details.
            If newSettings Is Nothing Then
                AppUtil.reportException(ex, "An error occurred during classification.", "HPP Classification Error")
            Else
                Dim writer As New StringWriter()
                _xmlSerializer.Serialize(writer, newSettings)
                AppUtil.reportException(ex, "An error occurred during classification.", "HPP Classification Error", Nothing, writer.ToString)
            End If
        End Try
    End Sub

    Private Shared Sub saveClassificationSettings(ByVal classification As HabitatClassificationSettings, ByVal settingsFile As String)
        ' FileMode.Create overwrites any existing file, and the parameterless UTF8Encoding writes
        ' no byte-order mark.
        Using w As New StreamWriter(New FileStream(settingsFile, FileMode.Create), New System.Text.UTF8Encoding())
            _xmlSerializer.Serialize(w, classification)
        End Using
    End Sub

    ''' <summary>Returns Nothing for a file that does not load, reporting it only when asked to.</summary>
    Private Shared Function loadClassificationSettings(ByVal settingsFile As String, ByVal reportErrors As Boolean) As HabitatClassificationSettings
        Try
            ' The reader refuses DTDs and resolves no external resources; CloseInput makes it
            ' close the StreamReader when the reader is disposed.
            Dim readerSettings As New System.Xml.XmlReaderSettings()
            readerSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            readerSettings.XmlResolver = Nothing
            readerSettings.CloseInput = True
            Using r As System.Xml.XmlReader = System.Xml.XmlReader.Create(New StreamReader(settingsFile), readerSettings)
                Return CType(_xmlSerializer.Deserialize(r), HabitatClassificationSettings)
            End Using
        Catch ex As Exception
            ' Listing passes False, so unreadable files are skipped silently; an explicit choice
            ' passes True, so the user is told.
            If reportErrors Then
                AppUtil.reportException(ex, "The following file does not seem to be a valid Habitat Classification Settings file:" & vbCrLf & _
                                            "    " & settingsFile)
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Every .xml file in the settings folder (created when missing) is offered, and files that do
    ''' not load are left out. A failure while reading the folder is reported and leaves the list
    ''' partial.
    ''' </summary>
    Private Sub listClassificationSettings()
        Try
            For Each settingsFile As String In Directory.GetFiles(AppUtil.getAppDocumentPath("Patch Settings"), "*.xml")
                addSettingsItem(settingsFile, loadClassificationSettings(settingsFile, False))
            Next
        Catch ex As Exception
            AppUtil.reportException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The columns are the output name, the path, the creation date and the processing time.
    ''' Nothing is returned for settings that did not load, so callers check before using the item.
    ''' </summary>
    Private Function addSettingsItem(ByVal settingsFile As String, ByVal loaded As HabitatClassificationSettings) As ListViewItem
        If loaded Is Nothing Then Return Nothing
        Dim item As New ListViewItem(loaded.outputPatchName)
        item.SubItems.Add(settingsFile)
        item.SubItems.Add(loaded.dateCreated)
        item.SubItems.Add(loaded.processingTime)
        lstSettingsFiles.Items.Add(item)
        Return item
    End Function

#Region "Event Handlers"

    ''' <summary>
    ''' The current step is checked first; on the last step, Finish classifies instead of moving on.
    ''' showPage runs before tryForward so _current already names the new page, and a failure while
    ''' preparing it returns to the previous step.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        If Not checkUserInputs() Then Return
        If _current = _pages.Length - 1 Then
            tryClassify()
            Return
        End If
        showPage(_current + 1)
        Try
            CType(_pages(_current), WizardPage).tryForward()
        Catch ex As Exception
            AppUtil.reportException(ex, "An error occurred while preparing the page.", "HPP Classification Error")
            showPage(_current - 1)
        End Try
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        If _current > 0 Then showPage(_current - 1)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        AppUtil.displayHelp(_pageHelps(_current))
    End Sub

    ''' <summary>
    ''' 600000 ms makes the tooltips wait ten minutes, so in effect they never appear; 500 shows
    ''' them after half a second.
    ''' </summary>
    Private Sub chkShowTooltips_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTooltips.CheckedChanged
        ' Also raised by InitializeComponent, before the pages exist.
        If datasetPage Is Nothing Then Return
        Dim delay As Integer = If(chkShowTooltips.Checked, 500, 600000)
        For Each tip As System.Windows.Forms.ToolTip In New System.Windows.Forms.ToolTip() {Me.ToolTip, datasetPage.ToolTip, classesPage.ToolTip, _
                                                                                             classificationPage.ToolTip, scenariosPage.ToolTip, savePage.ToolTip}
            tip.AutomaticDelay = delay
        Next
    End Sub

    ''' <summary>
    ''' Choosing a listed file switches the welcome step to the existing-settings option.
    ''' </summary>
    Private Sub lstSettingsFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSettingsFiles.SelectedIndexChanged
        If lstSettingsFiles.SelectedItems.Count > 0 AndAlso Not optExisting.Checked Then optExisting.Checked = True
    End Sub

    Private Sub btnBrowseSettingsFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseSettingsFile.Click
        Dim dlg As New OpenFileDialog()
        dlg.Filter = "Habitat Classification Settings Files (*.xml)|*.xml"
        dlg.InitialDirectory = Directory.GetCurrentDirectory()
        If dlg.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
        Dim item As ListViewItem = Nothing
        For Each listed As ListViewItem In lstSettingsFiles.Items
            ' Paths are compared exactly, so a file already listed is selected rather than added a
            ' second time.
            If listed.SubItems(1).Text = dlg.FileName Then item = listed
        Next
        ' A file that does not load is reported and is not added to the list.
        If item Is Nothing Then item = addSettingsItem(dlg.FileName, loadClassificationSettings(dlg.FileName, True))
        If item IsNot Nothing Then
            lstSettingsFiles.SelectedItems.Clear()
            item.Selected = True
        End If
    End Sub

    Private Sub HabitatClassificationWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any close without OK (Cancel, the close box) asks for confirmation, and an answer other
        ' than Yes keeps the wizard open.
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            If MsgBox("Are you sure that you would like to quit HPP? " & Chr(13) & Chr(10) & "Previously entered information " & "will not be saved.", MsgBoxStyle.YesNo, "Confirmation") <> MsgBoxResult.Yes Then e.Cancel = True
        End If
    End Sub

    Private Sub HabitatClassificationWizard_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close, so the current pages stop listening to the map.
        removeMapHandlers()
    End Sub

#End Region

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Only when the form is shown modeless, Tab is moved forward through the controls here and
        ' marked as handled.
        If Not Me.Modal AndAlso e.KeyCode.Equals(Keys.Tab) Then
            e.Handled = True
            Me.ProcessTabKey(True)
        End If
    End Sub

    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            ' Focus cues are always shown when the form is modeless.
            If Me.Modal Then
                Return MyBase.ShowFocusCues
            Else
                Return True
            End If
        End Get
    End Property

End Class
