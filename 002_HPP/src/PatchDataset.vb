' Wizard page where the user picks a land cover layer, an analysis extent and an optional minimum
' patch size for habitat classification, backed by the open ArcGIS map. The first tryForward fills
' both layer combo boxes from the map's valid layers. It then subscribes to the map's ItemAdded
' and ItemDeleted events so the lists stay current, and restores earlier choices from the wizard's
' settings object. Selection handlers give immediate error-provider feedback. checkUserInputs runs
' the full validation chain before the wizard moves on, and the read-only properties expose the
' validated choices to the wizard.
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster

Public Class PatchDataset
    Inherits System.Windows.Forms.UserControl
    Implements WizardPage

    ''' <summary>
    ''' Owning wizard. It supplies the application (_pApp) used for layer lookups and geoprocessing
    ''' tools, the map whose layers fill the combo boxes, and previously saved settings.
    ''' </summary>
    Private _wizard As HabitatClassificationWizard = Nothing
    ''' <summary>
    ''' Set at the end of the first tryForward so the combo fill, map event subscription and
    ''' settings restore happen once; removeMapHandlers detaches what that first call attached.
    ''' </summary>
    Private _initialized As Boolean = False

    Public ReadOnly Property landCoverDataset() As String
        Get
            Return cbxLandCoverDataset.Text
        End Get
    End Property

    Private _landCoverFile As String
    Public Property landCoverFile() As String
        Get
            Return _landCoverFile
        End Get
        Set(ByVal value As String)
            _landCoverFile = value
        End Set
    End Property

    ''' <summary>
    ''' Translates the three extent radio buttons into the settings enum, testing them in order; if
    ''' none is checked it throws rather than guessing a default.
    ''' </summary>
    Public ReadOnly Property analysisExtent() As HabitatClassificationSettings.AnalysisExtentType
        Get
            If optMapViewExtent.Checked Then
                Return HabitatClassificationSettings.AnalysisExtentType.extentMapView
            ElseIf optLandCoverExtent.Checked Then
                Return HabitatClassificationSettings.AnalysisExtentType.extentLandCoverLayer
            ElseIf optMapLayerExtent.Checked Then
                Return HabitatClassificationSettings.AnalysisExtentType.extentMapLayer
            Else
                Throw New System.ApplicationException("Programming error: no option is checked.")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Nothing unless the map-layer extent option is checked, so callers can treat a Nothing value
    ''' as no layer-based extent.
    ''' </summary>
    Public ReadOnly Property extentMapLayerName() As String
        Get
            If optMapLayerExtent.Checked Then
                Return cbxMapLayer.Text
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property extentMapLayerUseSelected() As Boolean
        Get
            If optMapLayerExtent.Checked Then
                Return chkUseSelected.Checked
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property limitPatchSize() As Boolean
        Get
            Return chkLimitPatchSize.Checked
        End Get
    End Property

    ''' <summary>
    ''' Returns the text box contents converted implicitly to Double, which only converts reliably
    ''' after checkUserInputs has confirmed IsNumeric; returns 0 when limiting is off.
    ''' </summary>
    Public ReadOnly Property minimalPatchSize() As Double
        Get
            If Me.limitPatchSize Then
                Return txtMinPatchSize.Text
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Nothing when patch size limiting is off, matching minimalPatchSize returning 0 in that case.
    ''' </summary>
    Public ReadOnly Property patchSizeUnit() As String
        Get
            If Me.limitPatchSize Then
                Return cbxPatchSizeUnit.Text
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Keeps the size text box and unit combo editable only while limiting is on, so disabled
    ''' inputs match the 0 and Nothing values reported above.
    ''' </summary>
    Private Sub chkLimitPatchSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLimitPatchSize.CheckedChanged
        If chkLimitPatchSize.Checked Then
            txtMinPatchSize.Enabled = True
            cbxPatchSizeUnit.Enabled = True
        Else
            txtMinPatchSize.Enabled = False
            cbxPatchSizeUnit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears any stale layer error first, then re-evaluates the use-selected checkbox and
    ''' immediately flags a missing layer when this option becomes checked.
    ''' </summary>
    Private Sub optMapLayer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optMapLayerExtent.CheckedChanged
        errorProvider.SetError(cbxMapLayer, Nothing)
        cbxMapLayer.Enabled = optMapLayerExtent.Checked
        If optMapLayerExtent.Checked Then
            checkUseSelected()
            If cbxMapLayer.SelectedIndex < 0 Then
                errorProvider.SetError(cbxMapLayer, "Please select a map layer.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new layer may have a different selection count, so the use-selected checkbox is
    ''' re-evaluated; the error is cleared only when something is actually selected.
    ''' </summary>
    Private Sub cbxMapLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxMapLayer.SelectedIndexChanged
        checkUseSelected()
        If cbxMapLayer.SelectedIndex >= 0 Then
            errorProvider.SetError(cbxMapLayer, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' True when the named vector layer has at least one selected feature in the wizard's map; used
    ''' to decide whether the use-selected option is meaningful.
    ''' </summary>
    Private Function CheckSelectedFeatures(ByVal strLayerName As String) As Boolean
        Dim useSelected As Boolean
        Dim pLayer As ILayer

        pLayer = MapUtil.GetLayerByName(strLayerName, _wizard._pApp, MapUtil.enumLayerType.Vector)
        useSelected = MapUtil.GetSelectedFeatureCount(pLayer, _wizard.map) > 0

        Return useSelected
    End Function

    ''' <summary>
    ''' Validates the map-view extent against the land cover layer and returns True immediately when
    ''' another extent option is chosen. Rasters must fully cover the view; other layers only need
    ''' to overlap it.
    ''' </summary>
    Private Function CheckMapAndRasterExtents() As Boolean
        Dim bGood As Boolean

        If landCoverDataset Is Nothing OrElse optMapViewExtent.Checked <> True Then
            bGood = True
        Else
            Dim pActiveView As IActiveView
            Dim eslayer As ILayer
            Dim esgeodataset As IGeoDataset
            Dim ieRasterProps As IRasterProps
            Dim rectRasterProps As IEnvelope

            pActiveView = _wizard.map
            eslayer = MapUtil.GetLayerByName(landCoverDataset, _wizard._pApp, MapUtil.enumLayerType.All)
            If TypeOf eslayer Is IRasterLayer Then
                Dim rasterLayer As IRasterLayer

                rasterLayer = eslayer
                ieRasterProps = rasterLayer.Raster
                rectRasterProps = New Envelope
                ' Copies the raster extent into a separate envelope so it can be reprojected
                ' without touching the raster's own extent object.
                ieRasterProps.Extent.QueryEnvelope(rectRasterProps)

                ' The spatial reference names are compared with Like; when they do not match, the
                ' copied envelope is projected into the view's spatial reference so both are
                ' compared in the same coordinates.
                If (ieRasterProps.Extent.SpatialReference.Name Like pActiveView.Extent.SpatialReference.Name) = False Then
                    rectRasterProps.Project(pActiveView.Extent.SpatialReference)
                End If

                ' Containment test: any view edge lying outside the raster fails. Example: raster
                ' XMin 100 and view XMin 90 gives 100 > 90, so the view exceeds the raster and the
                ' page reports it.
                If ((rectRasterProps.YMin > pActiveView.Extent.YMin) OrElse (rectRasterProps.YMax < pActiveView.Extent.YMax)) OrElse (rectRasterProps.XMin > pActiveView.Extent.XMin) OrElse (rectRasterProps.XMax < pActiveView.Extent.XMax) Then
                    errorProvider.SetError(optMapViewExtent, "The current map extent exceeds the extent of the land cover raster." & vbCrLf & "Please zoom in or choose extent of your land cover layer.")
                    bGood = False
                Else
                    bGood = True
                End If
            Else
                esgeodataset = eslayer
                Dim rectLayerProps As IEnvelope

                rectLayerProps = New Envelope
                esgeodataset.Extent.QueryEnvelope(rectLayerProps)

                If (esgeodataset.Extent.SpatialReference.Name Like pActiveView.Extent.SpatialReference.Name) = False Then
                    rectLayerProps.Project(pActiveView.Extent.SpatialReference)
                End If

                ' Overlap test for non-raster layers: fails only when the layer lies wholly above,
                ' below, right or left of the view. Example: layer YMin 500 and view YMax 400
                ' gives no overlap.
                If ((rectLayerProps.YMin > pActiveView.Extent.YMax) OrElse (rectLayerProps.YMax < pActiveView.Extent.YMin)) OrElse (rectLayerProps.XMin > pActiveView.Extent.XMax) OrElse (rectLayerProps.XMax < pActiveView.Extent.XMin) Then
                    errorProvider.SetError(optMapViewExtent, "The current map view does not overlap with the land cover layer.")
                    bGood = False
                Else
                    bGood = True
                End If
            End If
        End If

        Return bGood
    End Function

    Public Sub New(ByVal wizard As HabitatClassificationWizard)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _wizard = wizard
    End Sub

    ''' <summary>
    ''' The checkbox is enabled only if the map-layer option is on, a layer is chosen and that layer
    ''' has selected features. AndAlso skips the map query when the earlier conditions already fail,
    ''' and a disabled box is forced unchecked.
    ''' </summary>
    Private Sub checkUseSelected()
        chkUseSelected.Enabled = optMapLayerExtent.Checked AndAlso (cbxMapLayer.SelectedIndex >= 0) AndAlso CheckSelectedFeatures(cbxMapLayer.Text)
        If Not chkUseSelected.Enabled Then
            chkUseSelected.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Validates the chosen land cover layer. It must be in the map; a raster must have an
    ''' attribute table, which the user may build on the spot; and the dataset must have a projected
    ''' coordinate system. Errors go to the error provider, and any exception yields False.
    ''' </summary>
    Private Function checkLandCoverDataset() As Boolean
        Dim bGood As Boolean

        If cbxLandCoverDataset.SelectedIndex < 0 Then
            errorProvider.SetError(cbxLandCoverDataset, "Please select a land cover dataset.")
            bGood = False
        Else
            Try
                Dim pLandCover As ILayer = MapUtil.GetLayerByName(cbxLandCoverDataset.Text, _wizard._pApp, MapUtil.enumLayerType.All)
                If pLandCover Is Nothing Then
                    ' externally added dataset
                    errorProvider.SetError(cbxLandCoverDataset, "Specified land cover dataset does not exist in map.")
                    bGood = False
                Else
                    ' Make sure there's no problem with the land cover dataset.
                    If TypeOf pLandCover Is IRasterLayer Then
                        ' Make sure that the raster dataset has an attribute table.
                        ' If not, ask the user if wants to build a raster attribute table
                        ' for the dataset. This is an issue because much time has been
                        ' spent on the land cover datasets we received from the customer.
                        Dim pRasterLayer As IRasterLayer = pLandCover
                        ' The same raster layer object is cast to IAttributeTable to ask whether a
                        ' raster attribute table exists.
                        Dim pAttributeTable As IAttributeTable = pRasterLayer

                        If pAttributeTable.AttributeTable Is Nothing Then
                            If MsgBox("The selected land cover dataset is a raster dataset which " & vbCrLf & _
                                    "does not seem to have an attribute table.  An attribute " & vbCrLf & _
                                    "table is required for habitat patch classification." & vbCrLf & vbCrLf & _
                                    "Do you want to build an attribute table for it?", _
                                    MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                                Try
                                    ' Builds the table in place through the geoprocessing tool. On
                                    ' success execution falls through to the coordinate system
                                    ' checks, so the raster must still pass those before the
                                    ' method returns True.
                                    MapUtil.execGeoProcess("BuildRasterAttributeTable_management", pRasterLayer, "OVERWRITE", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                Catch ex As Exception
                                    AppUtil.reportException(ex, "Unable to create attribute table for raster dataset.", Nothing, Nothing, Nothing)
                                    errorProvider.SetError(cbxLandCoverDataset, "Raster dataset has no attribute table.")
                                    bGood = False
                                    Return bGood
                                End Try
                            Else
                                errorProvider.SetError(cbxLandCoverDataset, "Raster dataset has no attribute table.")
                                bGood = False
                                Return bGood
                            End If
                        End If
                    End If

                    Dim pGeoDataset As IGeoDataset = pLandCover

                    ' A missing spatial reference and an unknown coordinate system are treated the
                    ' same: both make the dataset unusable until a coordinate system is defined.
                    If pGeoDataset.SpatialReference Is Nothing OrElse (TypeOf pGeoDataset.SpatialReference Is IUnknownCoordinateSystem) Then
                        errorProvider.SetError(cbxLandCoverDataset, "Land cover dataset does not have a coordinate " & vbCrLf & _
                                "system. Please define its coordinate system " & vbCrLf & _
                                "before continuing.")
                        If MsgBox("The selected land cover dataset does not have a defined " & vbCrLf & _
                                "coordinate system, which is required by Habitat Priority " & vbCrLf & _
                                "Planner. " & vbCrLf & vbCrLf & _
                                "Do you want to define its coordinate system now?", _
                                MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            ' invoke the "Define Projection" tool
                            MapUtil.invokeGeoProcess("DefineProjection_management", _wizard._pApp, Me.Handle.ToInt32)
                        End If
                        bGood = False
                    ElseIf Not (TypeOf pGeoDataset.SpatialReference Is IProjectedCoordinateSystem) Then
                        errorProvider.SetError(cbxLandCoverDataset, "Land cover dataset does not have a projected coordinate " & vbCrLf & _
                                "system, which is required by Habitat Priority Planner. " & vbCrLf & _
                                "Please project the dataset and select the projected dataset.")
                        If MsgBox("The selected land cover dataset does not have a projected " & vbCrLf & _
                                "coordinate system, which is required by Habitat Priority " & vbCrLf & _
                                "Planner. " & vbCrLf & vbCrLf & _
                                "Do you want to project the dataset now?", _
                                MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            ' invoke the appropriate "Project" tool.
                            Dim toolInvoked As String = Nothing
                            ' Rasters and feature layers need different projection tools, so the
                            ' tool name is chosen from the layer type.
                            If TypeOf pLandCover Is IRasterLayer Then
                                toolInvoked = "ProjectRaster_management"
                            Else
                                toolInvoked = "Project_management"
                            End If

                            MapUtil.invokeGeoProcess(toolInvoked, _wizard._pApp, Me.Handle.ToInt32)
                        End If
                        bGood = False
                    Else
                        bGood = True
                    End If
                End If
            Catch ex As Exception
                AppUtil.reportException(ex, "Failed to validate land cover dataset.", Nothing, Nothing, Nothing)
                errorProvider.SetError(cbxLandCoverDataset, "Failed to validate land cover dataset." & vbCrLf & ex.Message)
                bGood = False
            End Try
        End If

        Return bGood
    End Function

    ''' <summary>
    ''' Full validation run by the wizard before moving on. The error provider is cleared first.
    ''' Checks then run in a fixed order and stop at the first failure, so only one error is shown
    ''' at a time: land cover dataset, map-view extent, map layer choice, numeric patch size, unit,
    ''' then the shape of the extent polygon.
    ''' </summary>
    Public Function checkUserInputs() As Boolean Implements WizardPage.checkUserInputs
        Dim bGood As Boolean

        errorProvider.Clear()

        If Not checkLandCoverDataset() Then
            ' error has been reported by checkLandCoverDataset(). Nothing to do here.
            bGood = False
        ElseIf optMapViewExtent.Checked AndAlso Not CheckMapAndRasterExtents() Then
            ' CheckMapAndRasterExtents() reports proper error. Nothing to do here.
            bGood = False
        ElseIf optMapLayerExtent.Checked AndAlso cbxMapLayer.SelectedIndex < 0 Then
            errorProvider.SetError(cbxMapLayer, "Please select a map layer!")
            bGood = False
        ElseIf chkLimitPatchSize.Checked AndAlso Not IsNumeric(txtMinPatchSize.Text) Then
            errorProvider.SetError(txtMinPatchSize, "Please specify the minimal patch size (numeric)!")
            bGood = False
        ElseIf chkLimitPatchSize.Checked AndAlso cbxPatchSizeUnit.SelectedIndex < 0 Then
            errorProvider.SetError(cbxPatchSizeUnit, "Please select a unit!")
            bGood = False
        Else
            ' Runs only after every simple input check has passed, because compiling the layer
            ' geometry requires a valid layer name.
            If optMapLayerExtent.Checked AndAlso cbxMapLayer.SelectedIndex >= 0 Then
                ' Check the selected polygons of the map layer used for defining analysis extent.
                Dim pLayer As ILayer
                Dim pPolygon As IPolygon

                Try
                    ' Get the selected features of the layer. Dissolve and compile them in a single polygon.
                    pLayer = MapUtil.GetLayerByName(extentMapLayerName, _wizard._pApp, MapUtil.enumLayerType.Vector)
                    ' Merges the layer's features, or only the selected ones when use-selected is
                    ' checked, into one polygon used to clip the land cover data.
                    pPolygon = AbstractHabitatClassifier.compileSelectedGeometries(pLayer, extentMapLayerUseSelected)

                    ' Check to make sure that the user selected features in the layer are
                    ' adjcent to each other. Otherwise, the landcover dataset will not be
                    ' clipped properly because the clipping polygon does not have a complete
                    ' outer ring.
                    If pPolygon.ExteriorRingCount > 1 Then
                        errorProvider.SetError(cbxMapLayer, "The (selected) polygon features in the map layer " & vbCrLf & _
                                "will be used for defining the analysis extent." & vbCrLf & _
                                "However, some of the polygons are not adjacent." & vbCrLf & _
                                "As a result, the landcover layer can not be correctly " & vbCrLf & _
                                "clipped. Please select polygons that are adjacent or " & vbCrLf & _
                                "use another map layer for defining analysis extent.")
                        Return False
                    End If
                Catch ex As Exception
                    AppUtil.reportException(ex, "Failed to validate the map layer defining analysis extent.", Nothing, Nothing, Nothing)
                    errorProvider.SetError(cbxMapLayer, "Failed to validate map layer." & vbCrLf & ex.Message)
                    bGood = False
                    Return bGood
                End Try
            End If

            ' Everything looks ok.
            bGood = True
        End If

        Return bGood
    End Function

    ''' <summary>
    ''' On the first call only, fills the combo boxes before restoring settings, because
    ''' FindStringExact can only match items already in the lists. Settings are restored in
    ''' dependency order: the layer before the extent option, so the checked-changed handler sees a
    ''' selection; the extent option before use-selected, whose Enabled state depends on it. A saved
    ''' name missing from the map gives index -1, which clears the selection.
    ''' </summary>
    Public Sub tryForward() Implements WizardPage.tryForward
        If _initialized Then Return
        OnActiveViewContentsChanged()
        AddHandler CType(_wizard.map, IActiveViewEvents_Event).ItemAdded, AddressOf OnActiveViewItemAdded
        AddHandler CType(_wizard.map, IActiveViewEvents_Event).ItemDeleted, AddressOf OnActiveViewItemDeleted
        Dim settings As HabitatClassificationSettings = _wizard.settings
        If Not settings Is Nothing Then
            ' Setting SelectedIndex fires cbxLandCoverDataset_SelectedIndexChanged, which
            ' revalidates the dataset and may show message boxes while the page is being restored.
            cbxLandCoverDataset.SelectedIndex = cbxLandCoverDataset.FindStringExact(settings.landCoverDataset)
            If Not settings.extentMapLayerName Is Nothing Then cbxMapLayer.SelectedIndex = cbxMapLayer.FindStringExact(settings.extentMapLayerName)
            Select Case settings.analysisExtent
                Case HabitatClassificationSettings.AnalysisExtentType.extentMapView : optMapViewExtent.Checked = True
                Case HabitatClassificationSettings.AnalysisExtentType.extentLandCoverLayer : optLandCoverExtent.Checked = True
                Case HabitatClassificationSettings.AnalysisExtentType.extentMapLayer : optMapLayerExtent.Checked = True
            End Select
            ' Restored only if checkUseSelected left the checkbox enabled, so a saved flag cannot
            ' turn on use-selected for a layer that now has no selection.
            chkUseSelected.Checked = chkUseSelected.Enabled AndAlso settings.extentMapLayerUseSelected
            chkLimitPatchSize.Checked = settings.limitPatchSize
            If settings.limitPatchSize Then
                txtMinPatchSize.Text = CStr(settings.minimalPatchSize)
                If Not settings.patchSizeUnits Is Nothing Then cbxPatchSizeUnit.SelectedIndex = cbxPatchSizeUnit.FindStringExact(settings.patchSizeUnits)
            End If
        End If
        _initialized = True
    End Sub

    ''' <summary>
    ''' Detaches the map event handlers added by the first tryForward; without this the map keeps
    ''' calling into this page after it is discarded.
    ''' </summary>
    Public Sub removeMapHandlers()
        RemoveHandler CType(_wizard.map, IActiveViewEvents_Event).ItemAdded, AddressOf OnActiveViewItemAdded
        RemoveHandler CType(_wizard.map, IActiveViewEvents_Event).ItemDeleted, AddressOf OnActiveViewItemDeleted
    End Sub

    Private Sub OnActiveViewItemAdded(ByVal item As Object)
        OnActiveViewContentsChanged()
    End Sub

    Private Sub OnActiveViewItemDeleted(ByVal item As Object)
        OnActiveViewContentsChanged()
    End Sub

    ''' <summary>
    ''' Rebuilds both combo lists from the map's current layers while keeping the user's choices.
    ''' Current texts are saved before clearing and reselected by exact name afterwards. Example: if
    ''' the chosen layer was deleted, FindStringExact returns -1 and the selection is cleared.
    ''' </summary>
    Private Sub OnActiveViewContentsChanged()
        Dim landCover As String = cbxLandCoverDataset.Text
        Dim mapLayer As String = cbxMapLayer.Text

        cbxLandCoverDataset.Items.Clear()
        cbxMapLayer.Items.Clear()

        For i As Integer = 0 To _wizard.map.LayerCount - 1
            Dim layer As ILayer = _wizard.map.Layer(i)
            ' Invalid layers, such as those with broken data sources, are skipped so they cannot
            ' be offered or chosen.
            If Not layer.Valid Then
                Continue For
            End If

            If TypeOf layer Is IRasterLayer Then
                cbxLandCoverDataset.Items.Add(layer.Name)
            ElseIf TypeOf layer Is IFeatureLayer Then
                Dim featureLayer As IFeatureLayer = layer
                ' Polygon feature layers qualify both as land cover and as extent layers. Rasters
                ' are land cover only, and other feature types appear in neither list.
                If featureLayer.FeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then
                    cbxLandCoverDataset.Items.Add(layer.Name)
                    cbxMapLayer.Items.Add(layer.Name)
                End If
            End If
        Next i

        cbxLandCoverDataset.SelectedIndex = cbxLandCoverDataset.FindStringExact(landCover)
        cbxMapLayer.SelectedIndex = cbxMapLayer.FindStringExact(mapLayer)
    End Sub

    Private Sub btnSelectLandCoverDataset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectLandCoverDataset.Click
        MsgBox("Coming soon.")
    End Sub

    ''' <summary>
    ''' When the hosting form is not modal, the Tab key is handled here and moves focus forward
    ''' through the page's controls.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not Me.ParentForm.Modal AndAlso e.KeyCode.Equals(Keys.Tab) Then
            e.Handled = True
            Me.ProcessTabKey(True)
        End If
    End Sub

    ''' <summary>
    ''' Focus rectangles are always drawn when hosted modelessly; a modal parent keeps the default
    ''' behaviour.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            If Me.ParentForm.Modal Then
                Return MyBase.ShowFocusCues
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each new choice clears the old error and revalidates immediately, so raster table and
    ''' coordinate system prompts appear as soon as a layer is picked.
    ''' </summary>
    Private Sub cbxLandCoverDataset_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxLandCoverDataset.SelectedIndexChanged
        errorProvider.SetError(cbxLandCoverDataset, Nothing)
        checkLandCoverDataset()
    End Sub
End Class
