' Stand-in for ArcObjects (ESRI.ArcGIS.Catalog) written for this project.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
        ReadOnly Property FullName As String
    End Interface

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
    End Interface

    Public Interface IGxDataset
        ReadOnly Property Dataset As IDataset
    End Interface

    Public Interface IGxFile
        Property Path As String
    End Interface

    Public Interface IGxObjectFilter
        ReadOnly Property Name As String
    End Interface

    ''' <summary>
    ''' These filters carry only a Name here; in ArcObjects the filter itself decides which items a
    ''' dialog shows and accepts, while GxDialog here decides by this name.
    ''' </summary>
    Public Class GxFilterShapefiles
        Implements IGxObjectFilter
        Public ReadOnly Property Name As String = "Shapefiles" Implements IGxObjectFilter.Name
    End Class

    Public Class GxFilterFGDBFeatureClasses
        Implements IGxObjectFilter
        Public ReadOnly Property Name As String = "File geodatabase feature classes" Implements IGxObjectFilter.Name
    End Class

    Public Class GxFilterFGDBFeatureClassesClass
        Inherits GxFilterFGDBFeatureClasses
    End Class

    ''' <summary>Polygon feature classes: shapefiles and file geodatabase feature classes.</summary>
    Public Class GxFilterPolygonFeatureClasses
        Implements IGxObjectFilter
        Public ReadOnly Property Name As String = "Polygon feature classes" Implements IGxObjectFilter.Name
    End Class

    ''' <summary>Raster datasets: ESRI ASCII grids (.asc).</summary>
    Public Class GxFilterRasterDatasetsClass
        Implements IGxObjectFilter
        Public ReadOnly Property Name As String = "Raster datasets" Implements IGxObjectFilter.Name
    End Class

    ''' <summary>A metadata XML file: Path loads it, Metadata is its content, and setting Metadata writes it back.</summary>
    Public Class GxMetadata
        Implements IMetadata, IGxFile

        Private _path As String
        Private _metadata As IPropertySet

        Public Property Path As String Implements IGxFile.Path
            Get
                Return _path
            End Get
            Set(value As String)
                _path = value
                Dim ps As New XmlPropertySet
                If IO.File.Exists(value) Then ps.SetXml(IO.File.ReadAllText(value))
                _metadata = ps
            End Set
        End Property

        Public Property Metadata As IPropertySet Implements IMetadata.Metadata
            Get
                If _metadata Is Nothing Then _metadata = New XmlPropertySet
                Return _metadata
            End Get
            Set(value As IPropertySet)
                _metadata = value
                Save()
            End Set
        End Property

        ''' <summary>
        ''' Ignores action and interval and only rewrites the file, unlike ArcObjects, which
        ''' refreshes metadata from the item's properties.
        ''' </summary>
        Public Sub Synchronize(ByVal action As esriMetadataSyncAction, ByVal interval As Integer) Implements IMetadata.Synchronize
            Save()
        End Sub

        Private Sub Save()
            If _path IsNot Nothing AndAlso _metadata IsNot Nothing Then IO.File.WriteAllText(_path, CType(_metadata, IXmlPropertySet2).GetXml(""))
        End Sub
    End Class

End Namespace
