' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase) written for this project: filters, fields, statistics, selections, metadata.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Class QueryFilter
        Implements IQueryFilter
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
    End Class

    Public Class QueryFilterClass
        Inherits QueryFilter
    End Class

    ''' <summary>The where clause and the spatial relation are combined with AND.</summary>
    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField As String Implements ISpatialFilter.GeometryField
        Public Property SpatialRel As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
    End Class

    Public Class SpatialFilterClass
        Inherits SpatialFilter
    End Class

    Public Class Field
        Implements IField, IFieldEdit
        Public Property Name As String Implements IField.Name
        Public Property AliasName As String Implements IField.AliasName
            Get
                Return If(String.IsNullOrEmpty(_alias), Name, _alias)
            End Get
            Set(value As String)
                _alias = value
            End Set
        End Property
        Private _alias As String
        Public Property Type As esriFieldType = esriFieldType.esriFieldTypeString Implements IField.Type
        Public Property Length As Integer Implements IField.Length
        Public Property Precision As Integer Implements IField.Precision
        Public Property Scale As Integer Implements IField.Scale
        Public Property IsNullable As Boolean = True Implements IField.IsNullable
        Public Property Editable As Boolean = True Implements IField.Editable
        Public Property GeometryDef As IGeometryDef Implements IField.GeometryDef

        ''' <summary>A copy of any IField (the geometry definition is shared).</summary>
        Public Shared Function CopyOf(f As IField) As Field
            Return New Field With {.Name = f.Name, .AliasName = f.AliasName, .Type = f.Type, .Length = f.Length, .Precision = f.Precision,
                                   .Scale = f.Scale, .IsNullable = f.IsNullable, .Editable = f.Editable, .GeometryDef = f.GeometryDef}
        End Function
    End Class

    ''' <summary>An ordered field list; FindField ignores case and gives -1 for a missing name.</summary>
    Public Class Fields
        Implements IFields, IFieldsEdit
        Private ReadOnly _list As New List(Of IField)

        Public ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return _list.Count
            End Get
        End Property

        Public ReadOnly Property Field(index As Integer) As IField Implements IFields.Field
            Get
                Return _list(index)
            End Get
        End Property

        Public Function FindField(name As String) As Integer Implements IFields.FindField
            If name Is Nothing Then Return -1
            name = name.Trim()
            If name.Length > 1 AndAlso name.StartsWith("""") AndAlso name.EndsWith("""") Then name = name.Substring(1, name.Length - 2)
            For i As Integer = 0 To _list.Count - 1
                If String.Equals(_list(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Sub AddField(field As IField) Implements IFieldsEdit.AddField
            _list.Add(field)
        End Sub

        Public Sub DeleteField(field As IField) Implements IFieldsEdit.DeleteField
            Dim i As Integer = _list.IndexOf(field)
            If i < 0 Then i = FindField(field.Name)
            If i < 0 Then Throw New ArgumentException("Field not found: " & field.Name)
            _list.RemoveAt(i)
        End Sub
    End Class

    Public Class GeometryDef
        Implements IGeometryDef, IGeometryDefEdit
        Public Property GeometryType As esriGeometryType = esriGeometryType.esriGeometryPolygon Implements IGeometryDef.GeometryType
        Public Property SpatialReference As ISpatialReference Implements IGeometryDef.SpatialReference
    End Class

    Public Class WorkspaceName
        Implements IWorkspaceName
        Public Sub New(path As String)
            PathName = TrimPath(path)
        End Sub
        Public ReadOnly Property PathName As String Implements IWorkspaceName.PathName

        ''' <summary>A full path without a trailing separator.</summary>
        Public Shared Function TrimPath(path As String) As String
            Dim p As String = System.IO.Path.GetFullPath(path.Replace("\"c, System.IO.Path.DirectorySeparatorChar))
            Return p.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        End Function
    End Class

    ''' <summary>
    ''' Statistics over one field of the rows of a cursor. The cursor is read once, when a result is
    ''' first asked for; the rows are kept, so Field may change afterwards. Nulls are ignored.
    ''' StandardDeviation is the sample standard deviation (0 for a single value).
    ''' </summary>
    Public Class DataStatistics
        Implements IDataStatistics
        Private _cursor As ICursor
        Private _rows As List(Of IRow)

        Public Property Field As String Implements IDataStatistics.Field

        Public Property Cursor As ICursor Implements IDataStatistics.Cursor
            Get
                Return _cursor
            End Get
            Set(value As ICursor)
                _cursor = value
                _rows = Nothing
            End Set
        End Property

        Private Function Values() As List(Of Object)
            If _rows Is Nothing Then
                If _cursor Is Nothing Then Throw New InvalidOperationException("DataStatistics: no cursor set")
                _rows = New List(Of IRow)
                Dim r As IRow = _cursor.NextRow()
                While r IsNot Nothing
                    _rows.Add(r)
                    r = _cursor.NextRow()
                End While
            End If
            Dim result As New List(Of Object)
            If _rows.Count = 0 Then Return result
            Dim idx As Integer = _rows(0).Fields.FindField(Field)
            If idx < 0 Then Throw New ArgumentException("DataStatistics: field not found: " & Field)
            For Each r In _rows
                Dim v As Object = r.Value(idx)
                If v IsNot Nothing AndAlso Not TypeOf v Is DBNull Then result.Add(v)
            Next
            Return result
        End Function

        Private Function Distinct() As List(Of Object)
            Dim vals = Values()
            If vals.Count = 0 Then Return vals
            If TypeOf vals(0) Is String Then
                Return vals.Cast(Of String).Distinct(StringComparer.Ordinal).OrderBy(Function(s) s, StringComparer.Ordinal).Cast(Of Object).ToList()
            End If
            Return vals.Distinct().OrderBy(Function(v) v, Comparer(Of Object).Default).ToList()
        End Function

        ''' <summary>The distinct values, sorted; Current is Nothing before the first MoveNext and past the end.</summary>
        Public ReadOnly Property UniqueValues As System.Collections.IEnumerator Implements IDataStatistics.UniqueValues
            Get
                Return New UniqueValueEnumerator(Distinct())
            End Get
        End Property

        Public ReadOnly Property UniqueValueCount As Integer Implements IDataStatistics.UniqueValueCount
            Get
                Return Distinct().Count
            End Get
        End Property

        Public ReadOnly Property Statistics As IStatisticsResults Implements IDataStatistics.Statistics
            Get
                Dim nums = Values().Select(Function(v) Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)).ToList()
                Return New StatisticsResults(nums)
            End Get
        End Property

        Private Class UniqueValueEnumerator
            Implements System.Collections.IEnumerator
            Private ReadOnly _items As List(Of Object)
            Private _pos As Integer = -1
            Public Sub New(items As List(Of Object))
                _items = items
            End Sub
            Public ReadOnly Property Current As Object Implements System.Collections.IEnumerator.Current
                Get
                    Return If(_pos >= 0 AndAlso _pos < _items.Count, _items(_pos), Nothing)
                End Get
            End Property
            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                If _pos < _items.Count Then _pos += 1
                Return _pos < _items.Count
            End Function
            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                _pos = -1
            End Sub
        End Class
    End Class

    Public Class StatisticsResults
        Implements IStatisticsResults
        Public Sub New(values As IList(Of Double))
            Count = values.Count
            If Count = 0 Then Return
            Minimum = values.Min() : Maximum = values.Max() : Sum = values.Sum() : Mean = Sum / Count
            Dim m As Double = Mean
            If Count > 1 Then StandardDeviation = Math.Sqrt(values.Sum(Function(v) (v - m) * (v - m)) / (Count - 1))
        End Sub
        Public ReadOnly Property Count As Integer Implements IStatisticsResults.Count
        Public ReadOnly Property Minimum As Double Implements IStatisticsResults.Minimum
        Public ReadOnly Property Maximum As Double Implements IStatisticsResults.Maximum
        Public ReadOnly Property Sum As Double Implements IStatisticsResults.Sum
        Public ReadOnly Property Mean As Double Implements IStatisticsResults.Mean
        Public ReadOnly Property StandardDeviation As Double Implements IStatisticsResults.StandardDeviation
    End Class

    ''' <summary>A set of object IDs of one feature class; Search gives the selected rows matching a filter.</summary>
    Public Class SelectionSet
        Implements ISelectionSet
        Private ReadOnly _ids As List(Of Integer)

        Public Sub New(table As FileFeatureClass, ids As IEnumerable(Of Integer))
            Me.Table = table
            _ids = If(ids Is Nothing, New List(Of Integer), ids.Distinct().ToList())
        End Sub

        Public ReadOnly Property Table As FileFeatureClass

        Public ReadOnly Property Count As Integer Implements ISelectionSet.Count
            Get
                Return _ids.Count
            End Get
        End Property

        Public ReadOnly Property IDs As IList(Of Integer) Implements ISelectionSet.IDs
            Get
                Return _ids.AsReadOnly()
            End Get
        End Property

        Public Sub Search(filter As IQueryFilter, recycling As Boolean, ByRef cursor As ICursor) Implements ISelectionSet.Search
            ' The recycling argument is ignored, whereas in ArcObjects True lets the cursor reuse
            ' one row object for each NextRow call.
            cursor = Table.SearchEx(filter, Nothing, _ids, False)
        End Sub
    End Class

    ''' <summary>An XML document (FGDC metadata): GetXml(""), SetXml, SetPropertyX with element paths below the root.</summary>
    Public Class XmlPropertySet
        Implements IPropertySet, IXmlPropertySet2
        Private _doc As XDocument = New XDocument(New XElement("metadata"))

        Public Function GetXml(propertyName As String) As String Implements IXmlPropertySet2.GetXml
            If String.IsNullOrEmpty(propertyName) Then Return _doc.ToString()
            Dim e = Find(propertyName, False)
            Return If(e Is Nothing, "", e.ToString())
        End Function

        Public Sub SetXml(xml As String) Implements IXmlPropertySet2.SetXml
            _doc = XDocument.Parse(xml)
        End Sub

        Public Sub SetPropertyX(name As String, value As Object, propType As esriXmlPropertyType, action As esriXmlSetPropertyAction, asAttribute As Boolean) Implements IXmlPropertySet2.SetPropertyX
            ' The propType, action and asAttribute arguments are ignored, so the value always
            ' replaces the text of the element at the path. ArcObjects instead writes an attribute
            ' when asAttribute is True and adds a duplicate element for esriXSPAAddDuplicate.
            Find(name, True).Value = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Sub

        Public Sub SetProperty(name As String, value As Object) Implements IPropertySet.SetProperty
            SetPropertyX(name, value, esriXmlPropertyType.esriXPTText, esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
        End Sub

        Public Function GetProperty(name As String) As Object Implements IPropertySet.GetProperty
            Dim e = Find(name, False)
            Return If(e Is Nothing, Nothing, e.Value)
        End Function

        Private Function Find(path As String, create As Boolean) As XElement
            Dim e As XElement = _doc.Root
            For Each part In path.Trim("/"c).Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim c = e.Element(part)
                If c Is Nothing Then
                    If Not create Then Return Nothing
                    c = New XElement(part)
                    e.Add(c)
                End If
                e = c
            Next
            Return e
        End Function
    End Class

    Public Class Pnt
        Implements IPnt
        Public Property X As Double Implements IPnt.X
        Public Property Y As Double Implements IPnt.Y
    End Class

End Namespace
