' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase) written for this project: interfaces and enums.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriDatasetType
        esriDTFeatureClass = 5
        esriDTTable = 10
        esriDTRasterDataset = 12
    End Enum

    Public Enum esriFeatureType
        esriFTSimple = 1
    End Enum

    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
        esriFieldTypeBlob = 8
    End Enum

    Public Enum esriMetadataSyncAction
        esriMSAAlways = 1
    End Enum

    Public Enum esriSelectionOption
        esriSelectionOptionNormal = 1
        esriSelectionOptionEmpty = 3
    End Enum

    Public Enum esriSelectionType
        esriSelectionTypeIDSet = 1
        esriSelectionTypeHybrid = 3
    End Enum

    Public Enum esriSpatialRelEnum
        esriSpatialRelIntersects = 1
        esriSpatialRelEnvelopeIntersects = 2
        esriSpatialRelContains = 8
    End Enum

    Public Enum esriXmlPropertyType
        esriXPTText = 0
    End Enum

    Public Enum esriXmlSetPropertyAction
        esriXSPAAddOrReplace = 0
    End Enum

    Public Interface IRow
        Property Value(index As Integer) As Object
        ReadOnly Property Fields As IFields
        ReadOnly Property OID As Integer
        Sub Store()
        Sub Delete()
    End Interface

    Public Interface IFeature
        Inherits IRow
        Property Shape As IGeometry
        ReadOnly Property ShapeCopy As IGeometry
    End Interface

    Public Interface ICursor
        ''' <summary>
        ''' Only NextRow here, while the ArcObjects ICursor also offers UpdateRow, DeleteRow,
        ''' InsertRow, Flush, FindField and Fields.
        ''' </summary>
        Function NextRow() As IRow
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
        Sub UpdateFeature(feature As IFeature)
        Sub DeleteFeature()
    End Interface

    Public Interface IField
        ''' <summary>
        ''' Every IField property can be set here, while in ArcObjects IField is read-only and
        ''' values are written through IFieldEdit's underscore setters such as Name_ and Type_.
        ''' </summary>
        Property Name As String
        Property AliasName As String
        Property Type As esriFieldType
        Property Length As Integer
        Property Precision As Integer
        Property Scale As Integer
        Property IsNullable As Boolean
        Property Editable As Boolean
        Property GeometryDef As IGeometryDef
    End Interface

    ''' <summary>
    ''' Adds no members here, while the ArcObjects IFieldEdit carries the underscore setters, so
    ''' code built on this stub writes fields through IField itself.
    ''' </summary>
    Public Interface IFieldEdit
        Inherits IField
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(index As Integer) As IField
        Function FindField(name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Inherits IFields
        Sub AddField(field As IField)
        Sub DeleteField(field As IField)
    End Interface

    Public Interface IGeometryDef
        Property GeometryType As esriGeometryType
        Property SpatialReference As ISpatialReference
    End Interface

    ''' <summary>
    ''' Adds no members here, and IGeometryDef's properties are settable, while ArcObjects keeps
    ''' IGeometryDef read-only and writes through GeometryType_ and SpatialReference_ on
    ''' IGeometryDefEdit.
    ''' </summary>
    Public Interface IGeometryDefEdit
        Inherits IGeometryDef
    End Interface

    Public Interface IClass
        ReadOnly Property Fields As IFields
        Function FindField(name As String) As Integer
        Sub AddField(field As IField)
        Sub DeleteField(field As IField)
        ReadOnly Property HasOID As Boolean
        ReadOnly Property OIDFieldName As String
    End Interface

    Public Interface IObjectClass
        Inherits IClass
        ReadOnly Property AliasName As String
    End Interface

    Public Interface ITable
        Inherits IClass
        Function Search(filter As IQueryFilter, recycling As Boolean) As ICursor
        Function Update(filter As IQueryFilter, recycling As Boolean) As ICursor
        Function RowCount(filter As IQueryFilter) As Integer
        Function [Select](filter As IQueryFilter, selType As esriSelectionType, selOption As esriSelectionOption, selectionContainer As IWorkspace) As ISelectionSet
    End Interface

    Public Interface IFeatureDataset
    End Interface

    Public Interface IFeatureClass
        Inherits IObjectClass
        ReadOnly Property ShapeType As esriGeometryType
        ReadOnly Property ShapeFieldName As String
        ReadOnly Property FeatureDataset As IFeatureDataset
        Function FeatureCount(filter As IQueryFilter) As Integer
        Function Search(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor
        Function Update(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor
        Function CreateFeature() As IFeature
    End Interface

    Public Interface IDataset
        ReadOnly Property Name As String
        ReadOnly Property Workspace As IWorkspace
        ReadOnly Property Type As esriDatasetType
        Function CanDelete() As Boolean
        Sub Delete()
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property Extent As IEnvelope
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IQueryFilter
        Property WhereClause As String
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry As IGeometry
        Property GeometryField As String
        Property SpatialRel As esriSpatialRelEnum
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count As Integer
        Sub Search(filter As IQueryFilter, recycling As Boolean, ByRef cursor As ICursor)
        ''' <summary>
        ''' A plain list here, while ArcObjects gives an IEnumIDs that is read with Next until it
        ''' returns -1.
        ''' </summary>
        ReadOnly Property IDs As IList(Of Integer)
    End Interface

    Public Interface IStatisticsResults
        ReadOnly Property Count As Integer
        ReadOnly Property Minimum As Double
        ReadOnly Property Maximum As Double
        ReadOnly Property Sum As Double
        ReadOnly Property Mean As Double
        ReadOnly Property StandardDeviation As Double
    End Interface

    Public Interface IDataStatistics
        Property Field As String
        Property Cursor As ICursor
        ReadOnly Property UniqueValues As System.Collections.IEnumerator
        ReadOnly Property UniqueValueCount As Integer
        ReadOnly Property Statistics As IStatisticsResults
    End Interface

    Public Interface IWorkspace
        ReadOnly Property PathName As String
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(name As String) As IFeatureClass
        Function OpenTable(name As String) As ITable
        Function CreateFeatureClass(name As String, fields As IFields, clsid As UID, extClsid As UID, featureType As esriFeatureType, shapeFieldName As String, configKeyword As String) As IFeatureClass
    End Interface

    Public Interface IWorkspaceName
        ReadOnly Property PathName As String
    End Interface

    Public Interface IWorkspaceFactory
        Function IsWorkspace(fileName As String) As Boolean
        Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace
        Function Open(connectionProperties As IPropertySet, hWnd As Integer) As IWorkspace
        Function Create(parentDirectory As String, name As String, connectionProperties As IPropertySet, hWnd As Integer) As IWorkspaceName
    End Interface

    Public Interface IMetadata
        Property Metadata As IPropertySet
        Sub Synchronize(action As esriMetadataSyncAction, interval As Integer)
    End Interface

    Public Interface IXmlPropertySet
    End Interface

    Public Interface IXmlPropertySet2
        Inherits IXmlPropertySet
        Function GetXml(propertyName As String) As String
        Sub SetXml(xml As String)
        Sub SetPropertyX(name As String, value As Object, propType As esriXmlPropertyType, action As esriXmlSetPropertyAction, asAttribute As Boolean)
    End Interface

    Public Interface IRaster
    End Interface

    Public Interface IPnt
        Property X As Double
        Property Y As Double
    End Interface

End Namespace
