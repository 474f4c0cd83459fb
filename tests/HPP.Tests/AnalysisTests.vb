Imports System.IO
Imports Xunit
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' The Habitat Analysis wizard, opened as its menu command opens it, on four square patches in two
''' classes (metres): 1 (0,0)-(100,100) and 2 (130,0)-(230,100) of class 1; 3 (0,130)-(100,230) and
''' 4 (300,155)-(350,205) of class 2; with a point, a line and a polygon layer for the custom analyses.
''' </summary>
Public Class AnalysisTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh folder for its shapefiles, their .prj files and out.gdb. xUnit builds
    ''' a new instance of the class for every test, so the folder, the host application and the
    ''' settings snapshot are never shared between tests.
    ''' </summary>
    Private ReadOnly _folder As String = TestData.NewFolder()
    ''' <summary>
    ''' Host application holding the four layers loaded in the constructor. Open hands it to the
    ''' menu command, and tests read its map to see which layers a run added, restored or left
    ''' alone.
    ''' </summary>
    Private ReadOnly _app As ESRI.ArcGIS.Framework.HostApplication
    ''' <summary>
    ''' Files already in the Analysis Settings folder when the test started. Dispose deletes only
    ''' files missing from this list, so settings written by the test's runs are removed and earlier
    ''' ones stay.
    ''' </summary>
    Private ReadOnly _settingsBefore As String()

    Public Sub New()
        ' Each patch row starts with its corner and side, as in the class summary (patch 4: 300,
        ' 155 and 50 gives (300,155)-(350,205)). Its area follows: 10000 m2, 2.47 acres and 1 ha
        ' for the 100 m squares, and 2500 m2, 0.62 acres and 0.25 ha for patch 4. The row ends
        ' with its id, class value and class name.
        Dim patches As String = TestData.Squares(_folder, "patches", HabitatAnalysis.defaultHabitatFields,
            New Object() {0, 0, 100, 10000.0, 2.47, 1.0, 1, 1, "Forest", 0}, New Object() {130, 0, 100, 10000.0, 2.47, 1.0, 2, 1, "Forest", 0},
            New Object() {0, 130, 100, 10000.0, 2.47, 1.0, 3, 2, "Wetland", 0}, New Object() {300, 155, 50, 2500.0, 0.62, 0.25, 4, 2, "Wetland", 0})
        ' Nests (50,50) and (60,60) lie inside patch 1 and (180,50) inside patch 2. (0,180) lies
        ' on the left edge of patch 3, and (400,180) lies outside every patch.
        Dim nests As String = Shapes("nests", "POINT (50 50)", "POINT (60 60)", "POINT (180 50)", "POINT (0 180)", "POINT (400 180)")
        ' The first road runs along y = 50 through patches 1 and 2 and passes 80 m below patch 3,
        ' which starts at y = 130. The second runs along x = 325 up to y = 180, so it crosses
        ' patch 4 from y = 155 for 25 m.
        Dim roads As String = Shapes("roads", "LINESTRING (-50 50, 260 50)", "LINESTRING (325 0, 325 180)")
        ' Pond a covers (50,50)-(150,150), so it overlaps patch 1 by 50 x 50 m, patch 2 by 20 x 50
        ' and patch 3 by 50 x 20. Pond b covers (290,145)-(390,245), which holds all of patch 4.
        Dim ponds As String = TestData.Squares(_folder, "ponds", {"NAME"}, New Object() {50, 50, 100, "a"}, New Object() {290, 145, 100, "b"})
        ' The ponds are in another coordinate system (the same UTM zone on WGS 1984), so patches are projected to it.
        Dim prj As String = Path.ChangeExtension(ponds, ".prj")
        ' The datum and spheroid are renamed, and the inverse flattening 298.257222101 becomes
        ' 298.257223563. Replace leaves the text as it is when a string is not found, so this
        ' depends on the exact wording of the .prj that TestData.Squares writes.
        File.WriteAllText(prj, File.ReadAllText(prj).Replace("North_American_1983", "WGS_1984").Replace("NAD_1983", "WGS_1984").Replace("GRS_1980"",6378137.0,298.257222101", "WGS_1984"",6378137.0,298.257223563"))
        ' Map.Layer(0) is the patch layer at first. A layer added later by a run or a browse is
        ' then found at index 0.
        _app = TestData.App(patches, nests, roads, ponds)
        ' Created as a plain folder: Finish points each output at out.gdb\<name>, and Rows reads
        ' it back from the same path.
        Directory.CreateDirectory(Path.Combine(_folder, "out.gdb"))
        _settingsBefore = Directory.GetFiles(AppUtil.getAppDocumentPath("Analysis Settings"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Answer is set through the GxDialog type, so all tests share it. Clearing it keeps a
        ' browse answer left behind by a failing test from answering the next test's dialog.
        ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Nothing
        For Each f As String In Directory.GetFiles(AppUtil.getAppDocumentPath("Analysis Settings")).Except(_settingsBefore)
            File.Delete(f)
        Next
        ' ToList copies the open wizards first, because closing one changes Application.OpenForms
        ' during the loop. Closing asks whether to quit HPP: "Yes" lets the wizard close, while
        ' "No" keeps it open, as EachPageChecksItsInputs shows.
        For Each w As Form In Application.OpenForms.OfType(Of HabitatAnalysisWizard)().ToList()
            Using New Dialogs("Yes")
                w.Close()
            End Using
        Next
    End Sub

    ''' <summary>A shapefile of the given WKT shapes, in the patches' coordinate system.</summary>
    Private Function Shapes(ByVal name As String, ByVal ParamArray wkt As String()) As String
        Dim reader As New NetTopologySuite.IO.WKTReader()
        ' Each feature gets a NAME of "f" plus its index, so the nests are f0 to f4 in the order
        ' given.
        Dim features = wkt.Select(Function(w, i) CType(New NetTopologySuite.Features.Feature(reader.Read(w), New NetTopologySuite.Features.AttributesTable From {{"NAME", "f" & i}}), NetTopologySuite.Features.IFeature)).ToList()
        Dim file As String = Path.Combine(_folder, name & ".shp")
        NetTopologySuite.IO.Esri.Shapefile.WriteAllFeatures(features, file)
        ' The local variable file hides System.IO.File here, hence the full name. The copy
        ' requires patches.prj to exist already, and File.Copy throws if name.prj exists, so each
        ' name can be used only once per test.
        System.IO.File.Copy(Path.Combine(_folder, "patches.prj"), Path.Combine(_folder, name & ".prj"))
        Return file
    End Function

    Private Function Open() As Form
        ' The command is created, given the host application and clicked, as the menu does. Last
        ' picks the wizard this click opened, even if an earlier one is still among the open
        ' forms.
        Dim command As New HabitatAnalysisCmd()
        command.OnCreate(_app)
        command.OnClick()
        Return Application.OpenForms.OfType(Of HabitatAnalysisWizard)().Last()
    End Function

    ''' <summary>A settings file, serialised as the wizards write theirs.</summary>
    Private Shared Sub WriteXml(Of T)(ByVal settings As T, ByVal file As String)
        ' The StreamWriter truncates an existing file, so writing twice to one path keeps only the
        ' second settings.
        Using w As New StreamWriter(file)
            Call New Xml.Serialization.XmlSerializer(GetType(T)).Serialize(w, settings)
        End Using
    End Sub

    Private Shared Function Member(Of T)(ByVal form As Form, ByVal name As String) As T
        ' Reads a non-public instance property of the form by reflection, such as its
        ' ErrorProvider or ToolTip. GetProperty gives Nothing for an unknown name, so a misspelt
        ' name ends in a NullReferenceException.
        Return CType(form.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), T)
    End Function

    Private Shared Sub Check(ByVal form As Form, ByVal box As String, Optional ByVal value As Boolean = True)
        ' Setting Checked raises CheckedChanged only when the value changes. The wizard's handlers
        ' therefore run as on a user click only if the box was in the other state.
        Ctl(Of CheckBox)(form, box).Checked = value
    End Sub

    ''' <summary>The error the wizard shows beside a control.</summary>
    Private Shared Function ErrorAt(ByVal form As Form, ByVal control As String) As String
        ' Find also searches nested containers such as tab pages, and Single throws unless exactly
        ' one control has that name. GetError gives an empty string when no error is set.
        Return Member(Of ErrorProvider)(form, "ErrorProvider").GetError(form.Controls.Find(control, True).Single())
    End Function

    Private Shared Function Page(ByVal form As Form) As String
        ' Gives the name of the current tab page, for example "tabOutput", which shows where the
        ' wizard stopped after a refused Next.
        Return Ctl(Of TabControl)(form, "tabctrlHabitatAnalysis").SelectedTab.Name
    End Function

    ''' <summary>Welcome and General pages: a new analysis of the patches in the given units.</summary>
    Private Shared Sub General(ByVal form As Form, Optional ByVal distance As String = "meters", Optional ByVal area As String = "hectares")
        ' The first Next leaves the welcome page as it opens. The second leaves the General page,
        ' which refuses to go on without a layer and both units.
        Click(form, "cmdNext")
        Choose(form, "cboPatchLayerName", "patches")
        Choose(form, "cboDistanceUnits", distance)
        Choose(form, "cboAreaUnits", area)
        Click(form, "cmdNext")
    End Sub

    ''' <summary>Output page: the output named in the catalog browser, the PDF report when report is given; then Finish. Gives the dialogs shown.</summary>
    Private Function Finish(ByVal form As Form, ByVal output As String, Optional ByVal addToMap As Boolean = True, Optional ByVal report As String = Nothing) As String
        Dim target As String = Path.Combine(_folder, "out.gdb", output)
        ' The browse button receives target as the catalog dialog's choice. Answer is cleared
        ' straight after, so later dialogs of the run are not given this path.
        ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) target
        Click(form, "cmdOpenWorkingDirectory")
        ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Nothing
        ' The report box is ticked only when a report path is given. With none, txtReportFile gets
        ' Nothing, which a TextBox shows as an empty string.
        Check(form, "chkGenerateReport", report IsNot Nothing)
        Ctl(Of TextBox)(form, "txtReportFile").Text = report
        Check(form, "chkAddToMap", addToMap)
        Return Click(form, "cmdNext")
    End Function

    ''' <summary>The output's rows by Patch_ID: the named fields' values.</summary>
    Private Function Rows(ByVal output As String, ByVal ParamArray fields As String()) As Dictionary(Of Integer, Object())
        ' The path is joined with a backslash, matching the location the wizard restores
        ' (out.gdb\selected). Rows are keyed by the integer Patch_ID, so a second row with the
        ' same id replaces the first, and each array follows the order of fields.
        Dim fc As IFeatureClass = HPP.MapUtil.ReturnFeatureClass(_folder & "\out.gdb\" & output)
        Dim result As New Dictionary(Of Integer, Object())
        Dim cursor As IFeatureCursor = fc.Search(Nothing, False)
        Dim row As IFeature = cursor.NextFeature()
        While row IsNot Nothing
            result(CInt(row.Value(fc.FindField("Patch_ID")))) = fields.Select(Function(f) row.Value(fc.FindField(f))).ToArray()
            row = cursor.NextFeature()
        End While
        Return result
    End Function

    ''' <summary>One value of each of the patches 1 to 4, rounded.</summary>
    Private Shared Function Column(ByVal rows As Dictionary(Of Integer, Object()), ByVal index As Integer, Optional ByVal digits As Integer = 6) As Double()
        ' rows(id) throws KeyNotFoundException when a patch is absent, so Column only suits
        ' outputs holding all four patches. index is the position among the fields given to Rows,
        ' and rounding removes floating error, for example 400 / 10000 giving 0.04.
        Return {1, 2, 3, 4}.Select(Function(id) Math.Round(CDbl(rows(id)(index)), digits)).ToArray()
    End Function

    ''' <summary>Custom page: one analysis defined (New) or changed (Edit) in the custom analysis dialog.</summary>
    Private Shared Sub Define(ByVal form As Form, ByVal button As String, ByVal type As String, ByVal layer As String, ByVal field As String)
        Using dialogs As New Dialogs("OK")
            ' Only a CustomAnalysisForm is filled in; the callback skips any other window shown
            ' during the click.
            dialogs.OnShown = Sub(w)
                If TypeOf w IsNot CustomAnalysisForm Then Return
                Choose(w, "cboAnalysisType", type)
                Choose(w, "cboAnalysisLayer", layer)
                Ctl(Of TextBox)(w, "txtFieldName").Text = field
            End Sub
            ' For btnEditCustomAnalysis the dialog changes the row chosen beforehand with
            ' SelectRow.
            Ctl(Of Button)(form, button).PerformClick()
        End Using
    End Sub

    Private Shared Sub SelectRow(ByVal form As Form, ByVal index As Integer)
        Dim view As ListView = Ctl(Of ListView)(form, "lstCustomAnalyses")
        ' Clearing first leaves exactly one selected row, counted from 0, for the Edit and Clear
        ' buttons to act on.
        view.SelectedItems.Clear()
        view.Items(index).Selected = True
    End Sub

    <Fact>
    Public Sub LandscapeAnalysesAreWrittenToTheOutput()
        Dim form As Form = Open()
        General(form)
        ' On the page after General: perimeter/area, core area with a 10 m buffer, proximity with
        ' a 50 m buffer, and nearest neighbour measured edge to edge.
        Check(form, "chkPerimArea")
        Check(form, "chkCoreArea") : Ctl(Of TextBox)(form, "txtCoreBuff").Text = "10"
        Check(form, "chkProximity") : Ctl(Of TextBox)(form, "txtProxBuff").Text = "50"
        Check(form, "chkNearNeigh") : Ctl(Of RadioButton)(form, "optNearEdge").Checked = True
        ' The first Next goes on to the custom page; the second, with no custom analysis, goes to
        ' the output page.
        Click(form, "cmdNext")
        Click(form, "cmdNext")
        ' The patches were classified with these settings; the report finds them by the patch layer's file.
        Dim classification As New HabitatClassificationSettings With {.outputPatchFile = HPP.MapUtil.getLayerFileName("patches", _app), .landCoverFile = "landcover.shp",
            .classificationType = "Multiple Classes", .landCoverClasses = {New HabitatClassificationSettings.LandCoverClass With {.className = "Oak", .classValue = 7, .reclassification = True, .newName = "Forest", .newValue = 1}}}
        ' Written to the Patch Settings folder under a unique name. Dispose only cleans the
        ' Analysis Settings folder, so the Finally below deletes this file even if Finish fails.
        Dim classificationFile As String = Path.Combine(AppUtil.getAppDocumentPath("Patch Settings"), "analysis-test-" & Guid.NewGuid().ToString("N") & ".xml")
        WriteXml(classification, classificationFile)
        Dim pdf As String = Path.Combine(_folder, "analysis.pdf")
        Try
            Assert.Equal("", Finish(form, "landscape", report:=pdf))
        Finally
            File.Delete(classificationFile)
        End Try
        ' A successful run disposes the wizard.
        Assert.True(form.IsDisposed)
        Dim r = Rows("landscape", "Perim_Area", "Core_Area", "Proximity", "NNeighbor", "NN_Patch")
        ' Perimeter / area: 400 / 10000 and 200 / 2500. Core: (100 - 2 * 10)^2 m2 = 0.64 ha, 30^2 = 0.09 ha.
        Assert.Equal({0.04, 0.04, 0.04, 0.08}, Column(r, 0))
        Assert.Equal({0.64, 0.64, 0.64, 0.09}, Column(r, 1))
        ' Proximity: the 20 x 100 m strip of the other class-1 patch inside the 50 m buffer, over the
        ' buffer's area 100^2 + 4 * 100 * 50 + pi * 50^2 (5.28 %); patch 3 there is of class 2.
        Assert.Equal({5.3, 5.3, 0.0, 0.0}, Column(r, 2, 1))
        ' Nearest patch of the same class, edge to edge: 1 and 2 are 30 m apart, 3 and 4 200 m.
        Assert.Equal({30.0, 30.0, 200.0, 200.0}, Column(r, 3))
        ' NN_Patch holds the Patch_ID of that neighbour: 1 and 2 name each other, as do 3 and 4.
        Assert.Equal({2.0, 1.0, 4.0, 3.0}, Column(r, 4))
        ' With addToMap left True, the output layer is added at the top of the map.
        Assert.Equal("landscape", _app.Map.Layer(0).Name)
        ' The metadata is written beside the output, as <output>.metadata.xml inside out.gdb.
        Dim metadata As String = File.ReadAllText(Path.Combine(_folder, "out.gdb", "landscape.metadata.xml"))
        Assert.Contains("<abstract>Habitat patches with the results of habitat analyses.</abstract>", metadata)
        Assert.Contains("Original Habitat Patch Dataset: " & _folder, metadata)
        Assert.Contains("Proximity: True", metadata)
        Dim text As String = Reports.PdfText(pdf)
        ' "Total features: 2 Area: 1.25" is the Wetland class, patches 3 and 4 with 1 ha and 0.25
        ' ha. "Oak (7) Forest (1)" comes from the reclassification in the settings written above.
        For Each expected As String In {"Habitat Analysis Report", "Project Name: landscape", "Habitat Layer: patches (" & _folder & "\patches.shp)",
                                        "Analysis Distance Units: meters", "Analysis Area Units: hectares", "Land Cover Raster: landcover.shp", "Oak (7) Forest (1)",
                                        "Core Area - 10 meters buffer", "No custom analysis selected", "Total features: 2 Area: 1.25"}
            Assert.Contains(expected, text)
        Next
        ' Field, count, mean, median, sample standard deviation, minimum, maximum of each class: Forest, then Wetland.
        Assert.Matches("Forest[\s\S]*Perim_Area 2 0.04 0.04 0 0.04 0.04[\s\S]*Wetland[\s\S]*Core_Area 2 0.37 0.37 0.39 0.09 0.64[\s\S]*Area_Hect 2 0.63 0.63 0.53 0.25 1", text)
        Assert.Equal({"Page 1 of 3", "Page 2 of 3", "Page 3 of 3"}, Reports.PagedThrough())
    End Sub

    <Fact>
    Public Sub CustomAnalysesAreDefinedAndComputedPerPatch()
        Dim form As Form = Open()
        ' Distances are in kilometres here, so 80 m reads 0.08 below.
        General(form, "kilometers", "hectares")
        Click(form, "cmdNext")
        ' Six analyses are added. The second is then edited from nests to roads, keeping its field
        ' RoadDist, and the sixth (Count of roads, field Spare) is cleared. That leaves the five
        ' checked below, with the edited row still at index 1.
        Define(form, "cmdNewAnalysis", "Count", "nests", "Nests")
        Define(form, "cmdNewAnalysis", "Distance To", "nests", "RoadDist")
        Define(form, "cmdNewAnalysis", "Presence/Absence", "nests", "HasNest")
        Define(form, "cmdNewAnalysis", "Linear Distance Within", "roads", "RoadLen")
        Define(form, "cmdNewAnalysis", "Polygon Overlay", "ponds", "Pond")
        Define(form, "cmdNewAnalysis", "Count", "roads", "Spare")
        SelectRow(form, 1)
        Define(form, "btnEditCustomAnalysis", "Distance To", "roads", "RoadDist")
        SelectRow(form, 5)
        Click(form, "cmdClearAnalysis")
        Dim list As ListView = Ctl(Of ListView)(form, "lstCustomAnalyses")
        Assert.Equal({"Count", "Distance To", "Presence/Absence", "Linear Distance Within", "Polygon Overlay"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        Assert.Equal({"Distance To", "roads", "False", "RoadDist", "HPP_RoadDist"}, list.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(i) i.Text).ToArray())
        Click(form, "cmdNext")
        Dim pdf As String = Path.Combine(_folder, "custom.pdf")
        Assert.Equal("", Finish(form, "custom", report:=pdf))
        Dim text As String = Reports.PdfText(pdf)
        ' Unlike the landscape test, no classification settings file was written for the patch
        ' layer here.
        Assert.Contains("Habitat Layer File Properties - Settings File Not Found", text)
        Assert.Contains("Name: Presence/Absence nests", text)
        ' Wetland is patches 3 and 4: the nest on patch 3's edge makes it True, and patch 4 has no
        ' nest.
        Assert.Matches("Wetland[\s\S]*HasNest\s+True Count: 1\s+False Count: 1", text)
        ' RoadDist_OID, HasNest_01 and Pond_Pct are written beside the fields named in the
        ' analyses.
        Dim r = Rows("custom", "Nests", "RoadDist", "RoadDist_OID", "HasNest", "HasNest_01", "RoadLen", "Pond", "Pond_Pct")
        ' Count: points wholly inside (the one on patch 3's edge is not); presence: any point touching.
        Assert.Equal({2.0, 1.0, 0.0, 0.0}, Column(r, 0))
        Assert.Equal({"True", "True", "True", "False"}, {1, 2, 3, 4}.Select(Function(id) CStr(r(id)(3))).ToArray())
        ' HasNest_01 holds the presence as 1 or 0.
        Assert.Equal({1.0, 1.0, 1.0, 0.0}, Column(r, 4))
        ' Distance to the nearest road in km (patch 3 lies 80 m above the road y = 50) and its OID.
        Assert.Equal({0.0, 0.0, 0.08, 0.0}, Column(r, 1))
        ' OIDs count from 0 in the order the roads were given: patches 1 to 3 are nearest the road
        ' along y = 50 (OID 0), and patch 4 is nearest the road along x = 325 (OID 1).
        Assert.Equal({0.0, 0.0, 0.0, 1.0}, Column(r, 2))
        ' Road length inside each patch in km: 100 m of y = 50 in patches 1 and 2, 25 m of x = 325 in patch 4.
        Assert.Equal({0.1, 0.1, 0.0, 0.025}, Column(r, 5))
        ' Pond overlap in ha and percent of the patch: 50 x 50 m, 20 x 50, 50 x 20, all of patch 4 (after projection).
        Assert.Equal({0.25, 0.1, 0.1, 0.25}, Column(r, 6, 4))
        ' Percent of each patch: 2500 / 10000 = 25, 1000 / 10000 = 10 twice, and 2500 / 2500 = 100
        ' for patch 4.
        Assert.Equal({25.0, 10.0, 10.0, 100.0}, Column(r, 7, 2))
    End Sub

    <Fact>
    Public Sub CustomFieldNameConflictsAreRefused()
        Dim form As Form = Open()
        General(form)
        Click(form, "cmdNext")
        Define(form, "cmdNewAnalysis", "Count", "nests", "Nests")
        ' Both analyses write the field "Nests", so the custom page refuses the Next.
        Define(form, "cmdNewAnalysis", "Presence/Absence", "nests", "Nests")
        Click(form, "cmdNext")
        Assert.Equal("Duplicated field name ""Nests"" found for custom analyses.", ErrorAt(form, "lstCustomAnalyses"))
        SelectRow(form, 1)
        ' The second row stays selected and is renamed to Shape, then to FID. Each name clashes
        ' with a field the output already has.
        Define(form, "btnEditCustomAnalysis", "Presence/Absence", "nests", "Shape")
        Click(form, "cmdNext")
        Assert.StartsWith("Field name ""Shape"" conflicts with the shape field name", ErrorAt(form, "lstCustomAnalyses"))
        Define(form, "btnEditCustomAnalysis", "Presence/Absence", "nests", "FID")
        Click(form, "cmdNext")
        Assert.StartsWith("Field name ""FID"" conflicts with the OID field name", ErrorAt(form, "lstCustomAnalyses"))
        ' After each refusal the wizard stays on the custom page.
        Assert.Equal("tabCustomAnalyses", Page(form))
    End Sub

    <Fact>
    Public Sub EachPageChecksItsInputs()
        Dim form As Form = Open()
        ' The existing-settings option with no file chosen is refused on the welcome page.
        Ctl(Of RadioButton)(form, "optExisting").Checked = True
        Click(form, "cmdNext")
        Assert.Equal("Please select a habitat analysis settings file.", ErrorAt(form, "lstSettingsFiles"))
        Ctl(Of RadioButton)(form, "optNew").Checked = True
        Click(form, "cmdNext")
        ' Only polygon layers with the habitat fields are offered: not the ponds.
        Assert.Equal({"patches"}, Ctl(Of ComboBox)(form, "cboPatchLayerName").Items.Cast(Of String).ToArray())
        ' Next with no layer chosen.
        Click(form, "cmdNext")
        Assert.Equal("Please select the habitat layer.", ErrorAt(form, "cboPatchLayerName"))
        ' Browsing adds a layer to the map; only one with the habitat fields is taken.
        ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) Path.Combine(_folder, "ponds.shp")
        Assert.Contains("Layer ""ponds"" does not seem to be a patch file.", Click(form, "btnOpenPatchLayer"))
        ' TestData.Squares runs inside the answer, so "more" is written only when the browse
        ' dialog asks for a path. It has the habitat fields and is taken.
        ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) TestData.Squares(_folder, "more", HabitatAnalysis.defaultHabitatFields, New Object() {0, 0, 10, 100.0, 0.02, 0.01, 1, 1, "Forest", 0})
        Click(form, "btnOpenPatchLayer")
        Assert.Equal("more", Ctl(Of ComboBox)(form, "cboPatchLayerName").Text)
        Assert.Equal("more", _app.Map.Layer(0).Name)
        Click(form, "cmdNext")
        ' Area units are reported first; distance units are checked only once an area unit is
        ' chosen.
        Assert.Equal("Please select the area units.", ErrorAt(form, "cboAreaUnits"))
        Choose(form, "cboAreaUnits", "acres")
        Click(form, "cmdNext")
        Assert.Equal("Please select the distance units.", ErrorAt(form, "cboDistanceUnits"))
        Choose(form, "cboDistanceUnits", "feet")
        ' The core buffer's unit label follows the chosen distance units.
        Assert.Equal("feet", Ctl(Of Label)(form, "lblCoreBuff").Text)
        Click(form, "cmdNext")
        ' On the next page, a core buffer that is not a number is refused.
        Check(form, "chkCoreArea") : Ctl(Of TextBox)(form, "txtCoreBuff").Text = "ten"
        Click(form, "cmdNext")
        Assert.Equal("Please enter a number for the Core Area Buffer.", ErrorAt(form, "txtCoreBuff"))
        Check(form, "chkCoreArea", False)
        Check(form, "chkProximity") : Ctl(Of TextBox)(form, "txtProxBuff").Text = " "
        Click(form, "cmdNext")
        Assert.Equal("Please enter a number for the Proximity Buffer.", ErrorAt(form, "txtProxBuff"))
        Check(form, "chkProximity", False)
        Click(form, "cmdNext")
        ' With nothing ticked, the first Next passes. The message comes from the second Next, as a
        ' dialog rather than beside a control.
        Assert.Contains("You must specify at least one core or custom analysis.", Click(form, "cmdNext"))
        ' The box is ticked while the custom page is showing; the following Next then reaches the
        ' output page.
        Check(form, "chkPerimArea")
        Click(form, "cmdNext")
        ' The report is turned off, so only the output location is checked.
        Check(form, "chkGenerateReport", False)
        Click(form, "cmdNext")
        Assert.Equal("Please specify the output patch file name and location.", ErrorAt(form, "txtOutputLocation"))
        Ctl(Of TextBox)(form, "txtOutputLocation").Text = Path.Combine(_folder, "ponds.shp")
        Click(form, "cmdNext")
        Assert.Equal("The file already exists. Please select a new file name and location.", ErrorAt(form, "txtOutputLocation"))
        ' Answering "No" to the quit question keeps the wizard open on the output page.
        Using dialogs As New Dialogs("No")
            form.Close()
            Assert.Contains("Are you sure that you would like to quit HPP?", dialogs.All)
        End Using
        Assert.True(form.Visible)
        Assert.Equal("tabOutput", Page(form))
    End Sub

    <Fact>
    Public Sub RunUsesSelectedPatchesAndItsSettingsAreListedAndRestoredNextTime()
        Dim layer As IFeatureLayer = CType(_app.Map.Layer(0), IFeatureLayer)
        ' Patches 1 and 3 are selected through the layer's table. SelectionChanged makes the new
        ' selection known to the layer's listeners.
        CType(layer, IFeatureSelection).SelectionSet = CType(layer.FeatureClass, ITable).Select(New QueryFilterClass With {.WhereClause = "Patch_ID IN (1, 3)"}, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, Nothing)
        CType(layer, IFeatureSelection).SelectionChanged()
        Dim form As Form = Open()
        General(form, "feet", "acres")
        Check(form, "chkPatchUseSelected")
        Check(form, "chkPerimArea")
        Click(form, "cmdNext")
        Click(form, "cmdNext")
        ' With addToMap:=False the map keeps its four layers in their order.
        Assert.Equal("", Finish(form, "selected", addToMap:=False))
        Assert.Equal({1, 3}, Rows("selected", "Patch_ID").Keys.OrderBy(Function(k) k).ToArray())
        Assert.Equal({"patches", "nests", "roads", "ponds"}, Enumerable.Range(0, _app.Map.LayerCount).Select(Function(i) _app.Map.Layer(i).Name).ToArray())
        ' Next time, with the patch layer gone from the map, the saved settings are offered and restored.
        _app.Map.DeleteLayer(layer)
        form = Open()
        ' The run saved its settings under its output name, in selected.xml. Single fails if
        ' another listed file shows that name.
        Dim item As ListViewItem = Ctl(Of ListView)(form, "lstSettingsFiles").Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "selected")
        Assert.Equal("selected.xml", Path.GetFileName(item.SubItems(1).Text))
        ' The date of the run, on a 24-hour clock.
        Assert.InRange((Date.Now - Date.ParseExact(item.SubItems(2).Text, "yyyy-MM-dd HH:mm", Globalization.CultureInfo.InvariantCulture)).TotalMinutes, 0, 2)
        Assert.EndsWith("seconds", item.SubItems(3).Text)
        ' Selecting a saved run ticks optExisting.
        item.Selected = True
        Assert.True(Ctl(Of RadioButton)(form, "optExisting").Checked)
        Click(form, "cmdNext")
        Assert.Equal("patches", Ctl(Of ComboBox)(form, "cboPatchLayerName").Text)
        ' The deleted patch layer is loaded again from its file, at the top of the map.
        Assert.Equal("patches", _app.Map.Layer(0).Name)
        Assert.Equal("feet", Ctl(Of ComboBox)(form, "cboDistanceUnits").Text)
        Assert.False(Ctl(Of CheckBox)(form, "chkAddToMap").Checked)
        Assert.Equal(Path.Combine(_folder, "out.gdb") & "\selected", Ctl(Of TextBox)(form, "txtOutputLocation").Text)
    End Sub

    ''' <summary>A run on the output "first" with nearest neighbours from the centre.</summary>
    Private Sub RunOnFirst(ByVal output As String, ByVal append As Boolean, ByVal overwrite As Boolean)
        Dim form As Form = Open()
        Click(form, "cmdNext")
        ' "first" is the output of the earlier run, which Finish added to the map. It carries
        ' analysis fields, so appending is enabled.
        Choose(form, "cboPatchLayerName", "first")
        Assert.True(Ctl(Of CheckBox)(form, "chkAppendAnalyses").Enabled)
        Check(form, "chkAppendAnalyses", append)
        Check(form, "chkOverwriteExisting", overwrite)
        Choose(form, "cboDistanceUnits", "meters")
        Choose(form, "cboAreaUnits", "hectares")
        Click(form, "cmdNext")
        ' optNearEdge is left as the page has it. On "fresh" this gives 80 m for patch 1: from its
        ' centre at x = 50 to patch 2's edge at x = 130.
        Check(form, "chkNearNeigh")
        Click(form, "cmdNext")
        Click(form, "cmdNext")
        Assert.Equal("", Finish(form, output))
    End Sub

    <Fact>
    Public Sub AppendKeepsAnalysisFieldsAndOverwriteRecomputesThem()
        Dim form As Form = Open()
        General(form)
        Check(form, "chkPerimArea")
        Check(form, "chkNearNeigh") : Ctl(Of RadioButton)(form, "optNearEdge").Checked = True
        Click(form, "cmdNext")
        Click(form, "cmdNext")
        ' Writes Perim_Area 0.04 and NNeighbor 30 (edge to edge) into "first".
        Finish(form, "first")
        ' Patch 1's nearest neighbour: 30 m edge to edge, 80 m from its centre to the other's edge.
        RunOnFirst("fresh", False, False)
        Assert.Equal(80.0, CDbl(Rows("fresh", "NNeighbor")(1)(0)), 6)
        ' Without append the output holds only this run's fields, so Perim_Area is gone.
        Assert.Equal(-1, HPP.MapUtil.ReturnFeatureClass(_folder & "\out.gdb\fresh").FindField("Perim_Area"))
        RunOnFirst("kept", True, False)
        ' Append without overwrite keeps both old values: NNeighbor stays 30, although this run
        ' measures 80.
        Assert.Equal({0.04, 30.0}, Rows("kept", "Perim_Area", "NNeighbor")(1).Select(Function(v) Math.Round(CDbl(v), 6)).ToArray())
        RunOnFirst("redone", True, True)
        ' Overwrite computes NNeighbor again (80), while Perim_Area, which this run does not
        ' compute, is kept.
        Assert.Equal({0.04, 80.0}, Rows("redone", "Perim_Area", "NNeighbor")(1).Select(Function(v) Math.Round(CDbl(v), 6)).ToArray())
    End Sub

    <Fact>
    Public Sub BrowsedSettingsFileIsRestoredWithItsLayersAndOptions()
        Dim other As String = Path.Combine(_folder, "other.xml")
        ' Its root is not the settings class, so browsing this file is refused.
        File.WriteAllText(other, "<Patches/>")
        ' A patch layer with an analysis field, so that appending is possible.
        TestData.Squares(_folder, "analysed", HabitatAnalysis.defaultHabitatFields.Concat({"Perim_Area"}).ToArray(), New Object() {0, 0, 100, 10000.0, 2.47, 1.0, 1, 1, "Forest", 0, 0.04})
        ' The settings name the layers habitat and streams but point to analysed.shp and
        ' roads.shp. Restoring loads those files under the saved names, as asserted below.
        Dim settings As New HabitatAnalysisSettings With {.patchLayerName = "habitat", .patchLayerFile = _folder & "\analysed.shp", .appendAnalyses = True,
            .overwriteExistingAnalyses = True, .distanceUnits = "miles", .areaUnits = "acres", .outputPatchName = "old", .generateKml = True,
            .kmlFile = _folder & "\old.kmz", .dateCreated = "2020-01-01 10:00", .processingTime = "7 seconds",
            .customAnalyses = {New HabitatAnalysisSettings.CustomAnalysis With {.analysisType = "Count", .layerName = "streams", .layerFile = _folder & "\roads.shp", .fieldName = "N"}}}
        Dim saved As String = Path.Combine(_folder, "old.xml")
        WriteXml(settings, saved)
        ' Another analysis in the settings folder, listed when the wizard opens.
        settings.processingTime = "12 seconds"
        ' Written under a random name in the settings folder; Dispose removes it as a file created
        ' during the test.
        WriteXml(settings, Path.Combine(AppUtil.getAppDocumentPath("Analysis Settings"), "listed-" & Guid.NewGuid().ToString("N") & ".xml"))
        Dim form As Form = Open()
        Dim browse = Function(file As String)
            Using dialogs As New Dialogs()
                ' Mono's open dialog: type the file name and press Open.
                dialogs.OnShown = Sub(w)
                    ' The filter box shows "*.xml", so the first other combo box is taken as the
                    ' file name box. A window without one is skipped.
                    Dim box = Dialogs.AllControls(w).OfType(Of ComboBox)().FirstOrDefault(Function(c) Not c.Text.Contains("*.xml"))
                    If box Is Nothing Then Return
                    box.Text = file
                    Dialogs.AllControls(w).OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                End Sub
                Ctl(Of Button)(form, "btnBrowseSettingsFile").PerformClick()
                Return dialogs.All
            End Using
        End Function
        Assert.Contains("does not seem to be a valid Habitat Analysis Settings file", browse(other))
        browse(saved)
        Dim list As ListView = Ctl(Of ListView)(form, "lstSettingsFiles")
        Dim item As ListViewItem = list.SelectedItems.Cast(Of ListViewItem).Single()
        ' The browsed file is added to the list and selected, showing the name, full path, date
        ' and runtime stored in it.
        Assert.Equal({"old", saved, "2020-01-01 10:00", "7 seconds"}, item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(i) i.Text).ToArray())
        ' A click on the Runtime column sorts by its text, a second click the other way.
        Dim runtimes = Function() list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(3).Text).Where(Function(t) t.EndsWith(" seconds")).ToArray()
        ' OnColumnClick is protected, so it is called by reflection to raise ColumnClick, as a
        ' click on the Runtime column would.
        Dim sortByRuntime As Action = Sub() GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {New ColumnClickEventArgs(3)})
        sortByRuntime()
        ' Sorting by text puts "12 seconds" before "7 seconds", because "1" sorts before "7".
        Assert.Equal({"12 seconds", "7 seconds"}, runtimes())
        sortByRuntime()
        Assert.Equal({"7 seconds", "12 seconds"}, runtimes())
        Click(form, "cmdNext")
        Assert.Equal("habitat", Ctl(Of ComboBox)(form, "cboPatchLayerName").Text)
        ' Both saved layers were added to the map under their saved names.
        Assert.NotNull(HPP.MapUtil.GetLayerByName("habitat", _app, HPP.MapUtil.enumLayerType.Vector))
        Assert.NotNull(HPP.MapUtil.GetLayerByName("streams", _app, HPP.MapUtil.enumLayerType.Vector))
        Assert.True(Ctl(Of CheckBox)(form, "chkAppendAnalyses").Checked)
        Assert.True(Ctl(Of CheckBox)(form, "chkOverwriteExisting").Checked)
        Assert.Equal("miles", Ctl(Of ComboBox)(form, "cboDistanceUnits").Text)
        Assert.Equal("streams", Ctl(Of ListView)(form, "lstCustomAnalyses").Items(0).SubItems(1).Text)
        ' On to the output page at ArcGIS 10.0, which compares above 9.3 as a number: the KML option stays on.
        TestData.WithArcGISVersion("10.0", Sub()
            ' The three Nexts pass the landscape and custom pages; the restored custom analysis
            ' lets the custom page go on.
            Click(form, "cmdNext")
            Click(form, "cmdNext")
            Click(form, "cmdNext")
        End Sub)
        Assert.Equal("tabOutput", Page(form))
        Assert.True(Ctl(Of CheckBox)(form, "chkGenerateKml").Checked)
        Assert.True(Ctl(Of CheckBox)(form, "chkGenerateKml").Enabled)
        Assert.Equal(_folder & "\old.kmz", Ctl(Of TextBox)(form, "txtKmlFile").Text)
    End Sub

    <Fact>
    Public Sub PageHelpOpensTheHelpWindowAndTooltipsToggle()
        Dim form As Form = Open()
        Click(form, "cmdNext")
        ' Browsers already open are hidden, so the Visible check below comes from this Help click.
        For Each shown As MiniWebBrowser In Application.OpenForms.OfType(Of MiniWebBrowser)().ToList()
            shown.Hide()
        Next
        Click(form, "cmdHelp")
        Dim browser As MiniWebBrowser = Application.OpenForms.OfType(Of MiniWebBrowser)().Single()
        Assert.True(browser.Visible)
        browser.Hide()
        Check(form, "chkShowTooltips", False)
        ' With tooltips off the delay is 600000 ms, ten minutes, so tips practically never show.
        ' Turning them back on restores 500 ms.
        Assert.Equal(600000, Member(Of ToolTip)(form, "ToolTip").AutomaticDelay)
        Check(form, "chkShowTooltips")
        Assert.Equal(500, Member(Of ToolTip)(form, "ToolTip").AutomaticDelay)
    End Sub

    <Fact>
    Public Sub CancelInTheProgressWindowStopsTheRun()
        Dim form As Form = Open()
        General(form)
        Check(form, "chkPerimArea")
        Click(form, "cmdNext")
        Click(form, "cmdNext")
        Dim owner As Form = Nothing
        Dim progress As Func(Of Form) = Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "Habitat Analysis")
        Dim seen As String
        ' A Windows Forms Timer ticks through the UI thread's message loop. With a 1 ms interval
        ' the handler runs as soon as the run processes messages, for example while its progress
        ' window is shown.
        Using watcher As New Timer With {.Interval = 1}
            AddHandler watcher.Tick, Sub()
                Dim window As Form = progress()
                If window Is Nothing Then Return
                ' The owner is recorded before Cancel, to check that the progress window belonged
                ' to the wizard.
                owner = window.Owner
                Dialogs.AllControls(window).OfType(Of Button)().Single(Function(b) b.Text = "Cancel").PerformClick()
            End Sub
            watcher.Start()
            seen = Finish(form, "canceled")
        End Using
        Assert.Same(form, owner)
        ' Cancel ends the run as an error, reported in the dialog text the Finish click returns.
        Assert.Contains("An error occurred during analysis run.", seen)
        Assert.Null(progress())
        Assert.True(form.Visible)
        ' A canceled run saves no settings file under its output name.
        Assert.False(File.Exists(Path.Combine(AppUtil.getAppDocumentPath("Analysis Settings"), "canceled.xml")))
    End Sub
End Class
