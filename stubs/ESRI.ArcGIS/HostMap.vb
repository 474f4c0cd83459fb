' Stand-in for ArcObjects (ESRI.ArcGIS.Carto: ArcMap's map, the host side) written for this project.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    ''' <summary>
    ''' ArcMap's focus map and its data view. Layers are kept top first: AddLayer puts a layer at
    ''' index 0. Changes raise the IActiveViewEvents events. Nothing is drawn, so Refresh has
    ''' nothing to redraw.
    ''' </summary>
    Public Class HostMap
        Implements IMap, IActiveView, IActiveViewEvents_Event

        Public Const FeatureLayerUid As String = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
        Public Const RasterLayerUid As String = "{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}"
        Public Const DataLayerUid As String = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"

        Private ReadOnly _layers As New List(Of ILayer)
        Private _extent As IEnvelope

        Public Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler Implements IActiveViewEvents_Event.SelectionChanged
        Public Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler Implements IActiveViewEvents_Event.ContentsChanged
        Public Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler Implements IActiveViewEvents_Event.ItemDeleted

        Public Property Name As String = "Layers" Implements IMap.Name

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return _layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer Implements IMap.Layer
            Get
                Return _layers(index)
            End Get
        End Property

        ''' <summary>The layers, top first; uid Nothing gives all, else the feature, raster or data layer UID. There are no group layers.</summary>
        Public ReadOnly Property Layers(Optional ByVal uid As UID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                Dim kind As String = If(uid Is Nothing OrElse uid.Value Is Nothing, Nothing, uid.Value.ToString())
                Dim chosen As New List(Of ILayer)
                For Each l As ILayer In _layers
                    If kind Is Nothing Then
                        chosen.Add(l)
                    ElseIf String.Equals(kind, FeatureLayerUid, StringComparison.OrdinalIgnoreCase) Then
                        If TypeOf l Is IFeatureLayer Then chosen.Add(l)
                    ElseIf String.Equals(kind, RasterLayerUid, StringComparison.OrdinalIgnoreCase) Then
                        If TypeOf l Is IRasterLayer Then chosen.Add(l)
                    ElseIf String.Equals(kind, DataLayerUid, StringComparison.OrdinalIgnoreCase) Then
                        If TypeOf l Is IFeatureLayer OrElse TypeOf l Is IRasterLayer Then chosen.Add(l)
                    Else
                        Throw New ArgumentException("Unknown layer type UID " & kind)
                    End If
                Next
                Return New EnumLayer(chosen)
            End Get
        End Property

        ''' <summary>The coordinate system of the first layer added that has one (Nothing for an empty map).</summary>
        Public ReadOnly Property SpatialReference As ISpatialReference
            Get
                For i As Integer = _layers.Count - 1 To 0 Step -1
                    If TypeOf _layers(i) Is IGeoDataset AndAlso _layers(i).Valid Then
                        Dim sr As ISpatialReference = CType(_layers(i), IGeoDataset).SpatialReference
                        If sr IsNot Nothing Then Return sr
                    End If
                Next
                Return Nothing
            End Get
        End Property

        Public Sub AddLayer(ByVal layer As ILayer) Implements IMap.AddLayer
            If layer Is Nothing Then Throw New ArgumentNullException(NameOf(layer))
            _layers.Insert(0, layer)
            SetMap(layer, Me)
            RaiseEvent ItemAdded(layer)
            RaiseEvent ContentsChanged()
        End Sub

        Public Sub DeleteLayer(ByVal layer As ILayer) Implements IMap.DeleteLayer
            If Not _layers.Remove(layer) Then Return
            SetMap(layer, Nothing)
            RaiseEvent ItemDeleted(layer)
            RaiseEvent ContentsChanged()
        End Sub

        ''' <summary>Empties the selection of every feature layer and raises SelectionChanged.</summary>
        Public Sub ClearSelection() Implements IMap.ClearSelection
            For Each l As ILayer In _layers
                If TypeOf l Is IFeatureSelection Then CType(l, IFeatureSelection).Clear()
            Next
            RaiseEvent SelectionChanged()
        End Sub

        Friend Sub OnSelectionChanged()
            RaiseEvent SelectionChanged()
        End Sub

        Private Shared Sub SetMap(ByVal layer As ILayer, ByVal map As HostMap)
            If TypeOf layer Is FeatureLayer Then CType(layer, FeatureLayer).Map = map
        End Sub

        ''' <summary>
        ''' The visible extent: the one last set, or else the full extent of the layers in the map's
        ''' coordinate system (the view shows all data, as after "Zoom to full extent").
        ''' </summary>
        Public Property Extent As IEnvelope Implements IActiveView.Extent
            Get
                Dim result As IEnvelope = New EnvelopeClass
                If _extent IsNot Nothing Then
                    _extent.QueryEnvelope(result)
                    Return result
                End If
                Dim mapSr As ISpatialReference = SpatialReference
                Dim any As Boolean = False
                Dim xmin, ymin, xmax, ymax As Double
                For Each l As ILayer In _layers
                    If Not (TypeOf l Is IGeoDataset AndAlso l.Valid) Then Continue For
                    Dim e As IEnvelope = New EnvelopeClass
                    CType(l, IGeoDataset).Extent.QueryEnvelope(e)
                    If e.IsEmpty Then Continue For
                    If mapSr IsNot Nothing AndAlso e.SpatialReference IsNot Nothing AndAlso e.SpatialReference.Name <> mapSr.Name Then e.Project(mapSr)
                    If Not any Then
                        xmin = e.XMin : ymin = e.YMin : xmax = e.XMax : ymax = e.YMax
                        any = True
                    Else
                        xmin = Math.Min(xmin, e.XMin) : ymin = Math.Min(ymin, e.YMin)
                        xmax = Math.Max(xmax, e.XMax) : ymax = Math.Max(ymax, e.YMax)
                    End If
                Next
                If any Then result.PutCoords(xmin, ymin, xmax, ymax)
                result.SpatialReference = mapSr
                Return result
            End Get
            Set(value As IEnvelope)
                _extent = value
            End Set
        End Property

        ''' <summary>No map is drawn by this host, so there is nothing to redraw.</summary>
        Public Sub Refresh() Implements IActiveView.Refresh
        End Sub
    End Class

    Friend Class EnumLayer
        Implements IEnumLayer
        Private ReadOnly _layers As List(Of ILayer)
        Private _next As Integer
        Public Sub New(ByVal layers As List(Of ILayer))
            _layers = layers
        End Sub
        Public Sub Reset() Implements IEnumLayer.Reset
            _next = 0
        End Sub
        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            If _next >= _layers.Count Then Return Nothing
            _next += 1
            Return _layers(_next - 1)
        End Function
    End Class

    ''' <summary>ArcMap's selection settings; the default selection colour is ArcMap's cyan.</summary>
    Public Class HostSelectionEnvironment
        Implements ISelectionEnvironment
        Public Property DefaultColor As ESRI.ArcGIS.Display.IColor = New ESRI.ArcGIS.Display.RgbColorClass With {.Red = 0, .Green = 255, .Blue = 255} Implements ISelectionEnvironment.DefaultColor
    End Class

End Namespace
