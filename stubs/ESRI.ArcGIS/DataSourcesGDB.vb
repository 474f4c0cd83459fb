' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesGDB) written for this project: file geodatabase workspaces.
'
' File geodatabase format of this stand-in: a folder named *.gdb holds one XML file per feature class,
' <name>.features.xml (UTF-8):
'   <FeatureClass Name="x" AliasName="x" ShapeType="esriGeometryPolygon" NextOID="4">
'     <SpatialReference>WKT (as in a .prj), empty when unknown</SpatialReference>
'     <Fields>
'       <Field Name="OBJECTID" AliasName="OBJECTID" Type="esriFieldTypeOID" Length="4" Precision="0" Scale="0" IsNullable="false" Editable="false" />
'       <Field Name="Shape" ... Type="esriFieldTypeGeometry" />  … one per field, in order, with full names and aliases
'     </Fields>
'     <Rows>
'       <Row><V>1</V><V>MULTIPOLYGON (((…)))</V><V null="true" /><V>text</V>…</Row>  one V per field, in field order
'     </Rows>
'   </FeatureClass>
' Values are written with the invariant culture (numbers round-trip, dates ISO 8601), shapes as WKT.
' Polygon classes carry Shape_Length and Shape_Area (read-only, kept up to date from the shape).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Xml
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.DataSourcesGDB

    ''' <summary>A workspace is an existing folder whose name ends in ".gdb".</summary>
    Public Class FileGDBWorkspaceFactory
        Implements IWorkspaceFactory
        Public Function IsWorkspace(fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            If String.IsNullOrEmpty(fileName) Then Return False
            Dim p As String = fileName.Replace("\"c, IO.Path.DirectorySeparatorChar).TrimEnd(IO.Path.DirectorySeparatorChar)
            Return p.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) AndAlso IO.Directory.Exists(p)
        End Function
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not IsWorkspace(fileName) Then Throw New IO.DirectoryNotFoundException("Not a file geodatabase: " & fileName)
            Return New FileGDBWorkspace(fileName)
        End Function
        Public Function Open(connectionProperties As IPropertySet, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Return OpenFromFile(CStr(connectionProperties.GetProperty("DATABASE")), hWnd)
        End Function
        ''' <summary>Creates the empty geodatabase folder parentDirectory\name (name ends in ".gdb").</summary>
        Public Function Create(parentDirectory As String, name As String, connectionProperties As IPropertySet, hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            If Not name.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then name &= ".gdb"
            Dim path As String = IO.Path.Combine(parentDirectory.Replace("\"c, IO.Path.DirectorySeparatorChar), name)
            If IO.Directory.Exists(path) Then Throw New IO.IOException("The geodatabase already exists: " & path)
            IO.Directory.CreateDirectory(path)
            Return New WorkspaceName(path)
        End Function
    End Class

    Public Class FileGDBWorkspaceFactoryClass
        Inherits FileGDBWorkspaceFactory
    End Class

    ''' <summary>Personal geodatabases (.mdb) are not supported by this stand-in.</summary>
    Public Class AccessWorkspaceFactory
        Implements IWorkspaceFactory
        Public Function IsWorkspace(fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            ' Even IsWorkspace throws NotImplementedException in this stub, so just probing a path
            ' with this factory fails; ArcObjects' AccessWorkspaceFactory instead answers True or
            ' False from IsWorkspace.
            Throw New NotImplementedException("AccessWorkspaceFactory.IsWorkspace")
        End Function
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Throw New NotImplementedException("AccessWorkspaceFactory.OpenFromFile")
        End Function
        Public Function Open(connectionProperties As IPropertySet, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Throw New NotImplementedException("AccessWorkspaceFactory.Open")
        End Function
        Public Function Create(parentDirectory As String, name As String, connectionProperties As IPropertySet, hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Throw New NotImplementedException("AccessWorkspaceFactory.Create")
        End Function
    End Class

    Public Class AccessWorkspaceFactoryClass
        Inherits AccessWorkspaceFactory
    End Class

    ''' <summary>A file geodatabase folder; the OID field is OBJECTID (from 1, never reused).</summary>
    Public Class FileGDBWorkspace
        Inherits FileWorkspace

        Public Const Extension As String = ".features.xml"

        Public Sub New(path As String)
            MyBase.New(path)
        End Sub

        Public Overrides Function OpenFeatureClass(name As String) As IFeatureClass
            Dim file As String = FindFile(name.Trim() & Extension)
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("Feature class not found: " & name & " in " & PathName)
            Return FgdbStore.Load(Me, file)
        End Function

        Public Overrides Function OpenTable(name As String) As ITable
            Return DirectCast(OpenFeatureClass(name), ITable)
        End Function

        ''' <summary>
        ''' Creates a class: OBJECTID, the shape field (type and spatial reference from its GeometryDef),
        ''' the attributes with full names and aliases, then Shape_Length/Shape_Area for lines/polygons.
        ''' </summary>
        Public Overrides Function CreateFeatureClass(name As String, fields As IFields, clsid As UID, extClsid As UID, featureType As esriFeatureType, shapeFieldName As String, configKeyword As String) As IFeatureClass
            name = name.Trim()
            If name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 4)
            Dim file As String = FindFile(name & Extension)
            If IO.File.Exists(file) Then Throw New IO.IOException("The feature class already exists: " & name)
            Dim geomField As IField = GeometryField(fields)
            Dim shapeType As esriGeometryType = esriGeometryType.esriGeometryNull
            Dim sr As ISpatialReference = Nothing
            If geomField IsNot Nothing Then
                shapeType = If(geomField.GeometryDef Is Nothing, esriGeometryType.esriGeometryPolygon, geomField.GeometryDef.GeometryType)
                If geomField.GeometryDef IsNot Nothing Then sr = geomField.GeometryDef.SpatialReference
            End If
            Dim fc As New FileFeatureClass(New FgdbStore(file), Me, name, shapeType, sr, 1)
            Dim oidName As String = "OBJECTID"
            If fields IsNot Nothing Then
                For i As Integer = 0 To fields.FieldCount - 1
                    If fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then oidName = fields.Field(i).Name
                Next
            End If
            fc.AddFieldDefinition(New Field With {.Name = oidName, .Type = esriFieldType.esriFieldTypeOID, .Length = 4, .IsNullable = False, .Editable = False})
            If geomField IsNot Nothing Then
                fc.AddFieldDefinition(New Field With {.Name = If(String.IsNullOrEmpty(shapeFieldName), geomField.Name, shapeFieldName), .AliasName = geomField.AliasName,
                                      .Type = esriFieldType.esriFieldTypeGeometry, .GeometryDef = New GeometryDef With {.GeometryType = shapeType, .SpatialReference = fc.SpatialReference}})
            End If
            Dim measures As New List(Of String)
            If shapeType = esriGeometryType.esriGeometryPolygon OrElse shapeType = esriGeometryType.esriGeometryPolyline Then measures.Add("Shape_Length")
            If shapeType = esriGeometryType.esriGeometryPolygon Then measures.Add("Shape_Area")
            If fields IsNot Nothing Then
                For i As Integer = 0 To fields.FieldCount - 1
                    Dim f = fields.Field(i)
                    If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                    If measures.Contains(f.Name, StringComparer.OrdinalIgnoreCase) Then Continue For
                    Dim c As Field = Field.CopyOf(f)
                    c.Editable = True
                    fc.AddFieldDefinition(c)
                Next
            End If
            For Each m In measures
                fc.AddFieldDefinition(New Field With {.Name = m, .Type = esriFieldType.esriFieldTypeDouble, .Editable = False})
            Next
            fc.Store.Save(fc)
            fc.Register()
            Return fc
        End Function
    End Class

    ''' <summary>One feature class of a file geodatabase, stored as &lt;name&gt;.features.xml (format at the top of this file).</summary>
    Public Class FgdbStore
        Inherits FeatureClassStore

        Private ReadOnly _file As String

        Public Sub New(file As String)
            _file = IO.Path.GetFullPath(file)
        End Sub

        Public Overrides ReadOnly Property MainFile As String
            Get
                Return _file
            End Get
        End Property

        Public Overrides ReadOnly Property DataSourceType As String
            Get
                Return "File Geodatabase Feature Class"
            End Get
        End Property

        Public Overrides ReadOnly Property IsShapefile As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function Stamp() As String
            Return If(IO.File.Exists(_file), IO.File.GetLastWriteTimeUtc(_file).Ticks & ":" & New IO.FileInfo(_file).Length, "-")
        End Function

        Public Overrides Sub DeleteFiles()
            If IO.File.Exists(_file) Then IO.File.Delete(_file)
        End Sub

        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Public Shared Function Load(ws As FileGDBWorkspace, file As String) As FileFeatureClass
            Dim store As New FgdbStore(file)
            Dim cached = FileFeatureClass.FromCache(store.MainFile, store.Stamp())
            If cached IsNot Nothing Then Return cached
            Dim root As XElement = XDocument.Load(store.MainFile).Root
            Dim shapeType = DirectCast([Enum].Parse(GetType(esriGeometryType), root.@ShapeType), esriGeometryType)
            Dim sr As ISpatialReference = SpatialReferenceBase.FromWkt(CStr(root.Element("SpatialReference")))
            Dim fc As New FileFeatureClass(store, ws, root.@Name, shapeType, sr, CInt(root.@NextOID))
            fc.AliasName = root.@AliasName
            For Each fe In root.Element("Fields").Elements("Field")
                Dim f As New Field With {.Name = fe.@Name, .AliasName = fe.@AliasName,
                    .Type = DirectCast([Enum].Parse(GetType(esriFieldType), fe.@Type), esriFieldType),
                    .Length = CInt(fe.@Length), .Precision = CInt(fe.@Precision), .Scale = CInt(fe.@Scale),
                    .IsNullable = XmlConvert.ToBoolean(fe.@IsNullable), .Editable = XmlConvert.ToBoolean(fe.@Editable)}
                If f.Type = esriFieldType.esriFieldTypeGeometry Then f.GeometryDef = New GeometryDef With {.GeometryType = shapeType, .SpatialReference = fc.SpatialReference}
                fc.AddFieldDefinition(f)
            Next
            Dim reader As New NetTopologySuite.IO.WKTReader(New NetTopologySuite.NtsGeometryServices())
            For Each re In root.Element("Rows").Elements("Row")
                Dim vs = re.Elements("V").ToList()
                Dim values(fc.Fields.FieldCount - 1) As Object
                For i As Integer = 0 To Math.Min(vs.Count, values.Length) - 1
                    If vs(i).@null = "true" Then Continue For
                    Dim t = fc.Fields.Field(i).Type
                    Dim s As String = vs(i).Value
                    Select Case t
                        Case esriFieldType.esriFieldTypeGeometry : values(i) = reader.Read(s)
                        Case esriFieldType.esriFieldTypeString : values(i) = s
                        Case esriFieldType.esriFieldTypeDate : values(i) = Date.Parse(s, Inv, Globalization.DateTimeStyles.RoundtripKind)
                        Case esriFieldType.esriFieldTypeBlob : values(i) = Convert.FromBase64String(s)
                        Case Else : values(i) = Convert.ChangeType(Double.Parse(s, Inv), FileFeatureClass.ColumnType(t), Inv)
                    End Select
                Next
                fc.AddLoadedRow(values)
            Next
            fc.Register()
            Return fc
        End Function

        Public Overrides Sub Save(fc As FileFeatureClass)
            Dim writer As New NetTopologySuite.IO.WKTWriter()
            Dim tmp As String = _file & ".tmp"
            Using w = XmlWriter.Create(tmp, New XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)})
                w.WriteStartElement("FeatureClass")
                w.WriteAttributeString("Name", fc.Name)
                w.WriteAttributeString("AliasName", fc.AliasName)
                w.WriteAttributeString("ShapeType", fc.ShapeType.ToString())
                w.WriteAttributeString("NextOID", fc.NextOid.ToString(Inv))
                w.WriteElementString("SpatialReference", If(SpatialReferenceBase.ToWkt(fc.SpatialReference), ""))
                w.WriteStartElement("Fields")
                For i As Integer = 0 To fc.Fields.FieldCount - 1
                    Dim f = fc.Fields.Field(i)
                    w.WriteStartElement("Field")
                    w.WriteAttributeString("Name", f.Name)
                    w.WriteAttributeString("AliasName", f.AliasName)
                    w.WriteAttributeString("Type", f.Type.ToString())
                    w.WriteAttributeString("Length", f.Length.ToString(Inv))
                    w.WriteAttributeString("Precision", f.Precision.ToString(Inv))
                    w.WriteAttributeString("Scale", f.Scale.ToString(Inv))
                    w.WriteAttributeString("IsNullable", XmlConvert.ToString(f.IsNullable))
                    w.WriteAttributeString("Editable", XmlConvert.ToString(f.Editable))
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteStartElement("Rows")
                For Each r As DataRow In fc.Data.Rows
                    w.WriteStartElement("Row")
                    For i As Integer = 0 To fc.Fields.FieldCount - 1
                        Dim v As Object = r(i)
                        w.WriteStartElement("V")
                        If v Is Nothing OrElse TypeOf v Is DBNull Then
                            w.WriteAttributeString("null", "true")
                        ElseIf TypeOf v Is NG.Geometry Then
                            w.WriteString(writer.Write(DirectCast(v, NG.Geometry)))
                        ElseIf TypeOf v Is Date Then
                            w.WriteString(DirectCast(v, Date).ToString("o", Inv))
                        ElseIf TypeOf v Is Byte() Then
                            w.WriteString(Convert.ToBase64String(DirectCast(v, Byte())))
                        ElseIf TypeOf v Is Double Then
                            w.WriteString(DirectCast(v, Double).ToString("R", Inv))
                        ElseIf TypeOf v Is Single Then
                            w.WriteString(DirectCast(v, Single).ToString("R", Inv))
                        Else
                            w.WriteString(Convert.ToString(v, Inv))
                        End If
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
            If IO.File.Exists(_file) Then IO.File.Delete(_file)
            IO.File.Move(tmp, _file)
        End Sub
    End Class

End Namespace
