' Stand-in for ArcObjects (ESRI.ArcGIS.SpatialAnalyst) written for this project.
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.SpatialAnalyst

    Public Interface IExtractionOp
        Function Polygon(ByVal geoDataset As IGeoDataset, ByVal inPolygon As IPolygon, ByVal selectInside As Boolean) As IGeoDataset
    End Interface

    Public Interface IExtractionOp2
        Inherits IExtractionOp
    End Interface

    Public Interface IGeneralizeOp
        Function RegionGroup(ByVal geoDataset As IGeoDataset, ByVal useEightNeighbors As Boolean, ByVal withinZones As Boolean, ByVal addLink As Boolean, Optional ByRef excludedValue As Object = Nothing) As IGeoDataset
    End Interface

    Public Interface IMapAlgebraOp
        Sub BindRaster(ByVal geoDataset As IGeoDataset, ByVal name As String)
        Function Execute(ByVal expression As String) As IGeoDataset
    End Interface

    ''' <summary>Extraction by polygon: cells whose centre lies inside (selectInside) or outside the polygon keep their value, the others get no data.</summary>
    Public Class RasterExtractionOp
        Inherits RasterAnalysis
        Implements IExtractionOp2
        Public Function Polygon(ByVal geoDataset As IGeoDataset, ByVal inPolygon As IPolygon, ByVal selectInside As Boolean) As IGeoDataset Implements IExtractionOp.Polygon
            Dim g As GridRaster = Prepare(geoDataset)
            Dim area As NetTopologySuite.Geometries.Geometry = GeometryBase.ToNts(inPolygon)
            Dim mt = SpatialReferenceBase.GetTransform(inPolygon.SpatialReference, g.SpatialReference)
            If mt IsNot Nothing Then area = GeometryBase.ProjectNts(area, mt)
            Dim prepared = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(area)
            For r As Integer = 0 To g.Height - 1
                For c As Integer = 0 To g.Width - 1
                    If Double.IsNaN(g.Cell(r, c)) Then Continue For
                    If prepared.Intersects(GeometryBase.Factory.CreatePoint(g.CellCenter(r, c))) <> selectInside Then g.Cell(r, c) = Double.NaN
                Next
            Next
            Return g
        End Function
    End Class

    Public Class RasterExtractionOpClass
        Inherits RasterExtractionOp
    End Class

    ''' <summary>
    ''' Region group: each connected group of cells (4- or 8-connected; of one value when withinZones)
    ''' gets its own id, 1, 2, … in row order from the top left. Cells holding excludedValue get 0.
    ''' With addLink the output's attribute table has a Link field holding each region's original value.
    ''' </summary>
    Public Class RasterGeneralizeOp
        Inherits RasterAnalysis
        Implements IGeneralizeOp
        Public Function RegionGroup(ByVal geoDataset As IGeoDataset, ByVal useEightNeighbors As Boolean, ByVal withinZones As Boolean, ByVal addLink As Boolean, Optional ByRef excludedValue As Object = Nothing) As IGeoDataset Implements IGeneralizeOp.RegionGroup
            Dim g As GridRaster = Prepare(geoDataset)
            Dim hasExcluded As Boolean = excludedValue IsNot Nothing AndAlso Not TypeOf excludedValue Is DBNull AndAlso Not TypeOf excludedValue Is Reflection.Missing
            Dim excluded As Double = If(hasExcluded, CDbl(excludedValue), Double.NaN)
            Dim out As GridRaster = GridRaster.BlankLike(g)
            Dim links As New Dictionary(Of Integer, Integer)
            Dim seen(g.Height - 1, g.Width - 1) As Boolean
            For r As Integer = 0 To g.Height - 1
                For c As Integer = 0 To g.Width - 1
                    If hasExcluded AndAlso g.Cell(r, c) = excluded Then
                        seen(r, c) = True
                        out.Cell(r, c) = 0
                        links(0) = CInt(Math.Round(excluded))
                    End If
                Next
            Next
            Dim id As Integer = 0
            For r As Integer = 0 To g.Height - 1
                For c As Integer = 0 To g.Width - 1
                    Dim v As Double = g.Cell(r, c)
                    If Double.IsNaN(v) OrElse seen(r, c) Then Continue For
                    id += 1
                    For Each rc In RasterConversionOp.Region(g, r, c, seen, useEightNeighbors, Function(a, b) Not withinZones OrElse a = b)
                        out.Cell(rc(0), rc(1)) = id
                    Next
                    links(id) = CInt(Math.Round(v))
                Next
            Next
            If addLink Then out.LinkValues = links
            Return out
        End Function
    End Class

    ''' <summary>Map algebra; BindRaster keeps the name-to-raster bindings (names compared without case).</summary>
    Public Class RasterMapAlgebraOp
        Inherits RasterAnalysis
        Implements IMapAlgebraOp
        Public ReadOnly Property Bindings As New Dictionary(Of String, IGeoDataset)(StringComparer.OrdinalIgnoreCase)
        Public Sub BindRaster(ByVal geoDataset As IGeoDataset, ByVal name As String) Implements IMapAlgebraOp.BindRaster
            Bindings(name) = geoDataset
        End Sub
        ''' <summary>Only Merge([a], [b], …) is performed: each cell takes the value of the first input that has data there.</summary>
        Public Function Execute(ByVal expression As String) As IGeoDataset Implements IMapAlgebraOp.Execute
            Dim m = Text.RegularExpressions.Regex.Match(expression, "^\s*merge\s*\(\s*(\[[^\]]+\]\s*(,\s*\[[^\]]+\]\s*)*)\)\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Any expression other than a Merge of bracketed bound names throws
            ' NotImplementedException in this stub, whereas Spatial Analyst's map algebra
            ' evaluates its whole expression language.
            If Not m.Success Then Throw New NotImplementedException("RasterMapAlgebraOp.Execute (" & expression & ")")
            Dim inputs As New List(Of GridRaster)
            For Each nm As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(m.Groups(1).Value, "\[([^\]]+)\]")
                Dim bound As IGeoDataset = Nothing
                If Not Bindings.TryGetValue(nm.Groups(1).Value.Trim(), bound) Then Throw New ArgumentException("No raster is bound to the name " & nm.Groups(1).Value)
                inputs.Add(InputGrid(bound))
            Next
            Dim out As GridRaster = OutputGrid(inputs)
            For r As Integer = 0 To out.Height - 1
                For c As Integer = 0 To out.Width - 1
                    Dim p = out.CellCenter(r, c)
                    For Each g In inputs
                        Dim v As Double = Sample(g, p.X, p.Y)
                        If Not Double.IsNaN(v) Then
                            out.Cell(r, c) = v
                            Exit For
                        End If
                    Next
                Next
            Next
            ApplyMask(out)
            Return out
        End Function
    End Class

End Namespace
