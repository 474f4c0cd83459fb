Imports System.Globalization
Imports System.IO
Imports Xunit
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework

''' <summary>The Habitat Classification wizard ("Classify Habitats...") on a polygon land cover layer.</summary>
Public Class ClassificationTests
    Implements IDisposable

    ''' <summary>
    ''' Map origin and cell size of every test layer: a cell at column c and row r from the bottom
    ''' has its lower-left corner at (X0 + c*100, Y0 + r*100), so one cell is 10000 square units,
    ''' the 1 ha of the grid below.
    ''' </summary>
    Private Const X0 As Double = 500000, Y0 As Double = 4000000, CELL As Double = 100
    ' The class of each 1 ha cell of land.shp, top row first: 1 Forest, 2 Grass, 3 Water.
    Private Const Grid As String = "33333" & "31123" & "31223" & "33313" & "22333"
    ''' <summary>
    ''' xUnit makes a new instance for each Fact, so each test gets its own folder and project name.
    ''' </summary>
    Private ReadOnly _folder As String = TestData.NewFolder()
    ''' <summary>
    ''' The name is used three times: for the patch feature class, for the saved settings file and
    ''' for the added map layer. Dispose deletes the settings file by this name.
    ''' </summary>
    Private ReadOnly _name As String = "hab" & Guid.NewGuid().ToString("N")
    Private ReadOnly _gdb As String = Path.Combine(_folder, "out.gdb"), _patchFile As String = _gdb & "\" & _name
    ''' <summary>
    ''' Set by Open. Every Find, Click and PageErrors call searches this form.
    ''' </summary>
    Private _wizard As Form
    ''' <summary>
    ''' Set by Finish: _fields holds the output field names, and _seen holds the text of the windows
    ''' that came up on Finish.
    ''' </summary>
    Private _fields As String, _seen As String

    ''' <summary>land.shp: one square per cell with Code (its class) and Name.</summary>
    Private Function Land() As String
        ' Cell i lies at column i Mod 5 and row 4 - i \ 5 from the bottom, so the first five
        ' letters of Grid form the top row. AscW minus 48 turns a digit character into its number.
        ' For example, i = 6 gives column 1, row 3 and Grid(6) = "1", so Code is 1 and Name is
        ' "Forest".
        Return TestData.Squares(_folder, "land", {"Code", "Name"}, Enumerable.Range(0, 25).Select(Function(i) New Object() {
            X0 + (i Mod 5) * CELL, Y0 + (4 - i \ 5) * CELL, CELL, AscW(Grid(i)) - 48, {"", "Forest", "Grass", "Water"}(AscW(Grid(i)) - 48)}).ToArray())
    End Function

    ''' <summary>Squares {column, row from the bottom, size} in cells, with Id 1, 2, ...</summary>
    Private Function Shapes(name As String, ParamArray boxes As Double()()) As String
        ' For example, {3, 3, 2} becomes a 200-unit square with its corner at (X0 + 300, Y0 +
        ' 300). Ids follow the order of the boxes.
        Return TestData.Squares(_folder, name, {"Id"}, boxes.Select(Function(b, i) New Object() {X0 + b(0) * CELL, Y0 + b(1) * CELL, b(2) * CELL, i + 1}).ToArray())
    End Function

    ''' <summary>
    ''' The command builds a host application that holds the given files and opens the wizard.
    ''' Last() takes the newest wizard form if more than one is listed.
    ''' </summary>
    Private Sub Open(ParamArray files As String())
        Dim command As New HPP.HabitatClassificationCmd()
        command.OnCreate(TestData.App(files))
        command.OnClick()
        _wizard = Application.OpenForms.OfType(Of HPP.HabitatClassificationWizard).Last()
    End Sub

    ''' <summary>Opens the wizard on land.shp and the files, picks land (runs datasetPage), then Code and Name.</summary>
    Private Sub Start(files As String(), Optional datasetPage As Action = Nothing)
        ' land.shp is always the first dataset, ahead of the extra files.
        Open({Land()}.Concat(files).ToArray())
        ' The first Next leaves the start page, where saved settings can be picked, and reaches
        ' the land cover page.
        NextPage()
        Pick("cbxLandCoverDataset", "land")
        If datasetPage IsNot Nothing Then datasetPage()
        NextPage()
        Pick("cbxValueField", "Code")
        Pick("cbxNameField", "Name")
    End Sub

    ''' <summary>
    ''' The search goes into nested containers. Single() throws if no control, or more than one
    ''' control, has the name, so each name used by the tests must be unique in the wizard.
    ''' </summary>
    Private Function Find(Of T As Control)(name As String) As T
        Return CType(_wizard.Controls.Find(name, True).Single(), T)
    End Function

    Private Sub Click(name As String)
        Find(Of Button)(name).PerformClick()
    End Sub

    ''' <summary>
    ''' Checked is read through Object, so it binds late and works for both CheckBox and
    ''' RadioButton, which share ButtonBase but not that property.
    ''' </summary>
    Private Sub Mark(name As String, Optional value As Boolean = True)
        Dim box As Object = Find(Of ButtonBase)(name)
        box.Checked = value
    End Sub

    Private Sub Pick(combo As String, item As String)
        Find(Of ComboBox)(combo).SelectedItem = item
    End Sub

    ''' <summary>
    ''' The indexes follow the order of the items in lstLandClasses, which matches the class order
    ''' shown on the classes page.
    ''' </summary>
    Private Sub Classes(check As Boolean, ParamArray indexes As Integer())
        Array.ForEach(indexes, Sub(i) Find(Of CheckedListBox)("lstLandClasses").SetItemChecked(i, check))
    End Sub

    ''' <summary>
    ''' Raising the protected OnDoubleClick opens the single value editor for the selected row. fill
    ''' writes the new description into that editor before OK is pressed.
    ''' </summary>
    Private Sub Describe(index As Integer, description As String)
        Dim list As ListView = Find(Of ListView)("lstLandCoverClasses")
        list.Items(index).Selected = True
        Answering(Sub() Raise(list, "OnDoubleClick", EventArgs.Empty), "OK", fill:=Sub(w) w.Controls("txtValue").Text = description)
    End Sub

    ''' <summary>
    ''' Builds an ID-set selection on the layer from the where clause. The extent checks and
    ''' chkUseSelected read this selection.
    ''' </summary>
    Private Shared Sub SelectFeatures(layerName As String, where As String)
        Dim layer As IFeatureSelection = HPP.MapUtil.GetLayerByName(layerName, HostApplication.Current, HPP.MapUtil.enumLayerType.Vector)
        layer.SelectionSet = CType(layer, ITable).Select(New QueryFilter With {.WhereClause = where}, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, Nothing)
    End Sub

    ''' <summary>
    ''' Calls a protected Control.On... method by name through reflection, so the wizard's handlers
    ''' run as if the user had acted. GetMethod fails when the name is overloaded.
    ''' </summary>
    Private Shared Sub Raise(control As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {e})
    End Sub

    ''' <summary>What the controls show, joined by "|": checked state, (checked) items of a list, or text.</summary>
    Private Function Shown(ParamArray names As String()) As String
        ' A check box or option button gives "True" or "False". A CheckedListBox gives its checked
        ' items joined by ",". A ListView gives each row's sub-item texts joined by spaces and the
        ' rows joined by ",", for example "1 Forest,2 Grass,3 Water". Any other control gives its
        ' Text.
        Return String.Join("|", names.Select(Function(n) Find(Of Control)(n)).Select(Function(c As Object) If(TypeOf c Is ButtonBase, CStr(c.Checked),
            If(TypeOf c Is CheckedListBox, String.Join(",", CType(c, CheckedListBox).CheckedItems.Cast(Of Object)), If(TypeOf c Is ListView,
            String.Join(",", CType(c, ListView).Items.Cast(Of ListViewItem).Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))), c.Text)))))
    End Function

    ''' <summary>Runs action, answering a file dialog with file and other windows with answer after fill; returns their texts.</summary>
    Private Shared Function Answering(action As Action, answer As String, Optional file As String = Nothing, Optional fill As Action(Of Form) = Nothing) As String
        ' Each window that the action brings up is passed to OnShown, and Answer sets which button
        ' closes it. All returns the collected texts that callers search for messages.
        Using dialogs As New Dialogs()
            dialogs.OnShown = Sub(w)
                dialogs.Answer = answer
                ' A window of type DialogForm is treated as the file dialog. The path goes into
                ' its editable combo box, and its own accept button is pressed instead of answer.
                If w.GetType().Name = "DialogForm" Then
                    w.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                    dialogs.Answer = CType(w.AcceptButton, Button).Text
                ElseIf fill IsNot Nothing Then
                    fill(w)
                End If
            End Sub
            ' The action runs synchronously, and each modal window it opens is answered by the
            ' callback above. The texts are returned before Using disposes the helper.
            action()
            Return dialogs.All
        End Using
    End Function

    ''' <summary>
    ''' Returns the texts of any windows that came up on Next, so a caller can check that none did.
    ''' </summary>
    Private Function NextPage() As String
        Return Answering(Sub() Click("cmdNext"), Nothing)
    End Function

    Private Function PageErrors() As String
        ' Exactly one page in pnlPages is visible at a time, and that page is the one checked.
        Dim page As Control = Find(Of Panel)("pnlPages").Controls.Cast(Of Control).Single(Function(c) c.Visible)
        ' Each page keeps one ErrorProvider in a private field, found through reflection. Single()
        ' fails if a page has none or several.
        Dim errors = page.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Select(Function(f) f.GetValue(page)).OfType(Of ErrorProvider).Single()
        ' Only controls with a non-empty error are kept, one message per line, so "" means the
        ' page passed its checks.
        Return String.Join(vbLf, Dialogs.AllControls(page).ToList().Select(AddressOf errors.GetError).Where(Function(e) e <> ""))
    End Function

    ''' <summary>From the scenarios page on: output in out.gdb, the PDF report when report is given; Finish. Returns the patches' attributes (_fields); the dialogs go to _seen.</summary>
    Private Function Finish(addToMap As Boolean, Optional savePage As Action = Nothing, Optional report As String = Nothing) As String()
        ' Moves from the scenarios page to the output page. savePage then runs there before the
        ' fields are filled in.
        NextPage()
        If savePage IsNot Nothing Then savePage()
        ' CreateDirectory does nothing when out.gdb already exists, as it does after
        ' btnCreateFileGeodb.
        Directory.CreateDirectory(_gdb)
        Find(Of TextBox)("txtPatchFile").Text = _patchFile
        ' An empty report string still checks the report box but leaves no file to export to.
        Mark("chkGenerateReport", report IsNot Nothing)
        Find(Of TextBox)("txtReportFile").Text = report
        Mark("chkAddToMap", addToMap)
        _seen = NextPage()
        ' Only the empty-report case may show an export error, so the check that no window came up
        ' is skipped just for that case.
        If report Is Nothing OrElse report.Length > 0 Then Assert.Equal("", _seen)
        ' A successful Finish closes and disposes the wizard.
        Assert.True(_wizard.IsDisposed)
        Dim patches As IFeatureClass = HPP.MapUtil.ReturnFeatureClass(_patchFile), rows As New List(Of String)
        ' esriFieldType lists SmallInteger, Integer, Single, Double, String and Date before OID.
        ' This filter keeps those types and drops the ObjectID, the geometry and any later types.
        Dim attributes = Enumerable.Range(0, patches.Fields.FieldCount).Where(Function(i) patches.Fields.Field(i).Type < esriFieldType.esriFieldTypeOID).ToList()
        _fields = String.Join(" ", attributes.Select(Function(i) patches.Fields.Field(i).Name))
        Dim cursor As IFeatureCursor = patches.Search(Nothing, False), feature As IFeature = cursor.NextFeature()
        While feature IsNot Nothing
            ' The invariant culture keeps "." as the decimal sign, as in 2.47105381.
            rows.Add(String.Join(" ", attributes.Select(Function(i) Convert.ToString(feature.Value(i), CultureInfo.InvariantCulture))))
            feature = cursor.NextFeature()
        End While
        ' Sorting makes the result independent of the order in which the features were stored.
        Return rows.OrderBy(Function(r) r).ToArray()
    End Function

    <Fact>
    Public Sub LandCoverPageChecksDatasetExtentAndPatchSize()
        ' geo gets a geographic .prj and noprj gets none. grid.asc is a one-cell ASCII grid, a
        ' raster.
        Dim geo = Shapes("geo", {0, 0, 1}), noPrj = Shapes("noprj", {0, 0, 1}), grid = Path.Combine(_folder, "grid.asc")
        File.WriteAllText(Path.ChangeExtension(geo, ".prj"), ESRI.ArcGIS.Geometry.SpatialReferenceEnvironment.WGS1984Wkt)
        File.Delete(Path.ChangeExtension(noPrj, ".prj"))
        File.WriteAllLines(grid, {"ncols 1", "nrows 1", "xllcorner 0", "yllcorner 0", "cellsize 1", "1"})
        ' The two extent squares meet only at the corner (X0 + 300, Y0 + 300), which makes them
        ' not adjacent.
        Open(Land(), grid, geo, noPrj, Shapes("extent", {0, 0, 3}, {3, 3, 2}))
        NextPage()
        Assert.Equal({"land", "grid.asc", "geo", "noprj", "extent"}, Find(Of ComboBox)("cbxLandCoverDataset").Items.Cast(Of String))
        ' The raster is offered as a land cover dataset but not as an extent layer.
        Assert.Equal({"land", "geo", "noprj", "extent"}, Find(Of ComboBox)("cbxMapLayer").Items.Cast(Of String))
        NextPage()
        Assert.Equal("Please select a land cover dataset.", PageErrors())
        Assert.Contains("Do you want to project the dataset now?", Answering(Sub() Pick("cbxLandCoverDataset", "geo"), "Yes"))
        Assert.StartsWith("Land cover dataset does not have a projected coordinate", PageErrors())
        Assert.Contains("Do you want to define its coordinate system now?", Answering(Sub() Pick("cbxLandCoverDataset", "noprj"), "No"))
        Assert.StartsWith("Land cover dataset does not have a coordinate", PageErrors())
        Pick("cbxLandCoverDataset", "land")
        Mark("optMapLayerExtent")
        Assert.Equal("Please select a map layer.", PageErrors())
        Pick("cbxMapLayer", "extent")
        ' With nothing selected on the extent layer, "use selected" is unavailable.
        Assert.False(Find(Of CheckBox)("chkUseSelected").Enabled)
        NextPage()
        Assert.Contains("some of the polygons are not adjacent", PageErrors())
        ' After the selection is made, the layer is picked away and back so that the page reads
        ' the new selection.
        SelectFeatures("extent", "Id = 1")
        Pick("cbxMapLayer", "land")
        Pick("cbxMapLayer", "extent")
        Mark("chkUseSelected")
        Mark("chkLimitPatchSize")
        Find(Of TextBox)("txtMinPatchSize").Text = "two"
        NextPage()
        Assert.Equal("Please specify the minimal patch size (numeric)!", PageErrors())
        Find(Of TextBox)("txtMinPatchSize").Text = "2"
        NextPage()
        ' A numeric size is not enough on its own; a unit must also be picked.
        Assert.Equal("Please select a unit!", PageErrors())
        Pick("cbxPatchSizeUnit", "acres")
        NextPage()
        Assert.Equal("Land cover classes", Shown("labelTitle"))
    End Sub

    <Fact>
    Public Sub ClassesPageNamesClassesAndGeneratesValues()
        Dim table = Path.Combine(_folder, "table.csv"), uneven = Path.Combine(_folder, "uneven.csv")
        File.WriteAllLines(uneven, {"1, Woods", "2, Meadow"})
        Open(Land())
        NextPage()
        Pick("cbxLandCoverDataset", "land")
        NextPage()
        ' The blank first item stands for no field.
        Assert.Equal({"", "Code", "Name"}, Find(Of ComboBox)("cbxValueField").Items.Cast(Of String))
        Assert.Equal({"", "Name"}, Find(Of ComboBox)("cbxNameField").Items.Cast(Of String))
        NextPage()
        Assert.Equal("Please select the land cover value field.", PageErrors())
        Pick("cbxValueField", "Code")
        Pick("cbxNameField", "Name")
        Assert.Equal("1 Forest,2 Grass,3 Water", Shown("lstLandCoverClasses"))
        Describe(0, "Oak woods")
        Answering(Sub() Click("btnSaveAsTable"), "OK", table)
        Assert.Equal({"Value, Description", "1, Oak woods", "2, Grass", "3, Water"}, File.ReadAllLines(table))
        ' Compiling from the attribute table clears the name field and lists the layer's own names
        ' again, so "Oak woods" is lost.
        Answering(Sub() Click("btnCompileFromAttributeTable"), "OK", fill:=Sub(w) CType(w.Controls("cboLayer"), ComboBox).SelectedItem = "land")
        Assert.Equal("|1 Forest,2 Grass,3 Water", Shown("cbxNameField", "lstLandCoverClasses"))
        Answering(Sub() Click("btnLoadFromLookupTable"), "OK", table)
        Assert.Equal("1 Oak woods,2 Grass,3 Water", Shown("lstLandCoverClasses"))
        ' uneven.csv has no header and two rows for three classes. It is refused, and the list
        ' keeps what the saved table gave.
        Assert.Contains("does not seem to be consistent", Answering(Sub() Click("btnLoadFromLookupTable"), "OK", uneven))
        Assert.Equal("1 Oak woods,2 Grass,3 Water", Shown("lstLandCoverClasses"))

        Assert.Contains("Please select a name field based on which unique values will be generated.", Answering(Sub() Click("btnGenerateValues"), "OK"))
        Pick("cbxNameField", "Name")
        Dim names As New Queue(Of String)({"Code", "Value"})
        ' The name editor comes up twice. "Code" is refused because that field exists, then
        ' "Value" is accepted. The queue hands out the names in that order.
        Dim seen As String = Answering(Sub() Click("btnGenerateValues"), "OK", fill:=Sub(w) If TypeOf w Is HPP.SingleValueEditor Then w.Controls("txtValue").Text = names.Dequeue())
        Assert.StartsWith("Field Name Editor: Cancel OK Value Value field to be generated from ""Name"":", seen)
        Assert.Contains("Field name ""Code"" already exists.  Please try again.", seen)
        ' The list is read back from the new field of land.shp: 1..n by sorted names.
        Assert.Equal("Value|1 Forest,2 Grass,3 Water", Shown("cbxValueField", "lstLandCoverClasses"))
    End Sub

    <Fact>
    Public Sub ClassificationPageChecksSchemesAndNumbersGroupsByName()
        Start({})
        NextPage()
        NextPage()
        Assert.Equal("Please select a classification type.", PageErrors())
        Mark("optSimple")
        NextPage()
        Assert.Equal("Please select at least one land cover type.", PageErrors())
        Mark("optGrouped")
        NextPage()
        Assert.Equal("Please create at least one grouped classification.", PageErrors())
        Dim tree As TreeView = Find(Of TreeView)("trvHabitatGroups"), root As TreeNode = tree.Nodes("RootNode")
        Dim group = Function(name As String) root.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = name)
        Dim seen As String = Nothing
        ' Each double-click on the root adds a group and starts editing its label. The third
        ' "Woods" is refused, so that group keeps its default name "New Habitat Class 3".
        For Each name As String In {"Woods", "Meadow", "Woods"}
            tree.SelectedNode = root
            Raise(tree, "OnDoubleClick", EventArgs.Empty)
            tree.Controls.OfType(Of TextBox).Single().Text = name
            seen &= Answering(Sub() root.Nodes.Cast(Of TreeNode).Single(Function(n) n.IsEditing).EndEdit(False), "OK")
        Next
        Assert.Equal("HPP: Habitat group name already exists: Woods", seen)
        NextPage()
        Assert.Equal("Please add at least one land cover class to the Group named: Meadow", PageErrors())
        For Each drop As String() In {({"Meadow", "2: Grass"}), ({"Woods", "1: Forest"}), ({"New Habitat Class 3", "2: Grass"})}
            ' A drop lands on the node under the pointer, so the pointer is moved 2 pixels inside
            ' the target node in screen coordinates.
            Cursor.Position = tree.PointToScreen(group(drop(0)).Bounds.Location + New Size(2, 2))
            Raise(tree, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.Text, drop(1)), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Next
        NextPage()
        Assert.Equal("Land class ""2: Grass"" cannot be reclassified to two habitat groups ""Meadow"" and ""New Habitat Class 3"" at the same time.", PageErrors())
        ' A right-click selects the node under the pointer, so the menu's Delete removes that node.
        tree.SelectedNode = group("Woods")
        Dim grass As TreeNode = group("New Habitat Class 3").Nodes(0)
        Raise(tree, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, grass.Bounds.X + 2, grass.Bounds.Y + 2, 0))
        tree.ContextMenuStrip.Items(0).PerformClick()
        tree.ContextMenuStrip.Close()
        Assert.Equal(0, group("New Habitat Class 3").Nodes.Count)
        ' Delete on the now empty group removes it, leaving Meadow and Woods.
        tree.SelectedNode = group("New Habitat Class 3")
        Raise(tree, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        NextPage()
        ' Meadow is 1 and Woods 2.
        Assert.Equal({"400 10000 10000 2.47105381 1 2 Woods 3 False", "600 20000 20000 4.94210762 2 1 Meadow 1 True", "800 30000 30000 7.41316143 3 1 Meadow 2 False", "800 30000 30000 7.41316143 3 2 Woods 4 False"}, Finish(True))
    End Sub

    <Fact>
    Public Sub ScenarioPolygonsTakeTheirClassWithinTheSelectedExtent()
        ' Extent square 1 covers 3.5 × 3.5 cells from the bottom-left. The road covers a Water
        ' cell at column 1, row 1.
        Start({Shapes("extent", {0, 0, 3.5}, {4, 4, 1}), Shapes("roads", {1, 1, 1})}, Sub()
            SelectFeatures("extent", "Id = 1")
            Mark("optMapLayerExtent")
            Pick("cbxMapLayer", "extent")
            Mark("chkUseSelected")
        End Sub)
        NextPage()
        Mark("optSimple")
        Classes(True, 0, 1)
        NextPage()
        Mark("chkApplyScenarios")
        Assert.Equal({"1: Forest", "2: Grass"}, Find(Of ComboBox)("cbxLandCoverClass").Items.Cast(Of String))
        Pick("cbxLandCoverClass", "1: Forest")
        Assert.Equal("Please select a land use map layer.", PageErrors())
        Pick("cbxLandUseLayer", "roads")
        Click("btnAddScenario")
        Pick("cbxLandCoverClass", "2: Grass")
        Assert.Equal("Map layer is already used for a change scenario.", PageErrors())
        Find(Of ListView)("lstViewScenario").Items(0).Selected = True
        Click("btnDeleteScenarios")
        Pick("cbxLandCoverClass", "1: Forest")
        Click("btnAddScenario")
        Assert.Equal("roads False 1 Forest", Shown("lstViewScenario"))
        Click("cmdBack")
        ' Forest is unchecked while a scenario still maps the road to class 1, so the page after
        ' the scenarios page refuses it.
        Classes(False, 0)
        NextPage()
        NextPage()
        Assert.Equal("No reclassification for land cover class: 1", PageErrors())
        Click("cmdBack")
        Classes(True, 0)
        NextPage()
        ' The road joins the Grass in the corner to the rest. The report is asked for with no file.
        Assert.Equal({"1600 72500 72500 17.9151401225 7.25 1 Habitat 1 True"}, Finish(False, report:=""))
        Assert.Contains("An Error occurred while exporting to the pdf report.", _seen)
        Assert.Equal({"Page 1 of 1"}, Reports.PagedThrough())
        ' With addToMap False, the patches are not the map's first layer.
        Assert.NotEqual(_name, HostApplication.Current.Map.Layer(0).Name)
    End Sub

    <Fact>
    Public Sub FinishWritesOnePatchPerAreaAndSettingsThatRestoreEveryPage()
        ' The road covers the top-right Water cell, and the scenario turns it into Meadow.
        Dim roads = Shapes("roads", {4, 4, 1})
        Start({roads}, Sub()
            Mark("optMapViewExtent")
            Mark("chkLimitPatchSize")
            Find(Of TextBox)("txtMinPatchSize").Text = "1.5"
            Pick("cbxPatchSizeUnit", "hectares")
        End Sub)
        Describe(1, "Meadow")
        NextPage()
        Mark("optUnique")
        Classes(True, 0, 1)
        NextPage()
        ' The road makes a Meadow patch under the minimal size.
        Mark("chkApplyScenarios")
        Pick("cbxLandUseLayer", "roads")
        Pick("cbxLandCoverClass", "2: Meadow")
        Click("btnAddScenario")
        Dim pdf As String = Path.Combine(_folder, "classification.pdf")
        ' The minimum size is 1.5 ha, so both 1-cell patches are dropped: the lone Forest cell and
        ' the road's Meadow cell.
        Dim patches As String() = Finish(True, Sub()
            NextPage()
            Assert.Equal("Please specify the path/name of the patch file.", PageErrors())
            ' KML is offered from ArcGIS 9.3 on, the version the start writes.
            Assert.True(Find(Of CheckBox)("chkGenerateKml").Enabled)
            ' The first click creates out.gdb. The second click finds it there and reports it.
            Answering(Sub() Click("btnCreateFileGeodb"), "OK", _gdb)
            Assert.Contains("Directory or file exists: " & _gdb, Answering(Sub() Click("btnCreateFileGeodb"), "OK", _gdb))
            Dim names As New Queue(Of String)({"1st", _name})
            ' The catalog dialog is answered twice, first with "1st", which is refused as a layer
            ' name, then with the project name.
            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) _gdb & "\" & names.Dequeue()
            Assert.Contains("Feature class (layer) name can only", Answering(Sub() Click("btnPickPatchFile"), "OK"))
            Assert.Equal(_patchFile, Shown("txtPatchFile"))
        End Sub, pdf)
        ' With Unique, each class keeps its own value: Forest is 1 and Meadow is 2.
        Assert.Equal({"600 20000 20000 4.94210762 2 2 Meadow 2 True", "800 30000 30000 7.41316143 3 1 Forest 1 False", "800 30000 30000 7.41316143 3 2 Meadow 3 False"}, patches)
        Assert.Equal("Shape_Length Shape_Area Area_Size Area_Acre Area_Hect Cls_Value Cls_Name Patch_ID Is_Border", _fields)
        Assert.Equal(_name, HostApplication.Current.Map.Layer(0).Name)
        Assert.Contains("Classification Type: Unique", File.ReadAllText(_patchFile & ".metadata.xml"))
        Dim text As String = Reports.PdfText(pdf)
        For Each expected As String In {"Habitat Classification Report", "Project Name: " & _name, "Project Settings File: ", "Base Data Set: " & _folder & "\land.shp",
                                        "Value Field: Code", "Name Field: Name", "Minimum Patch Size: 1.5 hectares", "Classification Scheme: Unique",
                                        "Forest (1) Forest (1)", "Meadow (2) Meadow (2)", "Change Dataset: " & _folder & "\roads.shp", "Change Name: Meadow"}
            Assert.Contains(expected, text)
        Next
        Assert.DoesNotContain("Water", text)
        Assert.Equal({"Page 1 of 1"}, Reports.PagedThrough())

        ' Reopening the wizard with the same data and picking the saved settings by project name
        ' should refill every page, as the checks below show.
        Open(Path.Combine(_folder, "land.shp"), roads)
        Find(Of ListView)("lstSettingsFiles").Items.Cast(Of ListViewItem).Single(Function(i) i.Text = _name).Selected = True
        NextPage()
        Assert.Equal("land|True|True|1.5|hectares", Shown("cbxLandCoverDataset", "optMapViewExtent", "chkLimitPatchSize", "txtMinPatchSize", "cbxPatchSizeUnit"))
        NextPage()
        Assert.Equal("Code|Name|1 Forest,2 Meadow,3 Water", Shown("cbxValueField", "cbxNameField", "lstLandCoverClasses"))
        NextPage()
        Assert.Equal("True|1: Forest,2: Meadow", Shown("optUnique", "lstLandClasses"))
        NextPage()
        Assert.Equal("True|roads False 2 Meadow", Shown("chkApplyScenarios", "lstViewScenario"))
        ' Versions compare as numbers: 10.0 is above 9.3.
        TestData.WithArcGISVersion("10.0", Sub() NextPage())
        Assert.Equal("True|True|" & pdf, Shown("chkAddToMap", "chkGenerateReport", "txtReportFile"))
        Assert.True(Find(Of CheckBox)("chkGenerateKml").Enabled)
    End Sub

    ''' <summary>
    ''' Resets the catalog dialog answer so that no later test reuses it. A wizard that is still
    ''' open is closed by answering "Yes" to any question it asks, and the settings file saved under
    ''' this test's name is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Nothing
        If _wizard IsNot Nothing AndAlso Not _wizard.IsDisposed Then Answering(Sub() _wizard.Close(), "Yes")
        File.Delete(Path.Combine(AppUtil.getAppDocumentPath("Patch Settings"), _name & ".xml"))
    End Sub
End Class
