' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase) written for this project: the file-backed feature class, its rows and cursors.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>Reads and writes one feature class file (shapefile or file geodatabase class); see DataSourcesFile.vb and DataSourcesGDB.vb.</summary>
    Public MustInherit Class FeatureClassStore
        ''' <summary>The file that identifies the class (x.shp, y.gdb\name.features.xml): the key of the open-class cache.</summary>
        Public MustOverride ReadOnly Property MainFile As String
        ''' <summary>"Shapefile Feature Class" or "File Geodatabase Feature Class" (IFeatureLayer.DataSourceType).</summary>
        Public MustOverride ReadOnly Property DataSourceType As String
        Public MustOverride ReadOnly Property IsShapefile As Boolean
        Public MustOverride Sub Save(fc As FileFeatureClass)
        Public MustOverride Sub DeleteFiles()
        ''' <summary>Last write times of the files, to notice a change made outside this process.</summary>
        Public MustOverride Function Stamp() As String
    End Class

    ''' <summary>A class that lives only in memory (intermediate results, computed raster attribute tables); nothing is written.</summary>
    Public Class MemoryStore
        Inherits FeatureClassStore
        Private ReadOnly _key As String = "memory:" & Guid.NewGuid().ToString("N")
        Public Sub New(Optional dataSourceType As String = "In-Memory Table")
            _type = dataSourceType
        End Sub
        Private ReadOnly _type As String
        Public Overrides ReadOnly Property MainFile As String
            Get
                Return _key
            End Get
        End Property
        Public Overrides ReadOnly Property DataSourceType As String
            Get
                Return _type
            End Get
        End Property
        Public Overrides ReadOnly Property IsShapefile As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>Nothing to write: the rows are the data.</summary>
        Public Overrides Sub Save(fc As FileFeatureClass)
        End Sub
        ''' <summary>Nothing on disk to delete.</summary>
        Public Overrides Sub DeleteFiles()
        End Sub
        Public Overrides Function Stamp() As String
            Return _key
        End Function
    End Class

    ''' <summary>
    ''' A feature class (or, without a shape field, a plain table) held in memory in a DataTable and
    ''' written back to its file. One object per file in the process: FileFeatureClass.Open and the
    ''' workspaces give the same object while the file is unchanged on disk.
    ''' Writes: rows stored or deleted through an update cursor are written when that cursor reaches its
    ''' end (or at the next write); other changes are written at once, unless DeferWrites is set (then
    ''' Flush writes). Unwritten changes are also written when the process exits.
    ''' Extra entry points for layers: SearchEx / QueryOids / SelectEx / RowCountEx take an extra where
    ''' clause (AND-ed with the filter's) and an optional set of OIDs the rows must be among.
    ''' </summary>
    Public Class FileFeatureClass
        Implements IFeatureClass, ITable, IDataset, IGeoDataset

        Private Shared ReadOnly _open As New Dictionary(Of String, FileFeatureClass)(StringComparer.OrdinalIgnoreCase)
        Private Shared _exitHooked As Boolean

        Private ReadOnly _fields As New Fields()
        Private ReadOnly _data As New DataTable()
        Private _nextOid As Integer
        Private _dirty As Boolean
        Private _openUpdateCursors As Integer
        Private _deferWrites As Boolean
        Private _deleted As Boolean
        Private _stamp As String

        Public Sub New(store As FeatureClassStore, workspace As IWorkspace, name As String, shapeType As esriGeometryType, spatialReference As ISpatialReference, firstOid As Integer)
            Me.Store = store
            Me.Workspace = workspace
            Me.Name = name
            Me.ShapeType = shapeType
            Me.SpatialReference = If(spatialReference, New UnknownCoordinateSystem())
            _nextOid = firstOid
            _data.CaseSensitive = True
            _data.Locale = Globalization.CultureInfo.InvariantCulture
        End Sub

        Public ReadOnly Property Store As FeatureClassStore
        Public ReadOnly Property Name As String Implements IDataset.Name
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
        Public Property AliasName As String Implements IObjectClass.AliasName
            Get
                Return If(String.IsNullOrEmpty(_alias), Name, _alias)
            End Get
            Set(value As String)
                ' Setting the alias here changes only the object in memory: nothing is marked
                ' changed, so nothing is written to the file. ArcObjects exposes
                ' IObjectClass.AliasName as read-only and changes an alias through
                ' IClassSchemaEdit instead.
                _alias = value
            End Set
        End Property
        Private _alias As String

        ''' <summary>The rows: one column per field, named as the field; the shape column holds NTS geometries.</summary>
        Public ReadOnly Property Data As DataTable
            Get
                Return _data
            End Get
        End Property

        Public ReadOnly Property NextOid As Integer
            Get
                Return _nextOid
            End Get
        End Property

        Public ReadOnly Property DataSourceType As String
            Get
                Return Store.DataSourceType
            End Get
        End Property

#Region "Open cache"
        ''' <summary>Opens "folder\x.shp" or "y.gdb\name" (a backslash or slash path); Nothing when it does not exist.</summary>
        Public Shared Function Open(path As String) As FileFeatureClass
            Dim folder As String = Nothing, name As String = Nothing
            SplitPath(path, folder, name)
            If folder.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                Return DirectCast(New DataSourcesGDB.FileGDBWorkspace(folder).OpenFeatureClass(name), FileFeatureClass)
            End If
            Return DirectCast(New DataSourcesFile.ShapefileWorkspace(folder).OpenFeatureClass(name), FileFeatureClass)
        End Function

        Public Shared Function Exists(path As String) As Boolean
            Try
                Return Open(path) IsNot Nothing
            Catch
                Return False
            End Try
        End Function

        ''' <summary>Creates "folder\x.shp" or "y.gdb\name" with the given fields (shape type and spatial reference from the geometry field).</summary>
        Public Shared Function Create(path As String, fields As IFields) As FileFeatureClass
            Dim folder As String = Nothing, name As String = Nothing
            SplitPath(path, folder, name)
            Dim ws As IFeatureWorkspace
            If folder.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
                ws = New DataSourcesGDB.FileGDBWorkspace(folder)
            Else
                ws = New DataSourcesFile.ShapefileWorkspace(folder)
            End If
            Return DirectCast(ws.CreateFeatureClass(name, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", ""), FileFeatureClass)
        End Function

        Public Shared Sub SplitPath(path As String, ByRef folder As String, ByRef name As String)
            Dim p As String = path.Replace("\"c, IO.Path.DirectorySeparatorChar).Replace("/"c, IO.Path.DirectorySeparatorChar).TrimEnd(IO.Path.DirectorySeparatorChar)
            folder = WorkspaceName.TrimPath(IO.Path.GetDirectoryName(IO.Path.GetFullPath(p)))
            name = IO.Path.GetFileName(p)
        End Sub

        ''' <summary>The open object for a store's file, if it is still current; otherwise Nothing.</summary>
        Public Shared Function FromCache(mainFile As String, stamp As String) As FileFeatureClass
            SyncLock _open
                Dim fc As FileFeatureClass = Nothing
                If _open.TryGetValue(mainFile, fc) AndAlso (fc._dirty OrElse fc._stamp = stamp) Then Return fc
                Return Nothing
            End SyncLock
        End Function

        ''' <summary>Puts a newly loaded or created class in the cache (called by the stores after loading).</summary>
        Public Sub Register()
            _stamp = Store.Stamp()
            SyncLock _open
                _open(Store.MainFile) = Me
                If Not _exitHooked Then
                    _exitHooked = True
                    AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf FlushAll
                End If
            End SyncLock
        End Sub

        Public Shared Sub FlushAll(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
            Dim all As List(Of FileFeatureClass)
            SyncLock _open
                all = _open.Values.ToList()
            End SyncLock
            For Each fc In all
                Try
                    fc.Flush()
                Catch
                End Try
            Next
        End Sub
#End Region

#Region "Fields"
        Public ReadOnly Property Fields As IFields Implements IClass.Fields
            Get
                Return _fields
            End Get
        End Property

        Public Function FindField(name As String) As Integer Implements IClass.FindField
            Return _fields.FindField(name)
        End Function

        Public ReadOnly Property HasOID As Boolean Implements IClass.HasOID
            Get
                Return OidIndex >= 0
            End Get
        End Property

        Public ReadOnly Property OIDFieldName As String Implements IClass.OIDFieldName
            Get
                Return If(OidIndex >= 0, _fields.Field(OidIndex).Name, "")
            End Get
        End Property

        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return If(ShapeIndex >= 0, _fields.Field(ShapeIndex).Name, "")
            End Get
        End Property

        Public ReadOnly Property OidIndex As Integer
            Get
                Return IndexOfType(esriFieldType.esriFieldTypeOID)
            End Get
        End Property

        Public ReadOnly Property ShapeIndex As Integer
            Get
                Return IndexOfType(esriFieldType.esriFieldTypeGeometry)
            End Get
        End Property

        Private Function IndexOfType(t As esriFieldType) As Integer
            For i As Integer = 0 To _fields.FieldCount - 1
                If _fields.Field(i).Type = t Then Return i
            Next
            Return -1
        End Function

        Public Shared Function ColumnType(t As esriFieldType) As Type
            Select Case t
                Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger : Return GetType(Integer)
                Case esriFieldType.esriFieldTypeSmallInteger : Return GetType(Short)
                Case esriFieldType.esriFieldTypeSingle : Return GetType(Single)
                Case esriFieldType.esriFieldTypeDouble : Return GetType(Double)
                Case esriFieldType.esriFieldTypeString : Return GetType(String)
                Case esriFieldType.esriFieldTypeDate : Return GetType(Date)
                Case Else : Return GetType(Object)
            End Select
        End Function

        ''' <summary>Adds a field while loading or creating (no file write, no name change).</summary>
        Public Sub AddFieldDefinition(field As IField)
            If _fields.FindField(field.Name) >= 0 Then Throw New ArgumentException("Duplicate field name: " & field.Name)
            _fields.AddField(field)
            _data.Columns.Add(field.Name, ColumnType(field.Type))
            If field.Type = esriFieldType.esriFieldTypeOID Then _data.PrimaryKey = {_data.Columns(field.Name)}
        End Sub

        ''' <summary>Adds a column; shapefile names are cut to 10 characters (made unique as name_1 …). Existing rows get null (0 or "" in a shapefile).</summary>
        Public Sub AddField(field As IField) Implements IClass.AddField
            Dim f As Field = ESRI.ArcGIS.Geodatabase.Field.CopyOf(field)
            If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Throw New ArgumentException("Cannot add another " & f.Type.ToString() & " field")
            If Store.IsShapefile Then
                f.Name = DbfName(f.Name, Enumerable.Range(0, _fields.FieldCount).Select(Function(i) _fields.Field(i).Name))
                f.AliasName = f.Name
            End If
            AddFieldDefinition(f)
            If Store.IsShapefile Then
                Dim blank As Object = BlankValue(f.Type)
                For Each r As DataRow In _data.Rows
                    r(f.Name) = blank
                Next
            End If
            MarkChanged(True)
        End Sub

        Public Sub DeleteField(field As IField) Implements IClass.DeleteField
            Dim i As Integer = _fields.FindField(field.Name)
            If i < 0 Then Throw New ArgumentException("Field not found: " & field.Name)
            Dim f = _fields.Field(i)
            If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry OrElse Not f.Editable Then Throw New InvalidOperationException("The field " & f.Name & " cannot be deleted")
            _fields.DeleteField(f)
            _data.Columns.Remove(f.Name)
            MarkChanged(True)
        End Sub

        ''' <summary>A DBF field name: at most 10 characters, unique without case (a clash ends in _1, _2 …).</summary>
        Public Shared Function DbfName(name As String, existing As IEnumerable(Of String)) As String
            Dim taken As New HashSet(Of String)(existing, StringComparer.OrdinalIgnoreCase)
            Dim n As String = If(name.Length > 10, name.Substring(0, 10), name)
            Dim k As Integer = 0
            While taken.Contains(n)
                k += 1
                Dim suffix As String = "_" & k
                n = If(name.Length + suffix.Length > 10, name.Substring(0, Math.Min(name.Length, 10 - suffix.Length)), name) & suffix
            End While
            Return n
        End Function

        ''' <summary>What a shapefile stores for a null: 0 for numbers, "" for text.</summary>
        Public Shared Function BlankValue(t As esriFieldType) As Object
            Select Case t
                Case esriFieldType.esriFieldTypeString : Return ""
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                    Return Convert.ChangeType(0, ColumnType(t))
                Case Else : Return DBNull.Value
            End Select
        End Function
#End Region

#Region "Rows"
        ''' <summary>Adds a row while loading: values in field order (the OID value is replaced when oid is given), geometry as NTS.</summary>
        Public Sub AddLoadedRow(values As Object(), Optional oid As Integer? = Nothing)
            Dim r As DataRow = _data.NewRow()
            For i As Integer = 0 To _fields.FieldCount - 1
                r(i) = Coerce(_fields.Field(i), If(i < values.Length, values(i), Nothing))
            Next
            Dim oi As Integer = OidIndex
            If oi >= 0 Then
                If oid.HasValue Then r(oi) = oid.Value
                If r(oi) Is DBNull.Value Then r(oi) = _nextOid
                _nextOid = Math.Max(_nextOid, CInt(r(oi)) + 1)
            End If
            _data.Rows.Add(r)
        End Sub

        Public Function Coerce(f As IField, v As Object) As Object
            If TypeOf v Is IGeometry Then v = GeometryBase.ToNts(DirectCast(v, IGeometry))
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return If(Store.IsShapefile, BlankValue(f.Type), DBNull.Value)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Select Case f.Type
                Case esriFieldType.esriFieldTypeString
                    Dim s As String = Convert.ToString(v, inv)
                    Dim maxLen As Integer = If(f.Length > 0, f.Length, 255)
                    Return If(s.Length > maxLen, s.Substring(0, maxLen), s)
                Case esriFieldType.esriFieldTypeGeometry, esriFieldType.esriFieldTypeBlob
                    Return v
                Case Else
                    If TypeOf v Is String AndAlso DirectCast(v, String).Trim() = "" Then Return If(Store.IsShapefile, BlankValue(f.Type), DBNull.Value)
                    If f.Type = esriFieldType.esriFieldTypeDate Then Return Convert.ToDateTime(v, inv)
                    If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                        Dim ct = ColumnType(f.Type)
                        If ct Is GetType(Integer) OrElse ct Is GetType(Short) Then v = Math.Round(Convert.ToDouble(v), MidpointRounding.AwayFromZero)
                    End If
                    Return Convert.ChangeType(v, ColumnType(f.Type), inv)
            End Select
        End Function

        Public Function GetDataRow(oid As Integer) As DataRow
            If OidIndex < 0 Then Return Nothing
            Return _data.Rows.Find(oid)
        End Function

        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Dim oid As Integer = _nextOid
            _nextOid += 1
            Return New FileRow(Me, oid)
        End Function

        ''' <summary>Writes a row's values (a new row is added); the shape is projected into the class's spatial reference.</summary>
        Public Sub StoreRow(row As FileRow, inCursor As Boolean)
            Dim r As DataRow = If(OidIndex >= 0, GetDataRow(row.OID), Nothing)
            Dim isNew As Boolean = r Is Nothing
            If isNew Then r = _data.NewRow()
            For i As Integer = 0 To _fields.FieldCount - 1
                Dim f = _fields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID Then
                    r(i) = row.OID
                ElseIf f.Type = esriFieldType.esriFieldTypeGeometry Then
                    Dim g As IGeometry = row.ShapeIfSet
                    If g Is Nothing Then
                        r(i) = If(row.ShapeWasSet, DBNull.Value, r(i))
                    Else
                        Dim n As NG.Geometry = GeometryBase.ToNts(g)
                        Dim mt = SpatialReferenceBase.GetTransform(g.SpatialReference, SpatialReference)
                        If mt IsNot Nothing Then n = GeometryBase.ProjectNts(n, mt) Else n = n.Copy()
                        r(i) = n
                    End If
                ElseIf f.Editable OrElse isNew Then
                    r(i) = Coerce(f, row.RawValue(i))
                End If
            Next
            UpdateShapeMeasures(r)
            If isNew Then _data.Rows.Add(r)
            MarkChanged(Not inCursor)
        End Sub

        ''' <summary>Shape_Length and Shape_Area of file geodatabase classes follow the shape.</summary>
        Private Sub UpdateShapeMeasures(r As DataRow)
            If Store.IsShapefile OrElse ShapeIndex < 0 Then Return
            Dim g = TryCast(r(ShapeIndex), NG.Geometry)
            Dim li As Integer = FindField("Shape_Length"), ai As Integer = FindField("Shape_Area")
            If li >= 0 AndAlso Not _fields.Field(li).Editable Then r(li) = If(g Is Nothing, CObj(DBNull.Value), g.Length)
            If ai >= 0 AndAlso Not _fields.Field(ai).Editable Then r(ai) = If(g Is Nothing, CObj(DBNull.Value), g.Area)
        End Sub

        Public Sub DeleteRow(oid As Integer, inCursor As Boolean)
            Dim r = GetDataRow(oid)
            If r Is Nothing Then Return
            _data.Rows.Remove(r)
            MarkChanged(Not inCursor)
        End Sub

        Friend Sub CursorOpened()
            _openUpdateCursors += 1
        End Sub

        Friend Sub CursorClosed()
            _openUpdateCursors = Math.Max(0, _openUpdateCursors - 1)
            If Not _deferWrites Then Flush()
        End Sub

        Private Sub MarkChanged(writeNow As Boolean)
            _dirty = True
            If writeNow AndAlso Not _deferWrites Then Flush()
        End Sub

        ''' <summary>When True, changes stay in memory until Flush (or until DeferWrites is set back to False).</summary>
        Public Property DeferWrites As Boolean
            Get
                Return _deferWrites
            End Get
            Set(value As Boolean)
                _deferWrites = value
                If Not value Then Flush()
            End Set
        End Property

        ''' <summary>Writes unwritten changes to the file.</summary>
        Public Sub Flush()
            If Not _dirty OrElse _deleted Then Return
            Store.Save(Me)
            _dirty = False
            _stamp = Store.Stamp()
        End Sub
#End Region

#Region "Queries"
        ''' <summary>
        ''' The OIDs (in row order) matching the filter's where clause, the extra where clause and the
        ''' spatial filter, among oids when given. Where clauses are SQL over the fields (any case,
        ''' names optionally in double quotes); a bad clause or a missing field throws.
        ''' </summary>
        Public Function QueryOids(filter As IQueryFilter, Optional extraWhere As String = Nothing, Optional oids As IEnumerable(Of Integer) = Nothing) As List(Of Integer)
            Return QueryRows(filter, extraWhere, oids).Select(Function(r) RowOid(r)).ToList()
        End Function

        Private Function RowOid(r As DataRow) As Integer
            Return If(OidIndex >= 0, CInt(r(OidIndex)), _data.Rows.IndexOf(r))
        End Function

        Public Function QueryRows(filter As IQueryFilter, extraWhere As String, oids As IEnumerable(Of Integer)) As List(Of DataRow)
            Dim clauses As New List(Of String)
            If filter IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(filter.WhereClause) Then clauses.Add(filter.WhereClause)
            If Not String.IsNullOrWhiteSpace(extraWhere) Then clauses.Add(extraWhere)
            Dim rows As IEnumerable(Of DataRow)
            If clauses.Count = 0 Then
                rows = _data.Rows.Cast(Of DataRow)()
            Else
                Dim expr As String
                Dim matched As HashSet(Of DataRow)
                Try
                    ' Each where clause is run as a DataTable filter expression after
                    ' double-quoted names and LIKE terms are rewritten. Any other SQL function
                    ' outside DataTable expression syntax, such as UPPER or LOWER, therefore
                    ' throws the ArgumentException below. ArcGIS file data sources accept those
                    ' functions.
                    expr = String.Join(" AND ", clauses.Select(Function(c) "(" & WhereClauses.ToRowFilter(c, AddressOf LikeTerm) & ")"))
                    matched = New HashSet(Of DataRow)(_data.Select(expr))
                Catch ex As Exception
                    Throw New ArgumentException("An invalid SQL statement was used: " & String.Join(" AND ", clauses) & " (" & ex.Message & ")", ex)
                End Try
                rows = _data.Rows.Cast(Of DataRow)().Where(Function(r) matched.Contains(r))
            End If
            If oids IsNot Nothing Then
                Dim wanted As New HashSet(Of Integer)(oids)
                rows = rows.Where(Function(r) wanted.Contains(RowOid(r)))
            End If
            Dim sf = TryCast(filter, ISpatialFilter)
            If sf IsNot Nothing AndAlso sf.Geometry IsNot Nothing AndAlso ShapeIndex >= 0 Then
                Dim test = SpatialTest(sf)
                Dim si As Integer = ShapeIndex
                rows = rows.Where(Function(r) TypeOf r(si) Is NG.Geometry AndAlso test(DirectCast(r(si), NG.Geometry)))
            End If
            Return rows.ToList()
        End Function

        ''' <summary>A LIKE term as "[OID] IN (…)" of the rows whose text matches (% any run, _ one character); nulls never match.</summary>
        Private Function LikeTerm(fieldName As String, pattern As String, negated As Boolean) As String
            Dim idx As Integer = FindField(fieldName)
            If idx < 0 Then Throw New ArgumentException("Cannot find column [" & fieldName & "].")
            Dim rx As New Text.RegularExpressions.Regex(WhereClauses.LikeToRegex(pattern), Text.RegularExpressions.RegexOptions.Singleline)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim ids = _data.Rows.Cast(Of DataRow)().Where(Function(r) Not TypeOf r(idx) Is DBNull AndAlso (rx.IsMatch(Convert.ToString(r(idx), inv)) Xor negated)).Select(Function(r) RowOid(r).ToString(inv)).ToList()
            If ids.Count = 0 Then Return "(1 = 0)"
            Return "([" & OIDFieldName & "] IN (" & String.Join(",", ids) & "))"
        End Function

        Private Function SpatialTest(sf As ISpatialFilter) As Func(Of NG.Geometry, Boolean)
            Dim q As NG.Geometry = GeometryBase.ToNts(sf.Geometry)
            Dim mt = SpatialReferenceBase.GetTransform(sf.Geometry.SpatialReference, SpatialReference)
            If mt IsNot Nothing Then q = GeometryBase.ProjectNts(q, mt)
            If q Is Nothing OrElse q.IsEmpty Then Return Function(g) False
            Dim env As NG.Envelope = q.EnvelopeInternal
            Dim p = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(q)
            Select Case sf.SpatialRel
                Case esriSpatialRelEnum.esriSpatialRelEnvelopeIntersects : Return Function(g) Not g.IsEmpty AndAlso env.Intersects(g.EnvelopeInternal)
                Case esriSpatialRelEnum.esriSpatialRelContains : Return Function(g) Not g.IsEmpty AndAlso p.Contains(g)
                ' Only esriSpatialRelEnvelopeIntersects and esriSpatialRelContains are told apart.
                ' Every other relation, such as Within, Touches, Crosses or Overlaps, is tested
                ' here as a plain intersection, so it can return more features than ArcObjects
                ' would. An empty stored shape never matches, whatever the relation.
                Case Else : Return Function(g) Not g.IsEmpty AndAlso p.Intersects(g)
            End Select
        End Function

        ''' <summary>A cursor (ICursor and IFeatureCursor) over the matching rows; forUpdate makes it an update cursor.</summary>
        Public Function SearchEx(filter As IQueryFilter, Optional extraWhere As String = Nothing, Optional oids As IEnumerable(Of Integer) = Nothing, Optional forUpdate As Boolean = False) As FileCursor
            Return New FileCursor(Me, QueryRows(filter, extraWhere, oids), forUpdate)
        End Function

        Public Function RowCountEx(filter As IQueryFilter, Optional extraWhere As String = Nothing, Optional oids As IEnumerable(Of Integer) = Nothing) As Integer
            Return QueryRows(filter, extraWhere, oids).Count
        End Function

        Public Function SelectEx(filter As IQueryFilter, Optional extraWhere As String = Nothing, Optional oids As IEnumerable(Of Integer) = Nothing) As SelectionSet
            Return New SelectionSet(Me, QueryOids(filter, extraWhere, oids))
        End Function

        Public Function Search(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            ' The recycling argument is ignored: each NextFeature builds a new FileRow holding its
            ' own copy of the values. In ArcObjects, a recycling cursor hands back the same row
            ' object each time. The same holds for Update, ITable.Search and ITable.Update below.
            Return SearchEx(filter)
        End Function

        Public Function Update(filter As IQueryFilter, recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Update
            Return SearchEx(filter, Nothing, Nothing, True)
        End Function

        Private Function TableSearch(filter As IQueryFilter, recycling As Boolean) As ICursor Implements ITable.Search
            Return SearchEx(filter)
        End Function

        Private Function TableUpdate(filter As IQueryFilter, recycling As Boolean) As ICursor Implements ITable.Update
            Return SearchEx(filter, Nothing, Nothing, True)
        End Function

        Public Function FeatureCount(filter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Return RowCountEx(filter)
        End Function

        Public Function RowCount(filter As IQueryFilter) As Integer Implements ITable.RowCount
            Return RowCountEx(filter)
        End Function

        Public Function [Select](filter As IQueryFilter, selType As esriSelectionType, selOption As esriSelectionOption, selectionContainer As IWorkspace) As ISelectionSet Implements ITable.Select
            ' selType and selectionContainer are ignored, and the only option that is honoured is
            ' esriSelectionOptionEmpty. With esriSelectionOptionOnlyOne, every matching OID is
            ' still selected here, whereas ArcObjects keeps at most one row.
            If selOption = esriSelectionOption.esriSelectionOptionEmpty Then Return New SelectionSet(Me, Nothing)
            Return New SelectionSet(Me, QueryOids(filter))
        End Function

        Public ReadOnly Property FeatureDataset As IFeatureDataset Implements IFeatureClass.FeatureDataset
            Get
                ' This property always gives Nothing, even for a class inside a geodatabase.
                ' ArcObjects returns the containing feature dataset when the class sits in one.
                Return Nothing
            End Get
        End Property
#End Region

#Region "Dataset"
        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return If(ShapeIndex >= 0, esriDatasetType.esriDTFeatureClass, esriDatasetType.esriDTTable)
            End Get
        End Property

        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return Not _deleted
        End Function

        ''' <summary>Deletes the files and drops the class from the cache.</summary>
        Public Sub Delete() Implements IDataset.Delete
            Store.DeleteFiles()
            _deleted = True
            _dirty = False
            SyncLock _open
                Dim fc As FileFeatureClass = Nothing
                If _open.TryGetValue(Store.MainFile, fc) AndAlso fc Is Me Then _open.Remove(Store.MainFile)
            End SyncLock
        End Sub

        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim env As New NG.Envelope()
                Dim si As Integer = ShapeIndex
                If si >= 0 Then
                    For Each r As DataRow In _data.Rows
                        Dim g = TryCast(r(si), NG.Geometry)
                        If g IsNot Nothing AndAlso Not g.IsEmpty Then env.ExpandToInclude(g.EnvelopeInternal)
                    Next
                End If
                Dim e As New Envelope()
                If Not env.IsNull Then e.PutCoords(env.MinX, env.MinY, env.MaxX, env.MaxY)
                e.SpatialReference = SpatialReference
                Return e
            End Get
        End Property
#End Region

        Public Overrides Function ToString() As String
            Return Store.MainFile
        End Function
    End Class

    ''' <summary>
    ''' A row or feature: a copy of the row's values. Value(i) gives DBNull.Value for nulls and the
    ''' shape (an IGeometry) at the shape field; Store writes the values back.
    ''' </summary>
    Public Class FileRow
        Implements IFeature

        Private ReadOnly _fc As FileFeatureClass
        Private ReadOnly _values As Object()
        Private ReadOnly _cursor As FileCursor
        Private _shape As IGeometry
        Private _shapeSet As Boolean
        Private _deleted As Boolean

        Public Sub New(fc As FileFeatureClass, r As DataRow, cursor As FileCursor)
            _fc = fc
            _values = r.ItemArray
            _cursor = cursor
            OID = If(fc.OidIndex >= 0, CInt(r(fc.OidIndex)), -1)
        End Sub

        ''' <summary>A new feature (CreateFeature): nulls (or shapefile blanks) until set; added by Store.</summary>
        Public Sub New(fc As FileFeatureClass, oid As Integer)
            _fc = fc
            ReDim _values(fc.Fields.FieldCount - 1)
            For i As Integer = 0 To _values.Length - 1
                _values(i) = fc.Coerce(fc.Fields.Field(i), Nothing)
            Next
            Me.OID = oid
            If fc.OidIndex >= 0 Then _values(fc.OidIndex) = oid
        End Sub

        Public ReadOnly Property OID As Integer Implements IRow.OID

        Public ReadOnly Property Fields As IFields Implements IRow.Fields
            Get
                Return _fc.Fields
            End Get
        End Property

        Public Property Value(index As Integer) As Object Implements IRow.Value
            Get
                If index = _fc.ShapeIndex Then Return If(CObj(Shape), DBNull.Value)
                Dim v As Object = _values(index)
                Return If(v Is Nothing, DBNull.Value, v)
            End Get
            Set(value As Object)
                If index = _fc.ShapeIndex Then
                    Shape = If(TypeOf value Is DBNull, Nothing, DirectCast(value, IGeometry))
                Else
                    _values(index) = _fc.Coerce(_fc.Fields.Field(index), value)
                End If
            End Set
        End Property

        Friend ReadOnly Property RawValue(index As Integer) As Object
            Get
                Return _values(index)
            End Get
        End Property

        Public Property Shape As IGeometry Implements IFeature.Shape
            Get
                If _shape Is Nothing AndAlso Not _shapeSet AndAlso _fc.ShapeIndex >= 0 Then
                    Dim g = TryCast(_values(_fc.ShapeIndex), NG.Geometry)
                    If g IsNot Nothing Then _shape = GeometryBase.FromNts(g.Copy(), _fc.SpatialReference)
                End If
                Return _shape
            End Get
            Set(value As IGeometry)
                _shape = value
                _shapeSet = True
            End Set
        End Property

        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                Dim s = TryCast(Shape, GeometryBase)
                ' A shape that is not a GeometryBase gives Nothing here instead of a copy.
                ' ArcObjects returns a copy of whatever shape the feature holds.
                Return If(s Is Nothing, Nothing, s.Clone())
            End Get
        End Property

        Friend ReadOnly Property ShapeIfSet As IGeometry
            Get
                Return _shape
            End Get
        End Property

        Friend ReadOnly Property ShapeWasSet As Boolean
            Get
                Return _shapeSet
            End Get
        End Property

        Public Sub Store() Implements IRow.Store
            If _deleted Then Throw New InvalidOperationException("The row has been deleted")
            _fc.StoreRow(Me, _cursor IsNot Nothing AndAlso _cursor.IsOpenForUpdate)
        End Sub

        Public Sub Delete() Implements IRow.Delete
            _deleted = True
            _fc.DeleteRow(OID, _cursor IsNot Nothing AndAlso _cursor.IsOpenForUpdate)
        End Sub
    End Class

    ''' <summary>
    ''' A cursor over a snapshot of matching rows (rows deleted meanwhile are skipped). Every cursor is
    ''' both an ICursor and an IFeatureCursor; an update cursor writes its changes when it reaches the end.
    ''' </summary>
    Public Class FileCursor
        Implements ICursor, IFeatureCursor

        Private ReadOnly _fc As FileFeatureClass
        Private ReadOnly _rows As List(Of DataRow)
        Private _pos As Integer = -1
        Private _current As FileRow
        Private _open As Boolean

        Public Sub New(fc As FileFeatureClass, rows As List(Of DataRow), forUpdate As Boolean)
            _fc = fc
            _rows = rows
            If forUpdate Then
                _open = True
                fc.CursorOpened()
            End If
        End Sub

        Friend ReadOnly Property IsOpenForUpdate As Boolean
            Get
                Return _open
            End Get
        End Property

        Public Function NextRow() As IRow Implements ICursor.NextRow
            ' Rows of a plain table come back as FileRow, which implements IFeature, so a cast to
            ' IFeature succeeds here. A row from an ArcObjects table without a shape field is only
            ' an IRow.
            Return NextFeature()
        End Function

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Do
                _pos += 1
                If _pos >= _rows.Count Then
                    _current = Nothing
                    Close()
                    Return Nothing
                End If
                Dim r = _rows(_pos)
                If r.RowState <> DataRowState.Detached AndAlso r.RowState <> DataRowState.Deleted Then
                    _current = New FileRow(_fc, r, Me)
                    Return _current
                End If
            Loop
        End Function

        Public Sub UpdateFeature(feature As IFeature) Implements IFeatureCursor.UpdateFeature
            feature.Store()
        End Sub

        Public Sub DeleteFeature() Implements IFeatureCursor.DeleteFeature
            If _current Is Nothing Then Throw New InvalidOperationException("No current feature to delete")
            _current.Delete()
        End Sub

        ''' <summary>Ends an update cursor early: pending changes are written.</summary>
        Public Sub Close()
            If _open Then
                _open = False
                _fc.CursorClosed()
            End If
        End Sub
    End Class

    ''' <summary>Translation of ArcGIS SQL where clauses to DataTable filter expressions.</summary>
    Public NotInheritable Class WhereClauses
        Private Sub New()
        End Sub

        ''' <summary>
        ''' "Name" (double-quoted field names) becomes [Name]; each "field [NOT] LIKE 'pattern'" is replaced
        ''' by what likeTerm(field, pattern, negated) gives (DataTable filters allow wildcards only at the ends).
        ''' </summary>
        Public Shared Function ToRowFilter(where As String, likeTerm As Func(Of String, String, Boolean, String)) As String
            Dim expr As String = QuoteNames(where)
            Dim masked As New Text.StringBuilder(expr)
            Dim inQuote As Boolean = False
            For k As Integer = 0 To expr.Length - 1
                If expr(k) = "'"c Then
                    inQuote = Not inQuote
                ElseIf inQuote Then
                    masked(k) = "x"c
                End If
            Next
            Dim rx As New Text.RegularExpressions.Regex("(\[[^\]]+\]|\b[A-Za-z_][A-Za-z0-9_]*)\s+(NOT\s+)?LIKE\s+'", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim ms = rx.Matches(masked.ToString()).Cast(Of Text.RegularExpressions.Match)().ToList()
            For mi As Integer = ms.Count - 1 To 0 Step -1
                Dim m = ms(mi)
                Dim j As Integer = m.Index + m.Length
                Dim sb As New Text.StringBuilder()
                While j < expr.Length
                    If expr(j) = "'"c Then
                        If j + 1 < expr.Length AndAlso expr(j + 1) = "'"c Then
                            sb.Append("'"c) : j += 2 : Continue While
                        End If
                        Exit While
                    End If
                    sb.Append(expr(j)) : j += 1
                End While
                If j >= expr.Length Then Throw New ArgumentException("Unterminated string in " & where)
                Dim field As String = m.Groups(1).Value.Trim("["c, "]"c)
                expr = expr.Substring(0, m.Index) & likeTerm(field, sb.ToString(), m.Groups(2).Success) & expr.Substring(j + 1)
            Next
            Return expr
        End Function

        Public Shared Function LikeToRegex(pattern As String) As String
            Dim sb As New Text.StringBuilder("^")
            For Each ch As Char In pattern
                Select Case ch
                    Case "%"c : sb.Append(".*")
                    Case "_"c : sb.Append(".")
                    Case Else : sb.Append(Text.RegularExpressions.Regex.Escape(ch.ToString()))
                End Select
            Next
            Return sb.Append("$").ToString()
        End Function

        Private Shared Function QuoteNames(where As String) As String
            Dim sb As New Text.StringBuilder()
            Dim i As Integer = 0
            While i < where.Length
                Dim c As Char = where(i)
                If c = "'"c Then
                    Dim j As Integer = i + 1
                    While j < where.Length
                        If where(j) = "'"c Then
                            If j + 1 < where.Length AndAlso where(j + 1) = "'"c Then j += 2 : Continue While
                            Exit While
                        End If
                        j += 1
                    End While
                    sb.Append(where, i, Math.Min(j, where.Length - 1) - i + 1)
                    i = j + 1
                ElseIf c = """"c Then
                    Dim j As Integer = where.IndexOf(""""c, i + 1)
                    If j < 0 Then Throw New ArgumentException("An invalid SQL statement was used: unbalanced double quote in " & where)
                    sb.Append("[").Append(where.Substring(i + 1, j - i - 1).Replace("]", "\]")).Append("]")
                    i = j + 1
                Else
                    sb.Append(c)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function
    End Class

End Namespace
