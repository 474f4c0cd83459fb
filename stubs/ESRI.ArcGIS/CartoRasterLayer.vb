' Stand-in for ArcObjects (ESRI.ArcGIS.Carto raster layer) written for this project.
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    ''' <summary>
    ''' A map layer over a raster file (an ESRI ASCII grid), named after the file as ArcMap names it.
    ''' Its table, extent and coordinate system are those of its Raster (band 0's table). The grid is
    ''' read when Raster is first asked for and read again when the file has changed since.
    ''' </summary>
    Public Class RasterLayerClass
        Implements IRasterLayer, IAttributeTable, IGeoDataset

        Private _name As String = ""
        Private _raster As GridRaster
        Private _stamp As String

        Public Property Name As String Implements ILayer.Name
            Get
                Return _name
            End Get
            Set(value As String)
                _name = If(value, "")
            End Set
        End Property

        Public ReadOnly Property FilePath As String Implements IRasterLayer.FilePath

        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return FilePath IsNot Nothing AndAlso IO.File.Exists(LocalPath)
            End Get
        End Property

        Private ReadOnly Property LocalPath As String
            Get
                Return FilePath.Replace("\"c, IO.Path.DirectorySeparatorChar)
            End Get
        End Property

        Public Sub CreateFromFilePath(ByVal path As String) Implements IRasterLayer.CreateFromFilePath
            _FilePath = path
            _name = LayerFactory.LastPart(path)
            _raster = Nothing
        End Sub

        ''' <summary>A GridRaster of a grid file is taken as it is; another dataset by its workspace folder and name.</summary>
        Public Sub CreateFromDataset(ByVal rasterDataset As IDataset) Implements IRasterLayer.CreateFromDataset
            Dim g = TryCast(rasterDataset, GridRaster)
            CreateFromFilePath(If(g IsNot Nothing, g.FilePath, rasterDataset.Workspace.PathName & "\" & rasterDataset.Name))
            If g IsNot Nothing Then
                _raster = g
                _stamp = FileStamp()
            End If
        End Sub

        Private Function FileStamp() As String
            If FilePath Is Nothing OrElse Not IO.File.Exists(LocalPath) Then Return ""
            Return IO.File.GetLastWriteTimeUtc(LocalPath).Ticks.ToString()
        End Function

        ''' <summary>The layer's GridRaster (IRaster, IRasterProps, IGeoDataset, IRasterBandCollection).</summary>
        Public ReadOnly Property Raster As IRaster Implements IRasterLayer.Raster
            Get
                If FilePath Is Nothing Then Throw New InvalidOperationException("The raster layer has no data source")
                Dim stamp As String = FileStamp()
                If _raster Is Nothing OrElse stamp <> _stamp Then
                    _raster = GridRaster.Load(FilePath)
                    _stamp = stamp
                End If
                Return _raster
            End Get
        End Property

        Public ReadOnly Property AttributeTable As ITable Implements IAttributeTable.AttributeTable
            Get
                Return CType(Raster, IRasterBandCollection).Item(0).AttributeTable
            End Get
        End Property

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

End Namespace
