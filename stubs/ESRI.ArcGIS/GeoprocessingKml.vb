' Stand-in for ArcObjects (ESRI.ArcGIS.Geoprocessing: the LayerToKML tools) written for this project.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.IO.Compression
Imports System.Xml
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geoprocessing

    ''' <summary>
    ''' LayerToKML_conversion (layer, out_kmz_file, layer_output_scale [, …]): the layer
    ''' (object, map layer name, or a feature class path) is written as KML in longitude/latitude
    ''' (WGS 1984): one Placemark per feature (the layer's definition expression and selection apply),
    ''' named by its OID, its shape as Polygon/LineString/Point (MultiGeometry for several parts), its
    ''' attributes as a two-column HTML table (field alias, value) in the description. A ".kmz" file is
    ''' a zip holding doc.kml; a ".kml" file is the KML itself.
    ''' </summary>
    Friend NotInheritable Class GPKml
        Private Sub New()
        End Sub

        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Private Const KmlNs As String = "http://www.opengis.net/kml/2.2"

        Public Shared Function LayerToKml(run As GPToolRun) As Object
            Dim layerValue As Object = run.Required(0, "Layer")
            If TypeOf layerValue Is ILayer AndAlso Not TypeOf layerValue Is IFeatureLayer Then Throw New GPToolException("Layer: " & CType(layerValue, ILayer).Name & " is not a feature layer.")
            ' A layer file path is refused here, unlike ArcGIS, whose Layer To KML tool accepts
            ' .lyr files as its input layer.
            If TypeOf layerValue Is String AndAlso GPToolRun.Unquote(CStr(layerValue)).EndsWith(".lyr", StringComparison.OrdinalIgnoreCase) Then Throw New GPToolException("Layer: layer files (.lyr) are not supported by this geoprocessor.")
            Dim outValue As Object = run.Required(1, "Output File")
            If Not TypeOf outValue Is String Then Throw New GPToolException("Output File: expected a path, not " & GPToolRun.Describe(outValue) & ".")
            Dim output As String = GPToolRun.Unquote(CStr(outValue))
            Dim native As String = output.Replace("\"c, IO.Path.DirectorySeparatorChar)
            Dim isKmz As Boolean = output.EndsWith(".kmz", StringComparison.OrdinalIgnoreCase)
            ' A plain .kml output is accepted here as well as .kmz, whereas the ArcGIS Layer To
            ' KML tool writes only compressed .kmz files.
            If Not isKmz AndAlso Not output.EndsWith(".kml", StringComparison.OrdinalIgnoreCase) Then Throw New GPToolException("Output File: " & output & " is not a .kmz (or .kml) file.")
            Dim folder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(native))
            If Not IO.Directory.Exists(folder) Then Throw New GPToolException("Output File: the folder " & folder & " does not exist.")
            If IO.File.Exists(native) AndAlso Not run.Overwrite Then Throw New GPToolException("Output File: " & output & " already exists.")
            ' The output scale is only checked for being a non-negative number and is otherwise
            ' unused, and no argument after it is ever read; ArcGIS uses the scale to render the
            ' layer's symbology and also honours its further optional arguments.
            Dim scale = run.Number(2, "Layer Output Scale")
            If scale.HasValue AndAlso scale.Value < 0 Then Throw New GPToolException("Layer Output Scale: must not be negative.")

            Dim input As FeatureInput = run.Features(layerValue, "Layer")
            Dim wgs84 As ISpatialReference = SpatialReferenceBase.FromWkt(SpatialReferenceEnvironment.WGS1984Wkt)
            Dim mt = SpatialReferenceBase.GetTransform(input.SpatialReference, wgs84)
            If Not SpatialReferenceBase.IsKnown(input.SpatialReference) Then
                Dim e = CType(input.FeatureClass, IGeoDataset).Extent
                If Not e.IsEmpty AndAlso (e.XMin < -180 OrElse e.XMax > 180 OrElse e.YMin < -90 OrElse e.YMax > 90) Then Throw New GPToolException("Layer: " & input.Name & " has an unknown coordinate system, so it cannot be written in longitude/latitude.")
                run.Warning(input.Name & " has an unknown coordinate system; its coordinates are taken as longitude/latitude.")
            End If

            If IO.File.Exists(native) Then IO.File.Delete(native)
            Dim written As Integer
            Using fs As New IO.FileStream(native, IO.FileMode.CreateNew)
                If isKmz Then
                    Using zip As New ZipArchive(fs, ZipArchiveMode.Create)
                        Using es = zip.CreateEntry("doc.kml").Open()
                            written = WriteKml(es, input, mt, run)
                        End Using
                    End Using
                Else
                    written = WriteKml(fs, input, mt, run)
                End If
            End Using
            run.Message("Wrote " & written & " placemarks to " & output)
            Return output
        End Function

        Private Shared Function WriteKml(stream As IO.Stream, input As FeatureInput, mt As ProjNet.CoordinateSystems.Transformations.MathTransform, run As GPToolRun) As Integer
            Dim fc = input.FeatureClass
            Dim fieldIdx = Enumerable.Range(0, fc.Fields.FieldCount).Where(Function(i) fc.Fields.Field(i).Type <> esriFieldType.esriFieldTypeGeometry).ToList()
            Dim count As Integer = 0
            Using w = XmlWriter.Create(stream, New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)})
                w.WriteStartDocument()
                w.WriteStartElement("kml", KmlNs)
                w.WriteStartElement("Document", KmlNs)
                w.WriteElementString("name", KmlNs, input.Name)
                ' Every placemark gets this one fixed style, a thin black outline and a
                ' half-transparent green fill, instead of the layer's own symbology, which ArcGIS
                ' carries into the KML it writes.
                w.WriteStartElement("Style", KmlNs)
                w.WriteAttributeString("id", "feature")
                w.WriteStartElement("LineStyle", KmlNs)
                w.WriteElementString("color", KmlNs, "ff000000")
                w.WriteElementString("width", KmlNs, "1")
                w.WriteEndElement()
                w.WriteStartElement("PolyStyle", KmlNs)
                w.WriteElementString("color", KmlNs, "7f00aa55")
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteStartElement("Folder", KmlNs)
                w.WriteElementString("name", KmlNs, input.Name)
                For Each r In input.Rows
                    run.CheckCancel()
                    w.WriteStartElement("Placemark", KmlNs)
                    w.WriteElementString("name", KmlNs, If(fc.OidIndex >= 0, Convert.ToString(r(fc.OidIndex), Inv), (count + 1).ToString(Inv)))
                    w.WriteStartElement("description", KmlNs)
                    w.WriteCData(AttributeTable(fc, fieldIdx, r))
                    w.WriteEndElement()
                    w.WriteElementString("styleUrl", KmlNs, "#feature")
                    Dim g = input.Shape(r)
                    If g IsNot Nothing AndAlso Not g.IsEmpty Then
                        If mt IsNot Nothing Then g = GeometryBase.ProjectNts(g, mt)
                        WriteGeometry(w, g)
                    End If
                    w.WriteEndElement()
                    count += 1
                Next
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndDocument()
            End Using
            Return count
        End Function

        ''' <summary>The two-column table (field alias, value) of a feature's attributes.</summary>
        Private Shared Function AttributeTable(fc As FileFeatureClass, fieldIdx As List(Of Integer), r As DataRow) As String
            Dim sb As New Text.StringBuilder("<table border=""1"" cellpadding=""2"" cellspacing=""0"">")
            For Each i In fieldIdx
                Dim v As Object = r(i)
                Dim s As String
                If TypeOf v Is DBNull Then
                    s = "&lt;Null&gt;"
                ElseIf TypeOf v Is Date Then
                    s = Net.WebUtility.HtmlEncode(DirectCast(v, Date).ToString("yyyy-MM-dd", Inv))
                Else
                    s = Net.WebUtility.HtmlEncode(Convert.ToString(v, Inv))
                End If
                sb.Append("<tr><td>").Append(Net.WebUtility.HtmlEncode(fc.Fields.Field(i).AliasName)).Append("</td><td>").Append(s).Append("</td></tr>")
            Next
            Return sb.Append("</table>").ToString()
        End Function

        Private Shared Sub WriteGeometry(w As XmlWriter, g As NG.Geometry)
            If g.NumGeometries > 1 OrElse (TypeOf g Is NG.GeometryCollection AndAlso g.NumGeometries = 1) Then
                If g.NumGeometries = 1 Then
                    WriteGeometry(w, g.GetGeometryN(0))
                    Return
                End If
                w.WriteStartElement("MultiGeometry", KmlNs)
                For i As Integer = 0 To g.NumGeometries - 1
                    If Not g.GetGeometryN(i).IsEmpty Then WriteGeometry(w, g.GetGeometryN(i))
                Next
                w.WriteEndElement()
            ElseIf TypeOf g Is NG.Polygon Then
                Dim p = DirectCast(g, NG.Polygon)
                w.WriteStartElement("Polygon", KmlNs)
                WriteRing(w, "outerBoundaryIs", p.ExteriorRing)
                For Each hole In p.InteriorRings
                    WriteRing(w, "innerBoundaryIs", hole)
                Next
                w.WriteEndElement()
            ElseIf TypeOf g Is NG.LineString Then
                w.WriteStartElement("LineString", KmlNs)
                w.WriteElementString("coordinates", KmlNs, Coordinates(g.Coordinates))
                w.WriteEndElement()
            ElseIf TypeOf g Is NG.Point Then
                w.WriteStartElement("Point", KmlNs)
                w.WriteElementString("coordinates", KmlNs, Coordinates(g.Coordinates))
                w.WriteEndElement()
            End If
        End Sub

        Private Shared Sub WriteRing(w As XmlWriter, element As String, ring As NG.LineString)
            w.WriteStartElement(element, KmlNs)
            w.WriteStartElement("LinearRing", KmlNs)
            w.WriteElementString("coordinates", KmlNs, Coordinates(ring.Coordinates))
            w.WriteEndElement()
            w.WriteEndElement()
        End Sub

        Private Shared Function Coordinates(cs As NG.Coordinate()) As String
            Return String.Join(" ", cs.Select(Function(c) c.X.ToString("0.#########", Inv) & "," & c.Y.ToString("0.#########", Inv) & ",0"))
        End Function
    End Class

End Namespace
