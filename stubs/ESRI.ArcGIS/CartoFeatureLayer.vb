' Stand-in for ArcObjects (ESRI.ArcGIS.Carto feature layer) written for this project.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    ''' <summary>
    ''' A map layer over a feature class. Its table work goes to the feature class, with the layer's
    ''' definition expression added to every query; its selection is a selection set of the class.
    ''' </summary>
    Public Class FeatureLayer
        Implements IFeatureLayer2, IGeoFeatureLayer, IFeatureSelection, IFeatureLayerDefinition,
            ILayerGeneralProperties, IHTMLPopupInfo, IGeoDataset, ITable, IDataset, IAttributeTable, IDataLayer

        Private _featureClass As IFeatureClass
        Private _name As String = ""
        Private _definition As String = ""
        Private _selection As ISelectionSet

        ''' <summary>The map holding the layer (set by HostMap.AddLayer), told of selection changes.</summary>
        Friend Property Map As HostMap

#Region "ILayer, IFeatureLayer, IFeatureLayer2, IGeoFeatureLayer"
        Public Property Name As String Implements ILayer.Name
            Get
                Return _name
            End Get
            Set(value As String)
                _name = If(value, "")
            End Set
        End Property

        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return _featureClass IsNot Nothing
            End Get
        End Property

        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
            Get
                Return _featureClass
            End Get
            Set(value As IFeatureClass)
                _featureClass = value
                _selection = Nothing
                If _name.Length = 0 AndAlso TypeOf value Is IDataset Then _name = CType(value, IDataset).Name
            End Set
        End Property

        ''' <summary>"Shapefile Feature Class" for a shapefile, "File Geodatabase Feature Class" for a class in a .gdb folder.</summary>
        Public ReadOnly Property DataSourceType As String Implements IFeatureLayer.DataSourceType
            Get
                Return FileSource.DataSourceType
            End Get
        End Property

        ''' <summary>
        ''' The recycling argument is ignored in this stub, unlike ArcObjects, where a recycling
        ''' cursor reuses one feature object for each row fetched.
        ''' </summary>
        Public Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureLayer.Search
            Return FileSource.SearchEx(queryFilter, _definition)
        End Function

        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureLayer2.ShapeType
            Get
                Return Source.ShapeType
            End Get
        End Property

        Public Property Renderer As IFeatureRenderer Implements IGeoFeatureLayer.Renderer
#End Region

#Region "IFeatureSelection"
        ''' <summary>The layer's selection; an empty selection set of the class when nothing is selected.</summary>
        Public Property SelectionSet As ISelectionSet Implements IFeatureSelection.SelectionSet
            Get
                If _selection Is Nothing Then
                    _selection = SourceTable.Select(Nothing, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionEmpty, Nothing)
                End If
                Return _selection
            End Get
            Set(value As ISelectionSet)
                _selection = value
            End Set
        End Property

        Public Sub SelectionChanged() Implements IFeatureSelection.SelectionChanged
            If Map IsNot Nothing Then Map.OnSelectionChanged()
        End Sub

        Public Sub Clear() Implements IFeatureSelection.Clear
            _selection = Nothing
        End Sub
#End Region

#Region "IFeatureLayerDefinition, ILayerGeneralProperties, IHTMLPopupInfo, IDataLayer, IAttributeTable"
        Public Property DefinitionExpression As String Implements IFeatureLayerDefinition.DefinitionExpression
            Get
                Return _definition
            End Get
            Set(value As String)
                _definition = If(value, "")
            End Set
        End Property

        Public Property LayerDescription As String = "" Implements ILayerGeneralProperties.LayerDescription
        Public Property HTMLPopupEnabled As Boolean Implements IHTMLPopupInfo.HTMLPopupEnabled
        Public Property HTMLPresentationStyle As esriHTMLPopupStyle Implements IHTMLPopupInfo.HTMLPresentationStyle

        ''' <summary>The name of the layer's data source; its metadata is the feature class's.</summary>
        Public ReadOnly Property DataSourceName As IName Implements IDataLayer.DataSourceName
            Get
                Return New LayerDataSourceName(Dataset)
            End Get
        End Property

        ''' <summary>The layer itself as a table: the class's rows, filtered by the definition expression.</summary>
        Public ReadOnly Property AttributeTable As ITable Implements IAttributeTable.AttributeTable
            Get
                Return Me
            End Get
        End Property
#End Region

#Region "IGeoDataset, IDataset (the feature class's)"
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(Source, IGeoDataset).Extent
            End Get
        End Property

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(Source, IGeoDataset).SpatialReference
            End Get
        End Property

        Public ReadOnly Property DatasetName As String Implements IDataset.Name
            Get
                Return Dataset.Name
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return Dataset.Workspace
            End Get
        End Property

        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return Dataset.Type
            End Get
        End Property

        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return Dataset.CanDelete()
        End Function

        Public Sub Delete() Implements IDataset.Delete
            Dataset.Delete()
        End Sub
