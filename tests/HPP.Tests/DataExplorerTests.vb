Imports Xunit
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

''' <summary>The Data Explorer, opened as its menu command opens it, on a layer of six squares.</summary>
Public Class DataExplorerTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test works in a new folder with its own
    ''' shapefiles and its own application.
    ''' </summary>
    Private ReadOnly _folder As String = TestData.NewFolder()
    ''' <summary>
    ''' The host application whose map holds the land and roads layers. Open hands it to the
    ''' command, and Selected looks layers up in it.
    ''' </summary>
    Private ReadOnly _app As ESRI.ArcGIS.Framework.HostApplication

    Public Sub New()
        ' Each row is x, y, square size, then the field values in the order named. The six 10-unit
        ' squares therefore sit side by side from x 0 to 60, with AREA 1, 2, 3, 4, 5, 9 and NAME
        ' Lake's, Wood, Wood, Farm, Farm, Farm. The apostrophe is what the category query test
        ' needs quoted.
        Dim land As String = TestData.Squares(_folder, "land", {"AREA", "NAME"},
            New Object() {0, 0, 10, 1.0, "Lake's"}, New Object() {10, 0, 10, 2.0, "Wood"}, New Object() {20, 0, 10, 3.0, "Wood"},
            New Object() {30, 0, 10, 4.0, "Farm"}, New Object() {40, 0, 10, 5.0, "Farm"}, New Object() {50, 0, 10, 9.0, "Farm"})
        ' A one-square second layer, so switching layers in the form brings up a different field
        ' list (FID, WIDTH).
        Dim roads As String = TestData.Squares(_folder, "roads", {"WIDTH"}, New Object() {0, 0, 5, 7.0})
        ' The layer combo test expects land before roads, the order they are passed here.
        _app = TestData.App(land, roads)
    End Sub

    ''' <summary>
    ''' Runs the command the way its menu does, with OnCreate on the application and then OnClick.
    ''' It then finds the form among the open forms by type name, and Last takes the most recently
    ''' opened one should several match.
    ''' </summary>
    Private Function Open() As Form
        Dim command As New DataExplorerCmd()
        command.OnCreate(_app)
        command.OnClick()
        Return Application.OpenForms.Cast(Of Form).Last(Function(f) f.GetType().Name = "DataExplorerForm")
    End Function

    ''' <summary>
    ''' Counts the selected features in the named layer. A layer with no selection yet has no
    ''' SelectionSet and counts as 0.
    ''' </summary>
    Private Function Selected(ByVal layerName As String) As Integer
        Dim layer As IFeatureSelection = CType(HPP.MapUtil.GetLayerByName(layerName, _app, HPP.MapUtil.enumLayerType.Vector), IFeatureSelection)
        Return If(layer.SelectionSet Is Nothing, 0, layer.SelectionSet.Count)
    End Function

    ''' <summary>
    ''' Closing asks for confirmation when a query has not been saved. Answering Yes lets the form
    ''' close, while QueryIsVerifiedAppliedAndCleared shows that No keeps it open.
    ''' </summary>
    Private Shared Sub Close(ByVal form As Form)
        Using New Dialogs("Yes")
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub OpensOnTheMapsLayersAndTheFirstLayersFields()
        Dim form As Form = Open()
        ' Layers are listed by name, and the field list starts on the first layer's fields, with
        ' the shapefile's FID ahead of the attributes.
        Assert.Equal(New String() {"land", "roads"}, Ctl(Of ComboBox)(form, "cboLayerName").Items.Cast(Of String).ToArray())
        Assert.Equal(New String() {"FID", "AREA", "NAME"}, Ctl(Of ComboBox)(form, "cboFieldNames").Items.Cast(Of String).ToArray())
        ' Choosing another layer refills the field list from that layer.
        Choose(form, "cboLayerName", "roads")
        Assert.Equal(New String() {"FID", "WIDTH"}, Ctl(Of ComboBox)(form, "cboFieldNames").Items.Cast(Of String).ToArray())
        Close(form)
    End Sub

    <Fact>
    Public Sub NumericFieldShowsHistogramAndStatistics()
        Dim form As Form = Open()
        ' Picking a numeric field fills the statistics labels and the chart without any further
        ' button.
        Choose(form, "cboFieldNames", "AREA")
        Dim figures = {"lblCount", "lblMin", "lblMax", "lblSum", "lblMean", "lblMedian", "lblStdDev"}.Select(Function(n) Ctl(Of Label)(form, n).Text)
        ' 1, 2, 3, 4, 5, 9: sum 24, mean 4, median 3.5, sample standard deviation sqrt(40 / 5).
        Assert.Equal(New String() {"6", "1.00", "9.00", "24.00", "4.00", "3.50", "2.83"}, figures.ToArray())
        Dim chart As Dundas.Charting.WinControl.Chart = Ctl(Of Dundas.Charting.WinControl.Chart)(form, "chrtHistogram")
        ' The series is named after the field and has one point per histogram column, each point's
        ' Y value being a feature count.
        Dim columns = chart.Series("AREA").Points
        ' There are 15 columns over the range 1 to 9. Their counts add up to the six features, and
        ' the last column holds only the maximum, 9, because the next value, 5, lies near the
        ' middle of the range.
        Assert.Equal(15, columns.Count)
        Assert.Equal(6.0, columns.Sum(Function(p) p.YValues(0)))
        Assert.Equal(1.0, columns.Last().YValues(0))
        Close(form)
    End Sub

    <Fact>
    Public Sub TextFieldShowsOneBarPerValue()
        Dim form As Form = Open()
        ' A text field switches the chart to the Default series, with one bar per distinct value.
        ' The value sits in the bar's tooltip and its count is the height: Farm 3, Wood 2, Lake's
        ' 1.
        Choose(form, "cboFieldNames", "NAME")
        Dim chart As Dundas.Charting.WinControl.Chart = Ctl(Of Dundas.Charting.WinControl.Chart)(form, "chrtHistogram")
        Dim bars = chart.Series("Default").Points.ToDictionary(Function(p) p.ToolTip, Function(p) p.YValues(0))
        Assert.Equal(3.0, bars("Farm"))
        Assert.Equal(2.0, bars("Wood"))
        Assert.Equal(1.0, bars("Lake's"))
        ' The count still covers all six features, while the median of text values shows n/a.
        Assert.Equal("6", Ctl(Of Label)(form, "lblCount").Text)
        Assert.Equal("n/a", Ctl(Of Label)(form, "lblMedian").Text)
        Close(form)
    End Sub

    <Fact>
    Public Sub FieldHoldingANullShowsItsMessage()
        Dim gdb As String = System.IO.Path.Combine(_folder, "nulls.gdb")
        System.IO.Directory.CreateDirectory(gdb)
        ' Builds one Field element of the feature class XML. Every field is nullable, which lets
        ' the second row store a null VALUE.
        Dim field As Func(Of String, String, String) = Function(name, type) "<Field Name=""" & name & """ AliasName=""" & name & """ Type=""" & type & """ Length=""8"" Precision=""0"" Scale=""0"" IsNullable=""true"" Editable=""true"" />"
        ' Writes two polygon rows, the first with VALUE 5 and the second with VALUE null. Choosing
        ' VALUE below without changing layer relies on the form listing this layer's fields.
        System.IO.File.WriteAllText(System.IO.Path.Combine(gdb, "parcels.features.xml"),
            "<FeatureClass Name=""parcels"" AliasName=""parcels"" ShapeType=""esriGeometryPolygon"" NextOID=""3""><SpatialReference /><Fields>" &
            field("OBJECTID", "esriFieldTypeOID") & field("Shape", "esriFieldTypeGeometry") & field("VALUE", "esriFieldTypeDouble") & "</Fields><Rows>" &
            "<Row><V>1</V><V>POLYGON ((0 0, 0 1, 1 1, 1 0, 0 0))</V><V>5</V></Row><Row><V>2</V><V>POLYGON ((2 0, 2 1, 3 1, 3 0, 2 0))</V><V null=""true"" /></Row></Rows></FeatureClass>")
        _app.Map.AddLayer(ESRI.ArcGIS.Carto.LayerFactory.OpenLayer(System.IO.Path.Combine(gdb, "parcels")))
        Dim form As Form = Open()
        ' Dialogs gathers the text of message boxes shown while it is in scope into All. Choosing
        ' the field must raise the null-values message.
        Using dialogs As New Dialogs()
            Choose(form, "cboFieldNames", "VALUE")
            Assert.Contains("The selected field contains null values", dialogs.All)
        End Using
        Close(form)
    End Sub

    <Fact>
    Public Sub RangeSelectsTheFeaturesInIt()
        Dim form As Form = Open()
        Choose(form, "cboFieldNames", "AREA")
        ' A non-numeric minimum is refused. Click returns what the messages raised by the button
        ' said.
        Ctl(Of TextBox)(form, "txtMin").Text = "x"
        Assert.Contains("Please enter a numeric minimum value.", Click(form, "cmdSetRange"))
        ' The range is inclusive at both ends: AREA 2, 3 and 4 fall in it, so three features are
        ' selected and their sum is 2 + 3 + 4 = 9.
        Ctl(Of TextBox)(form, "txtMin").Text = "2"
        Ctl(Of TextBox)(form, "txtMax").Text = "4"
        Click(form, "cmdSetRange")
        Assert.Equal(3, Selected("land"))
        Assert.Equal("3", Ctl(Of Label)(form, "lblCountSel").Text)
        Assert.Equal("9.00", Ctl(Of Label)(form, "lblSumSel").Text)
        ' The Query button turns the current range into a where clause built with >= and <=.
        Click(form, "cmdQuery")
        Assert.Equal("AREA >= 2 and AREA <= 4", Ctl(Of TextBox)(form, "txtQuery").Text)
        Close(form)
    End Sub

    <Fact>
    Public Sub ClickingACategoryBarSelectsItsFeatures()
        Dim form As Form = Open()
        ' The hit scan below walks chart.Width by chart.Height, so the form is set to a known size
        ' first.
        form.Size = New Size(900, 700)
        Choose(form, "cboFieldNames", "NAME")
        Dim chart As Dundas.Charting.WinControl.Chart = Ctl(Of Dundas.Charting.WinControl.Chart)(form, "chrtHistogram")
        ' No bar order is asserted, so the Lake's bar is found by its tooltip.
        Dim lake As Integer = chart.Series("Default").Points.ToList().FindIndex(Function(p) p.ToolTip = "Lake's")
        ' Tries every pixel column and every fourth row until HitTest reports the Lake's bar.
        ' First throws if no point lands on it.
        Dim where As Point = Enumerable.Range(0, chart.Width).SelectMany(Function(x) Enumerable.Range(0, chart.Height).Where(Function(y) y Mod 4 = 0).Select(Function(y) New Point(x, y))) _
            .First(Function(p) chart.HitTest(p.X, p.Y).PointIndex = lake)
        ' OnMouseDown is protected on Control, so a left click at that point is delivered through
        ' reflection. The chart then selects the features of the clicked category, here the single
        ' Lake's square.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(chart, {New MouseEventArgs(MouseButtons.Left, 1, where.X, where.Y, 0)})
        Assert.Equal(1, Selected("land"))
        Click(form, "cmdQuery")
        ' The category value is written as an SQL string with its apostrophe doubled.
        Assert.Equal("NAME = 'Lake''s'", Ctl(Of TextBox)(form, "txtQuery").Text)
        Close(form)
    End Sub

    <Fact>
    Public Sub QueryIsVerifiedAppliedAndCleared()
        Dim form As Form = Open()
        Choose(form, "cboFieldNames", "AREA")
        Dim query As TextBox = Ctl(Of TextBox)(form, "txtQuery")
        ' Verify is checked in turn with an empty query, a query that cannot be parsed, a query
        ' matching nothing, and finally a valid one.
        Assert.Contains("Please enter a query.", Click(form, "cmdVerify"))
        query.Text = "AREA >"
        Assert.Contains("There was an error with the query: ", Click(form, "cmdVerify"))
        query.Text = "AREA > 100"
        Assert.Contains("No records were returned from the query.", Click(form, "cmdVerify"))
        ' The caret is placed at the end so the Or button inserts its operator there.
        query.Text = "AREA > 4" : query.SelectionStart = query.Text.Length
        Click(form, "cmdOr")
        query.Text &= "NAME = 'Wood'"
        Assert.Equal("AREA > 4 OR NAME = 'Wood'", query.Text)
        ' AREA > 4 matches 5 and 9, and NAME = 'Wood' matches the squares with 2 and 3, so the
        ' query holds four features.
        Assert.Contains("The query was successfully verified.", Click(form, "cmdVerify"))
        ' Apply writes the query into the layer's definition expression, and the count label then
        ' covers only the four features it lets through.
        Click(form, "cmdApply")
        Dim layer As IFeatureLayerDefinition = CType(HPP.MapUtil.GetLayerByName("land", _app, HPP.MapUtil.enumLayerType.Vector), IFeatureLayerDefinition)
        Assert.Equal("AREA > 4 OR NAME = 'Wood'", layer.DefinitionExpression)
        Assert.Equal("4", Ctl(Of Label)(form, "lblCount").Text)
        ' Clear empties the definition expression, and the count returns to all six.
        Click(form, "cmdClear")
        Assert.Equal("", layer.DefinitionExpression)
        Assert.Equal("6", Ctl(Of Label)(form, "lblCount").Text)
        ' A query that was typed but not applied makes closing ask. No leaves the form open, which
        ' Close then ends with Yes.
        query.Text = "AREA > 4"
        Using dialogs As New Dialogs("No")
            form.Close()
            Assert.Contains("Your defined query has not been saved.", dialogs.All)
        End Using
        Assert.True(form.Visible)
        Close(form)
    End Sub

    <Fact>
    Public Sub SaveResultAsWritesAndAddsTheQueriedFeaturesWithItsProjectReport()
        Dim form As Form = Open()
        Choose(form, "cboFieldNames", "AREA")
        ' AREA >= 3 keeps the squares with 3, 4, 5 and 9, four features in all.
        Ctl(Of TextBox)(form, "txtQuery").Text = "AREA >= 3"
        Dim output As String = System.IO.Path.Combine(_folder, "big.shp"), pdf As String = System.IO.Path.Combine(_folder, "project.pdf")
        Try
            ' GxDialog.Answer supplies the name the save dialog returns. Nothing yields the
            ' message that no file name was given.
            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) Nothing
            Assert.Contains("you did not specify", Click(form, "cmdSave"))
            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) output
            ' Yes accepts the offered report, and the OnShown hook then fills in the Save As
            ' window.
            Using dialogs As New Dialogs("Yes")
                ' Mono's save dialog: type the report's file name and press Save.
                dialogs.OnShown = Sub(window)
                                      If window.Text <> "Save As" Then Return
                                      ' The file name box is taken as the editable combo box whose
                                      ' type is exactly ComboBox, so derived combo boxes are
                                      ' passed over.
                                      window.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = pdf
                                      dialogs.Answer = "Save"
                                  End Sub
                Ctl(Of Button)(form, "cmdSave").PerformClick()
            End Using
            ' The copied feature class is added at the top of the map, index 0.
            Dim added As IFeatureLayer = CType(_app.Map.Layer(0), IFeatureLayer)
            Assert.Equal(4, added.FeatureClass.FeatureCount(Nothing))
            ' The new layer's description records the query it was made from.
            Assert.Contains("AREA >= 3", CType(added, ILayerGeneralProperties).LayerDescription)
            Assert.True(System.IO.File.Exists(output))
            ' Backslashes in the report text become slashes before the path comparisons below.
            Dim text As String = Reports.PdfText(pdf).Replace("\", "/")
            For Each expected As String In {"Data Explorer Project Report", "Source Layer: land", "Source Dataset: " & System.IO.Path.Combine(_folder, "land.shp"),
                                            "Query: AREA >= 3", "New Feature Class: " & System.IO.Path.Combine(_folder, "big"), "Feature Count: 4"}
                Assert.Contains(expected, text)
            Next
            ' The report's file dialog closed with no name.
            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) System.IO.Path.Combine(_folder, "big2.shp")
            ' The copy into big2.shp goes ahead and only the report is refused. Its message breaks
            ' the sentence with a CRLF.
            Assert.Contains("The report is not generated because you did not specify " & vbCrLf & "a file name.", Click(form, "cmdSave", "Yes"))
            ' The copy fails, here into a folder that is gone: its error, then no success and no report offered.
            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Function(d) System.IO.Path.Combine(_folder, "gone", "big3.shp")
            ' No answers the report prompt, and the error replaces the success message.
            Dim failed As String = Click(form, "cmdSave", "No")
            Assert.Contains("An error occurred copying the feature class.", failed)
            Assert.DoesNotContain("successfully saved", failed)
        Finally
            ' Answer is shared by all tests, so it is reset even when an assertion fails.
            ESRI.ArcGIS.CatalogUI.GxDialog.Answer = Nothing
        End Try
        Close(form)
    End Sub

    <Fact>
    Public Sub ReduceAndRestoreTheWindow()
        Dim form As Form = Open()
        ' Toolbar buttons are reached through non-public instance properties of the form, read by
        ' reflection.
        Dim tool As Func(Of String, ToolStripItem) = Function(name) CType(form.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), ToolStripItem)
        ' Reducing sets the height to 210 and hides the statistics group. Restoring enables Reduce
        ' again and gives back a taller window.
        tool("btnReduceForm").PerformClick()
        Assert.Equal(210, form.Height)
        Assert.False(Ctl(Of GroupBox)(form, "grpStat").Visible)
        tool("btnRestoreForm").PerformClick()
        Assert.True(tool("btnReduceForm").Enabled)
        Assert.True(form.Height > 210)
        Close(form)
    End Sub
End Class
