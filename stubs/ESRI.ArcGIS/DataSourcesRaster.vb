' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesRaster) written for this project.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Interface IRasterWorkspace
    End Interface

    Public Interface IRasterProps
        ReadOnly Property Extent As IEnvelope
        ReadOnly Property MeanCellSize As IPnt
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IRasterBand
        ReadOnly Property AttributeTable As ITable
    End Interface

    Public Interface IRasterBandCollection
        Function Item(index As Integer) As IRasterBand
    End Interface

    ''' <summary>Any existing folder is a raster workspace (rasters are ESRI ASCII grids, name.asc).</summary>
    Public Class RasterWorkspaceFactory
        Implements IWorkspaceFactory
        Public Function IsWorkspace(fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return Not String.IsNullOrEmpty(fileName) AndAlso System.IO.Directory.Exists(fileName)
        End Function
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not IsWorkspace(fileName) Then Throw New System.IO.DirectoryNotFoundException("Not a raster workspace: " & fileName)
            Return New RasterWorkspace(fileName)
        End Function
        Public Function Open(connectionProperties As IPropertySet, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Return OpenFromFile(CStr(connectionProperties.GetProperty("DATABASE")), hWnd)
        End Function
        Public Function Create(parentDirectory As String, name As String, connectionProperties As IPropertySet, hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Dim path As String = System.IO.Path.Combine(parentDirectory, name)
            System.IO.Directory.CreateDirectory(path)
            Return New WorkspaceName(path)
        End Function
    End Class

    ''' <summary>A folder of rasters; PathName has no trailing separator.</summary>
    Public Class RasterWorkspace
        Implements IWorkspace, IRasterWorkspace
        Private ReadOnly _path As String
        Public Sub New(path As String)
            _path = WorkspaceName.TrimPath(path)
        End Sub
        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return _path
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A single-band raster: an ESRI ASCII grid (name.asc, with name.prj and the attribute table
    ''' name.vat.dbf beside it) or a grid in memory. Cells are Doubles, NaN where there is no data;
    ''' row 0 is the top row. The attribute table (band 0) of a grid file is name.vat.dbf (Nothing
    ''' while there is none); a grid in memory has Value/Count (and Link when LinkValues is set)
    ''' computed from its cells when they are whole numbers (Nothing for a floating-point grid).
    ''' </summary>
    Public Class GridRaster
        Implements IRaster, IRasterProps, IGeoDataset, IRasterBandCollection, IRasterBand, IDataset

        Private ReadOnly _cells As Double(,)
        Private _table As ITable

        Public Sub New(width As Integer, height As Integer, xMin As Double, yMin As Double, cellSize As Double, spatialReference As ISpatialReference)
            If width <= 0 OrElse height <= 0 Then Throw New ArgumentException("A raster needs at least one cell")
            ReDim _cells(height - 1, width - 1)
            For r As Integer = 0 To height - 1
                For c As Integer = 0 To width - 1
                    _cells(r, c) = Double.NaN
                Next
            Next
            Me.XMin = xMin : Me.YMin = yMin : Me.CellSize = cellSize
            Me.SpatialReference = If(spatialReference, New UnknownCoordinateSystem())
            IsInteger = True
        End Sub

        ''' <summary>A grid in memory with the same cells, origin, cell size and spatial reference as g, all no data.</summary>
        Public Shared Function BlankLike(g As GridRaster) As GridRaster
            Return New GridRaster(g.Width, g.Height, g.XMin, g.YMin, g.CellSize, g.SpatialReference)
        End Function

        ''' <summary>For a region grid: the original value of each region (the table's Link field).</summary>
        Public Property LinkValues As Dictionary(Of Integer, Integer)

        ''' <summary>The .asc file, Nothing for a grid in memory.</summary>
        Public Property FilePath As String
        Public ReadOnly Property XMin As Double
        Public ReadOnly Property YMin As Double
        Public ReadOnly Property CellSize As Double
        ''' <summary>True when the cells hold whole numbers (written without decimals; the grid gets a Value/Count table).</summary>
        Public Property IsInteger As Boolean
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IRasterProps.SpatialReference, IGeoDataset.SpatialReference

        Public ReadOnly Property Width As Integer
            Get
                Return _cells.GetLength(1)
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return _cells.GetLength(0)
            End Get
        End Property

        ''' <summary>A cell value (NaN for no data); setting invalidates a computed attribute table.</summary>
        Public Property Cell(row As Integer, col As Integer) As Double
            Get
                Return _cells(row, col)
            End Get
            Set(value As Double)
                _cells(row, col) = value
                If Not Double.IsNaN(value) AndAlso value <> Math.Floor(value) Then IsInteger = False
                If _table IsNot Nothing AndAlso TypeOf DirectCast(_table, FileFeatureClass).Store Is MemoryStore Then _table = Nothing
            End Set
        End Property

        ''' <summary>The centre of a cell in map units.</summary>
        Public Function CellCenter(row As Integer, col As Integer) As NetTopologySuite.Geometries.Coordinate
            Return New NetTopologySuite.Geometries.Coordinate(XMin + (col + 0.5) * CellSize, YMin + (Height - row - 0.5) * CellSize)
        End Function

        Public ReadOnly Property Extent As IEnvelope Implements IRasterProps.Extent, IGeoDataset.Extent
            Get
                Dim e As New Envelope()
                e.PutCoords(XMin, YMin, XMin + Width * CellSize, YMin + Height * CellSize)
                e.SpatialReference = SpatialReference
                Return e
            End Get
        End Property

        Public ReadOnly Property MeanCellSize As IPnt Implements IRasterProps.MeanCellSize
            Get
                ' X and Y are always the same value because this grid has square cells only,
                ' whereas ArcObjects rasters can have different X and Y cell sizes.
                Return New Pnt With {.X = CellSize, .Y = CellSize}
            End Get
        End Property

        Public Function Item(index As Integer) As IRasterBand Implements IRasterBandCollection.Item
            If index <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(index), "A grid has one band")
            Return Me
        End Function

        Public ReadOnly Property AttributeTable As ITable Implements IRasterBand.AttributeTable
            Get
                If _table Is Nothing Then
                    Dim vat As String = VatPath()
                    If vat IsNot Nothing Then
                        If IO.File.Exists(vat) Then _table = DirectCast(New DataSourcesFile.ShapefileWorkspace(IO.Path.GetDirectoryName(vat)).OpenTable(IO.Path.GetFileName(vat)), ITable)
                    ElseIf IsInteger Then
                        _table = ComputeTable(New MemoryStore("Raster Attribute Table"))
                    End If
                End If
                Return _table
            End Get
        End Property

        ''' <summary>The distinct cell values and how many cells hold each, in value order.</summary>
        Public Function ValueCounts() As SortedDictionary(Of Integer, Integer)
            Dim counts As New SortedDictionary(Of Integer, Integer)
            For Each v As Double In _cells
                If Double.IsNaN(v) Then Continue For
                Dim k As Integer = CInt(Math.Round(v))
                Dim n As Integer = 0
                counts.TryGetValue(k, n)
                counts(k) = n + 1
            Next
            Return counts
        End Function

        Private Function ComputeTable(store As FeatureClassStore) As FileFeatureClass
            Dim fc As New FileFeatureClass(store, Workspace, Name, esriGeometryType.esriGeometryNull, Nothing, 0)
            fc.AddFieldDefinition(New Field With {.Name = "OID", .Type = esriFieldType.esriFieldTypeOID, .Length = 4, .IsNullable = False, .Editable = False})
            fc.AddFieldDefinition(New Field With {.Name = "Value", .Type = esriFieldType.esriFieldTypeInteger, .Length = 10})
            fc.AddFieldDefinition(New Field With {.Name = "Count", .Type = esriFieldType.esriFieldTypeInteger, .Length = 10})
            If LinkValues IsNot Nothing Then fc.AddFieldDefinition(New Field With {.Name = "Link", .Type = esriFieldType.esriFieldTypeInteger, .Length = 10})
            For Each kv In ValueCounts()
                Dim link As Integer
                If LinkValues Is Nothing Then
                    fc.AddLoadedRow({Nothing, kv.Key, kv.Value})
                Else
                    fc.AddLoadedRow({Nothing, kv.Key, kv.Value, If(LinkValues.TryGetValue(kv.Key, link), CObj(link), Nothing)})
                End If
            Next
            Return fc
        End Function

        ''' <summary>Writes name.vat.dbf (Value, Count) for a grid on disk, or recomputes the table of a grid in memory.</summary>
        Public Sub BuildAttributeTable()
            If Not IsInteger Then Throw New InvalidOperationException("Only integer rasters have an attribute table")
            Dim vat As String = VatPath()
            If vat Is Nothing Then
                _table = ComputeTable(New MemoryStore("Raster Attribute Table"))
                Return
            End If
            If IO.File.Exists(vat) Then IO.File.Delete(vat)
            Dim store As New DataSourcesFile.ShapefileStore(vat)
            Dim fc = ComputeTable(store)
            store.Save(fc)
            _table = Nothing
        End Sub

        Private Function VatPath() As String
            If FilePath Is Nothing Then Return Nothing
            Return FilePath.Substring(0, FilePath.Length - 4) & ".vat.dbf"
        End Function

        ''' <summary>Reads an ESRI ASCII grid (xllcorner or xllcenter; NODATA_value optional) and its .prj.</summary>
        Public Shared Function Load(path As String) As GridRaster
            path = path.Replace("\"c, IO.Path.DirectorySeparatorChar)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim header As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim numbers As New List(Of String)
            Dim integral As Boolean = True
            For Each line In IO.File.ReadLines(path)
                Dim parts = line.Split(New Char() {" "c, ControlChars.Tab, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If parts.Length = 0 Then Continue For
                If numbers.Count = 0 AndAlso parts.Length = 2 AndAlso Char.IsLetter(parts(0)(0)) Then
                    header(parts(0)) = parts(1)
                Else
                    numbers.AddRange(parts)
                End If
            Next
            Dim ncols As Integer = CInt(header("ncols")), nrows As Integer = CInt(header("nrows"))
            Dim cs As Double = Double.Parse(header("cellsize"), inv)
            Dim x0 As Double, y0 As Double
            If header.ContainsKey("xllcenter") Then x0 = Double.Parse(header("xllcenter"), inv) - cs / 2 Else x0 = Double.Parse(header("xllcorner"), inv)
            If header.ContainsKey("yllcenter") Then y0 = Double.Parse(header("yllcenter"), inv) - cs / 2 Else y0 = Double.Parse(header("yllcorner"), inv)
            Dim nodata As Double = If(header.ContainsKey("NODATA_value"), Double.Parse(header("NODATA_value"), inv), Double.NaN)
            If numbers.Count < ncols * nrows Then Throw New IO.InvalidDataException("Too few cells in " & path)
            Dim prj As String = path.Substring(0, path.Length - 4) & ".prj"
            Dim g As New GridRaster(ncols, nrows, x0, y0, cs, SpatialReferenceBase.FromPrjFile(prj)) With {.FilePath = IO.Path.GetFullPath(path)}
            For r As Integer = 0 To nrows - 1
                For c As Integer = 0 To ncols - 1
                    Dim s As String = numbers(r * ncols + c)
                    Dim v As Double = Double.Parse(s, inv)
                    If v = nodata Then v = Double.NaN
                    If Not Double.IsNaN(v) AndAlso (s.Contains(".") OrElse s.Contains("e") OrElse s.Contains("E")) AndAlso v <> Math.Floor(v) Then integral = False
                    g._cells(r, c) = v
                Next
            Next
            g.IsInteger = integral
            Return g
        End Function

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return If(FilePath Is Nothing, "memory", IO.Path.GetFileName(FilePath))
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return If(FilePath Is Nothing, Nothing, New RasterWorkspace(IO.Path.GetDirectoryName(FilePath)))
            End Get
        End Property

        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTRasterDataset
            End Get
        End Property

        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return FilePath IsNot Nothing AndAlso IO.File.Exists(FilePath)
        End Function

        ''' <summary>Deletes the .asc, .prj and .vat.dbf files.</summary>
        Public Sub Delete() Implements IDataset.Delete
            If FilePath Is Nothing Then Return
            Dim basePath As String = FilePath.Substring(0, FilePath.Length - 4)
            For Each f In {FilePath, basePath & ".prj", basePath & ".vat.dbf", basePath & ".vat.cpg"}
                If IO.File.Exists(f) Then IO.File.Delete(f)
            Next
        End Sub
    End Class

End Namespace