#End Region

#Region "ITable, IClass (the feature class's, queries limited by the definition expression)"
        Public ReadOnly Property Fields As IFields Implements IClass.Fields
            Get
                Return Source.Fields
            End Get
        End Property

        Public Function FindField(ByVal name As String) As Integer Implements IClass.FindField
            Return Source.FindField(name)
        End Function

        Public Sub AddField(ByVal field As IField) Implements IClass.AddField
            Source.AddField(field)
        End Sub

        Public Sub DeleteField(ByVal field As IField) Implements IClass.DeleteField
            Source.DeleteField(field)
        End Sub

        Public ReadOnly Property HasOID As Boolean Implements IClass.HasOID
            Get
                Return Source.HasOID
            End Get
        End Property

        Public ReadOnly Property OIDFieldName As String Implements IClass.OIDFieldName
            Get
                Return Source.OIDFieldName
            End Get
        End Property

        ''' <summary>
        ''' The recycling argument is ignored here and in Update, as in Search.
        ''' </summary>
        Public Function SearchTable(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Search
            Return FileSource.SearchEx(filter, _definition)
        End Function

        Public Function Update(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Update
            Return FileSource.SearchEx(filter, _definition, Nothing, True)
        End Function

        Public Function RowCount(ByVal filter As IQueryFilter) As Integer Implements ITable.RowCount
            Return FileSource.RowCountEx(filter, _definition)
        End Function

        Public Function [Select](ByVal filter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements ITable.Select
            ' selType and selectionContainer matter only for an empty selection; any other option
            ' goes to SelectEx with the definition expression, whereas ArcObjects honours the
            ' selection type requested.
            If selOption <> esriSelectionOption.esriSelectionOptionEmpty Then Return FileSource.SelectEx(filter, _definition)
            Return SourceTable.Select(filter, selType, selOption, selectionContainer)
        End Function

#End Region

        Private ReadOnly Property Source As IFeatureClass
            Get
                If _featureClass Is Nothing Then Throw New InvalidOperationException("The layer " & _name & " has no feature class.")
                Return _featureClass
            End Get
        End Property

        ''' <summary>The feature class (always the file-backed one), whose queries take the definition expression as an extra where clause.</summary>
        Private ReadOnly Property FileSource As FileFeatureClass
            Get
                Return TryCast(Source, FileFeatureClass)
            End Get
        End Property

        Private ReadOnly Property SourceTable As ITable
            Get
                Return CType(Source, ITable)
            End Get
        End Property

        Private ReadOnly Property Dataset As IDataset
            Get
                Return CType(Source, IDataset)
            End Get
        End Property
    End Class

    Public Class FeatureLayerClass
        Inherits FeatureLayer
    End Class

    ''' <summary>
    ''' The data source name of a feature layer. Its metadata is an XML file beside the data, as
    ''' ArcGIS keeps it for shapefiles: "dir\x.shp.xml", or "y.gdb\name.metadata.xml" in a file geodatabase.
    ''' </summary>
    Public Class LayerDataSourceName
        Implements IName, IMetadata
        Private ReadOnly _dataset As IDataset
        Private _metadata As IPropertySet

        Public Sub New(ByVal dataset As IDataset)
            _dataset = dataset
        End Sub

        Public ReadOnly Property MetadataFile As String
            Get
                Dim ws As String = _dataset.Workspace.PathName
                If ws.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then Return IO.Path.Combine(ws, _dataset.Name & ".metadata.xml")
                Return IO.Path.Combine(ws, _dataset.Name & ".shp.xml")
            End Get
        End Property

        Public Property Metadata As IPropertySet Implements IMetadata.Metadata
            Get
                If _metadata Is Nothing Then
                    Dim ps As New XmlPropertySet
                    If IO.File.Exists(MetadataFile) Then ps.SetXml(IO.File.ReadAllText(MetadataFile))
                    _metadata = ps
                End If
                Return _metadata
            End Get
            Set(value As IPropertySet)
                _metadata = value
                Save()
            End Set
        End Property

        ''' <summary>
        ''' Ignores action and interval and only writes the current metadata to MetadataFile, unlike
        ''' ArcObjects, where Synchronize refreshes the metadata from the data's properties.
        ''' </summary>
        Public Sub Synchronize(ByVal action As esriMetadataSyncAction, ByVal interval As Integer) Implements IMetadata.Synchronize
            Save()
        End Sub

        Private Sub Save()
            If _metadata Is Nothing Then Return
            IO.File.WriteAllText(MetadataFile, CType(_metadata, IXmlPropertySet2).GetXml(""))
        End Sub
    End Class

End Namespace
