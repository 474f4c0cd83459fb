' Stand-in for ArcObjects (ESRI.ArcGIS.Carto) written for this project.
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Interface ILayer
        Property Name As String
        ReadOnly Property Valid As Boolean
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
        ReadOnly Property DataSourceType As String
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface IFeatureLayer2
        Inherits IFeatureLayer
        ReadOnly Property ShapeType As esriGeometryType
    End Interface

    Public Interface IFeatureRenderer
    End Interface

    Public Interface IGeoFeatureLayer
        Inherits IFeatureLayer
        Property Renderer As IFeatureRenderer
    End Interface

    Public Interface IFeatureSelection
        Property SelectionSet As ISelectionSet
        Sub SelectionChanged()
        Sub Clear()
    End Interface

    Public Interface IFeatureLayerDefinition
        Property DefinitionExpression As String
    End Interface

    Public Interface ILayerGeneralProperties
        Property LayerDescription As String
    End Interface

    Public Enum esriHTMLPopupStyle
        esriHTMLPopupStyleTwoColumnTable = 1
    End Enum

    Public Interface IHTMLPopupInfo
        Property HTMLPopupEnabled As Boolean
        Property HTMLPresentationStyle As esriHTMLPopupStyle
    End Interface

    Public Interface IAttributeTable
        ReadOnly Property AttributeTable As ITable
    End Interface

    Public Interface IDataLayer
        ReadOnly Property DataSourceName As IName
    End Interface

    Public Interface IRasterLayer
        Inherits ILayer
        ''' <summary>
        ''' Takes any IDataset in this stub; in ArcObjects the parameter is an IRasterDataset.
        ''' </summary>
        Sub CreateFromDataset(ByVal rasterDataset As IDataset)
        Sub CreateFromFilePath(ByVal path As String)
        ReadOnly Property Raster As IRaster
        ReadOnly Property FilePath As String
    End Interface

    Public Interface IEnumLayer
        Sub Reset()
        Function [Next]() As ILayer
    End Interface

    Public Interface ISelectionEnvironment
        Property DefaultColor As IColor
    End Interface

    Public Interface IMap
        Property Name As String
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
        ReadOnly Property Layers(Optional ByVal uid As UID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer
        Sub AddLayer(ByVal layer As ILayer)
        Sub DeleteLayer(ByVal layer As ILayer)
        Sub ClearSelection()
    End Interface

    Public Interface IActiveView
        Property Extent As IEnvelope
        Sub Refresh()
    End Interface

    Public Delegate Sub IActiveViewEvents_SelectionChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ContentsChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ItemAddedEventHandler(ByVal Item As Object)
    Public Delegate Sub IActiveViewEvents_ItemDeletedEventHandler(ByVal Item As Object)

    Public Interface IActiveViewEvents_Event
        Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler
        Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler
        Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler
        Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler
    End Interface

End Namespace
