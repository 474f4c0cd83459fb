Imports System.IO
Imports Xunit
Imports ESRI.ArcGIS.Carto
Imports HPP

''' <summary>The KML export of a habitat layer, behind the code's ArcGIS version check.</summary>
Public Class KmlTests
    Private ReadOnly _folder As String = TestData.NewFolder()

    <Fact>
    Public Sub KmlIsRefusedWithoutTheLicenceAndWrittenByTheConversionTool()
        Dim patches As String = TestData.Squares(_folder, "patches", {"Cls_Name", "Perim_Area"},
            New Object() {500000, 5000000, 10, "Forest", 1.0}, New Object() {500020, 5000000, 10, "Forest", 2.0},
            New Object() {500040, 5000000, 10, "Forest", 9.0}, New Object() {500060, 5000000, 10, "Marsh", 3.0})
        Dim layer As ILayer = TestData.App(patches).Map.Layer(0)
        Dim kmz As String = Path.Combine(_folder, "patches.kmz")
        ' At "9.3" the code takes the 3D Analyst tool, whose licence is refused.
        Dim shown As String() = Nothing
        Using dialogs As New Dialogs()
            dialogs.OnShown = Sub(window) shown = Dialogs.ErrorReport(window)
            MapUtil.saveLayerAsKml(layer, kmz)
        End Using
        Assert.Equal("Failed to export layer as KML document.", shown(1))
        Assert.Contains("The tool is not licensed. LayerToKML_3d needs the 3D Analyst extension.", shown(2))
        Assert.False(File.Exists(kmz))

        ' A version that compares above "9.3" takes the conversion tool.
        TestData.WithArcGISVersion("9.3.1", Sub() MapUtil.saveLayerAsKml(layer, kmz))
        Dim kml As XDocument
        Using zip As New Compression.ZipArchive(File.OpenRead(kmz)), entry As Stream = zip.GetEntry("doc.kml").Open()
            kml = XDocument.Load(entry)
        End Using
        Dim placemarks = kml.Descendants().Where(Function(e) e.Name.LocalName = "Placemark").ToList()
        Assert.Equal(4, placemarks.Count)
        Assert.Contains("Marsh", placemarks(3).Elements().Single(Function(e) e.Name.LocalName = "description").Value)
        Assert.Contains("Perim_Area", placemarks(3).Elements().Single(Function(e) e.Name.LocalName = "description").Value)
        ' The squares lie from 500000 to 500070 m east, 5000000 to 5000010 m north in UTM zone 10N: longitude -123 to -122.9991, latitude 45.1535 to 45.1536.
        For Each c As String() In placemarks.SelectMany(Function(p) p.Descendants().Where(Function(e) e.Name.LocalName = "coordinates")).SelectMany(Function(e) e.Value.Split({" "c, vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)).Select(Function(s) s.Split(","c))
            Assert.InRange(Double.Parse(c(0), Globalization.CultureInfo.InvariantCulture), -123.000001, -122.9991)
            Assert.InRange(Double.Parse(c(1), Globalization.CultureInfo.InvariantCulture), 45.1534, 45.1536)
        Next
    End Sub
End Class
