' Turns a projected land cover raster into a file geodatabase feature class of habitat patches.
' createPatches drives the run. It sets a shared raster analysis environment in a temporary
' workspace and can clip the land cover to a map view or layer extent. It can also lay land use
' scenario polygons over the land cover. It then calls reclassifyRaster, buildRegionGroup and
' buildPatches in that order, followed by the field, edge-patch and size steps. The private
' helpers read _rasterEnvi for their output workspace and spatial reference, so they depend on
' createPatches having set it.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoDatabaseUI

''' <summary>
''' Settings, application, map, _isFileGeoDatabase and _baseUnit are used here without being
''' declared in this class; only the progress dialog and analysis environment for a run are held by
''' it.
''' </summary>
Public Class RasterHabitatClassifier
    Inherits AbstractHabitatClassifier

    ''' <summary>
    ''' Set once in createPatches to the land cover's projection, cell size and temp workspace.
    ''' applyLandUseScenarios, applyLandUseScenario, buildRegionGroup, reclassifyRaster and
    ''' clipRasterWithPolygon read its OutWorkspace or OutSpatialReference, so calling them before
    ''' createPatches finds it Nothing.
    ''' </summary>
    Private _rasterEnvi As IRasterAnalysisEnvironment
    ''' <summary>
    ''' Created in createPatches with the computed step count, and each Advance call uses one step.
    ''' buildPatches checks it for Nothing, so it can also run without a dialog.
    ''' </summary>
    Private _progressor As ProgressHelper

    ''' <summary>
    ''' Only hands the settings, application and window handle to the base class; nothing is
    ''' computed until createPatches.
    ''' </summary>
    Public Sub New(ByVal settings As HabitatClassificationSettings, ByVal pApp As ESRI.ArcGIS.Framework.IApplication, ByVal hWnd As Integer)
        MyBase.New(settings, pApp, hWnd)
    End Sub

    ''' <summary>
    ''' Runs the whole classification and rethrows any failure with a prefix. The Finally block
    ''' releases the working rasters, deletes the temp directory and closes the progress dialog
    ''' whether or not the run succeeded.
    ''' </summary>
    Public Overrides Sub createPatches()
        Dim pLCRaster As IRaster = Nothing 'land cover raster reclassed
        Dim pRegGrp As IRaster = Nothing 'region group raster
        Dim pPatchFC As IFeatureClass = Nothing 'resultant vector output patches
        Dim strTempDir As String = AppUtil.createTempDir("RasCls_")
        ' The 13 fixed steps are the nine Advance calls made here unconditionally plus the four
        ' made inside buildPatches. Each enabled option adds one, so with a map extent, scenarios,
        ' size limit, KML and report all on the count is 18.
        Dim iSteps As Integer = 13
        Dim newLCRaster As IRaster = Nothing
        If _settings.analysisExtent <> HabitatClassificationSettings.AnalysisExtentType.extentLandCoverLayer Then
            iSteps += 1
        End If
        If Not _settings.landUseScenarios Is Nothing Then
            iSteps += 1
        End If
        If _settings.limitPatchSize Then
            iSteps += 1
        End If
        If _settings.generateKml Then
            iSteps += 1
        End If
        If _settings.generateReport Then
            iSteps += 1
        End If
        _progressor = New ProgressHelper(iSteps, "Creating Habitats", _hWnd, Nothing)
        Try
            ' Start time in ticks. Elapsed time is recomputed from it before the metadata, before
            ' the report and at the end, so each of those sees the time up to that point.
            Dim dStart As Long = Date.Now.Ticks
            _progressor.Advance("Checking for and enabling Spatial Analyst extension...")
            ' Every raster operator below needs the Spatial Analyst extension, so the run stops
            ' with a message if it cannot be enabled.
            If Not MapUtil.CheckAndEnableExtension("esriSpatialAnalystUI.SAExtension.1") Then Throw New Exception("You must have the Spatial Analyst Extension to run this tool.")
            _progressor.Advance("Preparing habitat classification...")
            Dim pLcLayer As IRasterLayer = MapUtil.GetLayerByName(_settings.landCoverDataset, _app, MapUtil.enumLayerType.Raster)
            Dim pLCDataset As IRaster = pLcLayer.Raster
            Dim pLCRasterProps As IRasterProps = CType(pLCDataset, IRasterProps)
            ' A projected system is required because its linear unit name becomes _baseUnit. That
            ' name later forms area unit names, as "square " plus the unit, for the acre and
            ' hectare conversion.
            If TypeOf pLCRasterProps.SpatialReference Is IProjectedCoordinateSystem Then
                Dim pPCoordSys As IProjectedCoordinateSystem = pLCRasterProps.SpatialReference
                _baseUnit = pPCoordSys.CoordinateUnit.Name
            Else
                Throw New Exception("Land cover raster is not projected.  Please project before continuing.")
            End If
            ' Clipped, scenario, reclassified and region group rasters are all written to this
            ' temp workspace. The cell size follows the land cover's mean cell size and the output
            ' projection matches the land cover.
            Dim pTempWksp As IRasterWorkspace = MapUtil.SetRasterWorkspace(strTempDir)
            _rasterEnvi = New RasterAnalysis
            With _rasterEnvi
                .SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvMaxOf, pLCRasterProps.MeanCellSize)
                .OutSpatialReference = pLCRasterProps.SpatialReference
                .OutWorkspace = TryCast(pTempWksp, IWorkspace)
            End With
            _progressor.Advance("Determining analysis extent...")
            Dim pMapExtentPolygon As IPolygon = Nothing
            ' Only the land cover option sets the environment extent. The map view and map layer
            ' options build a polygon that is later used both to clip and to find edge patches;
            ' for the land cover option that polygon stays Nothing.
            Select Case _settings.analysisExtent
                Case HabitatClassificationSettings.AnalysisExtentType.extentMapView
                    Dim pActiveView As IActiveView = _map
                    pMapExtentPolygon = MapUtil.ConvertEnvelopeToPolygon(pActiveView.Extent.Envelope)
                    ' Projected in place so that the clip polygon and the raster share one
                    ' coordinate system.
                    pMapExtentPolygon.Project(_rasterEnvi.OutSpatialReference)
                Case HabitatClassificationSettings.AnalysisExtentType.extentLandCoverLayer
                    With _rasterEnvi
                        .SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCRasterProps.Extent)
                    End With
                Case HabitatClassificationSettings.AnalysisExtentType.extentMapLayer
                    Dim pLayer As ILayer = MapUtil.GetLayerByName(_settings.extentMapLayerName, _app, MapUtil.enumLayerType.Vector)
                    pMapExtentPolygon = AbstractHabitatClassifier.compileSelectedGeometries(pLayer, _settings.extentMapLayerUseSelected)
                    pMapExtentPolygon.Project(_rasterEnvi.OutSpatialReference)
                    ' The combined selection must form a single exterior ring; two separate
                    ' selected polygons give a count of 2 and stop the run.
                    If pMapExtentPolygon.ExteriorRingCount > 1 Then
                        Throw New Exception("The polygons used for the selected extent are not adjacent.<br>" & _
                                            "As a result, the landcover layer can not be correctly clipped.<br>" & _
                                            "Please use polygons that are adjacent for your selected extent.")
                    End If
            End Select
            Dim pLCAnalysisRaster As IRaster = Nothing
            ' With the land cover extent the layer's own raster is used directly; otherwise the
            ' clip yields a new raster in the temp workspace.
            If _settings.analysisExtent = HabitatClassificationSettings.AnalysisExtentType.extentLandCoverLayer Then
                pLCAnalysisRaster = pLCDataset
            Else
                _progressor.Advance("Clipping land cover layer...")
                pLCAnalysisRaster = MapUtil.ClipBySelectedPoly(pLCDataset, pMapExtentPolygon, _rasterEnvi)
            End If
            ' When scenarios are set, the land cover used from here on is a merged raster in which
            ' scenario classes override the original cells.
            If Not _settings.landUseScenarios Is Nothing Then
                _progressor.Advance("Processing landuse scenarios...")
                newLCRaster = applyLandUseScenarios(pLCAnalysisRaster)
                ' The clipped raster is in the temp workspace; the layer's own raster is kept.
                If Not pLCAnalysisRaster Is pLCDataset AndAlso Marshal.IsComObject(pLCAnalysisRaster) Then Marshal.FinalReleaseComObject(pLCAnalysisRaster)
            Else
                newLCRaster = pLCAnalysisRaster
            End If
            _progressor.Advance("Reclassifying the land cover dataset...")
            ' Order matters: reclassification keeps only habitat classes, region grouping numbers
            ' their connected areas, and buildPatches turns those regions into dissolved polygons
            ' in the output geodatabase.
            pLCRaster = reclassifyRaster(newLCRaster)
            _progressor.Advance("Building land cover regions...")
            pRegGrp = buildRegionGroup(pLCRaster)
            ' buildPatches advances the dialog four times itself and sets _isFileGeoDatabase,
            ' which the later field steps depend on.
            pPatchFC = buildPatches(pRegGrp)
            _progressor.Advance("Calculating habitat patch attributes...")

            'calculate habitat fields
            buildDefaultHabitatFields(pPatchFC)
            ' pMapExtentPolygon is Nothing here when the whole land cover layer is the extent.
            _progressor.Advance("Identifying edge patches...")
            'calculate edge patch fields (dissolve to get edge patch only and determine which PatchId(Max_gridcode) are edge patches)
            identifyEdgePatches(pPatchFC, pMapExtentPolygon)

            If _settings.limitPatchSize Then
                _progressor.Advance("Deleting undersized patches...")
                removeSmallPatches(pPatchFC)
            End If

            'drop unnecessary fields
            _progressor.Advance("Cleaning the habitat feature class...")
            removeUnwantedFields(pPatchFC)

            'add habitatpatch File to map
            MapUtil.AddFeatureLayerToMapFromFile(_settings.outputPatchFile, _map, _settings.outputPatchName)
            ' The patch layer that was just added is taken to be the top layer at index 0. The
            ' metadata, KML and removal steps all rely on that.
            Dim pHabFLayer As IFeatureLayer = _map.Layer(0)
            _progressor.Advance("Updating metadata...")
            _settings.processingTime = HabitatAnalysis.formatProcessingTime(New TimeSpan(Date.Now.Ticks - dStart))
            'Updating the metadata
            Dim patchMetadata As String = MapUtil.ReturnPatchMetadata(_settings)
            MapUtil.CreateMetadata(pHabFLayer, patchMetadata, False)

            If _settings.generateReport Then
                _progressor.Advance("Creating classification report...")
                _settings.processingTime = HabitatAnalysis.formatProcessingTime(New TimeSpan(Date.Now.Ticks - dStart))
                HabitatClassificationReport.createReport(_settings)
            End If

            If _settings.generateKml Then
                'export the layer to KML
                GC.Collect()
                _progressor.Advance("Generating KML document for habitat layer...")
                Dim pLayerHtml As IHTMLPopupInfo = pHabFLayer
                pLayerHtml.HTMLPopupEnabled = True
                pLayerHtml.HTMLPresentationStyle = esriHTMLPopupStyle.esriHTMLPopupStyleTwoColumnTable
                MapUtil.saveLayerAsKml(pHabFLayer, _settings.kmlFile)
            End If
            ' The layer was added only to write metadata and export KML. When it is not wanted on
            ' the map it is removed again, while the feature class stays in the geodatabase.
            If Not _settings.addPatchToMap Then
                _map.DeleteLayer(_map.Layer(0))
            End If
            _settings.processingTime = HabitatAnalysis.formatProcessingTime(New TimeSpan(Date.Now.Ticks - dStart))
        Catch ex As Exception
            ' Messages nest across the methods, as in "Failed to create habitat patches because:
            ' An error occurred while extracting patches because: ...". The original exception is
            ' kept as InnerException.
            Throw New Exception("Failed to create habitat patches because: " & ex.Message, ex)
        Finally
            ' The release order runs from the output back to the input rasters. These rasters live
            ' in the temp directory, so they are freed before removeTempDir deletes it.
            If Not pPatchFC Is Nothing Then If Marshal.IsComObject(pPatchFC) Then Marshal.FinalReleaseComObject(pPatchFC)
            If Not pRegGrp Is Nothing Then If Marshal.IsComObject(pRegGrp) Then Marshal.FinalReleaseComObject(pRegGrp)
            If Not pLCRaster Is Nothing Then If Marshal.IsComObject(pLCRaster) Then Marshal.FinalReleaseComObject(pLCRaster)
            If Not newLCRaster Is Nothing Then If Marshal.IsComObject(newLCRaster) Then Marshal.FinalReleaseComObject(newLCRaster)
            AppUtil.removeTempDir(strTempDir)
            _progressor.KillDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one raster per scenario and merges them over the land cover. It returns the merged
    ''' raster, or Nothing when the scenario array is empty.
    ''' </summary>
    Private Function applyLandUseScenarios(ByVal pLCRaster As IRaster) As IRaster
        Try
            Dim LuScenarioRasters As IArray = New ArrayClass
            Dim pLCProps As IRasterProps = pLCRaster
            Dim pRasterEnv As IRasterAnalysisEnvironment = New RasterAnalysis
            With pRasterEnv
                .SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.MeanCellSize.X)
                .SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.Extent)
                .OutSpatialReference = pLCProps.SpatialReference
                .OutWorkspace = _rasterEnvi.OutWorkspace
            End With
            Dim iLUsCount As Integer
            ' Because of the mask set in applyLandUseScenario, each scenario raster holds its
            ' class value only inside its polygons and NoData elsewhere.
            For iLUsCount = 0 To _settings.landUseScenarios.Length - 1
                LuScenarioRasters.Add(applyLandUseScenario(_settings.landUseScenarios(iLUsCount), pLCProps, pLCRaster))
            Next
            Dim pMapAlgebraOp As IMapAlgebraOp = New RasterMapAlgebraOp
            ' The environment is set again on the map algebra operator itself, so Execute uses the
            ' land cover's cell size, extent, projection and temp workspace.
            pRasterEnv = pMapAlgebraOp
            With pRasterEnv
                .SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.MeanCellSize.X)
                .SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.Extent)
                .OutSpatialReference = pLCProps.SpatialReference
                .OutWorkspace = _rasterEnvi.OutWorkspace
            End With
            If LuScenarioRasters.Count > 0 Then
                Dim iRasterNumber As Integer
                Dim pmyFormula As String = ""
                ' Builds the Merge expression in scenario order; with two scenarios it becomes
                ' "Merge([raster0], [raster1], [landcover])". Merge takes the first input that has
                ' data at a cell, so earlier scenarios win over later ones, and all of them win
                ' over the land cover.
                For iRasterNumber = 0 To LuScenarioRasters.Count - 1
                    pMapAlgebraOp.BindRaster(DirectCast(LuScenarioRasters.Element(iRasterNumber), IGeoDataset), "raster" & iRasterNumber)
                    If iRasterNumber = 0 Then
                        pmyFormula = "Merge([raster" & iRasterNumber & "], "
                    Else
                        pmyFormula &= "[raster" & iRasterNumber & "], "
                    End If
                Next
                ' Bound last, so the original land cover only fills cells that no scenario covers.
                pMapAlgebraOp.BindRaster(pLCRaster, "landcover")
                Dim myFormula As String = pmyFormula & "[landcover])"
                Dim myChangedLCRaster As IRaster = pMapAlgebraOp.Execute(myFormula)
                ' The scenario rasters are in the temp workspace, so they are released before it is removed.
                For iRasterNumber = 0 To LuScenarioRasters.Count - 1
                    If Marshal.IsComObject(LuScenarioRasters.Element(iRasterNumber)) Then Marshal.FinalReleaseComObject(LuScenarioRasters.Element(iRasterNumber))
                Next
                Return myChangedLCRaster
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception("An error has occurred while applying land use scenarios because: " & ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Produces a raster with the land cover's cell size and extent that equals the scenario's
    ''' class value where the scenario polygons lie and NoData elsewhere.
    ''' </summary>
    Private Function applyLandUseScenario(ByVal changeScenario As HabitatClassificationSettings.LandUseScenario, ByVal pRasterProps As IRasterProps, ByVal pLCRaster As IRaster) As IRaster
        Try
            Dim pLayer As ILayer = MapUtil.GetLayerByName(changeScenario.layerName, _app, MapUtil.enumLayerType.Vector)
            Dim pLayerF As IFeatureLayer = TryCast(pLayer, IFeatureLayer)
            Dim dScenarioClassValue As Double = changeScenario.classValue
            Dim pTarget As IFeatureClass = Nothing
            ' With useSelected, the geoprocessor dissolves the named layer, working on its
            ' selected features, into one feature class in the temp workspace that serves as the
            ' mask. Otherwise the layer's whole feature class is the mask.
            If changeScenario.useSelected Then
                Dim strDissPoly As String = "SelectedFeat"
                MapUtil.execGeoProcess("Dissolve_management", changeScenario.layerName, _rasterEnvi.OutWorkspace.PathName & "\" & strDissPoly, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                pTarget = MapUtil.ReturnFeatureClass(_rasterEnvi.OutWorkspace.PathName & "\" & strDissPoly)
            Else
                pTarget = pLayerF.FeatureClass
            End If
            GC.Collect()
            Dim pRasterReclassOp As IReclassOp = New RasterReclassOp
            Dim pReclassEnv As IRasterAnalysisEnvironment = pRasterReclassOp
            With pReclassEnv
                .SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pRasterProps.MeanCellSize.X)
                .SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pRasterProps.Extent)
                .OutSpatialReference = pRasterProps.SpatialReference
                .OutWorkspace = _rasterEnvi.OutWorkspace
                ' The mask limits output to cells inside the target polygons; cells outside become
                ' NoData.
                .Mask = pTarget
            End With
            Dim numberRemap As INumberRemap = New NumberRemap
            ' Every value in the first band's attribute table maps to the scenario class, so all
            ' land cover inside the mask becomes that class. CInt rounds, so a class value of 4.6
            ' becomes 5.
            Dim pRasterBand As IRasterBand = CType(pLCRaster, IRasterBandCollection).Item(0)
            Dim pTable As ITable = pRasterBand.AttributeTable
            Dim pCursor As ICursor = pTable.Search(Nothing, True)
            Dim pRow As IRow = pCursor.NextRow()
            Dim ifield As Integer = pRow.Fields.FindField("Value")
            While Not pRow Is Nothing
                numberRemap.MapValue(CInt(pRow.Value(ifield)), CInt(dScenarioClassValue))
                pRow = pCursor.NextRow()
            End While
            If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)
            ' False keeps values that are missing from the remap, but every table value is
            ' remapped, so only the mask decides where the output has data.
            Dim pChangedLC As IRaster = pRasterReclassOp.ReclassByRemap(pLCRaster, numberRemap, False)
            Return pChangedLC
        Catch ex As Exception
            Throw New Exception("An error occurred while applying land use changes because: " & ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Fills the patch fields after createDefaultHabitatFields: area in base units, acres and
    ''' hectares, class name and value, and Patch_ID. It then deletes the Max_ fields left by the
    ''' dissolve. It relies on _baseUnit and _isFileGeoDatabase having been set by createPatches and
    ''' buildPatches.
    ''' </summary>
    Private Sub calculateHppFields(ByVal pPatchFeatureClass As IFeatureClass)
        Try
            'calculate a few fields now
            createDefaultHabitatFields(pPatchFeatureClass)

            'calculated area fields
            Dim dConvFactorToAcres As Double = MapUtil.UnitsUtil.getUnitsConversionFactor("square " & _baseUnit, "acres")
            ' The factors are used as divisors in the acre and hectare calculations below, which
            ' run only after Area_Size has been filled.
            Dim dConvFactorToHectares As Double = MapUtil.UnitsUtil.getUnitsConversionFactor("square " & _baseUnit, "hectares")
            Dim pCalculator As ICalculator
            Dim pCursor As IFeatureCursor
            GC.Collect()
            ' Each calculation opens a fresh update cursor and releases it and its calculator
            ' before the next calculation opens another.
            pCursor = pPatchFeatureClass.Update(Nothing, True)
            pCalculator = New Calculator
            With pCalculator
                .Cursor = pCursor
                .Field = "Area_Size"
                .Expression = "[" & "Shape_Area" & "]"
            End With
            pCalculator.Calculate()
            If Marshal.IsComObject(pCalculator) Then Marshal.FinalReleaseComObject(pCalculator)
            If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)
            Try
                GC.Collect()
                ' Simple classification names every patch Habitat with value 1, whatever its land
                ' cover class.
                If _settings.classificationType = "Simple" Then
                    pCursor = pPatchFeatureClass.Update(Nothing, True)
                    pCalculator = New Calculator
                    With pCalculator
                        .Cursor = pCursor
                        .Field = "Cls_Name"
                        .Expression = """" & "Habitat" & """"
                    End With
                    pCalculator.Calculate()
                    If Marshal.IsComObject(pCalculator) Then Marshal.FinalReleaseComObject(pCalculator)
                    If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

                    pCursor = pPatchFeatureClass.Update(Nothing, True)
                    Dim pCalculator1 As ICalculator = New Calculator
                    With pCalculator1
                        .Cursor = pCursor
                        .Field = "Cls_Value"
                        .Expression = "1"
                    End With
                    pCalculator1.Calculate()
                    If Marshal.IsComObject(pCalculator1) Then Marshal.FinalReleaseComObject(pCalculator1)
                    If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)
                End If
                ' Unique and Grouped classification label each patch by the reclassified value
                ' held in the maximum link code from the dissolve. Classes that share one newValue
                ' match the same patches, so the later class in the array sets the name.
                If _settings.classificationType = "Unique" OrElse _settings.classificationType = "Grouped" Then
                    Dim iInc As Integer
                    For iInc = 0 To _settings.landCoverClasses.Length - 1
                        If _settings.landCoverClasses(iInc).reclassification Then
                            'set upd cursor and filter on linkcategory
                            Dim pFilter As IQueryFilter = New QueryFilter
                            ' Shapefile field names are limited to ten characters, which is why
                            ' the names for the non-geodatabase case are shortened.
                            If _isFileGeoDatabase Then
                                pFilter.WhereClause = "Max_GRIDCODE_1 = " & _settings.landCoverClasses(iInc).newValue
                            Else
                                pFilter.WhereClause = "Max_GRID_1 = " & _settings.landCoverClasses(iInc).newValue
                            End If
                            ' Classes with no matching patches are skipped, so no cursor or
                            ' calculator is opened for them.
                            If pPatchFeatureClass.FeatureCount(pFilter) > 0 Then
                                pCursor = pPatchFeatureClass.Update(pFilter, True)
                                pCalculator = New Calculator
                                With pCalculator
                                    .Cursor = pCursor
                                    .Expression = """" & _settings.landCoverClasses(iInc).newName & """"
                                    .Field = "Cls_Name"
                                End With
                                pCalculator.Calculate()
                                If Marshal.IsComObject(pCalculator) Then Marshal.FinalReleaseComObject(pCalculator)
                                If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

                                'for each selected link record, set class value
                                pCursor = pPatchFeatureClass.Update(pFilter, True)
                                Dim pCalculatorValue As ICalculator = New Calculator
                                With pCalculatorValue
                                    .Cursor = pCursor
                                    .Expression = "" & _settings.landCoverClasses(iInc).newValue & ""
                                    .Field = "Cls_Value"
                                End With
                                pCalculatorValue.Calculate()
                                If Marshal.IsComObject(pCalculatorValue) Then Marshal.FinalReleaseComObject(pCalculatorValue)
                                If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception
                Throw New Exception("An error occurred while calculating areas because: " & ex.Message, ex)
            End Try

            GC.Collect()
            pCursor = pPatchFeatureClass.Update(Nothing, True)
            Dim pArea_Acres_Calc As ICalculator = New Calculator
            With pArea_Acres_Calc
                .Cursor = pCursor
                .Field = "Area_Acre"
                ' With a factor of 4046.86, an Area_Size of 8093.72 gives an Area_Acre of 2.
                .Expression = "[Area_Size] / " & dConvFactorToAcres
            End With
            pArea_Acres_Calc.Calculate()
            If Marshal.IsComObject(pArea_Acres_Calc) Then Marshal.FinalReleaseComObject(pArea_Acres_Calc)
            If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

            GC.Collect()
            pCursor = pPatchFeatureClass.Update(Nothing, True)
            Dim pArea_Hect_Calc As ICalculator = New Calculator
            With pArea_Hect_Calc
                .Cursor = pCursor
                .Field = "Area_Hect"
                .Expression = "[Area_Size] / " & dConvFactorToHectares
            End With
            pArea_Hect_Calc.Calculate()
            If Marshal.IsComObject(pArea_Hect_Calc) Then Marshal.FinalReleaseComObject(pArea_Hect_Calc)
            If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

            ' Patch_ID copies the dissolve's maximum of the region code, which is the region
            ' number itself because the dissolve groups by that code.
            GC.Collect()
            pCursor = pPatchFeatureClass.Update(Nothing, True)
            Dim pPatchIdCalculator As ICalculator = New Calculator
            With pPatchIdCalculator
                .Cursor = pCursor
                .Field = "Patch_ID"
                If _isFileGeoDatabase Then
                    .Expression = "[Max_GRIDCODE]"
                Else
                    .Expression = "[Max_GRIDCO]"
                End If
            End With
            pPatchIdCalculator.Calculate()
            If Marshal.IsComObject(pPatchIdCalculator) Then Marshal.FinalReleaseComObject(pPatchIdCalculator)
            If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

            ' The Max_ fields are deleted only after Patch_ID, Cls_Name and Cls_Value have been
            ' taken from them.
            With pPatchFeatureClass
                If _isFileGeoDatabase Then
                    .DeleteField(pPatchFeatureClass.Fields.Field(pPatchFeatureClass.Fields.FindField("Max_GRIDCODE")))
                    .DeleteField(pPatchFeatureClass.Fields.Field(pPatchFeatureClass.Fields.FindField("Max_GRIDCODE_1")))
                Else
                    .DeleteField(pPatchFeatureClass.Fields.Field(pPatchFeatureClass.Fields.FindField("Max_GRIDCO")))
                    .DeleteField(pPatchFeatureClass.Fields.Field(pPatchFeatureClass.Fields.FindField("Max_GRID_1")))
                End If
            End With

        Catch ex As Exception
            Throw New Exception("An error occurred while calculating HPP fields (such as areas) because: " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the region group raster into dissolved habitat patch polygons named after the
    ''' output file, in its file geodatabase. The region Value and the Link class are turned into
    ''' polygons separately, unioned, then dissolved by region code, keeping the maximum of both
    ''' codes. The intermediate _value, _link and _union feature classes are deleted in Finally on
    ''' success or failure.
    ''' </summary>
    Public Function buildPatches(ByVal pRaster As IRaster) As IFeatureClass
        Dim pLCProps As IRasterProps = Nothing
        Dim pValueFC As IFeatureClass = Nothing
        Dim pWksp As IWorkspace = Nothing
        Dim pLinkFC As IFeatureClass = Nothing
        Dim pPatchFC As IFeatureClass = Nothing
        Dim pUnionFC As IFeatureClass = Nothing
        Try
            'set output workspace and get input props
            Dim WorkspaceName As String = MapUtil.SplitWorkspaceName(_settings.outputPatchFile)
            Dim FileName As String = MapUtil.SplitFileName(_settings.outputPatchFile)
            'Set our geodatabase workspace
            Dim pWksFact As IWorkspaceFactory
            ' Any path not ending in .gdb stops here, so the output always goes to a file
            ' geodatabase and this flag selects the long field names used later.
            _isFileGeoDatabase = Right(WorkspaceName, 4) = ".gdb"
            If _isFileGeoDatabase Then
                pWksFact = New FileGDBWorkspaceFactory
                pWksp = pWksFact.OpenFromFile(WorkspaceName, 0)
            Else
                Throw New Exception("File GeoDatabase is expected for habitat classification.")
            End If
            pLCProps = pRaster
            'create a feature class of polygons from value grid
            If (Not _progressor Is Nothing) Then _progressor.Advance("Creating region polygons from land cover raster...")
            Try
                GC.Collect()
                Dim pValueRasterDescriptor As IRasterDescriptor = New RasterDescriptor
                ' Value holds the region number from RegionGroup. The False passed to the
                ' conversion leaves polygons unsimplified, so their edges follow cell boundaries.
                pValueRasterDescriptor.Create(pRaster, Nothing, "Value")
                Dim pValueConversionOp As IConversionOp = New RasterConversionOp
                With CType(pValueConversionOp, IRasterAnalysisEnvironment)
                    .OutSpatialReference = pLCProps.SpatialReference
                    .SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.MeanCellSize.X)
                    ' Passing pRaster as the snap raster keeps the conversion aligned to its
                    ' cells.
                    .SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.Extent, pRaster)
                End With
                pValueFC = pValueConversionOp.RasterDataToPolygonFeatureData(pValueRasterDescriptor, _
                                                              pWksp, FileName + "_value", False)
                If Marshal.IsComObject(pValueRasterDescriptor) Then Marshal.FinalReleaseComObject(pValueRasterDescriptor)
                If Marshal.IsComObject(pValueConversionOp) Then Marshal.FinalReleaseComObject(pValueConversionOp)
            Catch ex As Exception
                Throw New Exception("An error occurred while converting the 'value' raster to polygons because: " & ex.Message, ex)
            End Try

            'create a feature class of polygons from link grid
            If (Not _progressor Is Nothing) Then _progressor.Advance("Creating link polygons from land cover raster......")

            Try
                GC.Collect()
                Dim pLinkRasterDescriptor As IRasterDescriptor = New RasterDescriptor
                ' Link holds each region's original class value, added by RegionGroup, so these
                ' polygons carry class codes instead of region numbers.
                pLinkRasterDescriptor.Create(pRaster, Nothing, "Link")
                Dim pLinkConversionOp As IConversionOp = New RasterConversionOp
                With CType(pLinkConversionOp, IRasterAnalysisEnvironment)
                    .OutSpatialReference = pLCProps.SpatialReference
                    .SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.MeanCellSize.X)
                    .SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.Extent, pRaster)
                End With
                pLinkFC = pLinkConversionOp.RasterDataToPolygonFeatureData(pLinkRasterDescriptor, _
                                                                        pWksp, FileName + "_link", False)
                If Marshal.IsComObject(pLinkRasterDescriptor) Then Marshal.FinalReleaseComObject(pLinkRasterDescriptor)
                If Marshal.IsComObject(pLinkConversionOp) Then Marshal.FinalReleaseComObject(pLinkConversionOp)
            Catch ex As Exception
                Throw New Exception("An error occurred while converting the 'link' raster to polygons because: " & ex.Message, ex)
            End Try

            'create a union feature class of the two
            If (Not _progressor Is Nothing) Then _progressor.Advance("Generating unions of link and region polygons...")
            Try
                Const UNION_ANALYSIS As String = "Union_analysis"
                ' The union splits both polygon sets at shared edges with a 0.001 cluster
                ' tolerance and keeps all attributes. The link input's GRIDCODE arrives renamed to
                ' GRIDCODE_1, which the dissolve and the field steps use.
                MapUtil.execGeoProcess(UNION_ANALYSIS, _
                                        "'" + WorkspaceName + "\" + FileName + "_value'; " + _
                                        "'" + WorkspaceName + "\" + FileName + "_link'", _
                                        WorkspaceName + "\" + FileName + "_union", "All", "0.001", _
                                        Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                pUnionFC = CType(pWksp, IFeatureWorkspace).OpenFeatureClass(FileName + "_union")
            Catch ex As Exception
                Throw New Exception("An error occurred while creating union of the value and link rasters because: " & ex.Message, ex)
            End Try

            'dissolve union to create the final habitat patch where codes equal and are contiguous
            If (Not _progressor Is Nothing) Then _progressor.Advance("Creating habitat patches...")
            Try
                ' Dissolving on GRIDCODE merges all pieces of one region into a single multipart
                ' feature. MAX of GRIDCODE repeats the region number, and MAX of GRIDCODE_1 gives
                ' its class because each region has one class; two union pieces of region 7 with
                ' link 5 become one feature carrying 7 and 5.
                MapUtil.execGeoProcess("Dissolve_management", _
                               WorkspaceName + "\" + FileName + "_union", _
                               WorkspaceName + "\" + FileName, _
                               "GRIDCODE", "GRIDCODE MAX;GRIDCODE_1 MAX", "MULTI_PART", _
                               Nothing, Nothing, Nothing, Nothing, Nothing)

            Catch ex As Exception
                Throw New Exception("An error occurred while dissolving patches because: " & ex.Message, ex)
            End Try

            pPatchFC = CType(pWksp, IFeatureWorkspace).OpenFeatureClass(FileName)

            Return pPatchFC
        Catch ex As Exception
            Throw New Exception("An error occurred while extracting patches because: " & ex.Message, ex)
        Finally
            ' Cleanup errors are swallowed so they cannot hide the result or the original
            ' exception. The returned pPatchFC is opened separately and is not deleted here.
            Try
                If Not pValueFC Is Nothing Then
                    MapUtil.removeFeatureClass(pValueFC)
                End If
                If Not pLinkFC Is Nothing Then
                    MapUtil.removeFeatureClass(pLinkFC)
                End If
                If Not pUnionFC Is Nothing Then
                    MapUtil.removeFeatureClass(pUnionFC)
                End If
                If Not pWksp Is Nothing Then If Marshal.IsComObject(pWksp) Then Marshal.FinalReleaseComObject(pWksp)
                If Not pLCProps Is Nothing Then If Marshal.IsComObject(pLCProps) Then Marshal.FinalReleaseComObject(pLCProps)
            Catch ex As Exception

            End Try
        End Try
    End Function
    ''' <summary>
    ''' Groups connected cells of equal value into numbered regions in the temp workspace. It uses
    ''' eight-cell connectivity, groups within zones, adds a Link field with the original value and
    ''' excludes 0. Two separate blobs of class 10 become two regions, each with Link 10.
    ''' </summary>
    Private Function buildRegionGroup(ByVal pInRaster As IRaster) As IRaster
        Try
            GC.Collect()
            Dim pLCProps As IRasterProps = pInRaster
            Dim pInGeoDs As IGeoDataset = pInRaster
            Dim pGeneralizeOp As IGeneralizeOp = New ESRI.ArcGIS.SpatialAnalyst.RasterGeneralizeOp
            With CType(pGeneralizeOp, IRasterAnalysisEnvironment)
                .SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.MeanCellSize.X)
                .SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pLCProps.Extent, pInRaster)
                .OutSpatialReference = _rasterEnvi.OutSpatialReference
                .OutWorkspace = _rasterEnvi.OutWorkspace
            End With
            Dim pRegionGroup As IGeoDataset = pGeneralizeOp.RegionGroup(pInGeoDs, _
                                                                            True, True, True, 0)
            Return pRegionGroup
        Catch ex As Exception
            Throw New Exception("An error occurred while building region groups because: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Remaps each flagged land cover class to its new value through a raster descriptor, writing
    ''' the result to the temp workspace.
    ''' </summary>
    Private Function reclassifyRaster(ByVal pRaster As IRaster) As IRaster
        Try
            GC.Collect()
            Dim pGeoDs As IGeoDataset = pRaster
            Dim pFilterRasterDS As IRasterDescriptor = New RasterDescriptor
            ' The empty query filter keeps all rows; the field argument makes the reclassification
            ' read the configured land cover value field.
            pFilterRasterDS.Create(pGeoDs, New QueryFilter, _settings.landCoverValueField)
            pGeoDs = pFilterRasterDS
            Dim pReclassOp As IReclassOp = New RasterReclassOp
            Dim pRasEnv As IRasterAnalysisEnvironment = pReclassOp
            pRasEnv.OutWorkspace = (_rasterEnvi.OutWorkspace)
            Dim pNumRemap As INumberRemap = New NumberRemap
            Dim pReclassed As IRaster
            Dim i As Integer
            ' Only classes flagged for reclassification are put into the remap; the other classes
            ' are not habitat and become no data.
            For i = 0 To _settings.landCoverClasses.Length - 1
                If _settings.landCoverClasses(i).reclassification Then
                    pNumRemap.MapValue(_settings.landCoverClasses(i).classValue, _settings.landCoverClasses(i).newValue)
                End If
            Next
            Dim pRemap As IRemap = pNumRemap
            ' True sends values not in the remap to NoData. With class 1 flagged to newValue 10
            ' and class 2 unflagged, cells of 1 become 10 and cells of 2 become NoData, so region
            ' grouping sees only habitat.
            pReclassed = pReclassOp.ReclassByRemap(pGeoDs, pRemap, True)
            Return pReclassed
        Catch ex As Exception
            Throw New Exception("An error occurred while reclassifying raster layer because: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Extracts the cells inside a polygon into the temp workspace, with output projection taken
    ''' from _rasterEnvi.
    ''' </summary>
    Private Function clipRasterWithPolygon(ByVal pRaster As IRaster, ByVal pClipPolygon As IPolygon, ByVal pEnv As IRasterAnalysisEnvironment) As IRaster
        Try
            GC.Collect()
            Dim pClipGeo As IPolygon = pClipPolygon
            ' The polygon passed in is projected and simplified in place, so the caller's geometry
            ' changes too. Only the incoming environment's OutSpatialReference is read before the
            ' variable is pointed at the extraction operator.
            pClipGeo.Project(pEnv.OutSpatialReference)
            pClipGeo.SimplifyPreserveFromTo()
            Dim pRasterOp As IExtractionOp2 = New RasterExtractionOp
            pEnv = pRasterOp
            With pEnv
                .OutSpatialReference = _rasterEnvi.OutSpatialReference
                .OutWorkspace = _rasterEnvi.OutWorkspace
            End With
            ' True keeps the cells inside the polygon and sets those outside to NoData.
            Dim pRasterOut As IRaster = pRasterOp.Polygon(pRaster, pClipGeo, True)
            Return pRasterOut
        Catch ex As Exception
            Throw New Exception("An error occurred while clipping raster layer with a polygon because: " & ex.Message, ex)
        End Try

    End Function

End Class
