' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesFile) written for this project: shapefile workspaces over NetTopologySuite.IO.Esri.Shapefile.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>Any existing folder is a shapefile workspace; paths may end with a separator or not.</summary>
    Public Class ShapefileWorkspaceFactory
        Implements IWorkspaceFactory
        Public Function IsWorkspace(fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return Not String.IsNullOrEmpty(fileName) AndAlso IO.Directory.Exists(fileName.Replace("\"c, IO.Path.DirectorySeparatorChar))
        End Function
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            ' Failures here are thrown as .NET exceptions such as DirectoryNotFoundException,
            ' FileNotFoundException and IOException. ArcObjects reports its failures as
            ' COMException through interop, so callers that catch only that type will not catch
            ' these exceptions from this stub.
            If Not IsWorkspace(fileName) Then Throw New IO.DirectoryNotFoundException("Not a shapefile workspace: " & fileName)
            Return New ShapefileWorkspace(fileName)
        End Function
        Public Function Open(connectionProperties As IPropertySet, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Return OpenFromFile(CStr(connectionProperties.GetProperty("DATABASE")), hWnd)
        End Function
        Public Function Create(parentDirectory As String, name As String, connectionProperties As IPropertySet, hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Dim path As String = IO.Path.Combine(parentDirectory.Replace("\"c, IO.Path.DirectorySeparatorChar), name)
            IO.Directory.CreateDirectory(path)
            Return New WorkspaceName(path)
        End Function
    End Class

    Public Class ShapefileWorkspaceFactoryClass
        Inherits ShapefileWorkspaceFactory
    End Class

    ''' <summary>A folder of shapefiles. Class names may be given with or without ".shp"; a shapefile's OID field is FID (0-based record number).</summary>
    Public Class ShapefileWorkspace
        Inherits FileWorkspace

        Public Sub New(path As String)
            MyBase.New(path)
        End Sub

        Private Shared Function BaseName(name As String) As String
            name = name.Trim()
            If name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) OrElse name.EndsWith(".dbf", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 4)
            Return name
        End Function

        Public Overrides Function OpenFeatureClass(name As String) As IFeatureClass
            Dim shp As String = FindFile(BaseName(name) & ".shp")
            If Not IO.File.Exists(shp) Then Throw New IO.FileNotFoundException("Shapefile not found: " & shp)
            Return ShapefileStore.Load(Me, shp)
        End Function

        ''' <summary>A shapefile's table, or a lone dBASE table (name.dbf, e.g. a raster's name.vat.dbf).</summary>
        Public Overrides Function OpenTable(name As String) As ITable
            Dim shp As String = FindFile(BaseName(name) & ".shp")
            If IO.File.Exists(shp) Then Return ShapefileStore.Load(Me, shp)
            Dim dbf As String = FindFile(BaseName(name) & ".dbf")
            If Not IO.File.Exists(dbf) Then Throw New IO.FileNotFoundException("Table not found: " & dbf)
            Return ShapefileStore.Load(Me, dbf)
        End Function

        ''' <summary>
        ''' Creates x.shp: FID, the shape field (type and spatial reference from its GeometryDef), then the
        ''' attributes with names cut to 10 characters; a class without attributes gets an "Id" field.
        ''' Without a geometry field a lone dBASE table (x.dbf) is made.
        ''' </summary>
        Public Overrides Function CreateFeatureClass(name As String, fields As IFields, clsid As UID, extClsid As UID, featureType As esriFeatureType, shapeFieldName As String, configKeyword As String) As IFeatureClass
            ' The shape field is found by its type. shapeFieldName, clsid, extClsid, featureType
            ' and configKeyword are ignored, and the shape field is always named "Shape".
            ' ArcObjects instead uses shapeFieldName to say which field holds the geometry.
            Dim geomField As IField = GeometryField(fields)
            Dim path As String = FindFile(BaseName(name) & If(geomField Is Nothing, ".dbf", ".shp"))
            If IO.File.Exists(path) Then Throw New IO.IOException("The shapefile already exists: " & path)
            Dim store As New ShapefileStore(path)
            Dim shapeType As esriGeometryType = esriGeometryType.esriGeometryNull
            Dim sr As ISpatialReference = Nothing
            If geomField IsNot Nothing AndAlso geomField.GeometryDef IsNot Nothing Then
                shapeType = geomField.GeometryDef.GeometryType
                sr = geomField.GeometryDef.SpatialReference
            ElseIf geomField IsNot Nothing Then
                shapeType = esriGeometryType.esriGeometryPolygon
            End If
            Dim fc As New FileFeatureClass(store, Me, BaseName(IO.Path.GetFileName(path)), shapeType, sr, 0)
            fc.AddFieldDefinition(New Field With {.Name = "FID", .Type = esriFieldType.esriFieldTypeOID, .Length = 4, .IsNullable = False, .Editable = False})
            If geomField IsNot Nothing Then
                fc.AddFieldDefinition(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry, .IsNullable = True,
                                      .GeometryDef = New GeometryDef With {.GeometryType = shapeType, .SpatialReference = fc.SpatialReference}})
            End If
            Dim names As New List(Of String) From {"FID", "Shape"}
            Dim attributes As Integer = 0
            If fields IsNot Nothing Then
                For i As Integer = 0 To fields.FieldCount - 1
                    Dim f = fields.Field(i)
                    If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                    Dim c As Field = Field.CopyOf(f)
                    c.Name = FileFeatureClass.DbfName(f.Name, names)
                    c.AliasName = c.Name
                    c.Editable = True
                    names.Add(c.Name)
                    fc.AddFieldDefinition(c)
                    attributes += 1
                Next
            End If
            If attributes = 0 Then fc.AddFieldDefinition(New Field With {.Name = "Id", .Type = esriFieldType.esriFieldTypeInteger, .Length = 6})
            store.Save(fc)
            fc.Register()
            Return fc
        End Function
    End Class

    ''' <summary>
    ''' A shapefile (x.shp, .shx, .dbf, .prj) or a lone dBASE table. DBF types map to esri types:
    ''' C → String; N/F with decimals → Double; N without decimals → SmallInteger (up to 4 digits),
    ''' Integer (up to 10) or Double; D → Date; L → String. As in ArcGIS, blank numbers read as 0 and
    ''' blank text as "".
    ''' </summary>
    Public Class ShapefileStore
        Inherits FeatureClassStore

        Private ReadOnly _path As String

        Public Sub New(path As String)
            _path = IO.Path.GetFullPath(path)
        End Sub

        Public Overrides ReadOnly Property MainFile As String
            Get
                Return _path
            End Get
        End Property

        Public Overrides ReadOnly Property DataSourceType As String
            Get
                Return If(IsTable, "dBASE Table", "Shapefile Feature Class")
            End Get
        End Property

        Public Overrides ReadOnly Property IsShapefile As Boolean
            Get
                Return True
            End Get
        End Property

        Private ReadOnly Property IsTable As Boolean
            Get
                Return _path.EndsWith(".dbf", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Private Function Sibling(ext As String) As String
            Dim basePath As String = _path.Substring(0, _path.Length - 4)
            Dim p As String = basePath & ext
            If IO.File.Exists(p) Then Return p
            Dim dir As String = IO.Path.GetDirectoryName(basePath)
            If IO.Directory.Exists(dir) Then
                For Each f In IO.Directory.GetFiles(dir)
                    If String.Equals(f, p, StringComparison.OrdinalIgnoreCase) Then Return f
                Next
            End If
            Return p
        End Function

        Public Overrides Function Stamp() As String
            Return String.Join("|", {_path, Sibling(".dbf")}.Select(Function(f) If(IO.File.Exists(f), IO.File.GetLastWriteTimeUtc(f).Ticks & ":" & New IO.FileInfo(f).Length, "-")))
        End Function

        Public Overrides Sub DeleteFiles()
            For Each ext In {".shp", ".shx", ".dbf", ".prj", ".cpg", ".sbn", ".sbx", ".shp.xml"}
                Dim f As String = Sibling(ext)
                If IO.File.Exists(f) Then IO.File.Delete(f)
            Next
        End Sub

        ''' <summary>
        ''' Each open reads every record and its geometry into memory at once. The result is reused
        ''' while the stamp of the .shp/.dbf files stays unchanged. ArcObjects instead reads rows
        ''' lazily from the files through cursors.
        ''' </summary>
        Public Shared Function Load(ws As ShapefileWorkspace, path As String) As FileFeatureClass
            Dim store As New ShapefileStore(path)
            Dim cached = FileFeatureClass.FromCache(store.MainFile, store.Stamp())
            If cached IsNot Nothing Then Return cached
            Dim name As String = IO.Path.GetFileNameWithoutExtension(store.MainFile)
            Dim fc As FileFeatureClass
            If store.IsTable Then
                fc = New FileFeatureClass(store, ws, name, esriGeometryType.esriGeometryNull, Nothing, 0)
                fc.AddFieldDefinition(New Field With {.Name = "OID", .Type = esriFieldType.esriFieldTypeOID, .Length = 4, .IsNullable = False, .Editable = False})
                Using reader As New DbfReader(store.MainFile)
                    AddDbfFields(fc, reader.Fields)
                    Dim deleted As Boolean
                    While reader.Read(deleted)
                        If Not deleted Then fc.AddLoadedRow(RowValues(fc, reader.Fields, Nothing))
                    End While
                End Using
            Else
                Using reader = Shapefile.OpenRead(store.MainFile)
                    Dim shapeType As esriGeometryType = EsriType(reader.ShapeType)
                    Dim sr As ISpatialReference = SpatialReferenceBase.FromPrjFile(store.Sibling(".prj"))
                    fc = New FileFeatureClass(store, ws, name, shapeType, sr, 0)
                    fc.AddFieldDefinition(New Field With {.Name = "FID", .Type = esriFieldType.esriFieldTypeOID, .Length = 4, .IsNullable = False, .Editable = False})
                    fc.AddFieldDefinition(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry,
                                          .GeometryDef = New GeometryDef With {.GeometryType = shapeType, .SpatialReference = fc.SpatialReference}})
                    AddDbfFields(fc, reader.Fields)
                    Dim deleted As Boolean
                    While reader.Read(deleted)
                        If Not deleted Then fc.AddLoadedRow(RowValues(fc, reader.Fields, reader.Geometry))
                    End While
                End Using
            End If
            fc.Register()
            Return fc
        End Function

        Private Shared Sub AddDbfFields(fc As FileFeatureClass, dbfFields As IEnumerable(Of DbfField))
            For Each d In dbfFields
                Dim f As New Field With {.Name = d.Name, .Length = d.Length, .Precision = d.Length, .Scale = d.NumericScale}
                Select Case d.FieldType
                    Case DbfType.Character, DbfType.Logical : f.Type = esriFieldType.esriFieldTypeString : f.Precision = 0
                    Case DbfType.Date : f.Type = esriFieldType.esriFieldTypeDate
                    Case Else
                        If d.NumericScale > 0 OrElse d.Length > 10 Then
                            f.Type = esriFieldType.esriFieldTypeDouble
                        ElseIf d.Length <= 4 Then
                            f.Type = esriFieldType.esriFieldTypeSmallInteger
                        Else
                            f.Type = esriFieldType.esriFieldTypeInteger
                        End If
                End Select
                fc.AddFieldDefinition(f)
            Next
        End Sub

        Private Shared Function RowValues(fc As FileFeatureClass, dbfFields As IEnumerable(Of DbfField), geometry As NG.Geometry) As Object()
            Dim values(fc.Fields.FieldCount - 1) As Object
            Dim si As Integer = fc.ShapeIndex
            If si >= 0 AndAlso geometry IsNot Nothing AndAlso Not geometry.IsEmpty Then values(si) = geometry
            For Each d In dbfFields
                Dim i As Integer = fc.FindField(d.Name)
                Dim v As Object = d.Value
                If TypeOf v Is Boolean Then v = If(CBool(v), "T", "F")
                values(i) = v
            Next
            Return values
        End Function

        Private Shared Function EsriType(t As ShapeType) As esriGeometryType
            Select Case t
                Case ShapeType.Point, ShapeType.PointM, ShapeType.PointZM : Return esriGeometryType.esriGeometryPoint
                Case ShapeType.MultiPoint, ShapeType.MultiPointM, ShapeType.MultiPointZM : Return esriGeometryType.esriGeometryMultipoint
                Case ShapeType.PolyLine, ShapeType.PolyLineM, ShapeType.PolyLineZM : Return esriGeometryType.esriGeometryPolyline
                Case ShapeType.Polygon, ShapeType.PolygonM, ShapeType.PolygonZM : Return esriGeometryType.esriGeometryPolygon
                Case Else : Return esriGeometryType.esriGeometryNull
            End Select
        End Function

        Private Shared Function ShpType(t As esriGeometryType) As ShapeType
            Select Case t
                Case esriGeometryType.esriGeometryPoint : Return ShapeType.Point
                Case esriGeometryType.esriGeometryMultipoint : Return ShapeType.MultiPoint
                Case esriGeometryType.esriGeometryPolyline : Return ShapeType.PolyLine
                Case Else : Return ShapeType.Polygon
            End Select
        End Function

        Private Shared Function DbfFieldOf(f As IField) As DbfField
            Select Case f.Type
                Case esriFieldType.esriFieldTypeSmallInteger : Return New DbfNumericInt32Field(f.Name, 5)
                Case esriFieldType.esriFieldTypeInteger : Return New DbfNumericInt32Field(f.Name, 10)
                Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                    Return New DbfNumericDoubleField(f.Name, 19, If(f.Scale > 0, Math.Min(f.Scale, 11), 11))
                Case esriFieldType.esriFieldTypeDate : Return New DbfDateField(f.Name)
                Case Else : Return New DbfCharacterField(f.Name, If(f.Length > 0, Math.Min(f.Length, 254), 50))
            End Select
        End Function

        ''' <summary>Rewrites the files from the class's rows (a .prj from the spatial reference's WKT).</summary>
        Public Overrides Sub Save(fc As FileFeatureClass)
            Dim attrIdx As New List(Of Integer)
            Dim dbfFields As New List(Of DbfField)
            For i As Integer = 0 To fc.Fields.FieldCount - 1
                Dim f = fc.Fields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry OrElse f.Type = esriFieldType.esriFieldTypeBlob Then Continue For
                attrIdx.Add(i)
                dbfFields.Add(DbfFieldOf(f))
            Next
            Dim dir As String = IO.Path.GetDirectoryName(_path)
            If Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
            Dim enc As Text.Encoding = Text.Encoding.UTF8
            If IsTable Then
                Using w As New DbfWriter(_path, dbfFields, enc)
                    For Each r As DataRow In fc.Data.Rows
                        SetDbfValues(w.Fields, attrIdx, r)
                        w.Write()
                    Next
                End Using
                IO.File.WriteAllText(Sibling(".cpg"), "UTF-8")
                Return
            End If
            Dim options As New Shapefiles.Writers.ShapefileWriterOptions(ShpType(fc.ShapeType), dbfFields.ToArray()) With {.Encoding = enc}
            Dim wkt As String = SpatialReferenceBase.ToWkt(fc.SpatialReference)
            If wkt IsNot Nothing Then options.Projection = wkt
            Dim si As Integer = fc.ShapeIndex
            Using w = Shapefile.OpenWrite(_path, options)
                For Each r As DataRow In fc.Data.Rows
                    Dim g = TryCast(r(si), NG.Geometry)
                    w.Geometry = If(g Is Nothing OrElse g.IsEmpty, Nothing, ForWriter(g, fc.ShapeType))
                    SetDbfValues(w.Fields, attrIdx, r)
                    w.Write()
                Next
            End Using
            Dim prj As String = Sibling(".prj")
            If wkt Is Nothing AndAlso IO.File.Exists(prj) Then IO.File.Delete(prj)
        End Sub

        Private Shared Function ForWriter(g As NG.Geometry, t As esriGeometryType) As NG.Geometry
            Dim f = GeometryBase.Factory
            If t = esriGeometryType.esriGeometryPolygon AndAlso TypeOf g Is NG.Polygon Then Return f.CreateMultiPolygon({DirectCast(g, NG.Polygon)})
            If t = esriGeometryType.esriGeometryPolyline AndAlso TypeOf g Is NG.LineString Then Return f.CreateMultiLineString({DirectCast(g, NG.LineString)})
            If t = esriGeometryType.esriGeometryMultipoint AndAlso TypeOf g Is NG.Point Then Return f.CreateMultiPoint({DirectCast(g, NG.Point)})
            Return g
        End Function

        Private Shared Sub SetDbfValues(fields As DbfFieldCollection, attrIdx As List(Of Integer), r As DataRow)
            For k As Integer = 0 To attrIdx.Count - 1
                Dim v As Object = r(attrIdx(k))
                Dim d = fields(k)
                If TypeOf v Is DBNull Then
                    d.Value = Nothing
                ElseIf TypeOf d Is DbfNumericInt32Field Then
                    d.Value = Convert.ToInt32(v)
                ElseIf TypeOf d Is DbfNumericDoubleField Then
                    d.Value = Convert.ToDouble(v)
                ElseIf TypeOf d Is DbfDateField Then
                    d.Value = Convert.ToDateTime(v)
                Else
                    d.Value = Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
                End If
            Next
        End Sub
    End Class

End Namespace
