' Stand-in for ArcObjects (ESRI.ArcGIS.Catalog: catalog items) written for this project.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Catalog

    ''' <summary>
    ''' A catalog item for a path: a folder, a file geodatabase, a shapefile, a file geodatabase
    ''' feature class or a raster file. Datasets are opened when Dataset is read.
    ''' </summary>
    Public Class GxObject
        Implements IGxObject, IGxDataset

        Public Sub New(ByVal fullName As String)
            Me.FullName = fullName.TrimEnd("\"c, "/"c)
        End Sub

        Public ReadOnly Property FullName As String Implements IGxObject.FullName

        ''' <summary>The feature class (a shapefile or a file geodatabase class) the item names.</summary>
        Public ReadOnly Property Dataset As IDataset Implements IGxDataset.Dataset
            Get
                If LayerFactory.IsRasterPath(FullName) Then Throw New NotImplementedException("GxObject.Dataset (raster)")
                Return CType(LayerFactory.OpenFeatureClass(FullName), IDataset)
            End Get
        End Property
    End Class

    Public Class EnumGxObject
        Implements IEnumGxObject
        Private ReadOnly _items As List(Of IGxObject)
        Private _next As Integer
        Public Sub New(ByVal items As IEnumerable(Of IGxObject))
            _items = New List(Of IGxObject)(items)
        End Sub
        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If _next >= _items.Count Then Return Nothing
            _next += 1
            Return _items(_next - 1)
        End Function
    End Class

End Namespace
