' Stand-in for ArcObjects (ESRI.ArcGIS.GeoAnalyst) written for this project.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.GeoAnalyst

    Public Enum esriRasterEnvSettingEnum
        esriRasterEnvMaxOf = 2
        esriRasterEnvValue = 3
    End Enum

    Public Interface IRasterAnalysisEnvironment
        Sub SetExtent(ByVal envType As esriRasterEnvSettingEnum, Optional ByVal extentProvider As Object = Nothing, Optional ByVal snapRasterData As Object = Nothing)
        Sub SetCellSize(ByVal envType As esriRasterEnvSettingEnum, Optional ByVal cellSizeProvider As Object = Nothing)
        Property OutSpatialReference As ISpatialReference
        Property OutWorkspace As IWorkspace
        Property Mask As IGeoDataset
    End Interface

    Public Interface IConversionOp
        Function RasterDataToPolygonFeatureData(ByVal geoDataset As IGeoDataset, ByVal outWorkspace As IWorkspace, ByVal name As String, ByVal simplify As Boolean) As IGeoDataset
    End Interface

    Public Interface IRasterDescriptor
        Sub Create(ByVal raster As IRaster, ByVal filter As IQueryFilter, ByVal fieldName As String)
    End Interface

    Public Interface IRemap
    End Interface

    Public Interface INumberRemap
        Inherits IRemap
        Sub MapValue(ByVal inValue As Double, ByVal outValue As Integer)
    End Interface

    Public Interface IReclassOp
        Function ReclassByRemap(ByVal geoDataset As IGeoDataset, ByVal remap As IRemap, ByVal retainMissingValues As Boolean) As IGeoDataset
    End Interface

    ''' <summary>
    ''' The raster analysis environment; the raster operations inherit it and apply it to their output
    ''' (a GridRaster in memory; OutWorkspace is kept but nothing is written there):
    ''' - extent: esriRasterEnvValue with an envelope, raster or dataset limits the output to it;
    '''   otherwise the inputs' extent (the union for several inputs). The extent is snapped outward to
    '''   the cells of the snap raster, or of the first input when none is given.
    ''' - cell size: esriRasterEnvValue with a number, IPnt or raster; otherwise the largest input cell.
    '''   Output cells take the input value at their centre.
    ''' - mask: a polygon feature class or layer (cells whose centre lies in a polygon are kept) or a
    '''   raster (cells where it has data are kept); other cells get no data.
    ''' - output spatial reference: the input's; a different known one (projecting a raster) throws.
    ''' </summary>
    Public Class RasterAnalysis
        Implements IRasterAnalysisEnvironment

        Public ReadOnly Property ExtentType As esriRasterEnvSettingEnum = esriRasterEnvSettingEnum.esriRasterEnvMaxOf
        Public ReadOnly Property ExtentProvider As Object
        Public ReadOnly Property SnapRaster As Object
        Public ReadOnly Property CellSizeType As esriRasterEnvSettingEnum = esriRasterEnvSettingEnum.esriRasterEnvMaxOf
        Public ReadOnly Property CellSizeProvider As Object

        Public Sub SetExtent(ByVal envType As esriRasterEnvSettingEnum, Optional ByVal extentProvider As Object = Nothing, Optional ByVal snapRasterData As Object = Nothing) Implements IRasterAnalysisEnvironment.SetExtent
            _ExtentType = envType
            _ExtentProvider = extentProvider
            _SnapRaster = snapRasterData
        End Sub

        Public Sub SetCellSize(ByVal envType As esriRasterEnvSettingEnum, Optional ByVal cellSizeProvider As Object = Nothing) Implements IRasterAnalysisEnvironment.SetCellSize
            _CellSizeType = envType
            _CellSizeProvider = cellSizeProvider
        End Sub

        Public Property OutSpatialReference As ISpatialReference Implements IRasterAnalysisEnvironment.OutSpatialReference
        ''' <summary>
        ''' OutWorkspace is only stored. Results stay as in-memory grids and nothing is written to
        ''' it, whereas ArcObjects writes an operation's output rasters to this workspace.
        ''' </summary>
        Public Property OutWorkspace As IWorkspace Implements IRasterAnalysisEnvironment.OutWorkspace
        Public Property Mask As IGeoDataset Implements IRasterAnalysisEnvironment.Mask

        ''' <summary>The grid behind a raster, a raster descriptor (its field's values) or a raster layer.</summary>
        Public Shared Function InputGrid(ByVal data As Object) As GridRaster
            If TypeOf data Is GridRaster Then Return DirectCast(data, GridRaster)
            If TypeOf data Is RasterDescriptor Then Return DirectCast(data, RasterDescriptor).Values()
            If TypeOf data Is IRasterLayer Then Return InputGrid(DirectCast(data, IRasterLayer).Raster)
            Throw New ArgumentException("Not a raster: " & If(data Is Nothing, "Nothing", data.GetType().Name))
        End Function

        ''' <summary>An empty output grid for the inputs as the environment defines it.</summary>
        Protected Function OutputGrid(ByVal inputs As IList(Of GridRaster)) As GridRaster
            Dim first As GridRaster = inputs(0)
            Dim sr As ISpatialReference = first.SpatialReference
            If OutSpatialReference IsNot Nothing Then
                If SpatialReferenceBase.IsKnown(sr) AndAlso SpatialReferenceBase.IsKnown(OutSpatialReference) AndAlso Not SpatialReferenceBase.SameAs(sr, OutSpatialReference) Then
                    ' Asking for a known output spatial reference that differs from the input's
                    ' throws here, whereas Spatial Analyst projects the output raster into the
                    ' output spatial reference set on its environment.
                    Throw New NotImplementedException("RasterAnalysis.OutSpatialReference (projecting a raster)")
                End If
                If SpatialReferenceBase.IsKnown(OutSpatialReference) Then sr = OutSpatialReference
            End If
            Dim cs As Double = inputs.Max(Function(g) g.CellSize)
            If CellSizeType = esriRasterEnvSettingEnum.esriRasterEnvValue AndAlso CellSizeProvider IsNot Nothing Then
                If TypeOf CellSizeProvider Is IPnt Then
                    cs = DirectCast(CellSizeProvider, IPnt).X
                ElseIf TypeOf CellSizeProvider Is IRasterProps Then
                    cs = DirectCast(CellSizeProvider, IRasterProps).MeanCellSize.X
                ElseIf IsNumeric(CellSizeProvider) Then
                    cs = CDbl(CellSizeProvider)
                Else
                    cs = InputGrid(CellSizeProvider).CellSize
                End If
            End If
            If Not cs > 0 Then Throw New ArgumentException("The cell size must be positive")
            Dim ext As New NG.Envelope()
            For Each g In inputs
                ext.ExpandToInclude(g.XMin, g.YMin)
                ext.ExpandToInclude(g.XMin + g.Width * g.CellSize, g.YMin + g.Height * g.CellSize)
            Next
            If ExtentType = esriRasterEnvSettingEnum.esriRasterEnvValue AndAlso ExtentProvider IsNot Nothing Then ext = ext.Intersection(EnvelopeOf(ExtentProvider, sr))
            Dim snap As GridRaster = If(SnapRaster Is Nothing, first, InputGrid(SnapRaster))
            Const eps As Double = 0.000001
            Dim x0 As Double = snap.XMin + Math.Floor((ext.MinX - snap.XMin) / cs + eps) * cs
            Dim y0 As Double = snap.YMin + Math.Floor((ext.MinY - snap.YMin) / cs + eps) * cs
            Dim w As Integer = CInt(Math.Ceiling((ext.MaxX - x0) / cs - eps))
            Dim h As Integer = CInt(Math.Ceiling((ext.MaxY - y0) / cs - eps))
            If ext.IsNull OrElse w <= 0 OrElse h <= 0 Then Throw New InvalidOperationException("The analysis extent does not overlap the input raster")
            Return New GridRaster(w, h, x0, y0, cs, sr)
        End Function

        Private Shared Function EnvelopeOf(ByVal provider As Object, ByVal sr As ISpatialReference) As NG.Envelope
            Dim e As IEnvelope
            If TypeOf provider Is IEnvelope Then
                e = DirectCast(provider, IEnvelope)
            ElseIf TypeOf provider Is IGeoDataset Then
                e = DirectCast(provider, IGeoDataset).Extent
            ElseIf TypeOf provider Is IRasterProps Then
                e = DirectCast(provider, IRasterProps).Extent
            Else
                Throw New ArgumentException("Not an extent: " & provider.GetType().Name)
            End If
            If e.IsEmpty Then Throw New ArgumentException("The analysis extent is empty")
            Dim g As NG.Geometry = GeometryBase.ToNts(e)
            Dim mt = SpatialReferenceBase.GetTransform(e.SpatialReference, sr)
            If mt IsNot Nothing Then g = GeometryBase.ProjectNts(g, mt)
            Return g.EnvelopeInternal
        End Function

        ''' <summary>The value of the cell of g that holds the point, NaN outside g.</summary>
        Protected Shared Function Sample(ByVal g As GridRaster, ByVal x As Double, ByVal y As Double) As Double
            Dim c As Integer = CInt(Math.Floor((x - g.XMin) / g.CellSize))
            Dim r As Integer = CInt(Math.Floor((g.YMin + g.Height * g.CellSize - y) / g.CellSize))
            If c < 0 OrElse r < 0 OrElse c >= g.Width OrElse r >= g.Height Then Return Double.NaN
            Return g.Cell(r, c)
        End Function

        ''' <summary>The input on the environment's output grid, masked: a new grid the operation may change.</summary>
        Protected Function Prepare(ByVal data As Object) As GridRaster
            Dim src As GridRaster = InputGrid(data)
            Dim out As GridRaster = OutputGrid({src})
            For r As Integer = 0 To out.Height - 1
                For c As Integer = 0 To out.Width - 1
                    Dim p = out.CellCenter(r, c)
                    out.Cell(r, c) = Sample(src, p.X, p.Y)
                Next
            Next
            ApplyMask(out)
            Return out
        End Function

        ''' <summary>Sets the cells outside the mask to no data.</summary>
        Protected Sub ApplyMask(ByVal out As GridRaster)
            If Mask Is Nothing Then Return
            Dim inside As Func(Of NG.Coordinate, Boolean)
            If TypeOf Mask Is IFeatureClass OrElse TypeOf Mask Is IFeatureLayer Then
                Dim area As NG.Geometry = PolygonsOf(Mask, out.SpatialReference)
                Dim prepared = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(area)
                inside = Function(p) prepared.Intersects(GeometryBase.Factory.CreatePoint(p))
            Else
                Dim m As GridRaster = InputGrid(Mask)
                inside = Function(p) Not Double.IsNaN(Sample(m, p.X, p.Y))
            End If
            For r As Integer = 0 To out.Height - 1
                For c As Integer = 0 To out.Width - 1
                    If Not Double.IsNaN(out.Cell(r, c)) AndAlso Not inside(out.CellCenter(r, c)) Then out.Cell(r, c) = Double.NaN
                Next
            Next
        End Sub

        ''' <summary>The union of the polygons of a feature class or layer, in the given spatial reference.</summary>
        Protected Shared Function PolygonsOf(ByVal features As Object, ByVal sr As ISpatialReference) As NG.Geometry
            Dim cursor As IFeatureCursor = If(TypeOf features Is IFeatureLayer, DirectCast(features, IFeatureLayer).Search(Nothing, False), DirectCast(features, IFeatureClass).Search(Nothing, False))
            Dim parts As New List(Of NG.Geometry)
            Dim f As IFeature = cursor.NextFeature()
            While f IsNot Nothing
                Dim shape As IGeometry = f.Shape
                If shape IsNot Nothing AndAlso Not shape.IsEmpty AndAlso shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
                    Dim g As NG.Geometry = GeometryBase.ToNts(shape)
                    Dim mt = SpatialReferenceBase.GetTransform(shape.SpatialReference, sr)
                    parts.Add(If(mt Is Nothing, g, GeometryBase.ProjectNts(g, mt)))
                End If
                f = cursor.NextFeature()
            End While
            If parts.Count = 0 Then Return GeometryBase.Factory.CreatePolygon()
            Return NetTopologySuite.Operation.Union.UnaryUnionOp.Union(parts)
        End Function
    End Class

    ''' <summary>Raster to polygons: one polygon per 4-connected group of cells of one whole value (fields ID and GRIDCODE).</summary>
    Public Class RasterConversionOp
        Inherits RasterAnalysis
        Implements IConversionOp

        ''' <summary>Creates the feature class name in outWorkspace (a file geodatabase or shapefile folder), replacing one of that name.</summary>
        Public Function RasterDataToPolygonFeatureData(ByVal geoDataset As IGeoDataset, ByVal outWorkspace As IWorkspace, ByVal name As String, ByVal simplify As Boolean) As IGeoDataset Implements IConversionOp.RasterDataToPolygonFeatureData
            ' Passing simplify as True throws here, whereas ArcObjects then smooths the polygon
            ' outlines instead of keeping them on the cell edges.
            If simplify Then Throw New NotImplementedException("RasterConversionOp.RasterDataToPolygonFeatureData (simplify)")
            Dim fws = TryCast(outWorkspace, IFeatureWorkspace)
            If fws Is Nothing Then Throw New ArgumentException("The output workspace is not a feature workspace")
            Dim g As GridRaster = Prepare(geoDataset)
            Dim existing As String = IO.Path.Combine(outWorkspace.PathName, name)
            If FileFeatureClass.Exists(existing) Then FileFeatureClass.Open(existing).Delete()
            Dim fields As New Fields()
            fields.AddField(New Field With {.Name = "OBJECTID", .Type = esriFieldType.esriFieldTypeOID, .Length = 4, .IsNullable = False, .Editable = False})
            fields.AddField(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry, .GeometryDef = New GeometryDef With {.GeometryType = esriGeometryType.esriGeometryPolygon, .SpatialReference = g.SpatialReference}})
            fields.AddField(New Field With {.Name = "ID", .Type = esriFieldType.esriFieldTypeInteger, .Length = 10})
            fields.AddField(New Field With {.Name = "GRIDCODE", .Type = esriFieldType.esriFieldTypeInteger, .Length = 10})
            Dim fc = DirectCast(fws.CreateFeatureClass(name, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", ""), FileFeatureClass)
            Dim idIndex As Integer = fc.FindField("ID"), codeIndex As Integer = fc.FindField("GRIDCODE")
            Dim seen(g.Height - 1, g.Width - 1) As Boolean
            Dim n As Integer = 0
            fc.DeferWrites = True
            Try
                For r As Integer = 0 To g.Height - 1
                    For c As Integer = 0 To g.Width - 1
                        Dim v As Double = g.Cell(r, c)
                        If Double.IsNaN(v) OrElse seen(r, c) Then Continue For
                        If Math.Abs(v - Math.Round(v)) > 0.000001 Then Throw New ArgumentException("Only an integer raster can be converted to polygons")
                        Dim cells = Region(g, r, c, seen, False, Function(a, b) a = b)
                        n += 1
                        Dim f As IFeature = fc.CreateFeature()
                        f.Shape = GeometryBase.FromNts(CellsToPolygon(g, cells), g.SpatialReference)
                        f.Value(idIndex) = n
                        f.Value(codeIndex) = CInt(Math.Round(v))
                        f.Store()
                    Next
                Next
            Finally
                fc.DeferWrites = False
            End Try
            Return fc
        End Function

        ''' <summary>The cells connected to (row, col) (4- or 8-connected) whose values match by same; marks them in seen.</summary>
        Friend Shared Function Region(ByVal g As GridRaster, ByVal row As Integer, ByVal col As Integer, ByVal seen As Boolean(,), ByVal eight As Boolean, ByVal same As Func(Of Double, Double, Boolean)) As List(Of Integer())
            Dim v0 As Double = g.Cell(row, col)
            Dim cells As New List(Of Integer())
            Dim todo As New Stack(Of Integer())
            seen(row, col) = True
            todo.Push({row, col})
            While todo.Count > 0
                Dim rc = todo.Pop()
                cells.Add(rc)
                For dr As Integer = -1 To 1
                    For dc As Integer = -1 To 1
                        If (dr = 0 AndAlso dc = 0) OrElse (Not eight AndAlso dr <> 0 AndAlso dc <> 0) Then Continue For
                        Dim r As Integer = rc(0) + dr, c As Integer = rc(1) + dc
                        If r < 0 OrElse c < 0 OrElse r >= g.Height OrElse c >= g.Width OrElse seen(r, c) Then Continue For
                        Dim v As Double = g.Cell(r, c)
                        If Double.IsNaN(v) OrElse Not same(v0, v) Then Continue For
                        seen(r, c) = True
                        todo.Push({r, c})
                    Next
                Next
            End While
            Return cells
        End Function

        ''' <summary>The union of the cells' squares (row runs merged first), without redundant vertices.</summary>
        Private Shared Function CellsToPolygon(ByVal g As GridRaster, ByVal cells As List(Of Integer())) As NG.Geometry
            Dim boxes As New List(Of NG.Geometry)
            For Each rowGroup In cells.GroupBy(Function(rc) rc(0))
                Dim cols = rowGroup.Select(Function(rc) rc(1)).OrderBy(Function(c) c).ToList()
                Dim yTop As Double = g.YMin + (g.Height - rowGroup.Key) * g.CellSize
                Dim start As Integer = 0
                For i As Integer = 1 To cols.Count
                    If i = cols.Count OrElse cols(i) <> cols(i - 1) + 1 Then
                        Dim x0 As Double = g.XMin + cols(start) * g.CellSize, x1 As Double = g.XMin + (cols(i - 1) + 1) * g.CellSize
                        boxes.Add(GeometryBase.Factory.ToGeometry(New NG.Envelope(x0, x1, yTop - g.CellSize, yTop)))
                        start = i
                    End If
                Next
            Next
            Dim u As NG.Geometry = NetTopologySuite.Operation.Union.UnaryUnionOp.Union(boxes)
            Dim s As NG.Geometry = NetTopologySuite.Simplify.DouglasPeuckerSimplifier.Simplify(u, 0.0)
            Return If(s.IsValid AndAlso Math.Abs(s.Area - u.Area) < 0.000001 * u.Area, s, u)
        End Function
    End Class

    ''' <summary>Reclassification: mapped values replaced; unmapped values kept when retainMissingValues is False, no data when True.</summary>
    Public Class RasterReclassOp
        Inherits RasterAnalysis
        Implements IReclassOp
        Public Function ReclassByRemap(ByVal geoDataset As IGeoDataset, ByVal remap As IRemap, ByVal retainMissingValues As Boolean) As IGeoDataset Implements IReclassOp.ReclassByRemap
            Dim map = DirectCast(remap, NumberRemap).Lookup()
            Dim g As GridRaster = Prepare(geoDataset)
            Dim out As GridRaster = GridRaster.BlankLike(g)
            For r As Integer = 0 To g.Height - 1
                For c As Integer = 0 To g.Width - 1
                    Dim v As Double = g.Cell(r, c)
                    If Double.IsNaN(v) Then Continue For
                    Dim nv As Integer
                    If map.TryGetValue(v, nv) Then
                        out.Cell(r, c) = nv
                    ElseIf Not retainMissingValues Then
                        out.Cell(r, c) = v
                    End If
                Next
            Next
            Return out
        End Function
    End Class

    ''' <summary>A raster seen through one field of its attribute table; extent and spatial reference are the raster's.</summary>
    Public Class RasterDescriptor
        Implements IRasterDescriptor, IGeoDataset

        Public ReadOnly Property Raster As IRaster
        Public ReadOnly Property Filter As IQueryFilter
        Public ReadOnly Property FieldName As String

        Public Sub Create(ByVal raster As IRaster, ByVal filter As IQueryFilter, ByVal fieldName As String) Implements IRasterDescriptor.Create
            _Raster = raster
            _Filter = filter
            _FieldName = fieldName
        End Sub

        ''' <summary>
        ''' The raster with each cell's value replaced by the field of its attribute table row (the row
        ''' whose Value is the cell value, among the rows the filter selects); other cells get no data.
        ''' "Value" without a where clause gives the raster itself.
        ''' </summary>
        Public Function Values() As GridRaster
            Dim src As GridRaster = RasterAnalysis.InputGrid(Raster)
            Dim noWhere As Boolean = Filter Is Nothing OrElse String.IsNullOrWhiteSpace(Filter.WhereClause)
            If noWhere AndAlso String.Equals(FieldName, "Value", StringComparison.OrdinalIgnoreCase) Then Return src
            Dim table As ITable = src.AttributeTable
            If table Is Nothing Then Throw New InvalidOperationException("The raster has no attribute table to read the field " & FieldName & " from")
            Dim vi As Integer = table.Fields.FindField("Value"), fi As Integer = table.Fields.FindField(FieldName)
            If fi < 0 Then Throw New ArgumentException("Field not found in the raster attribute table: " & FieldName)
            Dim lookup As New Dictionary(Of Integer, Double)
            Dim cursor As ICursor = table.Search(If(noWhere, Nothing, Filter), False)
            Dim row As IRow = cursor.NextRow()
            While row IsNot Nothing
                Dim key As Object = row.Value(vi), v As Object = row.Value(fi)
                If Not TypeOf key Is DBNull AndAlso Not TypeOf v Is DBNull Then
                    Dim d As Double
                    If Not Double.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                        Throw New InvalidOperationException("The field " & FieldName & " holds a value that is not a number: " & Convert.ToString(v))
                    End If
                    lookup(CInt(key)) = d
                End If
                row = cursor.NextRow()
            End While
            Dim out As GridRaster = GridRaster.BlankLike(src)
            For r As Integer = 0 To src.Height - 1
                For c As Integer = 0 To src.Width - 1
                    Dim v As Double = src.Cell(r, c), d As Double
                    If Not Double.IsNaN(v) AndAlso lookup.TryGetValue(CInt(Math.Round(v)), d) Then out.Cell(r, c) = d
                Next
            Next
            Return out
        End Function

        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(Raster, IGeoDataset).Extent
            End Get
        End Property

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(Raster, IGeoDataset).SpatialReference
            End Get
        End Property
    End Class

    ''' <summary>Keeps the value pairs given to MapValue, in order.</summary>
    Public Class NumberRemap
        Implements INumberRemap
        Public ReadOnly Property Mappings As New List(Of KeyValuePair(Of Double, Integer))
        Public Sub MapValue(ByVal inValue As Double, ByVal outValue As Integer) Implements INumberRemap.MapValue
            Mappings.Add(New KeyValuePair(Of Double, Integer)(inValue, outValue))
        End Sub
        ''' <summary>Old value to new value; the first pair given for a value counts.</summary>
        Public Function Lookup() As Dictionary(Of Double, Integer)
            Dim d As New Dictionary(Of Double, Integer)
            For Each kv In Mappings
                If Not d.ContainsKey(kv.Key) Then d.Add(kv.Key, kv.Value)
            Next
            Return d
        End Function
    End Class

End Namespace
