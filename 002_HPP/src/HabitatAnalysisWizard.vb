' Runs a tabbed wizard (Welcome, General, Landscape, Custom, Output) in the ArcGIS desktop
' application. The wizard collects habitat patch analysis options and checks the current tab
' before it moves on. On Finish it passes a HabitatAnalysisSettings snapshot to
' HabitatAnalysis.runHabitatAnalyses. The analysisSettings property links the controls to that
' object: its getter builds a new object from the controls, and its setter pushes a saved object
' back into them, loading any missing layers into the map. Settings are written as XML after a
' successful run and listed on the Welcome tab for reuse. Handlers on the focus map keep the patch
' dropdown current, and the chosen patch layer is cached in _pHabitatLayer for later validation.
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports System.Collections.Generic
Imports System.IO
Imports System.Xml.Serialization
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Text
Imports HPP.SorterUtil

Public Class HabitatAnalysisWizard

    ''' <summary>
    ''' One serializer is shared by all instances and used to read settings files, to write them,
    ''' and to dump settings into error reports, so the type's serializer is built only once.
    ''' </summary>
    Private Shared _xmlSerializer As New XmlSerializer(GetType(HabitatAnalysisSettings))
    ''' <summary>
    ''' Holds one help topic per tab and is indexed by the tab control's SelectedIndex in
    ''' cmdHelp_Click, so it needs at least as many entries as there are tabs.
    ''' </summary>
    Private _pageHelps() As String
    Private _pMap As IMap
    Private _pApp As IApplication
    ''' <summary>
    ''' Set and cleared only by cboPatchLayerName_SelectedIndexChanged, so it is Nothing whenever no
    ''' patch layer is selected; cmdNewAnalysis_Click and the custom-field checks in checkUserInputs
    ''' read it.
    ''' </summary>
    Private _pHabitatLayer As IFeatureLayer
    ''' <summary>
    ''' The delegates are kept in fields so that frmProject_FormClosed removes exactly the instances
    ''' the constructor attached to the map.
    ''' </summary>
    Private m_ActiveViewEventsSelectionChanged As IActiveViewEvents_SelectionChangedEventHandler
    Private m_ActiveViewEventsContentsChanged As IActiveViewEvents_ContentsChangedEventHandler
    ''' <summary>
    ''' Sorts the settings-file list; lstSettingsFiles_ColumnClick switches its column and
    ''' direction.
    ''' </summary>
    Private _listViewColumnSorter As ListViewColumnSorter

    ''' <summary>
    ''' Each read builds a new settings object from the current controls, and each write fills the
    ''' controls from an object. tryPerformAnalyses reads it once and uses that same snapshot for
    ''' both the run and the saved file.
    ''' </summary>
    Public Property analysisSettings() As HabitatAnalysisSettings
        Get

            Dim analysisSettingInstance As New HabitatAnalysisSettings()
            With analysisSettingInstance
                .patchLayerName = Me.cboPatchLayerName.Text
                .patchLayerFile = MapUtil.getLayerFileName(Me.cboPatchLayerName.Text, _pApp)
                .useSelectedPatches = Me.chkPatchUseSelected.Checked
                .appendAnalyses = Me.chkAppendAnalyses.Checked
                .overwriteExistingAnalyses = Me.chkOverwriteExisting.Checked
                .distanceUnits = Me.cboDistanceUnits.Text
                .areaUnits = Me.cboAreaUnits.Text
                .calculatePerimeterAreaRatio = Me.chkPerimArea.Checked
                .calculateNearestNeighbor = Me.chkNearNeigh.Checked
                .nearestNeighborFromCenter = Me.optNearCenter.Checked
                .nearestNeighborFromEdge = Me.optNearEdge.Checked
                .calculateCoreArea = Me.chkCoreArea.Checked

                If (.calculateCoreArea) Then
                    ' CDbl throws on text that is not a number; the Landscape tab check in
                    ' checkUserInputs guards this whenever the box is checked, and the buffer is
                    ' parsed only when it is used.
                    .coreAreaBuffer = CDbl(Me.txtCoreBuff.Text)
                End If

                .calculateProximity = Me.chkProximity.Checked
                If (.calculateProximity) Then
                    .proximityBuffer = CDbl(Me.txtProxBuff.Text)
                End If

                .outputPatchFile = txtOutputLocation.Text.Trim
                ' Keeps the text after the last backslash, so "folder\patches\result" gives
                ' "result"; with no backslash LastIndexOf returns -1 and the whole text is kept.
                .outputPatchName = .outputPatchFile.Substring(.outputPatchFile.LastIndexOf("\") + 1)
                Dim settingsFolder As String = AppUtil.getAppDocumentPath("Analysis Settings")
                ' The settings path is fixed here, before the run, so tryPerformAnalyses saves to
                ' the path the object already carries; listAnalysisProjects later scans this same
                ' folder.
                .settingsFile = settingsFolder + "\" + AppUtil.getUniqueFileName(settingsFolder, analysisSettingInstance.outputPatchName, ".xml")
                .addToMap = Me.chkAddToMap.Checked

                .generateKml = Me.chkGenerateKml.Checked
                If (.generateKml) Then
                    .kmlFile = txtKmlFile.Text.Trim
                End If

                .generateReport = Me.chkGenerateReport.Checked
                If (.generateReport) Then
                    .reportFile = Me.txtReportFile.Text.Trim
                End If

                ' Stored as text and shown unchanged in the date column of the settings list.
                .dateCreated = Format(Date.Now, "yyyy-MM-dd HH:mm")

            End With

            ' Each row of lstCustomAnalyses becomes one CustomAnalysis. The subitem order is type,
            ' layer, use-selected, field name and alias, the same order written by
            ' cmdNewAnalysis_Click, btnEditCustomAnalysis_Click and the setter.
            If (Me.lstCustomAnalyses.Items.Count > 0) Then
                ' ReDim to Count - 1 gives exactly Count elements; for example, 3 rows give
                ' indices 0 to 2. With no rows the array keeps whatever the new object had, and
                ' the setter skips it when it is Nothing.
                ReDim analysisSettingInstance.customAnalyses(Me.lstCustomAnalyses.Items.Count - 1)

                For i As Integer = 0 To (Me.lstCustomAnalyses.Items.Count - 1)
                    Dim item As ListViewItem = Me.lstCustomAnalyses.Items.Item(i)

                    Dim strName As String = MapUtil.StripSpecialCharacters(item.SubItems(0).Text)
                    If (strName.Length > 10) Then
                        strName = Microsoft.VisualBasic.Left(strName, 10)
                    Else
                        strName = strName
                    End If

                    Dim rCustom As New HabitatAnalysisSettings.CustomAnalysis

                    With rCustom
                        .analysisType = item.SubItems(0).Text
                        .layerName = item.SubItems(1).Text
                        .layerFile = MapUtil.getLayerFileName(.layerName, _pApp)
                        ' The column holds Boolean.ToString output ("True" or "False"), which
                        ' CBool converts back.
                        .useSelectedFeatures = CBool(item.SubItems(2).Text)
                        .fieldName = item.SubItems(3).Text
                        .fieldAlias = item.SubItems(4).Text
                        ' The display name joins the type and layer with a space; for example,
                        ' type "Distance" and layer "Roads" give "Distance Roads".
                        .analysisName = .analysisType + " " + .layerName
                    End With
                    analysisSettingInstance.customAnalyses(i) = rCustom
                Next
            End If

            Return analysisSettingInstance

        End Get

        Set(ByVal analysisSettingInstance As HabitatAnalysisSettings)

            Try

                ' The patch layer must be in the map before the dropdown can select it, so a
                ' missing layer is loaded from its stored layer file and its name is added to the
                ' list.
                If (Not (MapUtil.IsLayerInMap(_pMap, analysisSettingInstance.patchLayerName))) Then
                    MapUtil.AddFeatureLayerToMapFromFile(analysisSettingInstance.patchLayerFile, _pMap, analysisSettingInstance.patchLayerName)
                    Me.cboPatchLayerName.Items.Add(analysisSettingInstance.patchLayerName)
                    ' Changing SelectedIndex raises cboPatchLayerName_SelectedIndexChanged, which
                    ' sets _pHabitatLayer and enables or clears chkAppendAnalyses. That is why
                    ' this step runs before the checkboxes below. A name that is not found gives
                    ' -1, and the handler then clears the layer.
                    Me.cboPatchLayerName.SelectedIndex = Me.cboPatchLayerName.FindStringExact(analysisSettingInstance.patchLayerName)
                Else

                    Me.cboPatchLayerName.SelectedIndex = Me.cboPatchLayerName.FindStringExact(analysisSettingInstance.patchLayerName)
                End If

                Me.chkPatchUseSelected.Checked = analysisSettingInstance.useSelectedPatches
                ' chkAppendAnalyses_CheckedChanged enables chkOverwriteExisting or unchecks it, so
                ' append must be set before overwrite or the saved overwrite flag would be cleared
                ' again.
                Me.chkAppendAnalyses.Checked = analysisSettingInstance.appendAnalyses
                Me.chkOverwriteExisting.Checked = analysisSettingInstance.overwriteExistingAnalyses
                ' A unit name missing from the list gives -1 and leaves no selection, which the
                ' General tab check then rejects.
                Me.cboDistanceUnits.SelectedIndex = Me.cboDistanceUnits.FindStringExact(analysisSettingInstance.distanceUnits)
                Me.cboAreaUnits.SelectedIndex = Me.cboAreaUnits.FindStringExact(analysisSettingInstance.areaUnits)
                Me.chkPerimArea.Checked = analysisSettingInstance.calculatePerimeterAreaRatio
                Me.chkNearNeigh.Checked = analysisSettingInstance.calculateNearestNeighbor
                Me.optNearCenter.Checked = analysisSettingInstance.nearestNeighborFromCenter
                Me.optNearEdge.Checked = analysisSettingInstance.nearestNeighborFromEdge
                Me.chkCoreArea.Checked = analysisSettingInstance.calculateCoreArea
                Me.txtCoreBuff.Text = analysisSettingInstance.coreAreaBuffer.ToString
                Me.chkProximity.Checked = analysisSettingInstance.calculateProximity
                Me.txtProxBuff.Text = analysisSettingInstance.proximityBuffer.ToString

                ' The rows are rebuilt from scratch, so loading a file replaces the custom list
                ' rather than adding to it.
                Me.lstCustomAnalyses.Items.Clear()

                If Not (analysisSettingInstance.customAnalyses Is Nothing) Then

                    For i As Integer = 0 To (analysisSettingInstance.customAnalyses.Length - 1)
                        Dim item As New ListViewItem()
                        With item
                            .Text = analysisSettingInstance.customAnalyses(i).analysisType
                            .SubItems.Add(analysisSettingInstance.customAnalyses(i).layerName)
                            .SubItems.Add(analysisSettingInstance.customAnalyses(i).useSelectedFeatures.ToString)
                            .SubItems.Add(analysisSettingInstance.customAnalyses(i).fieldName)
                            .SubItems.Add(analysisSettingInstance.customAnalyses(i).fieldAlias)

                        End With

                        Me.lstCustomAnalyses.Items.Add(item)

                        ' Each custom analysis layer is loaded from its stored file when it is not
                        ' already in the map, in the same way as the patch layer.
                        If (Not (MapUtil.IsLayerInMap(_pMap, analysisSettingInstance.customAnalyses(i).layerName))) Then
                            MapUtil.AddFeatureLayerToMapFromFile(analysisSettingInstance.customAnalyses(i).layerFile, _pMap, analysisSettingInstance.customAnalyses(i).layerName)
                        End If
                    Next
                End If

                Me.txtOutputLocation.Text = analysisSettingInstance.outputPatchFile
                Me.chkAddToMap.Checked = analysisSettingInstance.addToMap
                Me.chkGenerateKml.Checked = analysisSettingInstance.generateKml
                Me.txtKmlFile.Text = analysisSettingInstance.kmlFile

                Me.chkGenerateReport.Checked = analysisSettingInstance.generateReport
                Me.txtReportFile.Text = analysisSettingInstance.reportFile

            Catch ex As Exception
                ' Any failure is reported, and the controls keep whatever values were assigned
                ' before the error.
                AppUtil.reportException(ex)
            End Try

        End Set
    End Property

    Public Sub New(ByVal app As IApplication)
        InitializeComponent()
        _pApp = app
        ' The analyses work on the document's focus map, which is also the map whose events are
        ' watched below.
        _pMap = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        ' One help topic per tab, in tab order: Welcome, General, Landscape, Custom, Output.
        _pageHelps = New String() {"index.html#analysis", "index.html#analysis", "index.html#analysis", "index.html#analysis", "index.html#analysis"}
        _listViewColumnSorter = New ListViewColumnSorter()
        ' The settings list sorts through this comparer each time Sort is called.
        Me.lstSettingsFiles.ListViewItemSorter = _listViewColumnSorter
        AddHandler Me.FormClosed, AddressOf frmProject_FormClosed
        AddHandler Me.FormClosing, AddressOf ProjectForm_FormClosing
        m_ActiveViewEventsSelectionChanged = New IActiveViewEvents_SelectionChangedEventHandler(AddressOf OnActiveViewEventsSelectionChanged)
        m_ActiveViewEventsContentsChanged = New IActiveViewEvents_ContentsChangedEventHandler(AddressOf OnMapContentsChanged)
        ' The selection and contents events of the map keep the patch dropdown and the "use
        ' selected" checkbox in step with the map while the wizard is open.
        AddHandler CType(_pMap, IActiveViewEvents_Event).SelectionChanged, m_ActiveViewEventsSelectionChanged
        AddHandler CType(_pMap, IActiveViewEvents_Event).ContentsChanged, m_ActiveViewEventsContentsChanged
        populatePatchLayers()
        listAnalysisProjects()
        ' Called directly to set the title, description and Back/Next state for the first tab,
        ' because no change event is raised for the tab shown at start.
        tabctrlHabitatAnalysis_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds the patch dropdown from the map's polygon layers, keeping only those with the
    ''' default habitat fields. It then reselects the earlier entry by exact name; if that entry is
    ''' gone, FindStringExact gives -1 and nothing stays selected.
    ''' </summary>
    Private Sub populatePatchLayers()

        Dim strPatchLayerName As String = Me.cboPatchLayerName.Text
        Me.cboPatchLayerName.Items.Clear()

        Dim aryFeatureLayers As IList = MapUtil.ReturnFeatureLayers(_pMap, esriGeometryType.esriGeometryPolygon)

        For Each aLayer As Object In aryFeatureLayers
            Dim pFLayer As IFeatureLayer = DirectCast(aLayer, IFeatureLayer)
            If HabitatAnalysis.hasDefaultHabitatFields(pFLayer) Then
                Me.cboPatchLayerName.Items.Add(pFLayer.Name)
            End If
        Next

        Me.cboPatchLayerName.SelectedIndex = Me.cboPatchLayerName.FindStringExact(strPatchLayerName)

    End Sub

    ''' <summary>
    ''' Detaches the map events so that the map no longer calls handlers on a closed form.
    ''' </summary>
    Private Sub frmProject_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        RemoveHandler CType(_pMap, IActiveViewEvents_Event).SelectionChanged, m_ActiveViewEventsSelectionChanged
        RemoveHandler CType(_pMap, IActiveViewEvents_Event).ContentsChanged, m_ActiveViewEventsContentsChanged
    End Sub

    ''' <summary>
    ''' Any close without DialogResult OK, such as Cancel or the title-bar close box, asks for
    ''' confirmation, and answering No sets e.Cancel and keeps the form open. tryPerformAnalyses
    ''' sets OK before closing, so a finished run skips the prompt.
    ''' </summary>
    Private Sub ProjectForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If Me.DialogResult <> DialogResult.OK Then
            If MsgBox("Are you sure that you would like to quit HPP? " & Chr(13) & Chr(10) & "Previously entered information " & "will not be saved.", MsgBoxStyle.YesNo, "Confirmation") <> MsgBoxResult.Yes Then e.Cancel = True
        End If
    End Sub

    Private Sub cmdNewAnalysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewAnalysis.Click

        ' Custom analyses need a patch layer with a spatial reference. With no layer the button is
        ' disabled instead, and cboPatchLayerName_SelectedIndexChanged enables it again once a
        ' layer is chosen.
        If Not (_pHabitatLayer Is Nothing) Then
            Dim pGeoDataset As IGeoDataset = DirectCast(_pHabitatLayer, IGeoDataset)
            If (pGeoDataset.SpatialReference Is Nothing) Then
                MsgBox("Your specified habitat layer does not have spatial reference." & Chr(13) & Chr(10) & "Please define its coordinate system before " & _
                       "creating custom analyses.")
                Return
            End If
        Else
            Me.cmdNewAnalysis.Enabled = False
            Return
        End If

        Dim oForm As New CustomAnalysisForm(_pApp)

        If (oForm.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' The new row's columns follow the fixed order that the analysisSettings getter reads
            ' back by index.
            Dim item As New System.Windows.Forms.ListViewItem()
            With item
                .Text = oForm.cboAnalysisType.Text
                .SubItems.Add(oForm.cboAnalysisLayer.Text)
                .SubItems.Add(oForm.chkUseSelected.Checked.ToString)
                .SubItems.Add(oForm.txtFieldName.Text)
                .SubItems.Add(oForm.txtFieldAlias.Text)
            End With

            Me.lstCustomAnalyses.Items.Add(item)

        End If

    End Sub

    ''' <summary>
    ''' Both buffer unit labels follow the chosen distance unit.
    ''' </summary>
    Private Sub cboDistanceUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDistanceUnits.SelectedIndexChanged
        Me.lblCoreBuff.Text = CStr(Me.cboDistanceUnits.SelectedItem)
        Me.lblProxBuff.Text = CStr(Me.cboDistanceUnits.SelectedItem)
    End Sub

    Private Sub cmdOpenPatchLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenPatchLayer.Click

        Try

            ' Browse to a Patches File
            Dim pGxDiag As IGxDialog = New GxDialog()
            pGxDiag.Title = "Select Habitat Patches"

            Dim pGxObjFilterColl As IGxObjectFilterCollection = DirectCast(pGxDiag, IGxObjectFilterCollection)

            With pGxObjFilterColl
                ' Only polygon feature classes pass this filter; True makes it the default filter.
                .AddFilter(New GxFilterPolygonFeatureClasses(), True)
            End With

            Dim pEnumGxObj As IEnumGxObject = Nothing

            ' DoModalOpen returns False when the user cancels, and nothing changes.
            If Not pGxDiag.DoModalOpen(0, pEnumGxObj) Then Return

            ' Get the selected dataset  
            Dim strPath As String = pEnumGxObj.Next.FullName

            ' Only the first chosen object is used. It is matched against the map by file path, so
            ' a dataset already loaded is reused rather than added a second time.
            If Not (MapUtil.LayerInMapByFileName(strPath, _pMap)) Then
                MapUtil.AddFeatureLayerToMapFromFile(strPath, _pMap)
            End If

            Dim pFeatureLayer As IFeatureLayer = DirectCast(MapUtil.GetFeatureLayerInMapByFileName(strPath, _pMap), IFeatureLayer)

            ' A dataset without the habitat fields is refused with a message and kept out of the
            ' dropdown, although it stays in the map.
            If (HabitatAnalysis.hasDefaultHabitatFields(pFeatureLayer.FeatureClass)) Then

                Dim strLayerName As String = pFeatureLayer.Name
                If Me.cboPatchLayerName.FindStringExact(strLayerName) < 0 Then Me.cboPatchLayerName.Items.Add(strLayerName)
                ' Selecting the entry raises cboPatchLayerName_SelectedIndexChanged, which caches
                ' the layer and updates the dependent controls.
                Me.cboPatchLayerName.SelectedIndex = Me.cboPatchLayerName.FindStringExact(strLayerName)
            Else
                MsgBox("Layer """ & pFeatureLayer.Name & """ does not seem to be a patch file.", MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            AppUtil.reportException(ex, "An error occurred while browsing for a dataset.")
        End Try

    End Sub

    Private Sub cmdClearAnalysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAnalysis.Click

        If (Me.lstCustomAnalyses.SelectedIndices.Count > 0) Then
            ' Remove from the highest index down so the remaining indices stay valid.
            Dim indices(Me.lstCustomAnalyses.SelectedIndices.Count - 1) As Integer
            ' For example, selected rows 1 and 3 are removed as 3 and then 1; removing 1 first
            ' would shift the old row 3 to index 2 and remove the wrong row. Sorting first keeps
            ' the reverse loop correct in whatever order the indices are copied.
            Me.lstCustomAnalyses.SelectedIndices.CopyTo(indices, 0)
            Array.Sort(indices)
            For j As Integer = indices.Length - 1 To 0 Step -1
                Me.lstCustomAnalyses.Items.RemoveAt(indices(j))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Validates only the tab now shown, stops at the first problem and marks the control at fault
    ''' through ErrorProvider. Clearing first removes markers left by earlier tabs. cmdNext_Click
    ''' and tryPerformAnalyses both depend on this check, and any exception is reported and counts
    ''' as invalid.
    ''' </summary>
    Private Function checkUserInputs() As Boolean

        ErrorProvider.Clear()

        Try

            Select Case tabctrlHabitatAnalysis.SelectedTab.Name
                Case tabWelcome.Name
                    ' A settings file has to be chosen only when "existing" is selected; otherwise
                    ' the Welcome tab always passes.
                    If (Me.optExisting.Checked) Then
                        If (Me.lstSettingsFiles.SelectedItems.Count <> 1) Then
                            ErrorProvider.SetError(lstSettingsFiles, "Please select a habitat analysis settings file.")
                            Return False
                        End If
                    End If
                Case tabGeneral.Name

                    If cboPatchLayerName.SelectedIndex < 0 Then
                        ErrorProvider.SetError(Me.cboPatchLayerName, "Please select the habitat layer.")
                        Return False
                    End If

                    If cboAreaUnits.SelectedIndex < 0 Then
                        ErrorProvider.SetError(cboAreaUnits, "Please select the area units.")
                        Return False
                    End If

                    If cboDistanceUnits.SelectedIndex < 0 Then
                        ErrorProvider.SetError(cboDistanceUnits, "Please select the distance units.")
                        Return False
                    End If
                Case tabLandscapeAnalyses.Name
                    If Me.chkCoreArea.Checked Then
                        ' Empty or non-numeric buffers are refused here, which guards the CDbl
                        ' conversion in the analysisSettings getter.
                        If (txtCoreBuff.Text.Trim.Length = 0) OrElse Not IsNumeric(txtCoreBuff.Text) Then
                            ErrorProvider.SetError(txtCoreBuff, "Please enter a number for the Core Area Buffer.")
                            Return False
                        End If
                    End If

                    If Me.chkProximity.Checked Then
                        If (txtProxBuff.Text.Trim.Length = 0) OrElse Not IsNumeric(txtProxBuff.Text) Then
                            ErrorProvider.SetError(txtProxBuff, "Please enter a number for the Proximity Buffer.")
                            Return False
                        End If
                    End If
                Case tabCustomAnalyses.Name

                    ' At least one analysis of any kind is required: a landscape checkbox or at
                    ' least one custom row.
                    If (Not Me.chkPerimArea.Checked) AndAlso (Not Me.chkCoreArea.Checked) AndAlso _
                       (Not Me.chkProximity.Checked) AndAlso (Not Me.chkNearNeigh.Checked) AndAlso _
                       (Not Me.chkProximity.Checked) AndAlso (Me.lstCustomAnalyses.Items.Count <= 0) Then
                        MsgBox("You must specify at least one core or custom analysis.")
                        Return False
                    End If

                    If (Me.lstCustomAnalyses.Items.Count > 0) Then
                        ' Field names must be unique across custom analyses. The Hashtable
                        ' ignores case, as the geodatabase does, so "Dist" and "dist" clash.
                        Dim htFields As New Hashtable(StringComparer.OrdinalIgnoreCase)
                        For Each item As ListViewItem In Me.lstCustomAnalyses.Items
                            ' Subitem 3 holds the output field name of the custom analysis.
                            Dim strName As String = item.SubItems(3).Text
                            If (htFields.ContainsKey(strName)) Then
                                ErrorProvider.SetError(lstCustomAnalyses, "Duplicated field name """ + strName + """ found for custom analyses.")
                                Return False
                            Else
                                Dim iFieldIndex As Integer

                                htFields.Add(strName, True)

                                ' Relies on _pHabitatLayer, which is set when a patch layer is
                                ' chosen on the General tab. A name already present in the habitat
                                ' layer is accepted unless it is the shape field or the OID field.
                                iFieldIndex = _pHabitatLayer.FeatureClass.FindField(strName)
                                If (iFieldIndex >= 0) Then
                                    If (_pHabitatLayer.FeatureClass.ShapeFieldName = strName) Then
                                        ErrorProvider.SetError(lstCustomAnalyses, "Field name """ + strName + """ conflicts with the shape field name " & Chr(13) & Chr(10) & "of the habitat layer.")
                                        Return False
                                    End If
                                    If (_pHabitatLayer.FeatureClass.HasOID) Then
                                        If (_pHabitatLayer.FeatureClass.OIDFieldName = strName) Then
                                            ErrorProvider.SetError(lstCustomAnalyses, "Field name """ + strName + """ conflicts with the OID field name " & Chr(13) & Chr(10) & "of the habitat layer.")
                                            Return False
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Case tabOutput.Name
                    ' The output must be a new file; an existing path is refused rather than
                    ' overwritten. The KML and report paths follow the same rule when those
                    ' outputs are on.
                    If (txtOutputLocation.Text.Trim.Length = 0) Then
                        ErrorProvider.SetError(Me.txtOutputLocation, "Please specify the output patch file name and location.")
                        Return False
                    End If

                    If My.Computer.FileSystem.FileExists(txtOutputLocation.Text) Then
                        ErrorProvider.SetError(Me.txtOutputLocation, "The file already exists. Please select a new file name and location.")
                        Return False
                    End If

                    If Me.chkGenerateKml.Checked Then
                        If (txtKmlFile.Text.Trim.Length = 0) Then
                            ErrorProvider.SetError(Me.txtKmlFile, "Please select a file name and location for the KML file.")
                            Return False
                        End If

                        If My.Computer.FileSystem.FileExists(txtKmlFile.Text) Then
                            ErrorProvider.SetError(Me.txtKmlFile, "The file already exists. Please select " & Chr(13) & Chr(10) & "a new file name and location.")
                            Return False
                        End If
                    End If

                    If Me.chkGenerateReport.Checked Then
                        If (txtReportFile.Text.Trim.Length = 0) Then
                            ErrorProvider.SetError(Me.txtReportFile, "Please select a file name and location for the report.")
                            Return False
                        End If

                        If My.Computer.FileSystem.FileExists(txtReportFile.Text) Then
                            ErrorProvider.SetError(Me.txtReportFile, "The file already exists. Please select " & Chr(13) & Chr(10) & "a new file name and location.")
                            Return False
                        End If
                    End If

            End Select

            ' A tab with no checks, or whose checks all pass, returns True.
            Return True

        Catch ex As Exception
            AppUtil.reportException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the settings as UTF-8 XML. FileMode.Create replaces any file with the same name, and
    ''' closing the writer also closes the file stream.
    ''' </summary>
    Private Sub saveAnalysisSettings(ByVal settings As HabitatAnalysisSettings, ByVal settingsFile As String)

        ' Saves the analysis settings to an XML file.

        Dim w As New StreamWriter(New FileStream(settingsFile, FileMode.Create), New System.Text.UTF8Encoding())
        _xmlSerializer.Serialize(w, settings)
        w.Close()

    End Sub

    ''' <summary>
    ''' Reads a settings file. When the file is missing or is not a valid settings document, it
    ''' reports the error and returns Nothing, and every caller checks for Nothing.
    ''' </summary>
    Private Function loadAnalysisSettings(ByVal settingsFile As String) As HabitatAnalysisSettings

        Try
            Dim readerSettings As New System.Xml.XmlReaderSettings()
            ' DTDs are refused and no external resources are resolved, so a file containing a DTD
            ' fails and is reported as invalid. CloseInput lets disposing the reader close the
            ' StreamReader and its file.
            readerSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            readerSettings.XmlResolver = Nothing
            readerSettings.CloseInput = True
            Using r As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StreamReader(settingsFile), readerSettings)
                Return CType(_xmlSerializer.Deserialize(r), HabitatAnalysisSettings)
            End Using

        Catch ex As Exception
            AppUtil.reportException(ex, "The following file does not seem to be a valid Habitat Analysis Settings file:" & vbCrLf & _
                                        "    " & settingsFile)
            Return Nothing
        End Try

    End Function

#Region "Event Handlers"

    ''' <summary>
    ''' Saves the selected patch name and three checkbox states, then rebuilds the dropdown with the
    ''' map's polygon layers and restores what it can. Unlike populatePatchLayers, this rebuild
    ''' applies no habitat-field filter.
    ''' </summary>
    Private Sub OnMapContentsChanged()
        ' Handler to react to a change in the contents of the map to ensure that the dropdowns are populated correctly

        Dim strPatchName As String = Nothing
        Dim bPatchUseSelected As Boolean
        Dim bAppendAnalyses As Boolean
        Dim bOverwriteExisting As Boolean

        If (Me.cboPatchLayerName.SelectedIndex >= 0) Then
            strPatchName = Me.cboPatchLayerName.Text
        End If

        bPatchUseSelected = Me.chkPatchUseSelected.Checked
        bAppendAnalyses = Me.chkAppendAnalyses.Checked
        bOverwriteExisting = Me.chkOverwriteExisting.Checked

        Me.cboPatchLayerName.Items.Clear()
        MapUtil.AddFeatureLayerToComboBox(Me.cboPatchLayerName, _pMap, esriGeometryType.esriGeometryPolygon)
        Me.chkPatchUseSelected.Enabled = (CheckSelectedFeatures(Me.cboPatchLayerName.Text))

        ' Reselecting raises cboPatchLayerName_SelectedIndexChanged, which recomputes which
        ' checkboxes are enabled. A layer that has left the map is not found and leaves no
        ' selection.
        If Not (strPatchName Is Nothing) Then Me.cboPatchLayerName.SelectedIndex = Me.cboPatchLayerName.FindStringExact(strPatchName)

        ' A box is checked again only if it was checked before and is still enabled; for example,
        ' "use selected" stays off when the layer no longer has a selection.
        Me.chkPatchUseSelected.Checked = (Me.chkPatchUseSelected.Enabled AndAlso bPatchUseSelected)
        Me.chkAppendAnalyses.Checked = (Me.chkAppendAnalyses.Enabled AndAlso bAppendAnalyses)
        Me.chkOverwriteExisting.Checked = (Me.chkOverwriteExisting.Enabled AndAlso bOverwriteExisting)

    End Sub

    ''' <summary>
    ''' The checkbox is enabled only while the chosen patch layer has selected features.
    ''' </summary>
    Private Sub OnActiveViewEventsSelectionChanged()
        'Check for selected features in the current layer
        Me.chkPatchUseSelected.Enabled = (CheckSelectedFeatures(Me.cboPatchLayerName.Text))
    End Sub

    ''' <summary>
    ''' Finds the layer by name among the vector layers and returns True only when its
    ''' selected-feature count is above zero.
    ''' </summary>
    Private Function CheckSelectedFeatures(ByVal strLayerName As String) As Boolean
        Dim pLayer As ILayer = MapUtil.GetLayerByName(strLayerName, _pApp, MapUtil.enumLayerType.Vector)
        If MapUtil.GetSelectedFeatureCount(pLayer, _pMap) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Close raises FormClosing, where the quit confirmation can still cancel it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' This handler is the only place that sets _pHabitatLayer, and it also decides whether "use
    ''' selected", "append" and "new analysis" are available.
    ''' </summary>
    Private Sub cboPatchLayerName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPatchLayerName.SelectedIndexChanged
        If (Me.cboPatchLayerName.SelectedIndex >= 0) Then
            Me.chkPatchUseSelected.Enabled = (CheckSelectedFeatures(cboPatchLayerName.Text))
            Dim pLayer As ILayer = MapUtil.GetLayerByName(Me.cboPatchLayerName.Text, _pApp, MapUtil.enumLayerType.Vector)

            If (pLayer Is Nothing) Then
                MsgBox("Unable to get map layer by its name: " + Me.cboPatchLayerName.Text)
                ' Clearing the index runs this handler again through the Else branch, which resets
                ' the cached layer and the dependent controls.
                Me.cboPatchLayerName.SelectedIndex = -1
                Return
            Else
                _pHabitatLayer = DirectCast(pLayer, IFeatureLayer)
            End If

            ' Append is offered only when the layer already holds analysis fields. Otherwise it is
            ' forced off, which through chkAppendAnalyses_CheckedChanged also clears overwrite.
            If (HabitatAnalysis.hasHabitatAnalysisFields(_pHabitatLayer)) Then
                Me.chkAppendAnalyses.Enabled = True
            Else
                Me.chkAppendAnalyses.Enabled = False
                Me.chkAppendAnalyses.Checked = False
            End If

            Me.cmdNewAnalysis.Enabled = True
        Else
            _pHabitatLayer = Nothing
            Me.chkPatchUseSelected.Enabled = False
            Me.chkPatchUseSelected.Checked = False
            Me.chkAppendAnalyses.Enabled = False
            Me.chkAppendAnalyses.Checked = False
            Me.cmdNewAnalysis.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' When the form is shown modeless, Tab is handled here and moves focus to the next control; a
    ''' modal dialog keeps the default handling.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not Me.Modal Then
            If e.KeyCode.Equals(Keys.Tab) Then
                e.Handled = True
                Me.ProcessTabKey(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Focus rectangles are always drawn when the form is modeless; a modal form keeps the base
    ''' behaviour.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            If Me.Modal Then
                Return MyBase.ShowFocusCues
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Validates the current tab, then either moves one tab forward or, on the last tab, runs the
    ''' analyses.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click

        If (Me.checkUserInputs()) Then
            If (tabctrlHabitatAnalysis.SelectedIndex < (tabctrlHabitatAnalysis.TabCount - 1)) Then

                ' No error so move to next page.

                If (tabctrlHabitatAnalysis.SelectedTab.Name = tabWelcome.Name) Then
                    If (optExisting.Checked) Then
                        ' Load the chosen settings file
                        Dim settingsFile As String = lstSettingsFiles.SelectedItems(0).SubItems(1).Text
                        Dim settings As HabitatAnalysisSettings = loadAnalysisSettings(settingsFile)
                        If Not (settings Is Nothing) Then
                            ' A file that fails to load leaves the controls unchanged, and the
                            ' wizard still moves to the next tab.
                            analysisSettings = settings
                        End If
                    End If
                End If

                tabctrlHabitatAnalysis.SelectTab(tabctrlHabitatAnalysis.SelectedIndex + 1)

                ' Set option for kml creation based on arcgis version
                If tabctrlHabitatAnalysis.SelectedTab.Name = tabOutput.Name Then
                    Dim sVer As String = MapUtil.getArcGISVersion
                    ' Val reads the leading number of the version text, so "9.3.1" gives 9.3 and
                    ' "9.2" gives 9.2. Below 9.3, KML output is unchecked and disabled.
                    If Val(sVer) < 9.3 AndAlso chkGenerateKml.Checked = True Then
                        chkGenerateKml.Checked = False
                    End If
                    chkGenerateKml.Enabled = Val(sVer) >= 9.3
                End If

            Else
                ' We're on the last tab, time to trit to perform the analyses.
                tryPerformAnalyses()
            End If
        End If
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        If (tabctrlHabitatAnalysis.SelectedIndex > 0) Then
            ' Going back performs no validation.
            tabctrlHabitatAnalysis.SelectTab(tabctrlHabitatAnalysis.SelectedIndex - 1)
        End If
    End Sub

    Private Sub tryPerformAnalyses()

        ' Let's try to start analyzing.

        If Not (checkUserInputs()) Then Return

        ' Stays Nothing if the analysisSettings getter throws, which decides below whether
        ' settings XML can be attached to the error report.
        Dim settings As HabitatAnalysisSettings = Nothing

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            settings = analysisSettings
            HabitatAnalysis.runHabitatAnalyses(settings, _pApp, Me.Handle.ToInt32)

            ' Save the analysis settings that were used.

            saveAnalysisSettings(settings, settings.settingsFile)

            ' OK is set before Close so that ProjectForm_FormClosing skips the quit prompt. The
            ' settings are saved only after the run succeeds.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' When the snapshot was built, its XML is attached to the error report so that the
            ' options used in the failed run are kept.
            If Not (settings Is Nothing) Then
                Dim writer As New StringWriter()
                _xmlSerializer.Serialize(writer, settings)
                AppUtil.reportException(ex, "An error occurred during analysis run.", "HPP Analysis Error", Nothing, writer.ToString)
            Else
                AppUtil.reportException(ex, "An error occurred during analysis run.", "HPP Analysis Error")
            End If
        End Try
    End Sub

    Private Sub cmdOpenWorkingDirectory_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenWorkingDirectory.Click

        ' BrowseForOutputName returns Nothing on cancel, which leaves the current path in place.
        ' Clicking the text box also leads here.
        Dim sFile As String = MapUtil.BrowseForOutputName(esriDatasetType.esriDTFeatureClass, Me.Handle.ToInt32)
        If sFile Is Nothing Then Return
        Me.txtOutputLocation.Text = sFile

    End Sub

    Private Sub cmdReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseReportFile.Click

        ' Acts only while the report option is on; otherwise the button and the box do nothing.
        If (Me.chkGenerateReport.Checked) Then
            Dim dlg As New SaveFileDialog()
            With dlg
                .Filter = "Adobe PDF Files (*.pdf)|*.pdf"
                .InitialDirectory = Directory.GetCurrentDirectory()
            End With

            If (dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
                Me.txtReportFile.Text = dlg.FileName
            End If
        End If
    End Sub

    Private Sub optExisting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExisting.CheckedChanged
        ' The list is enabled only when "existing" is chosen and at least one settings file is
        ' listed.
        If Me.optExisting.Checked And Me.lstSettingsFiles.Items.Count > 0 Then
            Me.lstSettingsFiles.Enabled = True
        End If
    End Sub

    Private Sub lstSettingsFiles_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstSettingsFiles.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = _listViewColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If _listViewColumnSorter.Order = SortOrder.Ascending Then
                _listViewColumnSorter.Order = SortOrder.Descending
            Else
                _listViewColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            _listViewColumnSorter.SortColumn = e.Column
            _listViewColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.lstSettingsFiles.Sort()
    End Sub

    ''' <summary>
    ''' Fills the settings list from every .xml file in the settings folder. Files that fail to load
    ''' are reported one by one and left out. The columns are output name, file path, creation date
    ''' and processing time.
    ''' </summary>
    Private Sub listAnalysisProjects()

        Try
            Dim settingsFolder As String = AppUtil.getAppDocumentPath("Analysis Settings")
            Dim settingsFiles() As String = Directory.GetFiles(settingsFolder, "*.xml")

            For Each settingsFile As String In settingsFiles
                Dim settings As HabitatAnalysisSettings = loadAnalysisSettings(settingsFile)

                If Not (settings Is Nothing) Then
                    Dim item As New ListViewItem()
                    With item
                        .Text = settings.outputPatchName
                        .SubItems.Add(settingsFile)
                        .SubItems.Add(settings.dateCreated)
                        .SubItems.Add(settings.processingTime)
                    End With
                    Me.lstSettingsFiles.Items.Add(item)
                End If
            Next
        Catch ex As Exception
            AppUtil.reportException(ex)
        End Try

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' The help topic is chosen by tab index into _pageHelps.
        AppUtil.displayHelp(_pageHelps(Me.tabctrlHabitatAnalysis.SelectedIndex))
    End Sub

    ''' <summary>
    ''' Adds a settings file from any folder. If its path matches the path column of a listed row
    ''' exactly, that row is selected instead of adding a duplicate.
    ''' </summary>
    Private Sub btnBrowseSettingsFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseSettingsFile.Click
        Dim dlg As New OpenFileDialog()
        With dlg
            .Filter = "Habitat Analysis Settings Files (*.xml)|*.xml"
            .InitialDirectory = Directory.GetCurrentDirectory()
        End With

        If (dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
            ' Let's check if the selected file is already on our list.
            For Each item As ListViewItem In Me.lstSettingsFiles.Items
                If (dlg.FileName = item.SubItems(1).Text) Then
                    ' Good its already in the list.
                    Me.lstSettingsFiles.SelectedItems.Clear()
                    item.Selected = True
                    Return
                End If
            Next

            Dim settings As HabitatAnalysisSettings = loadAnalysisSettings(dlg.FileName)
            If Not (settings Is Nothing) Then
                Dim item As New ListViewItem()
                With item
                    .Text = settings.outputPatchName
                    .SubItems.Add(dlg.FileName)
                    .SubItems.Add(settings.dateCreated)
                    .SubItems.Add(settings.processingTime)
                End With
                Me.lstSettingsFiles.Items.Add(item)

                Me.lstSettingsFiles.SelectedItems.Clear()
                ' Selecting the row raises lstSettingsFiles_SelectedIndexChanged, which chooses
                ' "existing" so that Next will load this file.
                item.Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overwrite is available only while append is checked; turning append off also unchecks
    ''' overwrite.
    ''' </summary>
    Private Sub chkAppendAnalyses_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAppendAnalyses.CheckedChanged
        If (Me.chkAppendAnalyses.Checked) Then
            Me.chkOverwriteExisting.Enabled = True
        Else
            Me.chkOverwriteExisting.Enabled = False
            Me.chkOverwriteExisting.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Edits the single selected row in place. Duplicate field names are not checked here but in
    ''' checkUserInputs when the Custom tab is left.
    ''' </summary>
    Private Sub btnEditCustomAnalysis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditCustomAnalysis.Click
        If Me.lstCustomAnalyses.SelectedItems.Count = 1 Then
            Dim item As ListViewItem = Me.lstCustomAnalyses.SelectedItems(0)
            Dim dlg As New CustomAnalysisForm(_pApp)
            With dlg
                ' A type or layer missing from the dialog's lists gives -1 and leaves that box
                ' unselected.
                .cboAnalysisType.SelectedIndex = .cboAnalysisType.FindStringExact(item.Text)
                .cboAnalysisLayer.SelectedIndex = .cboAnalysisLayer.FindStringExact(item.SubItems(1).Text)
                .chkUseSelected.Checked = CBool(item.SubItems(2).Text)
                .txtFieldName.Text = item.SubItems(3).Text
                .txtFieldAlias.Text = item.SubItems(4).Text
            End With

            If (dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                With item
                    .Text = dlg.cboAnalysisType.Text
                    .SubItems(1).Text = dlg.cboAnalysisLayer.Text
                    .SubItems(2).Text = dlg.chkUseSelected.Checked.ToString
                    .SubItems(3).Text = dlg.txtFieldName.Text
                    .SubItems(4).Text = dlg.txtFieldAlias.Text
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking opens the same editor as the edit button.
    ''' </summary>
    Private Sub lstCustomAnalyses_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCustomAnalyses.DoubleClick
        If Me.lstCustomAnalyses.SelectedItems.Count = 1 Then
            btnEditCustomAnalysis_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub lstCustomAnalyses_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCustomAnalyses.SelectedIndexChanged
        ' Editing needs exactly one selected row.
        Me.btnEditCustomAnalysis.Enabled = (Me.lstCustomAnalyses.SelectedItems.Count = 1)
    End Sub

    ''' <summary>
    ''' Sets the heading text for the current tab and the state of the Back and Next buttons.
    ''' </summary>
    Private Sub tabctrlHabitatAnalysis_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabctrlHabitatAnalysis.SelectedIndexChanged

        Select Case tabctrlHabitatAnalysis.SelectedTab.Name

            Case tabWelcome.Name
                labelTitle.Text = "Welcome to the Habitat Analysis module"
                labelDesc.Text = "This module will guide you through the habitat analysis process."

            Case tabGeneral.Name
                labelTitle.Text = "Define analysis settings"
                labelDesc.Text = "Select your habitat patch file and distance and area units."

            Case tabLandscapeAnalyses.Name
                labelTitle.Text = "Landscape analyses (optional)"
                labelDesc.Text = "Landscape analyses describe patches and their relationships to other patches."

            Case tabCustomAnalyses.Name
                labelTitle.Text = "Custom analyses (optional)"
                labelDesc.Text = "Custom analyses describe the spatial relationships between habitat patches and" + " other features in the landscape."

            Case tabOutput.Name
                labelTitle.Text = "Outputs"
                labelDesc.Text = "Define the output location for your data and report."

        End Select

        ' The last tab changes Next to "Finish", which cmdNext_Click treats as the run command. A
        ' middle tab restores "> Next" and enables Back.
        If (tabctrlHabitatAnalysis.SelectedIndex = 0) Then
            ' First page is selected.
            cmdBack.Enabled = False
        ElseIf (tabctrlHabitatAnalysis.SelectedIndex = (tabctrlHabitatAnalysis.TabCount - 1)) Then
            ' Last page is selected.
            cmdNext.Text = "Finish"
        Else
            ' Must be in the middle.
            Me.cmdNext.Text = "> Next"
            cmdBack.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' AutomaticDelay sets the tooltip delays together. 500 ms shows tips quickly, while 600000 ms
    ''' (ten minutes) keeps them from showing in practice.
    ''' </summary>
    Private Sub chkShowTooltips_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTooltips.CheckedChanged
        If Me.chkShowTooltips.Checked Then
            ToolTip.AutomaticDelay = 500
        Else
            ToolTip.AutomaticDelay = 600000
        End If
    End Sub

    Private Sub lstSettingsFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSettingsFiles.SelectedIndexChanged
        If Me.lstSettingsFiles.SelectedItems.Count > 0 Then
            ' Choosing a listed file also selects the "existing" option.
            If Not Me.optExisting.Checked Then Me.optExisting.Checked = True
        End If
    End Sub

    Private Sub txtOutputLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutputLocation.Click
        ' Clicking the path box opens the same browser as its button.
        cmdOpenWorkingDirectory_Click_1(Nothing, Nothing)
    End Sub

    Private Sub txtReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReportFile.Click
        cmdReport_Click(Nothing, Nothing)
    End Sub

    Private Sub chkReport_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateReport.CheckedChanged
        ' The report path controls are usable only while a report is requested.
        Me.txtReportFile.Enabled = Me.chkGenerateReport.Checked
        Me.btnBrowseReportFile.Enabled = Me.chkGenerateReport.Checked
        Return
    End Sub

    ''' <summary>
    ''' When KML is turned on, the 3D Analyst extension is checked only when String.Compare returns
    ''' 1 for the version text against "9.3". If the extension cannot be enabled, the box is
    ''' unchecked, which runs this handler again and disables the KML file controls.
    ''' </summary>
    Private Sub chkGenerateKml_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateKml.CheckedChanged
        If Me.chkGenerateKml.Checked Then
            Dim pVerion As String = MapUtil.getArcGISVersion()
            If String.Compare(pVerion, "9.3") = 1 Then
                If Not MapUtil.CheckAndEnableExtension("esri3DAnalystUI.DDDEnvironment") Then
                    MsgBox("3D Analyst extension is required for ArcGIS 9.2 to generate KML files.", MsgBoxStyle.Exclamation)
                    Me.chkGenerateKml.Checked = False
                End If
            End If
        End If
        Me.txtKmlFile.Enabled = Me.chkGenerateKml.Checked
        Me.btnBrowseKmlFile.Enabled = Me.chkGenerateKml.Checked

    End Sub

    Private Sub txtKmlFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKmlFile.Click
        btnBrowseKmlFile_Click(Nothing, Nothing)
    End Sub

    Private Sub btnBrowseKmlFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseKmlFile.Click
        ' Offers a save dialog limited to .kmz files, and does nothing while KML output is off.
        If (Me.chkGenerateKml.Checked) Then
            Dim dlg As New SaveFileDialog()
            With dlg
                .Filter = "Keyhole Markup Language (KML)|*.kmz"
                .InitialDirectory = Directory.GetCurrentDirectory()
            End With

            If (dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
                Me.txtKmlFile.Text = dlg.FileName
            End If
        End If

        Return
    End Sub

#End Region

End Class
