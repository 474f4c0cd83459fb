' Turns a land cover layer into habitat patch polygons and fills in their attribute fields. The
' shared createHabitatPatches inspects the named layer, picks a raster or polygon subclass, and
' hands control to that subclass's createPatches override. The protected helpers work on an output
' feature class that subclasses supply. createDefaultHabitatFields adds seven patch fields,
' buildDefaultHabitatFields fills them and drops patches below the minimum size,
' identifyEdgePatches sets Is_Border, and removeUnwantedFields trims the schema.
' buildDefaultHabitatFields reads _baseUnit and _isFileGeoDatabase, which this class never assigns
' beyond the False default, so both must be set before it runs.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices

''' <summary>
''' Holds the context that both classifiers share: the settings, the application and its focus map,
''' the window handle used to parent progress dialogs, and the unit and storage values that
''' buildDefaultHabitatFields reads.
''' </summary>
Public MustInherit Class AbstractHabitatClassifier
    Protected _settings As HabitatClassificationSettings
    Protected _app As IApplication
    Protected _map As ESRI.ArcGIS.Carto.IMap
    Protected _hWnd As Integer
    ''' <summary>
    ''' When True, the raster path reads the land cover value from Max_GRIDCODE_1 instead of
    ''' Max_GRID_1.
    ''' </summary>
    Protected _isFileGeoDatabase As Boolean = False
    ''' <summary>
    ''' Linear unit name; buildDefaultHabitatFields prefixes it with "square " to form the area unit
    ''' names it passes to the conversion lookups.
    ''' </summary>
    Protected _baseUnit As String

    ''' <summary>
    ''' Factory entry point: resolves settings.landCoverDataset to a map layer by name, chooses
    ''' RasterHabitatClassifier for a raster layer or FeatureHabitatClassifier for a polygon feature
    ''' layer, and runs it. Point or line feature layers, other layer types and a Nothing lookup
    ''' result all leave classifier unset, and an exception naming the dataset is raised.
    ''' </summary>
    Public Shared Sub createHabitatPatches(ByVal settings As HabitatClassificationSettings, ByVal pApp As IApplication, ByVal hWnd As Integer)
        Dim classifier As AbstractHabitatClassifier = Nothing
        Dim pLayer As ILayer = MapUtil.GetLayerByName(settings.landCoverDataset, pApp, MapUtil.enumLayerType.All)

        If TypeOf pLayer Is IRasterLayer Then
            classifier = New RasterHabitatClassifier(settings, pApp, hWnd)
        ElseIf TypeOf pLayer Is IFeatureLayer2 Then
            Dim pFeatureLayer As IFeatureLayer2 = pLayer
            If pFeatureLayer.ShapeType = esriGeometryType.esriGeometryPolygon Then
                classifier = New FeatureHabitatClassifier(settings, pApp, hWnd)
            End If
        End If

        If Not classifier Is Nothing Then
            classifier.createPatches()
        Else
            Throw New Exception("Dataset """ & settings.landCoverDataset & """ is not a raster layer nor polygon layer.")
        End If
    End Sub

    Public MustOverride Sub createPatches()

    Protected Sub New(ByVal settings As HabitatClassificationSettings, ByVal pApp As IApplication, ByVal hWnd As Integer)
        Me._settings = settings
        Me._app = pApp
        ' TryCast yields Nothing when the document is not an IMxDocument, so construction then
        ' fails with a null reference rather than a cast error.
        Me._map = TryCast(pApp.Document, IMxDocument).FocusMap
        Me._hWnd = hWnd
    End Sub

    ''' <summary>
    ''' Marks each feature in pFeatureClass with the text "True" or "False" in Is_Border. Every
    ''' feature is first reset to "False". When pPolygon is given, features whose shapes intersect
    ''' the outline of that polygon, shrunk inward by 15 units, are then set to "True". The
    ''' Is_Border field must already exist, as created by createDefaultHabitatFields.
    ''' </summary>
    Protected Sub identifyEdgePatches(ByVal pFeatureClass As IFeatureClass, ByVal pPolygon As IPolygon)
        Try
            Dim pImmediatePolyline As IPolyline
            Dim pImmediatePolygon As IPolygon
            Dim pSpatialFilter As ISpatialFilter
            Dim pCalculator As ICalculator
            Dim pFeatureCursor As IFeatureCursor

            GC.Collect()

            ' A Nothing filter makes the update cursor cover every row, so the reset pass runs
            ' even when pPolygon is Nothing.
            pFeatureCursor = pFeatureClass.Update(Nothing, True)
            pCalculator = New Calculator
            With pCalculator
                .Cursor = pFeatureCursor
                ' The expression is a quoted literal, so the Calculator writes the text False
                ' rather than evaluating a name.
                .Expression = """False"""
                .Field = "Is_Border"
            End With
            pCalculator.Calculate()

            ' Both COM objects are released explicitly before a second cursor is opened on the
            ' same class, instead of waiting for garbage collection.
            If Marshal.IsComObject(pCalculator) Then Marshal.FinalReleaseComObject(pCalculator)
            If Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)

            If pPolygon Is Nothing Then
                Exit Sub
            End If

            ' A negative buffer distance shrinks the area inward. Its Boundary is a line, so the
            ' later intersects test catches only features that cross that inner line, not every
            ' feature inside the area.
            pImmediatePolygon = CType(pPolygon, ITopologicalOperator).Buffer(-15)
            pImmediatePolyline = CType(pImmediatePolygon, ITopologicalOperator).Boundary

            pSpatialFilter = New SpatialFilter
            With pSpatialFilter
                .Geometry = pImmediatePolyline
                .GeometryField = pFeatureClass.ShapeFieldName
                .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            End With
            pFeatureCursor = pFeatureClass.Update(pSpatialFilter, True)

            pCalculator = New Calculator
            With pCalculator
                .Cursor = pFeatureCursor
                .Expression = """True"""
                .Field = "Is_Border"
            End With
            pCalculator.Calculate()

            If Marshal.IsComObject(pCalculator) Then Marshal.FinalReleaseComObject(pCalculator)
            If Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)
        Catch Err As Exception
            Throw New Exception("An error occurred while calculating edge patches because: " & Err.Message, Err)
        End Try
    End Sub

    Protected Sub removeSmallPatches(ByVal pFeatureClass As IFeatureClass)
        If 1 = 1 Then
            Exit Sub
        End If
        Try
            Dim pFeature As IFeature
            Dim pQueryFilter As IQueryFilter
            Dim pFeatureCursor As IFeatureCursor

            GC.Collect()

            pQueryFilter = New QueryFilter
            If _settings.patchSizeUnits = "acres" Then
                pQueryFilter.WhereClause = "Area_Acre < " & _settings.minimalPatchSize
            Else
                pQueryFilter.WhereClause = "Area_Hect < " & _settings.minimalPatchSize
            End If


            pFeatureCursor = pFeatureClass.Update(pQueryFilter, True)
            pFeature = pFeatureCursor.NextFeature()
            Do Until pFeature Is Nothing
                pFeatureCursor.DeleteFeature()
                pFeature = pFeatureCursor.NextFeature()
            Loop

            If Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)
        Catch Err As Exception
            Throw New Exception("An error occurred while deleting under sized habitats", Err)
        End Try
    End Sub

    ''' <summary>
    ''' Unions the shapes of a feature layer into one polygon, using only the selected features when
    ''' booSelected is True and all features otherwise. An empty selection returns Nothing, while a
    ''' full pass over a layer with no features returns the empty starting polygon. Being Shared, it
    ''' needs no classifier instance.
    ''' </summary>
    Public Shared Function compileSelectedGeometries(ByVal pLayer As ILayer, ByVal booSelected As Boolean) As IPolygon
        Try
            Dim pPolygon As IPolygon
            Dim pFeature As IFeature
            Dim pFeatureCursor As IFeatureCursor
            Dim pTopologicalOperator As ITopologicalOperator
            Dim pTopologicalOperator2 As ITopologicalOperator

            GC.Collect()

            ' Implicit COM cast: pLayer must be a feature layer, and on the selected path it must
            ' also implement IFeatureSelection.
            Dim pFeatureLayer As IFeatureLayer = pLayer
            pFeatureCursor = Nothing

            If booSelected = True Then

                Dim pFeatureSelection As IFeatureSelection
                Dim pSelectionSet As ISelectionSet
                Dim pCursor As ICursor
                pFeatureSelection = pFeatureLayer
                pSelectionSet = pFeatureSelection.SelectionSet

                If pSelectionSet.Count = 0 Then
                    Return Nothing
                End If

                pCursor = Nothing
                ' Search fills pCursor through its ByRef argument; the recycling flag False gives
                ' a separate row object for each feature.
                pSelectionSet.Search(Nothing, False, pCursor)
                pFeatureCursor = pCursor
            Else
                pFeatureCursor = pFeatureLayer.Search(Nothing, True)
            End If

            pTopologicalOperator = New ESRI.ArcGIS.Geometry.Polygon
            pTopologicalOperator2 = New ESRI.ArcGIS.Geometry.Polygon

            pFeature = pFeatureCursor.NextFeature
            Do Until pFeature Is Nothing
                pPolygon = pFeature.Shape
                pTopologicalOperator = pPolygon
                ' Each shape is simplified before the union so that the topological operation
                ' receives simple geometry.
                pTopologicalOperator.Simplify()
                ' Union returns a new geometry, so the accumulator is replaced on each pass,
                ' starting from an empty polygon.
                pTopologicalOperator2 = pTopologicalOperator2.Union(pTopologicalOperator)
                pFeature = pFeatureCursor.NextFeature
            Loop

            If Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)

            Return pTopologicalOperator2
        Catch Err As Exception
            Throw New Exception("An error occurred while compiling selected features into a polygon because: " & Err.Message, Err)
        End Try
    End Function

    ''' <summary>
    ''' Builds definitions for seven patch fields and adds only those whose names are not already
    ''' present, so a repeat call on the same class adds nothing. The Cls_Name length comes from
    ''' calculateClassNameFieldLength; Is_Border is a six-character text field, which fits "True" or
    ''' "False".
    ''' </summary>
    Protected Sub createDefaultHabitatFields(ByVal pFeatureClass As IFeatureClass)
        Dim pField As IField
        Try
            Dim pFieldArray(6) As IField

            pFieldArray(0) = MapUtil.TableUtil.CreateField("Area_Size", esriFieldType.esriFieldTypeDouble, 80, 6, "HPP_Area_Size")
            pFieldArray(1) = MapUtil.TableUtil.CreateField("Area_Acre", esriFieldType.esriFieldTypeDouble, 80, 2, "HPP_Area_Acre")
            pFieldArray(2) = MapUtil.TableUtil.CreateField("Area_Hect", esriFieldType.esriFieldTypeDouble, 80, 2, "HPP_Area_Hect")
            pFieldArray(3) = MapUtil.TableUtil.CreateField("Cls_Value", esriFieldType.esriFieldTypeInteger, 80, 2, "HPP_Cls_Value")
            pFieldArray(4) = MapUtil.TableUtil.CreateField("Cls_Name", esriFieldType.esriFieldTypeString, calculateClassNameFieldLength(), 2, "HPP_Cls_Name")
            pFieldArray(5) = MapUtil.TableUtil.CreateField("Patch_ID", esriFieldType.esriFieldTypeInteger, 80, 2, "HPP_Patch_ID")
            pFieldArray(6) = MapUtil.TableUtil.CreateField("Is_Border", esriFieldType.esriFieldTypeString, 6, 2, "HPP_Is_Border_Patch")

            For Each pField In pFieldArray
                If pFeatureClass.FindField(pField.Name) < 0 Then
                    pFeatureClass.AddField(pField)
                End If
            Next
        Catch Err As Exception
            Throw New Exception("Unable to create some required fields for HPP analysis because: " & Err.Message, Err)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the smallest multiple of 10, and at least 10, that is strictly longer than every
    ''' class newName; a Nothing name counts as length 0. For example, names of lengths 8 and then
    ''' 23 give 10 after the first and 30 after the second, a name of exactly 10 characters gives
    ''' 20, and no classes at all give 10.
    ''' </summary>
    Protected Function calculateClassNameFieldLength() As Integer
        Dim intFieldLength, i, intLength As Integer
        intFieldLength = 10
        For i = 0 To _settings.landCoverClasses.Length - 1
            intLength = 0
            If _settings.landCoverClasses(i).newName IsNot Nothing Then
                intLength = _settings.landCoverClasses(i).newName.Length()
            End If
            Do Until intFieldLength > intLength
                intFieldLength = intFieldLength + 10
            Loop
        Next
        Return intFieldLength
    End Function

    ''' <summary>
    ''' Deletes every field except the object ID, the shape field and the nine names in the pattern,
    ''' which are matched as whole names regardless of case. The loop runs from the last index down
    ''' so that a deletion does not shift the indexes still to be visited. A field whose deletion
    ''' throws is left in place, and the loop continues.
    ''' </summary>
    Protected Sub removeUnwantedFields(ByVal pFeatureClass As IFeatureClass)
        Dim intLoop As Integer
        Dim pField As IField = Nothing
        Dim regEx As New Regex("^(Shape_Length|Shape_Area|Area_Size|Area_Acre|Area_Hect|Cls_Value|Cls_Name|Patch_ID|Is_Border)$", RegexOptions.IgnoreCase)
        For intLoop = pFeatureClass.Fields.FieldCount - 1 To 0 Step -1
            pField = pFeatureClass.Fields.Field(intLoop)

            'Do not delete the ObjectID field.
            If pField.Name <> pFeatureClass.OIDFieldName AndAlso pField.Name <> pFeatureClass.ShapeFieldName AndAlso Not regEx.IsMatch(pField.Name) Then
                'Remove all other fields except for Shape_Length, Shape_Area, Area_Size, Area_Acre, Area_Hect, Cls_Value, Cls_Name, Patch_ID, Is_Border
                Try
                    pFeatureClass.DeleteField(pField)
                Catch Err As Exception

                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs a single update pass after adding the default fields. Each feature is either deleted,
    ''' when limitPatchSize is on and its area is under the minimum, or given Patch_ID, the three
    ''' area values and the class value and name. Areas come from the geometry in square _baseUnit
    ''' and are converted with factors fetched once before the loop.
    ''' </summary>
    Protected Sub buildDefaultHabitatFields(ByVal pFeatureClass As IFeatureClass)
        ' cntTotal counts all features before any deletion, so the progress messages run up to the
        ' original total.
        Dim cntTotal As Integer = pFeatureClass.FeatureCount(Nothing)
        Dim progressHelper As New ProgressHelper(cntTotal, "Calculating Habitat Fields", Me._hWnd, Nothing)
        Dim pFeatureCursor As IFeatureCursor = Nothing
        Try
            GC.Collect()

            createDefaultHabitatFields(pFeatureClass)

            'Get conversion factors
            Dim acresConversionFactor As Double = MapUtil.UnitsUtil.getUnitsConversionFactor("square " & _baseUnit, "acres")
            Dim hectaresConversionFactor As Double = MapUtil.UnitsUtil.getUnitsConversionFactor("square " & _baseUnit, "hectares")

            'Calculate minimum patch size in _baseUnit square units
            Dim minArea As Double = 0
            If _settings.limitPatchSize Then
                ' Converts the threshold into square base units so it can be compared with raw
                ' geometry areas. For example, 0.5 hectares with a factor of 10000 gives a minArea
                ' of 5000; minArea stays 0 when the limit is off.
                minArea = _settings.minimalPatchSize * MapUtil.UnitsUtil.getUnitsConversionFactor(_settings.patchSizeUnits, "square " & _baseUnit)
            End If

            'Get a list of reclassified values
            Dim htReclasses As New Dictionary(Of Integer, String)
            ' Only classes flagged for reclassification are mapped, and when two classes share a
            ' newValue, the first name listed wins.
            For Each lcClass As HabitatClassificationSettings.LandCoverClass In _settings.landCoverClasses
                If lcClass.reclassification Then
                    If Not htReclasses.ContainsKey(lcClass.newValue) Then
                        htReclasses.Add(lcClass.newValue, lcClass.newName)
                    End If
                End If
            Next

            'Get the land cover value field
            Dim landCoverValueField As String
            ' Feature input keeps its configured value field, while raster input reads a field
            ' whose name depends on the storage type flag.
            If TypeOf Me Is FeatureHabitatClassifier Then
                landCoverValueField = _settings.landCoverValueField
            Else
                If _isFileGeoDatabase Then
                    landCoverValueField = "Max_GRIDCODE_1"
                Else
                    landCoverValueField = "Max_GRID_1"
                End If
            End If


            'Determine the index of commonly used fields
            Dim intLandCoverValueField As Integer = pFeatureClass.Fields.FindField(landCoverValueField)
            Dim intPatchIdField As Integer = pFeatureClass.Fields.FindField("Patch_ID")
            Dim intClsValueField As Integer = pFeatureClass.Fields.FindField("Cls_Value")
            Dim intClsNameField As Integer = pFeatureClass.Fields.FindField("Cls_Name")
            Dim intAreaFieldIndex As Integer = pFeatureClass.Fields.FindField("Area_Size")
            Dim intAreaAcreFieldIndex As Integer = pFeatureClass.Fields.FindField("Area_Acre")
            Dim intAreaHectFieldIndex As Integer = pFeatureClass.Fields.FindField("Area_Hect")

            pFeatureCursor = pFeatureClass.Update(Nothing, True)
            Dim pFeature As IFeature = pFeatureCursor.NextFeature()
            ' Patch IDs are consecutive from 1 over kept features only. With areas 5, 1 and 8 and
            ' a minArea of 2, the second feature is deleted and the others get IDs 1 and 2.
            Dim intPatchId As Integer = 1
            Dim count As Integer = 0

            Do Until pFeature Is Nothing
                count += 1
                progressHelper.Advance("Processing feature " & count & " of " & cntTotal & "...")

                Dim pArea As ESRI.ArcGIS.Geometry.IArea = DirectCast(pFeature.Shape, ESRI.ArcGIS.Geometry.IArea)
                Dim featureArea As Double = pArea.Area

                If _settings.limitPatchSize AndAlso featureArea < minArea Then
                    ' DeleteFeature removes the row the cursor is on, so the cursor just advances
                    ' with no UpdateFeature call.
                    pFeatureCursor.DeleteFeature()
                    pFeature = pFeatureCursor.NextFeature()
                Else

                    pFeature.Value(intPatchIdField) = intPatchId
                    intPatchId += 1

                    pFeature.Value(intAreaFieldIndex) = featureArea
                    pFeature.Value(intAreaAcreFieldIndex) = featureArea * acresConversionFactor
                    pFeature.Value(intAreaHectFieldIndex) = featureArea * hectaresConversionFactor

                    ' CInt converts the stored value to an integer key. The dictionary indexer
                    ' throws when that value has no reclassified entry, and the Catch below
                    ' rewraps the exception with a message.
                    Dim intLandCoverValue As Integer = CInt(pFeature.Value(intLandCoverValueField))
                    pFeature.Value(intClsValueField) = intLandCoverValue
                    pFeature.Value(intClsNameField) = htReclasses(intLandCoverValue)

                    pFeatureCursor.UpdateFeature(pFeature)
                    pFeature = pFeatureCursor.NextFeature()
                End If
            Loop

        Catch Err As Exception
            Throw New Exception("Unable to create or populate some default patch fields because: " & Err.Message, Err)
        Finally
            ' Closes the progress dialog and releases the cursor even when the pass fails.
            If Not pFeatureCursor Is Nothing AndAlso Marshal.IsComObject(pFeatureCursor) Then Marshal.FinalReleaseComObject(pFeatureCursor)
            progressHelper.KillDialog()
        End Try
    End Sub
End Class
