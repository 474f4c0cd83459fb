' Turns a land cover feature dataset into habitat patch polygons. It copies the source into a
' temporary shapefile workspace, clips it to the chosen analysis extent, overlays any land use
' scenarios, reclassifies and dissolves the classes into single-part patches, then copies the
' result to the output file and adds fields, metadata, a report and KML. createPatches drives
' every step and shares state with the helpers through private fields: the temp folder and
' workspace, the land cover spatial reference, and the clip polygon with its saved shapefile name.
' The helpers pass shapefile names relative to the temp folder from one step to the next.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices

''' <summary>
''' Vector-based classifier; the only public entry point is the createPatches override, and the temp
''' workspace exists only while it runs.
''' </summary>
Public Class FeatureHabitatClassifier
    Inherits AbstractHabitatClassifier

#Region "CTOR"
    ''' <summary>
    ''' Only hands the arguments to the base class; no temp folder or workspace is created until
    ''' createPatches calls initialize.
    ''' </summary>
    Public Sub New(ByVal settings As HabitatClassificationSettings, ByVal pApp As ESRI.ArcGIS.Framework.IApplication, ByVal hWnd As Integer)
        MyBase.New(settings, pApp, hWnd)
    End Sub
#End Region

    ''' <summary>
    ''' Every intermediate path is built as this folder plus "\" plus a shapefile name; cleanUp
    ''' deletes the folder and sets this back to Nothing.
    ''' </summary>
    Private _tempDir As String
    ''' <summary>
    ''' Shapefile workspace over _tempDir, so feature classes are opened and created here by their
    ''' ".shp" file name.
    ''' </summary>
    Private _tempWorkspace As IFeatureWorkspace
    ''' <summary>
    ''' Read from the extracted land cover; the clip polygon is projected into it and the saved clip
    ''' shapefile is created with it.
    ''' </summary>
    Private _spatialReference As ISpatialReference
    Private _pClipPolygon As IPolygon
    ''' <summary>
    ''' Name of the clip shapefile inside _tempDir, used as the clip features for the land cover and
    ''' for each scenario layer.
    ''' </summary>
    Private _clipLayerName As String
    '=================================================================
    Private Sub initialize()
        _tempDir = AppUtil.createTempDir("hpp\reclass_")

        Dim pWorkspaceFactory As IWorkspaceFactory
        pWorkspaceFactory = New ShapefileWorkspaceFactoryClass
        Dim folder As String = _tempDir & "\"
        ' Must run before anything writes to _tempDir, which is why createPatches calls initialize
        ' first.
        _tempWorkspace = pWorkspaceFactory.OpenFromFile(folder, 0)
    End Sub
    '=================================================================
    Public Overrides Sub createPatches()
        ' Counts one step for each unconditional Advance call below (nine), plus one for each
        ' optional step. For example, a map-view extent with two scenarios and KML only gives 9 +
        ' 1 + 2 + 1 = 13.
        Dim progressMax As Integer = 9
        If _settings.analysisExtent <> HabitatClassificationSettings.AnalysisExtentType.extentLandCoverLayer Then _
            progressMax = progressMax + 1
        If _settings.landUseScenarios IsNot Nothing Then _
            progressMax = progressMax + _settings.landUseScenarios.Length
        If _settings.limitPatchSize Then _
            progressMax = progressMax + 1
        If _settings.generateKml Then _
            progressMax = progressMax + 1
        If _settings.generateReport Then _
            progressMax = progressMax + 1
        ' Created outside the Try so that the Finally block can always close the dialog.
        Dim pProg As New ProgressHelper(progressMax, "Creating Habitats", _hWnd)
        Try
            ' Start time reused to compute processingTime before the metadata, before the report
            ' and at the very end.
            Dim startTicks As Long = DateTime.Now.Ticks

            pProg.Advance("Preparing habitat classification...")
            initialize()

            pProg.Advance("Extracting land cover dataset...")
            Dim landCoverName As String = extractLandCover()
            Dim landCoverFeatureClass As IFeatureClass = _tempWorkspace.OpenFeatureClass(landCoverName)
            _spatialReference = DirectCast(landCoverFeatureClass, IGeoDataset).SpatialReference
            ' Only projected data is accepted; the coordinate unit name is kept in _baseUnit.
            If TypeOf _spatialReference Is IProjectedCoordinateSystem Then
                Dim baseSpatialRef As IProjectedCoordinateSystem = DirectCast(_spatialReference, IProjectedCoordinateSystem)
                _baseUnit = baseSpatialRef.CoordinateUnit.Name
            Else
                Throw New Exception("Land cover raster is not projected.")
            End If

            pProg.Advance("Determining analysis extent...")
            Select Case _settings.analysisExtent
                Case HabitatClassificationSettings.AnalysisExtentType.extentMapView
                    Dim activeView As IActiveView = DirectCast(_map, IActiveView)
                    ' The visible map extent becomes a rectangle and is projected into the land
                    ' cover's spatial reference.
                    _pClipPolygon = MapUtil.ConvertEnvelopeToPolygon(activeView.Extent.Envelope)
                    _pClipPolygon.Project(_spatialReference)

                Case HabitatClassificationSettings.AnalysisExtentType.extentLandCoverLayer
                    ' Already in the land cover's coordinates, so no projection is needed.
                    _pClipPolygon = MapUtil.ConvertEnvelopeToPolygon(DirectCast(landCoverFeatureClass, IGeoDataset).Extent.Envelope)

                Case HabitatClassificationSettings.AnalysisExtentType.extentMapLayer
                    Dim pFLayer As ILayer = MapUtil.GetLayerByName(_settings.extentMapLayerName, _app, MapUtil.enumLayerType.Vector)
                    _pClipPolygon = AbstractHabitatClassifier.compileSelectedGeometries(pFLayer, _settings.extentMapLayerUseSelected)
                    ' Selected polygons that do not touch give more than one exterior ring, for
                    ' example two separate parcels, and are rejected before any clipping.
                    If _pClipPolygon.ExteriorRingCount > 1 Then
                        Throw New Exception("The polygons used for the selected extent are not adjacent." & ControlChars.NewLine & _
                                            "As a result, the landcover layer can not be correctly clipped." & ControlChars.NewLine & _
                                            "Please use polygons that are adjacent for your selected extent.")
                    End If
                    _pClipPolygon.Project(_spatialReference)
            End Select
            ' Saved only after projection, so the shapefile geometry matches _spatialReference.
            _clipLayerName = saveClipPolygonAsShapefile()

            ' Releases the handle on the extracted shapefile before later steps clip, union and
            ' edit it.
            If Marshal.IsComObject(landCoverFeatureClass) Then Marshal.FinalReleaseComObject(landCoverFeatureClass)

            Dim clippedLandCover As String = Nothing
            'clip is used because it does not require cleaning and refactoring and creates fewer edges
            '... but it does NOT retain source attributes
            If _settings.analysisExtent <> HabitatClassificationSettings.AnalysisExtentType.extentLandCoverLayer Then
                pProg.Advance("Clipping land cover dataset...")
                ' Skipped for the land cover extent, because the clip polygon would then be the
                ' data's own envelope.
                clippedLandCover = clipFeatures(landCoverName)
            Else
                clippedLandCover = landCoverName
            End If

            Dim usableLandCover As String = clippedLandCover

            If _settings.landUseScenarios IsNot Nothing Then
                ' Scenarios are applied in array order. Each output feeds the next one, so where
                ' two scenarios overlap, the later one's class value wins.
                For Each pScenario As HabitatClassificationSettings.LandUseScenario In _settings.landUseScenarios
                    pProg.Advance("Applying land use scenario: " & pScenario.layerName & "...")
                    usableLandCover = applyLandUseScenario(usableLandCover, pScenario)
                Next
            End If

            pProg.Advance("Reclassifying land cover...")
            ' Reclassification edits this shapefile in place. With no clip and no scenarios, that
            ' is the extracted copy, never the user's source file.
            Dim habitatPatchFile As String = reclassifyLandCover(usableLandCover)
            pProg.Advance("Copies habitats to the specified location...")
            ' All later edits work on the output file, not on the temp copy.
            MapUtil.CopyFeatures(_tempDir & "\" & habitatPatchFile, _settings.outputPatchFile)

            pProg.Advance("Creating and populating default habitat fields...")
            Dim patchFeatureClass As IFeatureClass = MapUtil.ReturnFeatureClass(_settings.outputPatchFile)
            buildDefaultHabitatFields(patchFeatureClass)

            If _settings.limitPatchSize Then
                pProg.Advance("Removing undersized habitats...")
                removeSmallPatches(patchFeatureClass)
            End If

            pProg.Advance("Identifying edge habitats...")
            identifyEdgePatches(patchFeatureClass, _pClipPolygon)

            pProg.Advance("Cleaning habitat feature class...")
            removeUnwantedFields(patchFeatureClass)

            ' Layer index 0 is treated as the layer just added. It is added even when
            ' addPatchToMap is off, because the metadata and KML steps need a layer.
            MapUtil.AddFeatureLayerToMapFromFile(_settings.outputPatchFile, _map, _settings.outputPatchName)
            Dim habFLayer As IFeatureLayer = DirectCast(_map.Layer(0), IFeatureLayer)

            pProg.Advance("Creating metadata for habitat layer...")

            ' Recorded before the metadata text is built, so the metadata carries the elapsed time
            ' so far.
            _settings.processingTime = HabitatAnalysis.formatProcessingTime(New TimeSpan(DateTime.Now.Ticks - startTicks))
            Dim strMetadata As String = MapUtil.ReturnPatchMetadata(_settings)
            MapUtil.CreateMetadata(habFLayer, strMetadata, False)

            If _settings.generateReport Then
                pProg.Advance("Creating classification report...")
                _settings.processingTime = HabitatAnalysis.formatProcessingTime(New TimeSpan(DateTime.Now.Ticks - startTicks))
                HabitatClassificationReport.createReport(_settings)
            End If

            If _settings.generateKml Then
                pProg.Advance("Generating KML document for habitat layer...")
                ' The popup settings are set on the layer before it is exported to KML.
                Dim habitatPatchesPopup As IHTMLPopupInfo = DirectCast(habFLayer, IHTMLPopupInfo)
                habitatPatchesPopup.HTMLPopupEnabled = True
                habitatPatchesPopup.HTMLPresentationStyle = esriHTMLPopupStyle.esriHTMLPopupStyleTwoColumnTable
                MapUtil.saveLayerAsKml(habFLayer, _settings.kmlFile)
            End If

            If Marshal.IsComObject(patchFeatureClass) Then Marshal.FinalReleaseComObject(patchFeatureClass)

            If Not _settings.addPatchToMap Then
                ' Removes the temporary map layer again when the user did not ask for it.
                _map.DeleteLayer(_map.Layer(0))
            End If

            _settings.processingTime = HabitatAnalysis.formatProcessingTime(New TimeSpan(DateTime.Now.Ticks - startTicks))

        Catch ex As Exception
            ' The message is prefixed and the original exception is kept as InnerException.
            Throw New Exception("Failed to create habitat patches because: " & ex.Message, ex)
        Finally
            ' Deletes the temp folder before the progress dialog closes, on both success and
            ' failure.
            cleanUp()
            pProg.KillDialog()
        End Try
    End Sub
    '=================================================================
    Private Sub cleanUp()
        Try
            ' The workspace is released before the folder is removed, so the workspace object no
            ' longer holds the shapefiles in it.
            If _tempWorkspace IsNot Nothing Then If Marshal.IsComObject(_tempWorkspace) Then Marshal.FinalReleaseComObject(_tempWorkspace)
            If _tempDir IsNot Nothing Then
                AppUtil.removeTempDir(_tempDir)
                _tempDir = Nothing
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    '=================================================================
    Private Function extractLandCover() As String
        'copies original land cover into analysis and converts to polygons, if needed
        Try
            ' A fixed name is used, because initialize gives each run a fresh temp folder.
            Dim extractedLandCover As String = "ExtractedLandCover.shp"
            MapUtil.CopyFeatures(_settings.landCoverFile, _tempDir & "\" & extractedLandCover)
            ' A missing output file is turned into an exception, so later steps never open a file
            ' that is not there.
            If Not System.IO.File.Exists(_tempDir & "\" & extractedLandCover) Then Throw New Exception("Failed to extract the land cover dataset.")
            Return extractedLandCover
        Catch ex As Exception
            Throw New Exception("Unable to extract the specified land cover dataset because: " & ex.Message, ex)
        End Try
    End Function
    '=================================================================
    Private Function clipFeatures(ByVal featureClassName As String) As String
        Try
            ' A unique name is needed because clipFeatures runs once for the land cover and once
            ' for each scenario in the same folder.
            Dim shapeFileName As String = AppUtil.getUniqueFileName(_tempDir, "ClippedLandClass", ".shp")
            ' Arguments are input, clip features and output. _clipLayerName must already be set,
            ' which createPatches ensures by saving the clip polygon first.
            MapUtil.execGeoProcess("Clip_Analysis", _tempDir & "\" & featureClassName, _tempDir & "\" & _clipLayerName, _tempDir & "\" & shapeFileName)
            If Not IO.File.Exists(_tempDir & "\" & shapeFileName) Then Throw New Exception("Failed to clip the land cover dataset.")
            Return shapeFileName
        Catch ex As Exception
            ' The message names only the input; the cause is kept in the inner exception.
            Throw New Exception("Unable to clip feature class: " & featureClassName, ex)
        End Try
    End Function
    '=================================================================
    Private Function saveClipPolygonAsShapefile() As String
        Try
            ' The polygon geometry definition takes the land cover spatial reference, so the clip
            ' features line up with the data they clip.
            Dim pGeometryDef As IGeometryDef = New GeometryDef
            Dim pGeometryDefEdit As IGeometryDefEdit = DirectCast(pGeometryDef, IGeometryDefEdit)
            With pGeometryDefEdit
                .GeometryType = esriGeometryType.esriGeometryPolygon
                .SpatialReference = _spatialReference
            End With

            Dim pGeometryField As IField = New Field
            Dim pFieldEdit As IFieldEdit = DirectCast(pGeometryField, IFieldEdit)
            With pFieldEdit
                .Name = "Shape"
                .Type = esriFieldType.esriFieldTypeGeometry
                .GeometryDef = pGeometryDef
            End With

            ' The field list holds only the geometry field; the shapefile needs no attributes,
            ' just the one clip shape.
            Dim pFields As IFields = New Fields
            Dim pFieldsEdit As IFieldsEdit = DirectCast(pFields, IFieldsEdit)
            pFieldsEdit.AddField(pGeometryField)

            ' Always the same name, and holds exactly one feature: _pClipPolygon.
            Dim pFC As IFeatureClass = _tempWorkspace.CreateFeatureClass("SavedClipPolygon.shp", pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
            Dim pF As IFeature = pFC.CreateFeature()
            pF.Shape = _pClipPolygon
            pF.Store()
            ' The feature and class are released so the new shapefile is not held open when
            ' Clip_Analysis reads it.
            If Marshal.IsComObject(pF) Then Marshal.FinalReleaseComObject(pF)
            If Marshal.IsComObject(pFC) Then Marshal.FinalReleaseComObject(pFC)

            Return "SavedClipPolygon.shp"
        Catch ex As Exception
            Throw New Exception("Unable to save geometry as new feature class because: " & ex.Message, ex)
        End Try
    End Function
    '=================================================================
    Private Function applyLandUseScenario(ByVal landCoverName As String, ByVal pScenario As HabitatClassificationSettings.LandUseScenario) As String
        ' Own dialog whose maximum of 7 matches the seven Advance calls in this function.
        Dim pProg As New ProgressHelper(7, "Land Use Scenario: " & pScenario.layerName, _hWnd)
        Try
            pProg.Advance("Exporting land use layer...")
            Dim landUseName As String = AppUtil.getUniqueFileName(_tempDir, "Scenario", ".shp")
            Dim pFLayer As ILayer = MapUtil.GetLayerByName(pScenario.layerName, _app, MapUtil.enumLayerType.Vector)

            ' The scenario's useSelected flag is passed on, so the export follows the user's
            ' selection choice for that layer.
            MapUtil.CopyFeatures(DirectCast(pFLayer, IFeatureLayer), _tempDir & "\" & landUseName, pScenario.useSelected)
            If Marshal.IsComObject(pFLayer) Then Marshal.FinalReleaseComObject(pFLayer)


            pProg.Advance("Clipping land use layer...")
            ' The clipped copy replaces the exported one; the unclipped export stays in the temp
            ' folder until cleanUp.
            landUseName = clipFeatures(landUseName)


            pProg.Advance("Removing unwanted fields from land use layer...")
            Dim lFC As IFeatureClass = _tempWorkspace.OpenFeatureClass(landUseName)
            ' Strips the scenario layer's own attributes so they do not carry into the union
            ' below.
            MapUtil.TableUtil.removeFieldsExcept(lFC, "")

            pProg.Advance("Preparing land use fields for spatial join...")

            ' Marker field: every scenario polygon gets the scenario's class value in it.
            Dim pField As IField = MapUtil.TableUtil.CreateField("HPP_LUSV", esriFieldType.esriFieldTypeInteger, 80, 2)
            lFC.AddField(pField)

            Dim pCursor As IFeatureCursor
            ' A cursor with no filter, so the value is written to every feature.
            MapUtil.calculateField(lFC.Update(Nothing, False), "HPP_LUSV", pScenario.classValue.ToString)
            If Marshal.IsComObject(lFC) Then Marshal.FinalReleaseComObject(lFC)

            pProg.Advance("Joining land use and land cover layers...")
            Dim newLandCover As String = AppUtil.getUniqueFileName(_tempDir, "LandCover_w_Scenario", ".shp")
            ' Union of the current land cover and the scenario, keeping all attributes. Pieces
            ' outside the scenario carry no scenario value; for example, with classValue 5 only
            ' the overlapping pieces have HPP_LUSV = 5.
            MapUtil.execGeoProcess("Union_Analysis", "'" & _tempDir & "\" & landCoverName & "';'" & _tempDir & "\" & landUseName & "'", _tempDir & "\" & newLandCover, "ALL")

            pProg.Advance("Updating land cover classes...")
            Dim pQF As IQueryFilter
            Dim pNewFC As IFeatureClass = _tempWorkspace.OpenFeatureClass(newLandCover)
            pQF = MapUtil.createQueryFilter("HPP_LUSV = " & pScenario.classValue)
            ' Only the overlapping pieces are selected; their land cover value is overwritten with
            ' the scenario class.
            pCursor = pNewFC.Update(pQF, False)
            MapUtil.calculateField(pCursor, _settings.landCoverValueField, pScenario.classValue.ToString)

            pProg.Advance("Cleaning land cover feature class...")
            ' Keeps only the land cover value field, dropping HPP_LUSV so the next scenario can
            ' add it again.
            MapUtil.TableUtil.removeFieldsExcept(pNewFC, _settings.landCoverValueField)
            If Marshal.IsComObject(pNewFC) Then Marshal.FinalReleaseComObject(pNewFC)

            Return newLandCover
        Catch ex As Exception
            Throw New Exception("Unable to apply land use scenario: " & pScenario.layerName, ex)
        Finally
            pProg.KillDialog()
        End Try
    End Function
    '=================================================================
    Private Function reclassifyLandCover(ByVal landCoverFile As String) As String
        Dim pProg As ProgressHelper = Nothing
        Try
            'convert the landCoverFile polygons into new patches

            Dim reclassDict As New Dictionary(Of Integer, Integer)
            ' Only classes flagged for reclassification go into the map. A duplicate classValue
            ' makes Dictionary.Add throw, and that error is wrapped below.
            For Each pLandCoverClass As HabitatClassificationSettings.LandCoverClass In _settings.landCoverClasses
                If pLandCoverClass.reclassification Then
                    reclassDict.Add(pLandCoverClass.classValue, pLandCoverClass.newValue)
                End If
            Next

            Dim pFC As IFeatureClass = MapUtil.ReturnFeatureClass(_tempDir & "\" & landCoverFile)

            'get number of features
            Dim featCount As Integer = pFC.FeatureCount(Nothing)
            ' The dialog is sized from the feature count taken before any features are deleted.
            pProg = New ProgressHelper(1 + (2 * featCount), "Reclassifying Habitats", _hWnd)

            pProg.Advance("Reclassifying land cover classes...")
            'find the field to reclassify
            Dim pFldIndex As Integer = pFC.FindField(_settings.landCoverValueField)

            'reclassify the landcover values if they are in the reclassified dictionary
            'delete all other features
            Dim pCursor As IFeatureCursor = pFC.Update(Nothing, True)
            Dim pFeat As IFeature = pCursor.NextFeature()
            Dim lccValue As Integer
            While pFeat IsNot Nothing
                pProg.Advance()
                lccValue = CInt(pFeat.Value(pFldIndex))
                ' Example: with the map {1→10, 2→10}, a feature of value 1 becomes 10, and a
                ' feature of value 3 is deleted because it has no entry.
                If reclassDict.ContainsKey(lccValue) Then
                    pFeat.Value(pFldIndex) = reclassDict(lccValue)
                    pFeat.Store()
                Else
                    pCursor.DeleteFeature()
                End If
                pFeat = pCursor.NextFeature()
            End While
            ' Cursor and class are released so the edits are finished before Dissolve reads the
            ' same shapefile.
            If Marshal.IsComObject(pCursor) Then Marshal.FinalReleaseComObject(pCursor)

            If Marshal.IsComObject(pFC) Then Marshal.FinalReleaseComObject(pFC)

            'dissolve the reclassified features into single-part polygons
            Dim habitatPatchFile As String = "HabitatPatches.shp"
            pProg.Advance("Dissolving land cover classes into habitats...")
            ' Dissolving on the value field with SINGLE_PART merges touching polygons that share a
            ' new value into one patch, while separate areas stay separate patches. For example,
            ' touching classes 1 and 2, both mapped to 10, become one patch.
            MapUtil.execGeoProcess("Dissolve_management", _tempDir & "\" & landCoverFile, _tempDir & "\" & habitatPatchFile,
                                   _settings.landCoverValueField, "", "SINGLE_PART")
            ' As with the other geoprocessing steps, only the presence of the output file proves
            ' the dissolve worked.
            If Not System.IO.File.Exists(_tempDir & "\" & habitatPatchFile) Then Throw New Exception("Failed to dissolve habitat patches.")
            Return habitatPatchFile
        Catch ex As Exception
            Throw New Exception("Unable to reclassify land cover layer because: " & ex.Message, ex)
        Finally
            If pProg IsNot Nothing Then pProg.KillDialog()
        End Try
    End Function
End Class
