Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports Settings = HPP.HabitatClassificationSettings

''' <summary>
''' Classification of a raster land cover layer. createPatches stops at the Spatial Analyst licence
''' check, so the stages behind it are run here in createPatches' order.
''' </summary>
Public Class RasterTests
    ''' <summary>
    ''' Lower-left corner and cell size of the grid in map units. Shapes and Described convert
    ''' between cells and coordinates with these, so one cell is 30 x 30 = 900 square units.
    ''' </summary>
    Private Const X0 As Double = 500000, Y0 As Double = 4000000, CELL As Double = 30
    ' Forest (1) in two regions (5 cells joined by a corner, and 1 cell), Grass (2) in one, Water (3) in two.
    Private Shared ReadOnly Grid As String() = {
        "1 1 2 2 3 3",
        "1 1 2 2 3 3",
        "2 2 1 2 3 3",
        "3 3 3 2 2 2",
        "3 1 3 2 2 2",
        "3 3 3 2 2 2"}
    ''' <summary>
    ''' Patches are written into this geodatabase folder, which the constructor creates. The
    ''' whole-extent test checks that only the final feature class ends up there.
    ''' </summary>
    Private ReadOnly _folder As String = TestData.NewFolder()
    Private ReadOnly _gdb As String = Path.Combine(_folder, "out.gdb")

    Public Sub New()
        Directory.CreateDirectory(_gdb)
    End Sub

    ''' <summary>land.asc with its .prj, and with name.vat.dbf (Value, Count, ClassName) when asked.</summary>
    Private Function Land(ByVal withTable As Boolean) As String
        ' An Esri ASCII grid: header lines, then Grid's rows from the top, so the first string is
        ' the row just below Y0 + 6 x 30.
        Dim file As String = Path.Combine(_folder, "land.asc")
        System.IO.File.WriteAllText(file, String.Format("ncols 6{0}nrows 6{0}xllcorner {1}{0}yllcorner {2}{0}cellsize {3}{0}NODATA_value -9999{0}{4}{0}", vbLf, X0, Y0, CELL, String.Join(vbLf, Grid)))
        ' The raster takes the projection of a shapefile made by TestData.Squares. Classify casts
        ' it to a projected coordinate system, so it must be one.
        Dim square As String = TestData.Squares(_folder, "prj", {"Id"}, New Object() {0, 0, 1, 0})
        System.IO.File.Copy(Path.ChangeExtension(square, ".prj"), Path.Combine(_folder, "land.prj"), True)
        ' The table's counts, 6, 16 and 14, are each class's cells in Grid. Without this table,
        ' the wizard test sees building one offered.
        If withTable Then
            Using w As New DbfWriter(Path.Combine(_folder, "land.vat.dbf"), New DbfField() {New DbfNumericInt32Field("Value", 10), New DbfNumericInt32Field("Count", 10), New DbfCharacterField("ClassName", 20)}, Text.Encoding.UTF8)
                For Each c In {Tuple.Create(1, 6, "Forest"), Tuple.Create(2, 16, "Grass"), Tuple.Create(3, 14, "Water")}
                    w.Fields(0).Value = c.Item1 : w.Fields(1).Value = c.Item2 : w.Fields(2).Value = c.Item3
                    w.Write()
                Next
            End Using
        End If
        Return file
    End Function

    ''' <summary>Squares in cells, {column, row from the top, size}, each with its Id (1, 2, ...).</summary>
    Private Function Shapes(ByVal name As String, ByVal ParamArray boxes As Integer()()) As String
        ' Rows count from the top, so a square's bottom edge is 6 - row - size cells up. For
        ' example, {0, 1, 5} starts at x 500000, y 4000000 + (6 - 1 - 5) x 30 = 4000000 and covers
        ' columns 0 to 4, rows 1 to 5.
        Return TestData.Squares(_folder, name, {"Id"}, boxes.Select(Function(b, i) New Object() {X0 + b(0) * CELL, Y0 + (6 - b(1) - b(2)) * CELL, b(2) * CELL, i + 1}).ToArray())
    End Function

    ''' <summary>
    ''' What the wizard gives for the groups Meadow (Grass) and Woods (Forest), Water left unchecked:
    ''' groups are numbered in name order, so Forest 1 becomes 2 and Grass 2 becomes 1.
    ''' </summary>
    Private Function Classification(ByVal name As String) As Settings
        ' Water has no reclassification, so its cells drop out and only Meadow (1) and Woods (2)
        ' become patches.
        Return New Settings With {.landCoverDataset = "land.asc", .landCoverValueField = "Value", .landCoverNameField = "ClassName",
            .classificationType = "Grouped", .analysisExtent = Settings.AnalysisExtentType.extentLandCoverLayer,
            .outputPatchName = name, .outputPatchFile = _gdb & "\" & name, .landCoverClasses = {
                New Settings.LandCoverClass With {.classValue = 1, .className = "Forest", .reclassification = True, .newValue = 2, .newName = "Woods"},
                New Settings.LandCoverClass With {.classValue = 2, .className = "Grass", .reclassification = True, .newValue = 1, .newName = "Meadow"},
                New Settings.LandCoverClass With {.classValue = 3, .className = "Water"}}}
    End Function

    ''' <summary>
    ''' Runs a non-public stage by name and rethrows the stage's own exception instead of the
    ''' reflection wrapper, so a failing stage reports its real error.
    ''' </summary>
    Private Shared Function Stage(ByVal classifier As HPP.RasterHabitatClassifier, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Try
            Return GetType(HPP.RasterHabitatClassifier).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(classifier, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' Fills non-public state that the stages read, here _baseUnit and _rasterEnvi.
    ''' </summary>
    Private Shared Sub SetField(ByVal classifier As HPP.RasterHabitatClassifier, ByVal name As String, ByVal value As Object)
        GetType(HPP.RasterHabitatClassifier).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(classifier, value)
    End Sub

    ''' <summary>createPatches after its licence check, through the classifier's own stages; returns the patches' attributes.</summary>
    Private Shared Function Classify(ByVal app As ESRI.ArcGIS.Framework.IApplication, ByVal s As Settings) As List(Of Dictionary(Of String, Object))
        ' Builds the classifier, looks up the land cover raster by the settings' dataset name, and
        ' records its coordinate unit name.
        Dim classifier As New HPP.RasterHabitatClassifier(s, app, 0)
        Dim landCover As IRaster = CType(HPP.MapUtil.GetLayerByName(s.landCoverDataset, app, HPP.MapUtil.enumLayerType.Raster), IRasterLayer).Raster
        Dim props As IRasterProps = CType(landCover, IRasterProps)
        SetField(classifier, "_baseUnit", CType(props.SpatialReference, IProjectedCoordinateSystem).CoordinateUnit.Name)
        ' Intermediate rasters go to this temporary workspace, which is removed in Finally even
        ' when a stage throws.
        Dim tempDir As String = AppUtil.createTempDir("RasCls_")
        Try
            Dim env As IRasterAnalysisEnvironment = New RasterAnalysis
            ' Output cells are at least the land cover's mean cell size, in its spatial reference.
            env.SetCellSize(esriRasterEnvSettingEnum.esriRasterEnvMaxOf, props.MeanCellSize)
            env.OutSpatialReference = props.SpatialReference
            env.OutWorkspace = TryCast(HPP.MapUtil.SetRasterWorkspace(tempDir), IWorkspace)
            SetField(classifier, "_rasterEnvi", env)
            Dim extent As IPolygon = Nothing
            ' With a map-layer extent, that layer's (selected) geometries become one polygon,
            ' projected to the raster's system, which clips the land cover. Otherwise the raster's
            ' own extent is used, and extent stays Nothing when it reaches identifyEdgePatches.
            If s.analysisExtent = Settings.AnalysisExtentType.extentMapLayer Then
                extent = HPP.AbstractHabitatClassifier.compileSelectedGeometries(HPP.MapUtil.GetLayerByName(s.extentMapLayerName, app, HPP.MapUtil.enumLayerType.Vector), s.extentMapLayerUseSelected)
                extent.Project(env.OutSpatialReference)
                landCover = HPP.MapUtil.ClipBySelectedPoly(landCover, extent, env)
            Else
                env.SetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, props.Extent)
            End If
            ' Scenarios are burned in before reclassification, so burned cells are regrouped under
            ' their new class.
            If s.landUseScenarios IsNot Nothing Then landCover = Stage(classifier, "applyLandUseScenarios", landCover)
            ' Reclassify, then group contiguous cells into regions. Corner contact joins cells, as
            ' the five-cell Forest patch shows.
            Dim regions As IRaster = Stage(classifier, "buildRegionGroup", Stage(classifier, "reclassifyRaster", landCover))
            Dim patches As IFeatureClass = classifier.buildPatches(regions)
            ' These three stages run in this order, and only identifyEdgePatches also takes the
            ' extent polygon.
            For Each name As String In {"buildDefaultHabitatFields", "identifyEdgePatches", "removeUnwantedFields"}
                Stage(classifier, name, If(name = "identifyEdgePatches", {patches, extent}, {patches}))
            Next
            Dim rows As New List(Of Dictionary(Of String, Object))
            ' Reads every patch's non-geometry fields by name, plus the geometry's area under
            ' Shape area so tests can compare it with Area_Size.
            Dim cursor As IFeatureCursor = patches.Search(Nothing, False)
            Dim feature As IFeature = cursor.NextFeature()
            While feature IsNot Nothing
                Dim row As New Dictionary(Of String, Object)
                For i As Integer = 0 To patches.Fields.FieldCount - 1
                    If patches.Fields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry Then row(patches.Fields.Field(i).Name) = feature.Value(i)
                Next
                row("Shape area") = CType(feature.Shape, IArea).Area
                rows.Add(row)
                feature = cursor.NextFeature()
            End While
            Return rows
        Finally
            AppUtil.removeTempDir(tempDir)
        End Try
    End Function

    ''' <summary>Each patch as "class name (class value) cells border", sorted.</summary>
    Private Shared Function Described(ByVal patches As List(Of Dictionary(Of String, Object))) As String()
        ' Area_Size over one cell's 900 gives the cell count, e.g. 14400 / 900 = 16 for Meadow.
        ' Sorting removes any dependence on patch order.
        Return patches.Select(Function(p) String.Format("{0} ({1}) {2} {3}", p("Cls_Name"), p("Cls_Value"), CDbl(p("Area_Size")) / (CELL * CELL), p("Is_Border"))).OrderBy(Function(t) t).ToArray()
    End Function

    <Fact>
    Public Sub WholeExtentGivesOnePatchPerRegionOfTheReclassifiedClasses()
        ' Forest splits into regions of 5 and 1 cells, and all 16 Grass cells form one region. No
        ' patch is flagged as a border patch when the whole raster is the extent.
        Dim patches = Classify(TestData.App(Land(True)), Classification("habitat"))
        Assert.Equal({"Meadow (1) 16 False", "Woods (2) 1 False", "Woods (2) 5 False"}, Described(patches))
        ' The patch table holds exactly these fields, Shape area being the test's own key.
        Assert.Equal({"OBJECTID", "Patch_ID", "Cls_Value", "Cls_Name", "Area_Size", "Area_Acre", "Area_Hect", "Is_Border", "Shape_Area", "Shape_Length"}.OrderBy(Function(n) n), patches(0).Keys.Where(Function(k) k <> "Shape area").OrderBy(Function(n) n))
        Assert.Equal({1, 2, 3}, patches.Select(Function(p) CInt(p("Patch_ID"))).OrderBy(Function(i) i))
        For Each p In patches
            ' Area_Size matches the geometry area, hectares are it over 10000, and acres are it
            ' over 4046.8564224.
            Assert.Equal(CDbl(p("Shape area")), CDbl(p("Area_Size")), 6)
            Assert.Equal(CDbl(p("Area_Size")) / 10000, CDbl(p("Area_Hect")), 6)
            Assert.Equal(CDbl(p("Area_Size")) / 4046.8564224, CDbl(p("Area_Acre")), 6)
        Next
        ' Only the named output is left in the geodatabase.
        Assert.Equal({"habitat.features.xml"}, Directory.GetFiles(_gdb, "*.features.xml").Select(Function(f) Path.GetFileName(f)))
    End Sub

    <Fact>
    Public Sub ExtentFromAMapLayerLeavesOutsideCellsAndFlagsBorderPatches()
        ' The extent {0, 1, 5} covers columns 0 to 4 and rows 1 to 5. Grass loses 2 top-row cells
        ' and 3 cells in column 5, leaving 11, and Forest keeps 3 of its 5 cells; both touch the
        ' outline and are flagged.
        Dim s As Settings = Classification("clipped")
        s.analysisExtent = Settings.AnalysisExtentType.extentMapLayer
        s.extentMapLayerName = "extent"
        ' The top row and the last column lie outside; the single Forest cell does not touch the outline.
        Dim patches = Classify(TestData.App(Land(True), Shapes("extent", {0, 1, 5})), s)
        Assert.Equal({"Meadow (1) 11 True", "Woods (2) 1 False", "Woods (2) 3 True"}, Described(patches))
    End Sub

    <Fact>
    Public Sub LandUseScenarioIsBurnedInBeforeReclassification()
        ' Two squares become Forest: 2 x 2 cells of Grass in the bottom right corner, one cell of Water at the top.
        Dim scenario As String = Shapes("roads", {4, 4, 2}, {4, 0, 1}), landCover As String = Land(True)
        ' The first square turns 4 Grass cells into a separate Woods patch, leaving Meadow with
        ' 12. The top square adds an isolated one-cell Woods patch.
        Dim s As Settings = Classification("all")
        s.landUseScenarios = {New Settings.LandUseScenario With {.layerName = "roads", .classValue = 1, .className = "Forest"}}
        Assert.Equal({"Meadow (1) 12 False", "Woods (2) 1 False", "Woods (2) 1 False", "Woods (2) 4 False", "Woods (2) 5 False"}, Described(Classify(TestData.App(landCover, scenario), s)))

        ' A fresh application, so the selection below is made on a layer no other classification
        ' has used.
        Dim app = TestData.App(landCover, scenario)
        Dim layer As IFeatureSelection = CType(HPP.MapUtil.GetLayerByName("roads", app, HPP.MapUtil.enumLayerType.Vector), IFeatureSelection)
        ' Selects only square 1, the 2 x 2 block. With useSelected the top one-cell square is not
        ' burned in, so one of the one-cell Woods patches disappears.
        layer.SelectionSet = CType(layer, ITable).Select(New QueryFilter With {.WhereClause = "Id = 1"}, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, Nothing)
        s = Classification("selected")
        s.landUseScenarios = {New Settings.LandUseScenario With {.layerName = "roads", .classValue = 1, .className = "Forest", .useSelected = True}}
        Assert.Equal({"Meadow (1) 12 False", "Woods (2) 1 False", "Woods (2) 4 False", "Woods (2) 5 False"}, Described(Classify(app, s)))
    End Sub

    <Fact>
    Public Sub WizardBuildsTheMissingAttributeTableAndFinishStopsAtTheLicenceCheck()
        ' There is no value table this time, so choosing the raster makes the wizard offer to
        ' build one.
        Dim landCover As String = Land(False)
        Dim command As New HPP.HabitatClassificationCmd()
        command.OnCreate(TestData.App(landCover))
        command.OnClick()
        Dim wizard As Form = Application.OpenForms.Cast(Of Form).Last(Function(f) TypeOf f Is HPP.HabitatClassificationWizard)
        Dim find As Func(Of String, Control) = Function(name) wizard.Controls.Find(name, True).Single()
        ' Each Next click runs inside its own Dialogs scope.
        Dim nextPage As Action = Sub()
                                     Using New Dialogs()
                                         CType(find("cmdNext"), Button).PerformClick()
                                     End Using
                                 End Sub
        nextPage()
        Dim dataset As ComboBox = find("cbxLandCoverDataset")
        ' Answering Yes builds land.vat.dbf beside the grid.
        Using dialogs As New Dialogs("Yes")
            dataset.SelectedIndex = dataset.FindStringExact("land.asc")
            Assert.Contains("Do you want to build an attribute table for it?", dialogs.All)
        End Using
        Assert.True(File.Exists(Path.Combine(_folder, "land.vat.dbf")))
        nextPage()
        Dim valueField As ComboBox = find("cbxValueField")
        valueField.SelectedIndex = valueField.FindStringExact("Value")
        nextPage()
        ' Unique classification lists classes with their value before the colon, and only the
        ' first, 1, is checked.
        CType(find("optUnique"), RadioButton).Checked = True
        Dim classes As CheckedListBox = find("lstLandClasses")
        Assert.Equal({"1", "2", "3"}, classes.Items.Cast(Of Object).Select(Function(c) c.ToString().Split(":"c)(0)))
        classes.SetItemChecked(0, True)
        nextPage()
        nextPage()
        find("txtPatchFile").Text = _gdb & "\habitat"
        CType(find("chkGenerateReport"), CheckBox).Checked = False
        Dim shown As String() = Nothing
        ' Finish stops with an error report naming the missing Spatial Analyst extension.
        Using dialogs As New Dialogs()
            dialogs.OnShown = Sub(window) shown = Dialogs.ErrorReport(window)
            CType(find("cmdNext"), Button).PerformClick()
        End Using
        Assert.Equal("HPP Classification Error", shown(0))
        Assert.Contains("You must have the Spatial Analyst Extension to run this tool.", shown(2))
        ' Closing the wizard runs with Yes answering any question it raises.
        Using New Dialogs("Yes")
            wizard.Close()
        End Using
    End Sub
End Class
