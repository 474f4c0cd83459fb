' Runs a set of landscape analyses on a habitat patch layer and writes each result as new
' attribute fields on a copy of that layer. runHabitatAnalyses builds an instance from the
' settings, and runAnalyses copies the patch layer, reads its units, and then calls the selected
' core and custom Calc methods in a fixed order before adding the result to the map. The Calc
' methods all share the copied feature class, the habitat count, the extent and the unit factors,
' which runAnalyses sets first. Each Calc method makes or reuses its fields, then walks an update
' cursor once over every habitat.
Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Public Class HabitatAnalysis

    ' Initial search factor used to initially search for nearest neighbors for newly generated habitats (as a percentage of the overall habitat extent)
    Shared _initSearchFactor As Double = 1 / (2 ^ 7)

    ' The search factor (as a percentage of the overall habitat extent) is increased by this amount each time we try to find a nearest neighbor
    ' for a newly generated habitat within "N" standard deviations of the expected nearest neighbor distance and no neighbor is found
    Shared _searchIncrement As Double = 2

    ' The following list of field names are created when generating new habitats
    Public Shared defaultHabitatFields() As String = {"Area_Size", "Area_Acre", "Area_Hect", "Patch_ID", "Cls_Value", "Cls_Name", "Is_Border"}

    ' The following list of field names are used by the various analyses that can be performed on habitats
    Public Shared coreAnalysisFields() As String = {"Core_Area", "Proximity", "Perim_Area", "NNeighbor", "NN_Patch"}

    ' Regexes used for identifying habitat analysis fields
    Shared _defaultFieldsRegex As System.Text.RegularExpressions.Regex
    ''' <summary>
    ''' Both regexes start as Nothing and are built on first use by the two matching functions
    ''' below.
    ''' </summary>
    Shared _coreFieldsRegex As System.Text.RegularExpressions.Regex

    ' Returns true if the given field name matches  the name of one of the default HPP habitat fields created when generating new habitats
    Public Shared Function isDefaultHabitatField(fieldName As String) As Boolean
        ' The pattern is anchored and case-insensitive, so "patch_id" matches but "Patch_ID2" and
        ' "My_Patch_ID" do not.
        If (_defaultFieldsRegex Is Nothing) Then _defaultFieldsRegex = New Text.RegularExpressions.Regex("^(" & Join(defaultHabitatFields, "|") & ")$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return _defaultFieldsRegex.IsMatch(fieldName)
    End Function
    ' Returns true if the given field name matches one of the fields used when running the core habitat analysis tasks.
    Public Shared Function isCoreAnalysisField(fieldName As String) As Boolean
        ' Built the same way as the default-field regex, so only whole-name matches such as
        ' "core_area" or "NNEIGHBOR" count.
        If (_coreFieldsRegex Is Nothing) Then _coreFieldsRegex = New Text.RegularExpressions.Regex("^(" & Join(coreAnalysisFields, "|") & ")$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return _coreFieldsRegex.IsMatch(fieldName)
    End Function

    ' Returns true if the given table has all of the default HPP habitat fields
    Public Shared Function hasDefaultHabitatFields(pTable As ITable) As Boolean
        ' Passes the whole default field list, so a table missing even one of the seven names
        ' returns False.
        Return MapUtil.TableUtil.hasFields(pTable, defaultHabitatFields)
    End Function
    ' Returns true if the given field appears to have been created by the HPP (with the exception of the default habitat fields)
    Public Shared Function likeHabitatAnalysisField(pField As IField) As Boolean
        ' A core field matches by name alone. Any other field matches only if its alias starts
        ' with "HPP_" in any case, which the core analyses use as their alias prefix. Default
        ' fields are excluded even if their alias carries that prefix, so removal never deletes
        ' the generated patch attributes.
        Return isCoreAnalysisField(pField.Name) OrElse (pField.AliasName.ToUpper.IndexOf("HPP_") = 0 AndAlso Not isDefaultHabitatField(pField.Name))
    End Function
    ' Returns true if the given table contains any fields that appear to have been created by the HPP
    Public Shared Function hasHabitatAnalysisFields(pTable As ITable) As Boolean
        ' Stops at the first matching field. An empty field list returns False.
        For i As Integer = 0 To pTable.Fields.FieldCount - 1
            If (likeHabitatAnalysisField(pTable.Fields.Field(i))) Then Return True
        Next
        Return False
    End Function
    ' Detects and removes any fields in the given habitat table that appear to have been added by the HPP
    Public Shared Sub removeHabitatAnalysisFields(pTable As ITable)
        ' Runs from the last index down because each DeleteField shifts the indexes of the fields
        ' after it. A forward loop would skip the field right after each one it deleted.
        For i As Integer = pTable.Fields.FieldCount - 1 To 0 Step -1
            Dim pField = pTable.Fields.Field(i)
            If (likeHabitatAnalysisField(pField)) Then pTable.DeleteField(pField)
        Next
    End Sub

    ' Returns a string containing a formated representation of the time elapsed to complete a given analysis
    Public Shared Function formatProcessingTime(timeSpan As System.TimeSpan) As String
        ' Only the two largest nonzero units are shown. For example, 1 hour 5 minutes 30 seconds
        ' gives "1 hours 5 minutes", and 45 seconds gives "45 seconds".
        If (timeSpan.Days > 0) Then
            Return timeSpan.Days & " days " & timeSpan.Hours & " hours " & timeSpan.Minutes & " minutes"
        ElseIf (timeSpan.Hours > 0) Then
            Return timeSpan.Hours & " hours " & timeSpan.Minutes & " minutes"
        ElseIf (timeSpan.Minutes > 0) Then
            Return timeSpan.Minutes & " minutes " & timeSpan.Seconds & " seconds"
        Else
            Return timeSpan.Seconds & " seconds"
        End If
    End Function

    ' Run the selected analyses on the given set of habitats
    Public Shared Sub runHabitatAnalyses(settings As HabitatAnalysisSettings, pApp As IApplication, hWnd As Integer)
        ' This is the only place an instance is created, because the constructor is private. Each
        ' run therefore gets fresh per-run state.
        Dim analysis As New HabitatAnalysis(settings, pApp, hWnd)
        analysis.runAnalyses()
    End Sub

    ' Holds the key settings for the analyses being run
    Private _settings As HabitatAnalysisSettings

    ' Holds a reference to the current instance of ArcGIS
    Dim _pApp As IApplication

    ' Holds a reference to the focus map of the current document
    Dim _map As IMap

    ' Holds the window handle used in generating progress bars
    Dim _hWnd As Integer

    ' Holds a reference to the feature class used to hold patches of the selected habitat
    Dim _pHabitatFeatureClass As IFeatureClass

    ' Holds the number of patches of the selected habitat that exist in the original patch raster
    Dim _habitatCount As Integer

    ' Holds the extent of the selected habitats
    Dim _habitatExtent As Double

    ' Holds the base units associated with the spatial projection of the habitat feature class
    Dim _baseUnits As String

    ' Holds the area conversion factor associated with the current settings and the base units
    Dim _areaFactor As Double

    ' Holds the distance conversion factor associated with the current settings and the base units
    Dim _distanceFactor As Double


    ''' <summary>
    ''' Only stores the inputs and caches the focus map. The feature class, counts and unit factors
    ''' stay unset until runAnalyses fills them.
    ''' </summary>
    Private Sub New(settings As HabitatAnalysisSettings, pApp As IApplication, hWnd As Integer)
        _settings = settings
        _pApp = pApp
        _hWnd = hWnd
        ' Assumes the application's document is an ArcMap document, because the cast would fail
        ' for any other document type.
        _map = DirectCast(pApp.Document, IMxDocument).FocusMap
    End Sub


    ' Runs each of the selected analysis against the selected habitat
    Private Sub runAnalyses()
        ' The base of 3 covers the three steps that always run: copying, preparing and generating
        ' metadata. Each optional step adds one. For example, with no append, core area and
        ' proximity selected and two custom analyses, the dialog is sized for 3+1+1+1+2 = 8
        ' advances.
        Dim analysisCount As Integer = 3
        If Not _settings.appendAnalyses Then analysisCount += 1
        If _settings.calculatePerimeterAreaRatio Then analysisCount += 1
        If _settings.calculateCoreArea Then analysisCount += 1
        If _settings.calculateNearestNeighbor Then analysisCount += 1
        If _settings.calculateProximity Then analysisCount += 1
        If _settings.customAnalyses IsNot Nothing Then analysisCount += _settings.customAnalyses.Length
        If _settings.generateReport Then analysisCount += 1
        If _settings.generateKml Then analysisCount += 1

        ' Every Advance call below must be matched by a count above, or the progress dialog's
        ' total will be off.
        Dim progFrm As New ProgressHelper(analysisCount, "Habitat Analysis", _hWnd, Nothing)

        Try
            Dim tickCount = DateTime.Now.Ticks

            ' tickCount is taken before the copy, so all three processingTime values include the
            ' copy time.
            progFrm.Advance("Copying habitat feature class...")
            Dim pPatchLayer As ILayer = MapUtil.GetLayerByName(_settings.patchLayerName, _pApp, MapUtil.enumLayerType.Vector)
            Dim pPatchDataset As IGeoDataset = pPatchLayer
            ' The extent is the larger side of the source layer's extent, read before the copy.
            ' For example, a 40000 by 25000 layer gives 40000, and the first nearest-neighbor
            ' search distance becomes 312.5.
            _habitatExtent = Math.Max(pPatchDataset.Extent.Width, pPatchDataset.Extent.Height)
            ' The analyses write to this copy at outputPatchFile, not to the source layer, and
            ' useSelectedPatches is passed through to control which features are copied.
            MapUtil.CopyFeatures(pPatchLayer, _settings.outputPatchFile, _settings.useSelectedPatches)
            ' Releases the source layer reference now, since later steps work only on the copied
            ' file.
            If System.Runtime.InteropServices.Marshal.IsComObject(pPatchLayer) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pPatchLayer)

            progFrm.Advance("Preparing habitat analysis...")
            ' Reopens the copy, and every Calc method reads and writes through this shared feature
            ' class.
            _pHabitatFeatureClass = MapUtil.ReturnFeatureClass(_settings.outputPatchFile)
            ' The count passed Nothing, so it counts every copied feature. The Calc methods use it
            ' only to size their progress dialogs and label the per-habitat messages.
            _habitatCount = _pHabitatFeatureClass.FeatureCount(Nothing)
            _baseUnits = getBaseUnits(_pHabitatFeatureClass)
            ' The "square " prefix turns the linear base unit into its area unit for the
            ' conversion. The code multiplies base-unit areas by this factor to report them in the
            ' chosen area units.
            _areaFactor = MapUtil.UnitsUtil.getUnitsConversionFactor("square " & _baseUnits, _settings.areaUnits)
            ' Base-unit distances and lengths are multiplied by this factor. CalcProximity and
            ' CalcCoreArea divide by it to turn user buffers back into base units.
            _distanceFactor = MapUtil.UnitsUtil.getUnitsConversionFactor(_baseUnits, _settings.distanceUnits)

            ' Without appending, earlier HPP fields are removed first. Each Calc method then finds
            ' its fields missing and creates them fresh, instead of skipping an analysis whose
            ' fields already exist.
            If Not _settings.appendAnalyses Then
                progFrm.Advance("Removing any existing habitat analysis fields...")
                removeHabitatAnalysisFields(_pHabitatFeatureClass)
            End If
            ' The core analyses run in this fixed order. An exception in any of them reaches the
            ' outer Catch and ends the whole run.
            If _settings.calculatePerimeterAreaRatio Then
                progFrm.Advance("Calculating perimeter/area ratio...")
                CalcPerimeterArea()
            End If
            If _settings.calculateCoreArea Then
                progFrm.Advance("Calculating core areas...")
                CalcCoreArea()
            End If
            If _settings.calculateProximity Then
                progFrm.Advance("Calculating proximity...")
                CalcProximity()
            End If
            If _settings.calculateNearestNeighbor Then
                progFrm.Advance("Calculating nearest neighbors...")
                CalcNearestNeighbor()
            End If
            ' Custom analyses run in the order given in the settings, one progress step each.
            If _settings.customAnalyses IsNot Nothing Then
                For i As Integer = 0 To _settings.customAnalyses.Length - 1
                    progFrm.Advance("Calculating custom analysis: " & _settings.customAnalyses(i).analysisName & "...")
                    ' Each custom analysis has its own Try, so a failure is reported and the loop
                    ' moves on to the next one instead of ending the run.
                    Try
                        ' Matching is exact and case-sensitive. An analysisType that matches no
                        ' Case still uses its progress step but computes nothing.
                        Select Case (_settings.customAnalyses(i).analysisType)
                            Case "Count"
                                CalcCount(_settings.customAnalyses(i))
                            Case "Distance To"
                                CalcDistanceToNearestFeatures(_settings.customAnalyses(i))
                            Case "Presence/Absence"
                                CalcPresenceAbsence(_settings.customAnalyses(i))
                            Case "Linear Distance Within"
                                CalcLinearDistanceWithin(_settings.customAnalyses(i))
                            Case "Polygon Overlay"
                                CalcPolygonOverlay(_settings.customAnalyses(i))
                        End Select
                    Catch ex As Exception
                        Call AppUtil.reportException(ex, "An error occurred during custom analysis: " & _settings.customAnalyses(i).analysisName, Nothing, Nothing, Nothing)
                    End Try
                Next
            End If

            progFrm.Advance("Generating metadata...")

            ' Add the patch feature class to the layer/map
            MapUtil.AddFeatureLayerToMapFromFile(_settings.outputPatchFile, _map, _settings.outputPatchName)
            ' The code takes index 0 as the layer just added. The layer is always added here
            ' because metadata and KML are produced from the map layer, and it is deleted again at
            ' the end when addToMap is off.
            Dim pFeatureLayer As IFeatureLayer = _map.Layer(0)

            ' Add metadata to the new feature class
            _settings.processingTime = formatProcessingTime(New System.TimeSpan(DateTime.Now.Ticks - tickCount))
            Dim metadata = MapUtil.ReturnAnalyzedPatchMetadata(_settings)
            MapUtil.CreateMetadata(pFeatureLayer, metadata, True)

            ' Create HTML report
            If (_settings.generateReport) Then
                progFrm.Advance("Creating analysis report...")
                ' Recomputed so the report's time includes metadata generation.
                _settings.processingTime = formatProcessingTime(New System.TimeSpan(DateTime.Now.Ticks - tickCount))
                Dim report = New HabitatAnalysisReporter()
                report.CreateReport(_settings)
            End If

            ' Convert to KML and add to project and KML file (if applicable)
            If (_settings.generateKml) Then
                progFrm.Advance("Generating KML document for habitat layer...")
                ' Two-column HTML popups are turned on for the layer before saveLayerAsKml is
                ' called, so the KML is produced from a layer that has popups enabled.
                DirectCast(pFeatureLayer, IHTMLPopupInfo).HTMLPopupEnabled = True
                DirectCast(pFeatureLayer, IHTMLPopupInfo).HTMLPresentationStyle = esriHTMLPopupStyle.esriHTMLPopupStyleTwoColumnTable
                MapUtil.saveLayerAsKml(pFeatureLayer, _settings.kmlFile)
            End If

            ' Remove it from the map if we don't really what to add it
            If (Not _settings.addToMap) Then _map.DeleteLayer(_map.Layer(0))

            ' Store the time taken to complete the analyses
            _settings.processingTime = formatProcessingTime(New System.TimeSpan(DateTime.Now.Ticks - tickCount))
        Catch ex As Exception
            ' Any failure, including one thrown by a Calc method's own wrapper, is rewrapped with
            ' its message prefixed, and the original is kept as the inner exception.
            Throw New Exception("Failed to perform habitat analysis because: " & ex.Message, ex)
        Finally
            ' The progress dialog is closed on success, on failure and on every early exit.
            progFrm.KillDialog()
        End Try
    End Sub


    ' Returns a string containing the base units for the given feature class
    Private Function getBaseUnits(pFeatureClass As IFeatureClass) As String
        ' The unit name comes from the feature class's spatial reference. A projected system gives
        ' its linear unit name, such as a meter unit, and a geographic system gives its angular
        ' unit name.
        Dim pGeoDataset As IGeoDataset = pFeatureClass
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference = pGeoDataset.SpatialReference
        Dim units As String
        If (TypeOf pSpatialReference Is ESRI.ArcGIS.Geometry.ProjectedCoordinateSystem) Then
            Dim pProjectedCoordinateSystem As IProjectedCoordinateSystem = pSpatialReference
            Dim pUnit As ILinearUnit = pProjectedCoordinateSystem.CoordinateUnit
            units = pUnit.Name
        ElseIf (TypeOf pSpatialReference Is ESRI.ArcGIS.Geometry.GeographicCoordinateSystem) Then
            Dim pGeographicCoordinateSystem As IGeographicCoordinateSystem = pSpatialReference
            Dim pUnit As IAngularUnit = pGeographicCoordinateSystem.CoordinateUnit
            units = pUnit.Name
        Else
            ' Any other spatial reference throws, which stops whichever analysis asked for the
            ' units.
            Throw New System.ApplicationException("Unknown coordinate system.")
        End If
        Return units
    End Function


    ' Calculates the habitat's nearest neighbor
    Private Sub CalcNearestNeighbor()
        Dim cntr As Integer
        ' Two setup advances plus one per habitat. The same 2 + count layout is used by the other
        ' core analyses.
        Dim pProgFrm As New ProgressHelper(2 + _habitatCount, "Landscape Analysis: Nearest Neighbor", _hWnd, Nothing)
        Try
            pProgFrm.Advance("Checking/creating analysis field(s)...")
            ' If both fields exist and the run is appending without overwrite, the previous values
            ' are kept and the method returns. The Exit Sub still passes through Finally, so the
            ' dialog closes.
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {"NNeighbor", "NN_Patch"})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                ' The distance field is a double in the chosen distance units, and NN_Patch stores
                ' the Patch_ID of the nearest patch rather than its object ID.
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField("NNeighbor", esriFieldType.esriFieldTypeDouble, 80, 2, "HPP_Nearest_Neighbor"),
                    MapUtil.TableUtil.CreateField("NN_Patch", esriFieldType.esriFieldTypeInteger, 80, 2, "HPP_Nearest_Patch_ID")
                }, True)
            End If

            ' The index lookups run after any field creation so they see the new fields.
            Dim nNeighborFld As Integer = _pHabitatFeatureClass.FindField("NNeighbor")
            Dim nPatchFld As Integer = _pHabitatFeatureClass.FindField("NN_Patch")
            Dim patchIdFld As Integer = _pHabitatFeatureClass.FindField("Patch_ID")
            Dim clsValFld As Integer = _pHabitatFeatureClass.FindField("Cls_Value")

            pProgFrm.Advance("Calculating nearest neighbor for habitats...")
            ' The update cursor recycles the feature object. Each feature's values must be written
            ' and UpdateFeature called before NextFeature reuses that object.
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                ' A full garbage collection runs on every tenth habitat (10, 20, 30 and so on),
                ' letting the runtime reclaim the COM wrappers created for earlier habitats.
                If (cntr Mod 10 = 0) Then GC.Collect()

                Dim pQueryFilter = New QueryFilterClass()
                ' Neighbors are only patches with the same Cls_Value, so each habitat class is
                ' measured on its own.
                pQueryFilter.WhereClause = "Cls_Value = " & CInt(pFeature.Value(clsValFld))

                ' The count includes the habitat itself, so a count of 1 means it is alone in its
                ' class and goes to the zero branch below.
                If (_pHabitatFeatureClass.FeatureCount(pQueryFilter) > 1) Then
                    Dim distances As New Dictionary(Of Integer, Double)
                    Dim nearestID As Integer = -1
                    Dim nearestPatchID As Integer = -1
                    Dim nearestDistance As Double = 0.0
                    Dim pGeoDataset = DirectCast(_pHabitatFeatureClass.FeatureDataset, IGeoDataset)
                    ' The search starts at 1/128 of the habitat extent and only grows from there.
                    Dim searchDistance As Double = _initSearchFactor * _habitatExtent
                    Dim pGeometry As IGeometry5 = pFeature.ShapeCopy
                    Dim pCenterPoint = pGeometry.CentroidEx
                    Dim pProximityOperator As IProximityOperator
                    ' In center mode, distances are measured from the habitat's centroid to each
                    ' neighbor's shape. Otherwise they are measured from the habitat's own
                    ' outline, so touching patches get 0.
                    If (_settings.nearestNeighborFromCenter) Then
                        pProximityOperator = pCenterPoint
                        ' Adding the smaller side of the habitat's envelope widens the first
                        ' centroid-based window. A thin 10 by 500 patch adds 10.
                        searchDistance += Math.Min(pGeometry.Envelope.Width, pGeometry.Envelope.Height)
                    Else
                        pProximityOperator = pFeature.ShapeCopy
                    End If
                    Dim somethingReturned As Boolean = False
                    While Not somethingReturned
                        ' A new envelope is built on each pass. The one-time setup above feeds
                        ' each pass, and only searchDistance changes between passes.
                        Dim pEnvelope = New EnvelopeClass()
                        pGeometry.QueryEnvelope(pEnvelope)
                        If (_settings.nearestNeighborFromCenter) Then
                            ' In center mode the window is a square of side 2 × searchDistance
                            ' centered on the centroid. Every point within searchDistance of the
                            ' centroid lies inside it.
                            pEnvelope.Width = searchDistance * 2
                            pEnvelope.Height = searchDistance * 2
                            pEnvelope.CenterAt(pCenterPoint)
                        Else
                            ' Otherwise the habitat's envelope is grown by searchDistance on each
                            ' side. Any shape within searchDistance of the habitat therefore
                            ' touches the window.
                            pEnvelope.Expand(searchDistance, searchDistance, False)
                        End If
                        Dim pSpatialFilter As ISpatialFilter = New SpatialFilterClass()
                        With pSpatialFilter
                            .Geometry = pEnvelope
                            .GeometryField = _pHabitatFeatureClass.ShapeFieldName
                            .WhereClause = "Cls_Value = " & CInt(pFeature.Value(clsValFld))
                            ' EnvelopeIntersects compares bounding boxes only, so candidates can
                            ' lie farther than searchDistance. The acceptance check below handles
                            ' this.
                            .SpatialRel = esriSpatialRelEnum.esriSpatialRelEnvelopeIntersects
                        End With
                        Dim ct = _pHabitatFeatureClass.FeatureCount(pSpatialFilter)
                        ' The habitat always falls inside its own window, so it takes more than
                        ' one hit to have any neighbor.
                        If (ct > 1) Then
                            Dim pFeatCursor = _pHabitatFeatureClass.Search(pSpatialFilter, False)
                            Dim pNeighborFeature = pFeatCursor.NextFeature
                            While Not (pNeighborFeature Is Nothing)
                                Dim neighborOID = pNeighborFeature.OID
                                ' The habitat itself is returned by the search and must not count
                                ' as its own nearest neighbor.
                                If (pFeature.OID <> neighborOID) Then
                                    Dim dist As Double
                                    ' Distances are cached by object ID across passes. When the
                                    ' window doubles, patches already measured in a smaller window
                                    ' are not measured again.
                                    If (distances.ContainsKey(neighborOID)) Then
                                        dist = distances(neighborOID)
                                    Else
                                        dist = pProximityOperator.ReturnDistance(pNeighborFeature.Shape)
                                        distances.Add(neighborOID, dist)
                                    End If
                                    ' The best match is kept across passes, which is valid because
                                    ' every larger window contains all candidates from the smaller
                                    ' ones.
                                    If (nearestID = -1 OrElse dist < nearestDistance) Then
                                        nearestDistance = dist
                                        nearestID = neighborOID
                                        nearestPatchID = pNeighborFeature.Value(patchIdFld)
                                        ' A distance of effectively zero means the patches touch
                                        ' or overlap. Nothing can be closer, so the scan of this
                                        ' window stops early.
                                        If (nearestDistance < 0.0000000001) Then Exit While
                                    End If
                                End If
                                pNeighborFeature = pFeatCursor.NextFeature()
                            End While

                        End If
                        ' A result is accepted only if it lies within searchDistance. For example,
                        ' starting at 100 with the nearest patch at 350 and a box-corner candidate
                        ' at 390, the search rejects at 100 and 200, then at 400 accepts 350,
                        ' because no unseen patch can be closer than the window radius.
                        If (nearestID <> -1 AndAlso nearestDistance <= searchDistance) Then
                            pFeature.Value(nNeighborFld) = nearestDistance * _distanceFactor
                            pFeature.Value(nPatchFld) = nearestPatchID
                            pFeatureCursor.UpdateFeature(pFeature)
                            somethingReturned = True
                        Else
                            ' No accepted neighbor, so the window doubles and the search repeats.
                            ' The cached distances and best candidate carry over.
                            searchDistance *= _searchIncrement
                        End If
                    End While
                Else
                    ' A habitat that is the only patch of its class gets distance 0 and patch ID
                    ' 0.
                    pFeature.Value(nNeighborFld) = 0.0
                    pFeature.Value(nPatchFld) = 0
                    pFeatureCursor.UpdateFeature(pFeature)
                End If
                pFeature = pFeatureCursor.NextFeature
            End While
        Catch ex As AccessViolationException
            ' Access violations get their own message suggesting the feature volume as the cause.
            ' All other exceptions are wrapped with a general message.
            Throw New Exception("Failed to calculate nearest neighbor. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate nearest neighbor.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try
    End Sub

    ' Calculates the habitat's proximity
    Private Sub CalcProximity()
        Dim cntr As Integer
        ' The progress dialog is sized for two setup steps plus one step per habitat.
        Dim pProgFrm As New ProgressHelper(2 + _habitatCount, "Landscape Analysis: Proximity", _hWnd, Nothing)

        Try
            pProgFrm.Advance("Checking/creating analysis field(s)...")
            ' The append and overwrite rules are the same as for nearest neighbor: existing values
            ' are kept only when appending without overwrite.
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {"Proximity"})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField("Proximity", esriFieldType.esriFieldTypeDouble, 80, 2, "HPP_Proximity")
                }, True)
            End If

            Dim proximityFld As Integer = _pHabitatFeatureClass.FindField("Proximity")
            Dim clsValFld As Integer = _pHabitatFeatureClass.FindField("Cls_Value")

            ' The buffer is entered in the chosen distance units, and dividing by the
            ' base-to-chosen factor returns it to base units. With base meters and kilometers
            ' chosen (factor 0.001), a 2 km buffer becomes 2000 m.
            Dim buff As Double = _settings.proximityBuffer / _distanceFactor
            pProgFrm.Advance("Calculating proximity for habitats...")
            ' Proximity is written on every habitat, including when the calculation fails, so
            ' every feature gets UpdateFeature.
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                If (cntr Mod 10 = 0) Then GC.Collect()

                Try
                    Dim pAreaGeometry As IGeometry = pFeature.ShapeCopy
                    ' The buffer contains the habitat itself, and its total area is the
                    ' denominator of the ratio.
                    Dim pPolygon = DirectCast(DirectCast(pAreaGeometry, ITopologicalOperator).Buffer(buff), IPolygon)
                    Dim totB As Double = DirectCast(pPolygon, IArea).Area
                    Dim pSpatialFilter As ISpatialFilter = New SpatialFilterClass()
                    With pSpatialFilter
                        .Geometry = pPolygon
                        .GeometryField = _pHabitatFeatureClass.ShapeFieldName
                        ' Only same-class patches that touch the buffer are counted as nearby
                        ' habitat.
                        .WhereClause = "Cls_Value = " & CInt(pFeature.Value(clsValFld))
                        .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                    End With

                    Dim totI As Double = 0
                    Dim pFeatCursor = _pHabitatFeatureClass.Search(pSpatialFilter, False)
                    Dim pNeighborFeature = pFeatCursor.NextFeature
                    While Not (pNeighborFeature Is Nothing)
                        ' The habitat itself lies inside its own buffer and is skipped, so only
                        ' the area of other patches is counted.
                        If (pFeature.OID <> pNeighborFeature.OID) Then
                            ' Only the part of each neighbor inside the buffer counts, as a
                            ' 2-dimensional (area) intersection.
                            Dim pIntersectGeometry As IGeometry = DirectCast(pPolygon, ITopologicalOperator).Intersect(pNeighborFeature.ShapeCopy, esriGeometryDimension.esriGeometry2Dimension)
                            Dim pArea As IArea = pIntersectGeometry
                            totI += pArea.Area
                        End If
                        pNeighborFeature = pFeatCursor.NextFeature()
                    End While

                    ' This is the percentage of the buffer covered by same-class neighbors. For
                    ' example, 250,000 of a 1,000,000 buffer area gives 25. The ratio is in base
                    ' units on both sides, so no unit factor is applied.
                    Dim proximity As Double = totI / totB * 100
                    ' Overlapping neighbors can add up to more than the buffer area, so the value
                    ' is capped at 100.
                    If (proximity > 100) Then proximity = 100
                    pFeature.Value(proximityFld) = proximity
                Catch
                    ' Any geometry failure for this habitat stores 0 instead of stopping the
                    ' analysis.
                    pFeature.Value(proximityFld) = 0.0
                End Try
                pFeatureCursor.UpdateFeature(pFeature)
                pFeature = pFeatureCursor.NextFeature
            End While
        Catch ex As AccessViolationException
            Throw New Exception("Failed to calculate proximity. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate proximity.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try
    End Sub

    ' Calculates the habitat's core area
    Private Sub CalcCoreArea()
        Dim cntr As Integer
        ' The progress dialog is sized for two setup steps plus one step per habitat.
        Dim pProgFrm As New ProgressHelper(2 + _habitatCount, "Landscape Analysis: Core Area", _hWnd, Nothing)
        Try
            pProgFrm.Advance("Checking/creating analysis field(s)...")
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {"Core_Area"})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField("Core_Area", esriFieldType.esriFieldTypeDouble, 80, 2, "HPP_Core_Area")
                }, True)
            End If

            Dim coreAreaFld As Integer = _pHabitatFeatureClass.FindField("Core_Area")
            ' The core buffer is converted from the chosen distance units back to base units in
            ' the same way as the proximity buffer.
            Dim buff As Double = _settings.coreAreaBuffer / _distanceFactor

            pProgFrm.Advance("Calculating core area for habitats...")
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                If (cntr Mod 10 = 0) Then GC.Collect()

                Try
                    Dim pGeometry = DirectCast(pFeature.ShapeCopy, IPolygon)
                    Dim pTopologicalOperator = DirectCast(pGeometry, ITopologicalOperator)
                    ' Simplify runs on the copied shape before the negative buffer, and the stored
                    ' feature shape is left as it was.
                    pTopologicalOperator.Simplify()
                    ' A negative buffer shrinks the polygon inward by buff. A 100 by 100 square
                    ' with a 30 unit buffer becomes 40 by 40.
                    Dim pPoly As IPolygon = pTopologicalOperator.Buffer(-buff)
                    ' The core area is converted to the chosen units. The 40 by 40 example gives
                    ' 1600 square base units times _areaFactor.
                    pFeature.Value(coreAreaFld) = DirectCast(pPoly, IArea).Area() * _areaFactor
                Catch
                    ' If simplify or buffer throws, the core area is stored as 0 and the loop
                    ' continues.
                    pFeature.Value(coreAreaFld) = 0.0
                End Try
                pFeatureCursor.UpdateFeature(pFeature)
                pFeature = pFeatureCursor.NextFeature
            End While
        Catch ex As AccessViolationException
            Throw New Exception("Failed to calculate core area. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate core area.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try
    End Sub

    ' Calculates the habitat's perimeter-area ratio
    Private Sub CalcPerimeterArea()
        Dim cntr As Integer
        Dim pProgFrm As New ProgressHelper(2 + _habitatCount, "Landscape Analysis: Perimeter Area Ratio", _hWnd, Nothing)
        Try

            pProgFrm.Advance("Checking/creating analysis field(s)...")
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {"Perim_Area"})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField("Perim_Area", esriFieldType.esriFieldTypeDouble, 80, 2, "HPP_Perimeter_Area_Ratio")
                }, True)
            End If

            ' This holds the field index, not a value.
            Dim perimArea As Integer = _pHabitatFeatureClass.FindField("Perim_Area")

            pProgFrm.Advance("Calculating perimeter area for habitats...")
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                If (cntr Mod 10 = 0) Then GC.Collect()

                ' The ratio is computed in base units with no conversion factor. A 100 by 100
                ' square gives 400 / 10000 = 0.04. A zero-area shape gives an infinite or
                ' undefined Double, not an exception.
                pFeature.Value(perimArea) = DirectCast(pFeature.Shape, IPolygon).Length / DirectCast(pFeature.Shape, IArea).Area
                pFeatureCursor.UpdateFeature(pFeature)
                pFeature = pFeatureCursor.NextFeature()
            End While
        Catch ex As AccessViolationException
            Throw New Exception("Failed to calculate perimeter-area ratio. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate perimeter-area ratio.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try
    End Sub

#Region "Custom landscape analysis"
    Private Sub CalcPolygonOverlay(customAnalysis As HabitatAnalysisSettings.CustomAnalysis)
        ' Calculates the polygon overlay amount associated with a given habitat for a given set of polygon features
        Dim cntr As Integer
        ' Three setup advances (fields, layer check, processing) plus one per habitat.
        Dim pProgFrm As New ProgressHelper(3 + _habitatCount, customAnalysis.analysisType & ": " & customAnalysis.layerName, _hWnd, Nothing)

        Try
            pProgFrm.Advance("Checking/creating analysis field(s)...")
            ' Two fields are used: the overlap area and its percentage of the habitat, named with
            ' a "_Pct" suffix.
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {customAnalysis.fieldName, customAnalysis.fieldName & "_Pct"})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField(customAnalysis.fieldName, esriFieldType.esriFieldTypeDouble, 80, 2, customAnalysis.fieldAlias),
                    MapUtil.TableUtil.CreateField(customAnalysis.fieldName & "_Pct", esriFieldType.esriFieldTypeDouble, 80, 2, customAnalysis.fieldAlias & "_Pct")
                }, True)
            End If
            Dim landUseFld As Integer = _pHabitatFeatureClass.FindField(customAnalysis.fieldName)
            Dim landUsePctFld As Integer = _pHabitatFeatureClass.FindField(customAnalysis.fieldName & "_Pct")

            pProgFrm.Advance("Checking custom analysis layer...")
            ' The custom layer is found by name in the focus map, and it must be a vector layer.
            Dim pFilterLayer As IFeatureLayer = MapUtil.GetLayerByName(customAnalysis.layerName, _map, MapUtil.enumLayerType.Vector)
            Dim pFilterGeoDataset As IGeoDataset = pFilterLayer
            ' Passing Nothing counts every feature, or every selected feature when
            ' useSelectedFeatures is set.
            Dim pFilteredFeatureCount As Integer = countFeaturesInLayer(pFilterLayer, Nothing, customAnalysis.useSelectedFeatures)

            ' With nothing to overlay, the method returns and the fields stay as created or as
            ' left by an earlier run.
            If (pFilteredFeatureCount = 0) Then Exit Sub
            Dim filterBaseUnits As String = getBaseUnits(pFilterLayer.FeatureClass)
            ' The area factor comes from the filter layer's units because the habitat is projected
            ' into that layer's reference before areas are measured.
            Dim filterAreaFactor As Double = MapUtil.UnitsUtil.getUnitsConversionFactor("square " & filterBaseUnits, _settings.areaUnits)
            Dim pGeoDataset As IGeoDataset = _pHabitatFeatureClass
            ' Projections are compared by name only. Matching names skip reprojection.
            Dim sameProjection As Boolean = (pGeoDataset.SpatialReference.Name = pFilterGeoDataset.SpatialReference.Name)

            pProgFrm.Advance("Processing habitats...")
            ' The overlay fields are written through a recycling update cursor, so each habitat
            ' must be updated before moving to the next.
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                If (cntr Mod 10 = 0) Then GC.Collect()

                Dim pGeometry = DirectCast(pFeature.ShapeCopy, IPolygon)
                ' Only the copy from ShapeCopy is reprojected, and the stored habitat shape stays
                ' as it was.
                If (Not sameProjection) Then pGeometry.Project(pFilterGeoDataset.SpatialReference)
                ' The habitat area is taken after projection, so it is in the same units as the
                ' overlap areas.
                Dim pArea As Double = DirectCast(pGeometry, IArea).Area
                Dim landUseArea As Double = 0

                Dim pSpatialFilter As New SpatialFilterClass()
                With pSpatialFilter
                    .Geometry = pGeometry
                    .GeometryField = pFilterLayer.FeatureClass.ShapeFieldName
                    ' Intersects selects any filter polygon that touches the habitat, and the
                    ' clipping below keeps only the shared area.
                    .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                End With
                Dim pLandUseFeatCursor = searchFeaturesInLayer(pFilterLayer, pSpatialFilter, customAnalysis.useSelectedFeatures)
                ' searchFeaturesInLayer returns Nothing on any search error, which leads to both
                ' fields being set to 0.
                If (Not pLandUseFeatCursor Is Nothing) Then
                    Dim pLandUseFeature As IFeature = pLandUseFeatCursor.NextFeature
                    While Not (pLandUseFeature Is Nothing)
                        Dim pIntersectGeometry = DirectCast(pGeometry, ITopologicalOperator).Intersect(pLandUseFeature.ShapeCopy, esriGeometryDimension.esriGeometry2Dimension)
                        landUseArea += DirectCast(pIntersectGeometry, IArea).Area
                        pLandUseFeature = pLandUseFeatCursor.NextFeature
                    End While
                    ' The raw overlap area is in the filter layer's square units and is converted
                    ' with that layer's factor.
                    pFeature.Value(landUseFld) = landUseArea * filterAreaFactor
                    ' Overlapping filter polygons can sum past the habitat area, so the percentage
                    ' is capped at 100. For example, 5,000 of 20,000 gives 25.
                    If (landUseArea >= pArea) Then
                        pFeature.Value(landUsePctFld) = 100.0
                    Else
                        pFeature.Value(landUsePctFld) = (landUseArea / pArea) * 100.0
                    End If
                Else
                    pFeature.Value(landUseFld) = 0.0
                    pFeature.Value(landUsePctFld) = 0.0
                End If
                pFeatureCursor.UpdateFeature(pFeature)

                pFeature = pFeatureCursor.NextFeature
            End While
        Catch ex As AccessViolationException
            Throw New Exception("Failed to calculate polygon overlay. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate polygon overlay.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try
    End Sub

    ' Searches a feature layer for a given set of features, depending on whether the layer contains a selection set and whether
    ' selected features should be returned the function will return either all features in the layer or just selected features.
    ' Note: no provisions are made to detect and remove duplicate features. (e.g. if a queryfilter or definition query take
    ' effect on features in the selection set)
    Public Shared Function searchFeaturesInLayer(pFeatureLayer As IFeatureLayer, pFilter As IQueryFilter, searchSelected As Boolean) As IFeatureCursor

        Try
            ' With searchSelected, only the layer's current selection is searched, with the filter
            ' applied within it. Otherwise the whole feature class is searched.
            If (searchSelected) Then
                Dim pFeatureSelection As IFeatureSelection = pFeatureLayer
                Dim pCursor As ICursor = Nothing
                ' The selection search returns a plain ICursor, which is handed back as an
                ' IFeatureCursor for the callers.
                pFeatureSelection.SelectionSet.Search(pFilter, False, pCursor)
                Return pCursor
            Else
                Return pFeatureLayer.FeatureClass.Search(pFilter, False)
            End If
        Catch ex As Exception
            ' Any failure returns Nothing instead of throwing, so callers must check for Nothing.
            Return Nothing
        End Try


    End Function

    ' Gets a count of the number of features (either total or just selected features) that meet a given criteria
    Public Shared Function countFeaturesInLayer(pFeatureLayer As IFeatureLayer, pFilter As IQueryFilter, searchSelected As Boolean) As Integer
        ' With searchSelected, the count comes from stepping through the selection cursor one
        ' feature at a time.
        If (searchSelected) Then
            Dim pFeatureSelection As IFeatureSelection = pFeatureLayer
            Dim pCursor As ICursor = Nothing
            Try
                ' A failed selection search returns 0, which callers treat as "no features".
                pFeatureSelection.SelectionSet.Search(pFilter, True, pCursor)
            Catch ex As Exception
                Return 0
            End Try
            Dim pFeatureCursor As IFeatureCursor = pCursor
            Dim pFeature = pFeatureCursor.NextFeature
            Dim ct As Integer = 0
            While (Not pFeature Is Nothing)
                ct += 1
                ' Each feature's COM object is released as soon as it is counted, so counting a
                ' large selection does not build up references.
                If System.Runtime.InteropServices.Marshal.IsComObject(pFeature) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeature)
                pFeature = pFeatureCursor.NextFeature
            End While
            If Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)
            Return ct
        Else
            ' Without a selection, the feature class counts directly with the filter. Nothing
            ' counts every feature.
            Return pFeatureLayer.FeatureClass.FeatureCount(pFilter)
        End If
    End Function
    Private Sub CalcDistanceToNearestFeatures(customAnalysis As HabitatAnalysisSettings.CustomAnalysis)
        ' Calculates the distance between the given habitat and the nearest of the given set of features
        Dim cntr As Integer
        ' Three setup advances (fields, layer check, processing) plus one per habitat.
        Dim pProgFrm As New ProgressHelper(3 + _habitatCount, customAnalysis.analysisType & ": " & customAnalysis.layerName, _hWnd, Nothing)
        Try
            pProgFrm.Advance("Checking/creating analysis field(s)...")
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {customAnalysis.fieldName, customAnalysis.fieldName & "_OID"})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField(customAnalysis.fieldName, esriFieldType.esriFieldTypeDouble, 80, 2, customAnalysis.fieldAlias),
                    MapUtil.TableUtil.CreateField(customAnalysis.fieldName & "_OID", esriFieldType.esriFieldTypeInteger, 80, 0, customAnalysis.fieldAlias & "_OID")
                }, True)
            End If

            Dim distanceFld As Integer = _pHabitatFeatureClass.FindField(customAnalysis.fieldName)
            Dim distanceFldOID As Integer = _pHabitatFeatureClass.FindField(customAnalysis.fieldName & "_OID")

            pProgFrm.Advance("Checking custom analysis layer...")
            Dim pFilterLayer As IFeatureLayer = MapUtil.GetLayerByName(customAnalysis.layerName, _map, MapUtil.enumLayerType.Vector)
            Dim pFilterGeoDataset As IGeoDataset = pFilterLayer
            Dim pFilteredFeatureCount As Integer = countFeaturesInLayer(pFilterLayer, Nothing, customAnalysis.useSelectedFeatures)

            If (pFilteredFeatureCount = 0) Then Exit Sub
            Dim filterBaseUnits As String = getBaseUnits(pFilterLayer.FeatureClass)
            ' Distances are measured after projecting into the filter layer's reference, so its
            ' linear units set the factor.
            Dim filterDistanceFactor As Double = MapUtil.UnitsUtil.getUnitsConversionFactor(filterBaseUnits, _settings.distanceUnits)
            Dim pGeoDataset As IGeoDataset = _pHabitatFeatureClass
            Dim sameProjection As Boolean = (pGeoDataset.SpatialReference.Name = pFilterGeoDataset.SpatialReference.Name)

            pProgFrm.Advance("Processing habitats...")
            ' This cursor does not recycle, so each feature is a separate object. That is why the
            ' loop can release each one after it is updated.
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, False)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                If (cntr Mod 10 = 0) Then GC.Collect()

                Dim distances As New Dictionary(Of Integer, Double)
                Dim nearestID As Integer = -1
                Dim nearestDistance As Double = 0.0
                ' The first window is 1/128 of the filter layer's smaller extent side. For
                ' example, a 6400 by 12800 filter extent starts at 50.
                Dim searchDistance As Double = _initSearchFactor * Math.Min(pFilterGeoDataset.Extent.Envelope.Width, pFilterGeoDataset.Extent.Envelope.Height)
                Dim pGeometry = DirectCast(pFeature.ShapeCopy, IPolygon)
                ' The copied habitat shape is projected into the filter layer's reference when the
                ' projection names differ, so the distances are in that layer's units.
                If (Not sameProjection) Then pGeometry.Project(pFilterGeoDataset.SpatialReference)
                Dim pProximityOp = DirectCast(pGeometry, IProximityOperator)
                Dim somethingReturned As Boolean = False
                While Not somethingReturned
                    Dim pEnvelope = New EnvelopeClass
                    pGeometry.QueryEnvelope(pEnvelope)
                    ' The habitat's envelope is grown by searchDistance on every side, so any
                    ' filter feature within that distance touches the window.
                    pEnvelope.Expand(searchDistance, searchDistance, False)
                    Dim pSpatialFilter As New SpatialFilterClass()
                    With pSpatialFilter
                        .Geometry = pEnvelope
                        .GeometryField = pFilterLayer.FeatureClass.ShapeFieldName
                        .SpatialRel = esriSpatialRelEnum.esriSpatialRelEnvelopeIntersects
                    End With
                    ' The search honors useSelectedFeatures, so only selected filter features can
                    ' be the nearest.
                    Dim pFeatCursor = searchFeaturesInLayer(pFilterLayer, pSpatialFilter, customAnalysis.useSelectedFeatures)
                    If (Not pFeatCursor Is Nothing) Then
                        Dim pNeighborFeature As IFeature = pFeatCursor.NextFeature
                        While Not (pNeighborFeature Is Nothing)
                            Dim neighborOID = pNeighborFeature.OID
                            Dim dist As Double
                            ' Cached distances let repeated windows skip ReturnDistance for
                            ' features already measured.
                            If (distances.ContainsKey(neighborOID)) Then
                                dist = distances(neighborOID)
                            Else
                                dist = pProximityOp.ReturnDistance(pNeighborFeature.Shape)
                                distances.Add(neighborOID, dist)
                            End If
                            If (nearestID = -1 OrElse dist < nearestDistance) Then
                                nearestDistance = dist
                                nearestID = neighborOID
                                ' A distance of effectively zero means the feature touches or lies
                                ' inside the habitat. Nothing can be closer, so the scan stops.
                                If (nearestDistance < 0.0000000001) Then Exit While
                            End If
                            ' Each candidate's COM object is released before the cursor moves on.
                            If Marshal.IsComObject(pNeighborFeature) Then Marshal.FinalReleaseComObject(pNeighborFeature)
                            pNeighborFeature = pFeatCursor.NextFeature()
                        End While
                        If Marshal.IsComObject(pFeatCursor) Then Marshal.FinalReleaseComObject(pFeatCursor)
                    End If
                    If Marshal.IsComObject(pEnvelope) Then Marshal.FinalReleaseComObject(pEnvelope)
                    If Marshal.IsComObject(pSpatialFilter) Then Marshal.FinalReleaseComObject(pSpatialFilter)
                    ' As in the nearest-neighbor search, a match is accepted only when it lies
                    ' within the window radius, so no unseen feature can be closer. The distance
                    ' is stored in the chosen units, and the filter feature's object ID is stored
                    ' in the "_OID" field.
                    If (nearestID <> -1 AndAlso nearestDistance <= searchDistance) Then
                        pFeature.Value(distanceFld) = nearestDistance * filterDistanceFactor
                        pFeature.Value(distanceFldOID) = nearestID
                        pFeatureCursor.UpdateFeature(pFeature)
                        somethingReturned = True
                    Else
                        ' Nothing accepted, so the window doubles and the search repeats with the
                        ' cached distances.
                        searchDistance *= _searchIncrement
                    End If
                End While

                ' The operator and geometry are the same projected copy, released together with
                ' the habitat feature once it has been updated.
                If Marshal.IsComObject(pProximityOp) Then Marshal.FinalReleaseComObject(pProximityOp)
                If Marshal.IsComObject(pGeometry) Then Marshal.FinalReleaseComObject(pGeometry)
                If Marshal.IsComObject(pFeature) Then Marshal.FinalReleaseComObject(pFeature)

                pFeature = pFeatureCursor.NextFeature()
            End While
            If Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)
            If Marshal.IsComObject(pFilterLayer) Then Marshal.FinalReleaseComObject(pFilterLayer)
        Catch ex As AccessViolationException
            Throw New Exception("Failed to calculate distance to nearest features. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate distance to nearest features.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try

    End Sub

    Private Sub CalcCount(customAnalysis As HabitatAnalysisSettings.CustomAnalysis)
        ' Calculates a count of the number of the given features that lie within the given habitat
        Dim cntr As Integer
        Dim pProgFrm As New ProgressHelper(3 + _habitatCount, customAnalysis.analysisType & ": " & customAnalysis.layerName, _hWnd, Nothing)
        Try
            pProgFrm.Advance("Checking/creating analysis field(s)...")
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {customAnalysis.fieldName})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField(customAnalysis.fieldName, esriFieldType.esriFieldTypeInteger, 80, 2, customAnalysis.fieldAlias)
                }, True)
            End If
            ' The integer count field stores 0 when no feature qualifies.
            Dim countFld As Integer = _pHabitatFeatureClass.Fields.FindField(customAnalysis.fieldName)

            pProgFrm.Advance("Checking custom analysis layer...")
            Dim pFilterLayer As IFeatureLayer = MapUtil.GetLayerByName(customAnalysis.layerName, _map, MapUtil.enumLayerType.Vector)
            Dim pFilterGeoDataset As IGeoDataset = pFilterLayer
            Dim pGeoDataset As IGeoDataset = _pHabitatFeatureClass
            ' The layers' projection names are compared, and the habitat copy is projected only
            ' when they differ.
            Dim sameProjection As Boolean = (pGeoDataset.SpatialReference.Name = pFilterGeoDataset.SpatialReference.Name)

            pProgFrm.Advance("Processing habitats...")
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                If (cntr Mod 10 = 0) Then GC.Collect()

                Dim pGeometry = DirectCast(pFeature.ShapeCopy, IPolygon)
                If (Not sameProjection) Then pGeometry.Project(pFilterGeoDataset.SpatialReference)
                Dim pSpatialFilter As New SpatialFilterClass()
                With pSpatialFilter
                    .Geometry = pGeometry
                    .GeometryField = pFilterLayer.FeatureClass.ShapeFieldName
                    ' Contains counts only features lying wholly within the habitat. A line or
                    ' polygon that crosses the habitat boundary is not counted.
                    .SpatialRel = esriSpatialRelEnum.esriSpatialRelContains
                End With
                ' The count honors useSelectedFeatures and returns 0 if the selection search
                ' fails.
                Dim ct = countFeaturesInLayer(pFilterLayer, pSpatialFilter, customAnalysis.useSelectedFeatures)
                pFeature.Value(countFld) = ct
                pFeatureCursor.UpdateFeature(pFeature)
                pFeature = pFeatureCursor.NextFeature()
            End While

        Catch ex As AccessViolationException
            Throw New Exception("Failed to calculate feature count. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate feature count.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try

    End Sub

    Private Sub CalcLinearDistanceWithin(customAnalysis As HabitatAnalysisSettings.CustomAnalysis)
        ' Calculates the total length of the given line features that lie within the given habitat
        Dim cntr As Integer
        Dim pProgFrm As New ProgressHelper(3 + _habitatCount, customAnalysis.analysisType & ": " & customAnalysis.layerName, _hWnd, Nothing)
        Try
            pProgFrm.Advance("Checking/creating analysis field(s)...")
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {customAnalysis.fieldName})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField(customAnalysis.fieldName, esriFieldType.esriFieldTypeDouble, 80, 2, customAnalysis.fieldAlias)
                }, True)
            End If

            Dim distanceFld As Integer = _pHabitatFeatureClass.FindField(customAnalysis.fieldName)

            pProgFrm.Advance("Checking custom analysis layer...")
            Dim pFilterLayer As IFeatureLayer = MapUtil.GetLayerByName(customAnalysis.layerName, _map, MapUtil.enumLayerType.Vector)
            Dim pFilterGeoDataset As IGeoDataset = pFilterLayer
            ' Lengths are measured after projection into the filter layer's reference, so its
            ' linear units set the factor.
            Dim filterBaseUnits As String = getBaseUnits(pFilterLayer.FeatureClass)
            Dim filterDistanceFactor As Double = MapUtil.UnitsUtil.getUnitsConversionFactor(filterBaseUnits, _settings.distanceUnits)
            Dim pGeoDataset As IGeoDataset = _pHabitatFeatureClass
            Dim sameProjection As Boolean = (pGeoDataset.SpatialReference.Name = pFilterGeoDataset.SpatialReference.Name)

            pProgFrm.Advance("Processing habitats...")
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                If (cntr Mod 10 = 0) Then GC.Collect()

                Dim pGeometry = DirectCast(pFeature.ShapeCopy, IPolygon)
                If (Not sameProjection) Then pGeometry.Project(pFilterGeoDataset.SpatialReference)
                Dim pSpatialFilter As New SpatialFilterClass()
                With pSpatialFilter
                    .Geometry = pGeometry
                    .GeometryField = pFilterLayer.FeatureClass.ShapeFieldName
                    ' Intersects picks up every line that touches the habitat, including lines
                    ' that cross its boundary.
                    .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                End With
                Dim totLength As Double = 0.0
                Dim pLineCursor = searchFeaturesInLayer(pFilterLayer, pSpatialFilter, customAnalysis.useSelectedFeatures)
                If (Not pLineCursor Is Nothing) Then
                    Dim pLineFeature = pLineCursor.NextFeature()
                    While Not (pLineFeature Is Nothing)
                        ' The 1-dimensional intersection clips each line to the habitat. An 800
                        ' unit road with 300 units inside adds 300.
                        Dim pIntersectGeometry = DirectCast(pGeometry, ITopologicalOperator).Intersect(pLineFeature.ShapeCopy, esriGeometryDimension.esriGeometry1Dimension)
                        Dim pLine = DirectCast(pIntersectGeometry, IPolyline)
                        totLength += pLine.Length
                        pLineFeature = pLineCursor.NextFeature()
                    End While
                End If
                ' The total is 0 when no line touches the habitat or the search fails. Otherwise
                ' it is converted to the chosen distance units.
                pFeature.Value(distanceFld) = totLength * filterDistanceFactor
                pFeatureCursor.UpdateFeature(pFeature)

                pFeature = pFeatureCursor.NextFeature()
            End While

        Catch ex As AccessViolationException
            Throw New Exception("Failed to calculate linear distance within features. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate linear distance within features.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try
    End Sub

    Private Sub CalcPresenceAbsence(customAnalysis As HabitatAnalysisSettings.CustomAnalysis)
        ' Determines whether any of the given features intersect the given habitat
        Dim cntr As Integer
        Dim pProgFrm As New ProgressHelper(3 + _habitatCount, customAnalysis.analysisType & ": " & customAnalysis.layerName, _hWnd, Nothing)
        Try
            pProgFrm.Advance("Checking/creating analysis field(s)...")
            ' Two fields are kept: a text field holding "True" or "False", and a "_01" integer
            ' field holding 1 or 0.
            If (MapUtil.TableUtil.hasFields(_pHabitatFeatureClass, {customAnalysis.fieldName, customAnalysis.fieldName & "_01"})) Then
                If (_settings.appendAnalyses) AndAlso Not _settings.overwriteExistingAnalyses Then Exit Sub
            Else
                MapUtil.TableUtil.createFields(_pHabitatFeatureClass, {
                    MapUtil.TableUtil.CreateField(customAnalysis.fieldName, esriFieldType.esriFieldTypeString, 6, 2, customAnalysis.fieldAlias),
                    MapUtil.TableUtil.CreateField(customAnalysis.fieldName & "_01", esriFieldType.esriFieldTypeInteger, 80, 2, customAnalysis.fieldAlias & "_01")
                }, True)
            End If
            Dim textFld As Integer = _pHabitatFeatureClass.Fields.FindField(customAnalysis.fieldName)
            Dim numFld As Integer = _pHabitatFeatureClass.Fields.FindField(customAnalysis.fieldName & "_01")

            pProgFrm.Advance("Checking custom analysis layer...")
            Dim pFilterLayer As IFeatureLayer = MapUtil.GetLayerByName(customAnalysis.layerName, _map, MapUtil.enumLayerType.Vector)
            Dim pFilterGeoDataset As IGeoDataset = pFilterLayer
            Dim pGeoDataset As IGeoDataset = _pHabitatFeatureClass
            Dim sameProjection As Boolean = (pGeoDataset.SpatialReference.Name = pFilterGeoDataset.SpatialReference.Name)

            pProgFrm.Advance("Processing habitats...")
            Dim pFeatureCursor As IFeatureCursor = _pHabitatFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature
            cntr = 0

            While Not (pFeature Is Nothing)

                cntr += 1
                pProgFrm.Advance("Processing habitat " & cntr & " of " & _habitatCount & "...")
                If (cntr Mod 10 = 0) Then GC.Collect()

                Dim pGeometry = DirectCast(pFeature.ShapeCopy, IPolygon)
                If (Not sameProjection) Then pGeometry.Project(pFilterGeoDataset.SpatialReference)
                Dim pSpatialFilter As New SpatialFilterClass()
                With pSpatialFilter
                    .Geometry = pGeometry
                    .GeometryField = pFilterLayer.FeatureClass.ShapeFieldName
                    .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                End With
                ' Any filter feature touching the habitat counts, and only selected features count
                ' when useSelectedFeatures is set.
                Dim ct = countFeaturesInLayer(pFilterLayer, pSpatialFilter, customAnalysis.useSelectedFeatures)
                ' A count of 0, including one caused by a failed selection search, is recorded as
                ' absence.
                If (ct > 0) Then
                    pFeature.Value(textFld) = "True"
                    pFeature.Value(numFld) = 1
                Else
                    pFeature.Value(textFld) = "False"
                    pFeature.Value(numFld) = 0
                End If
                pFeatureCursor.UpdateFeature(pFeature)
                pFeature = pFeatureCursor.NextFeature()
            End While

        Catch ex As AccessViolationException
            Throw New Exception("Failed to calculate presence/absence. This may be caused by the large number of features involved in the analysis.", ex)
        Catch ex As Exception
            Throw New Exception("Failed to calculate presence/absence.", ex)
        Finally
            pProgFrm.KillDialog()
        End Try

    End Sub
#End Region
End Class
