Imports ESRI.ArcGIS.Catalog

''' <summary>
''' Catalog dialog filter for one raster output format ("TIFF", "IMAGINE Image" or "GRID", see
''' MapUtil.BrowseForOutputName). Its Name is the format, which tells the caller the format chosen.
''' </summary>
Public Class RasterFilter
    Implements IGxObjectFilter

    Public format As String

    Public ReadOnly Property Name() As String Implements IGxObjectFilter.Name
        Get
            Return format
        End Get
    End Property
End Class
