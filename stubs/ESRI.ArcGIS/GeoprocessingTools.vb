' Stand-in for ArcObjects (ESRI.ArcGIS.Geoprocessing: the toolbox tools GeoProcessor.Execute runs) written for this project.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Operation.Overlay
Imports NetTopologySuite.Operation.OverlayNG
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geoprocessing

    ''' <summary>A tool failure whose message is the reason given to the user.</summary>
    Friend Class GPToolException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>The rows of a feature input: a map layer (its definition expression and, when it has one, its selection), a feature class or a path.</summary>
    Friend Class FeatureInput
        Public Property FeatureClass As FileFeatureClass
        Public Property Rows As List(Of DataRow)
        Public Property Name As String

        Public ReadOnly Property SpatialReference As ISpatialReference
            Get
                Return FeatureClass.SpatialReference
            End Get
        End Property

        Public Function Shape(r As DataRow) As NG.Geometry
            Dim si As Integer = FeatureClass.ShapeIndex
            Return If(si < 0, Nothing, TryCast(r(si), NG.Geometry))
        End Function

        ''' <summary>The attribute fields (not the OID or shape; without the Shape_Length/Shape_Area a geodatabase class keeps itself unless withMeasures).</summary>
        Public Function AttributeFields(withMeasures As Boolean) As List(Of Integer)
            Dim result As New List(Of Integer)
            For i As Integer = 0 To FeatureClass.Fields.FieldCount - 1
                Dim f = FeatureClass.Fields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                If Not withMeasures AndAlso GPToolRun.IsMeasureField(FeatureClass, f) Then Continue For
                result.Add(i)
            Next
            Return result
        End Function
    End Class

    ''' <summary>A feature class being written by a tool; Targets gives, per requested field, its index in the class (-1 when the class computes it).</summary>
    Friend Class FeatureOutput
        Public Property FeatureClass As FileFeatureClass
        Public Property Targets As Integer()

        Public Sub Write(g As NG.Geometry, values As Object())
            Dim f As IFeature = FeatureClass.CreateFeature()
            If g IsNot Nothing AndAlso Not g.IsEmpty Then f.Shape = GeometryBase.FromNts(g, FeatureClass.SpatialReference)
            For k As Integer = 0 To Targets.Length - 1
                Dim v As Object = values(k)
                If Targets(k) >= 0 AndAlso v IsNot Nothing AndAlso Not TypeOf v Is DBNull Then f.Value(Targets(k)) = v
            Next
            f.Store()
        End Sub
    End Class

    ''' <summary>One run of a tool: its arguments (Nothing, "" and "#" stand for an omitted optional argument) and settings.</summary>
    Friend Class GPToolRun
        Private ReadOnly _args As List(Of Object)
        Private ReadOnly _overwrite As Boolean
        Private ReadOnly _addToMap As Boolean
        Private ReadOnly _cancel As ITrackCancel
        Private ReadOnly _message As Action(Of Integer, String)
        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Public Sub New(args As List(Of Object), overwrite As Boolean, addToMap As Boolean, cancel As ITrackCancel, message As Action(Of Integer, String))
            _args = args
            _overwrite = overwrite
            _addToMap = addToMap
            _cancel = cancel
            _message = message
        End Sub

        ''' <summary>Runs the named tool; the name is matched without case, with or without its toolbox suffix.</summary>
        Public Function Run(toolName As String) As Object
            Dim n As String = If(toolName, "").Trim().ToLowerInvariant()
            Dim baseName As String = n, suffix As String = Nothing
            Dim us As Integer = n.LastIndexOf("_"c)
            If us > 0 Then baseName = n.Substring(0, us) : suffix = n.Substring(us + 1)
            ' Only these six tools run; any other name fails with a not-available error, even for
            ' tools that exist in the ArcGIS toolboxes, whereas the real GeoProcessor.Execute can
            ' run any installed tool.
            Select Case baseName
                Case "copyfeatures" : If Toolbox(suffix, "management") Then Return CopyFeatures()
                Case "featureclasstofeatureclass" : If Toolbox(suffix, "conversion") Then Return FeatureClassToFeatureClass()
                Case "clip" : If Toolbox(suffix, "analysis") Then Return Clip()
                Case "union" : If Toolbox(suffix, "analysis") Then Return Union()
                Case "dissolve" : If Toolbox(suffix, "management") Then Return Dissolve()
                Case "buildrasterattributetable" : If Toolbox(suffix, "management") Then Return BuildRasterAttributeTable()
                Case "layertokml"
                    ' The 3D Analyst tool needs that extension's licence, which is never granted here.
                    If suffix = "3d" Then Throw New GPToolException("The tool is not licensed. " & toolName & " needs the 3D Analyst extension.")
                    If Toolbox(suffix, "conversion") Then Return GPKml.LayerToKml(Me)
            End Select
            Throw New GPToolException("The tool " & toolName & " is not available in this geoprocessor.")
        End Function

        Private Shared Function Toolbox(suffix As String, ParamArray allowed As String()) As Boolean
            Return suffix Is Nothing OrElse allowed.Contains(suffix)
        End Function

#Region "Arguments"
        ''' <summary>Argument i, Nothing when it is omitted.</summary>
        Public Function Arg(i As Integer) As Object
            If i >= _args.Count Then Return Nothing
            Dim v As Object = _args(i)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
            If TypeOf v Is String AndAlso (CStr(v).Trim() = "" OrElse CStr(v).Trim() = "#") Then Return Nothing
            Return v
        End Function

        Public Function Required(i As Integer, label As String) As Object
            Dim v As Object = Arg(i)
            If v Is Nothing Then Throw New GPToolException(label & ": a value is required.")
            Return v
        End Function

        ''' <summary>A text argument, trimmed and without surrounding quotes; Nothing when omitted.</summary>
        Public Function Text(i As Integer, label As String) As String
            Dim v As Object = Arg(i)
            If v Is Nothing Then Return Nothing
            If Not TypeOf v Is String AndAlso Not IsNumeric(v) Then Throw New GPToolException(label & ": expected a text value, not " & Describe(v) & ".")
            Dim s As String = Unquote(Convert.ToString(v, Inv))
            Return If(s.Length = 0, Nothing, s)
        End Function

        ''' <summary>A keyword argument: one of the allowed words (upper case), or the default when omitted.</summary>
        Public Function Keyword(i As Integer, label As String, defaultValue As String, ParamArray allowed As String()) As String
            Dim s As String = Text(i, label)
            If s Is Nothing Then Return defaultValue
            s = s.ToUpperInvariant()
            If Not allowed.Contains(s) Then Throw New GPToolException(label & ": " & s & " is not one of " & String.Join(", ", allowed) & ".")
            Return s
        End Function

        ''' <summary>A number argument (invariant or current culture), or Nothing when omitted.</summary>
        Public Function Number(i As Integer, label As String) As Double?
            Dim v As Object = Arg(i)
            If v Is Nothing Then Return Nothing
            If TypeOf v Is String Then
                Dim s As String = Unquote(CStr(v))
                ' Only the first space-separated token is parsed, so a linear unit such as "0.5
                ' Meters" becomes 0.5 and its unit is dropped, while ArcGIS converts a linear unit
                ' into the data's units.
                Dim parts = s.Split(" "c)
                Dim d As Double
                If Double.TryParse(parts(0), Globalization.NumberStyles.Float, Inv, d) OrElse Double.TryParse(parts(0), d) Then Return d
                Throw New GPToolException(label & ": " & s & " is not a number.")
            End If
            If IsNumeric(v) Then Return Convert.ToDouble(v, Inv)
            Throw New GPToolException(label & ": " & Describe(v) & " is not a number.")
        End Function

        Public Shared Function Unquote(s As String) As String
            s = s.Trim()
            If s.Length >= 2 AndAlso ((s.StartsWith("'") AndAlso s.EndsWith("'")) OrElse (s.StartsWith("""") AndAlso s.EndsWith(""""))) Then s = s.Substring(1, s.Length - 2).Trim()
            Return s
        End Function

        ''' <summary>A multivalue text ("'a';'b'", "a; b"): its values, unquoted.</summary>
        Public Shared Function SplitMulti(s As String) As List(Of String)
            Dim result As New List(Of String)
            Dim sb As New Text.StringBuilder()
            Dim quote As Char = ChrW(0)
            For Each c As Char In s
                If quote <> ChrW(0) Then
                    If c = quote Then quote = ChrW(0)
                    sb.Append(c)
                ElseIf c = "'"c OrElse c = """"c Then
                    quote = c
                    sb.Append(c)
                ElseIf c = ";"c Then
                    result.Add(sb.ToString()) : sb.Clear()
                Else
                    sb.Append(c)
                End If
            Next
            result.Add(sb.ToString())
            Return result.Select(Function(x) Unquote(x)).Where(Function(x) x.Length > 0).ToList()
        End Function

        ''' <summary>An argument as the log shows it.</summary>
        Public Shared Function Describe(v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return "#"
            If TypeOf v Is String Then Return If(CStr(v).Trim() = "", "#", CStr(v))
            If TypeOf v Is ILayer Then Return CType(v, ILayer).Name
            If TypeOf v Is IDataset Then
                Dim ds = CType(v, IDataset)
                Return If(ds.Workspace Is Nothing, ds.Name, ds.Workspace.PathName & "\" & ds.Name)
            End If
            Return Convert.ToString(v, Inv)
        End Function

        Public Sub Message(text As String)
            _message(0, text)
        End Sub

        Public Sub Warning(text As String)
            _message(1, "WARNING: " & text)
        End Sub

        Public Sub CheckCancel()
            If _cancel IsNot Nothing AndAlso Not _cancel.Continue() Then Throw New GPToolException("Cancelled by the user.")
        End Sub

        Public ReadOnly Property Overwrite As Boolean
            Get
                Return _overwrite
            End Get
        End Property
#End Region

#Region "Inputs and outputs"
        ''' <summary>The map layer of that name in the running map (exact name first, then without case), or Nothing.</summary>
        Public Shared Function FindMapLayer(name As String) As ILayer
            Dim app = ESRI.ArcGIS.Framework.HostApplication.Current
            If app Is Nothing OrElse app.Map Is Nothing Then Return Nothing
            Dim map = app.Map
            For Each cmp In {StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase}
                For i As Integer = 0 To map.LayerCount - 1
                    If String.Equals(map.Layer(i).Name, name, cmp) Then Return map.Layer(i)
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The features of an input: a feature layer object or the name of one in the map (its definition
        ''' expression applies, and its selection when it has one), a feature class object, or the path of
        ''' a shapefile or file geodatabase feature class. where is AND-ed to the rest.
        ''' </summary>
        Public Function Features(value As Object, label As String, Optional where As String = Nothing) As FeatureInput
            Dim source As Object = value
            If TypeOf value Is String Then
                Dim s As String = Unquote(CStr(value))
                Dim layer As ILayer = FindMapLayer(s)
                If layer IsNot Nothing Then
                    source = layer
                Else
                    Try
                        source = FileFeatureClass.Open(s)
                    Catch ex As Exception
                        source = Nothing
                    End Try
                    If source Is Nothing Then Throw New GPToolException(label & ": Dataset " & s & " does not exist or is not supported.")
                End If
            End If
            Dim definition As String = Nothing
            Dim oids As IEnumerable(Of Integer) = Nothing
            Dim name As String
            Dim fc As FileFeatureClass
            If TypeOf source Is IFeatureLayer Then
                Dim fl = CType(source, IFeatureLayer)
                If fl.FeatureClass Is Nothing Then Throw New GPToolException(label & ": the layer " & fl.Name & " has no data source.")
                fc = TryCast(fl.FeatureClass, FileFeatureClass)
                If TypeOf source Is IFeatureLayerDefinition Then definition = CType(source, IFeatureLayerDefinition).DefinitionExpression
                If TypeOf source Is IFeatureSelection Then
                    Dim sel As ISelectionSet = CType(source, IFeatureSelection).SelectionSet
                    If sel IsNot Nothing AndAlso sel.Count > 0 Then oids = sel.IDs.ToList()
                End If
                name = fl.Name
            ElseIf TypeOf source Is IFeatureClass Then
                fc = TryCast(source, FileFeatureClass)
                name = CType(source, IDataset).Name
            Else
                Throw New GPToolException(label & ": " & Describe(value) & " is not a feature layer or feature class.")
            End If
            If fc Is Nothing Then Throw New GPToolException(label & ": the data source of " & Describe(value) & " is not supported.")
            If fc.ShapeIndex < 0 Then Throw New GPToolException(label & ": " & Describe(value) & " is a table, not a feature class.")
            Dim filter As IQueryFilter = If(String.IsNullOrWhiteSpace(where), Nothing, New QueryFilter With {.WhereClause = where})
            Dim rows As List(Of DataRow)
            Try
                rows = fc.QueryRows(filter, definition, oids)
            Catch ex As ArgumentException
                Throw New GPToolException(label & ": " & ex.Message)
            End Try
            If oids IsNot Nothing Then Message(label & ": " & rows.Count & " selected features of " & name)
            Return New FeatureInput With {.FeatureClass = fc, .Rows = rows, .Name = name}
        End Function

        ''' <summary>True for the Shape_Length/Shape_Area fields a file geodatabase class computes itself.</summary>
        Public Shared Function IsMeasureField(fc As FileFeatureClass, f As IField) As Boolean
            Return Not fc.Store.IsShapefile AndAlso Not f.Editable AndAlso f.Type = esriFieldType.esriFieldTypeDouble AndAlso
                (String.Equals(f.Name, "Shape_Length", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(f.Name, "Shape_Area", StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Checks an output feature class path ("folder\x.shp", "folder\x" for a shapefile, "y.gdb\name"):
        ''' its workspace must exist, and an existing output fails unless OverwriteOutput is set.
        ''' </summary>
        Public Function OutputPath(value As Object, label As String) As String
            If value Is Nothing Then Throw New GPToolException(label & ": a value is required.")
            If Not TypeOf value Is String Then Throw New GPToolException(label & ": expected a path, not " & Describe(value) & ".")
            Dim s As String = Unquote(CStr(value))
            If s.Length = 0 Then Throw New GPToolException(label & ": a value is required.")
            Dim native As String = s.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If IO.Directory.Exists(native) Then Throw New GPToolException(label & ": " & s & " is a folder, not a feature class.")
            Dim folder As String = Nothing, name As String = Nothing
            FileFeatureClass.SplitPath(s, folder, name)
            If Not IO.Directory.Exists(folder) Then Throw New GPToolException(label & ": the workspace " & folder & " does not exist.")
            If FileFeatureClass.Exists(s) AndAlso Not _overwrite Then Throw New GPToolException(label & ": Dataset " & s & " already exists.")
            Return s
        End Function

        ''' <summary>Creates the output class (replacing an existing one): a shape field, then the given attribute fields (shapefile names cut to 10 characters).</summary>
        Public Function CreateOutput(path As String, shapeType As esriGeometryType, sr As ISpatialReference, defs As IList(Of IField)) As FeatureOutput
            Dim existing As FileFeatureClass = Nothing
            Try
                existing = FileFeatureClass.Open(path)
            Catch
            End Try
            If existing IsNot Nothing Then
                If Not _overwrite Then Throw New GPToolException("Dataset " & path & " already exists.")
                existing.Delete()
            End If
            Dim folder As String = Nothing, name As String = Nothing
            FileFeatureClass.SplitPath(path, folder, name)
            Dim isGdb As Boolean = folder.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase)
            Dim measured As Boolean = shapeType = esriGeometryType.esriGeometryPolygon OrElse shapeType = esriGeometryType.esriGeometryPolyline
            Dim fields As New Fields()
            fields.AddField(New Field With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry,
                            .GeometryDef = New GeometryDef With {.GeometryType = shapeType, .SpatialReference = sr}})
            Dim kept As New List(Of Integer)
            For k As Integer = 0 To defs.Count - 1
                Dim d = defs(k)
                If isGdb AndAlso measured AndAlso (String.Equals(d.Name, "Shape_Length", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.Name, "Shape_Area", StringComparison.OrdinalIgnoreCase)) Then Continue For
                Dim c As Field = Field.CopyOf(d)
                c.Editable = True
                c.IsNullable = True
                fields.AddField(c)
                kept.Add(k)
            Next
            Dim fc As FileFeatureClass
            Try
                fc = FileFeatureClass.Create(path, fields)
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is UnauthorizedAccessException
                Throw New GPToolException("Cannot create " & path & ": " & ex.Message)
            End Try
            Dim attrs As New List(Of Integer)
            For i As Integer = 0 To fc.Fields.FieldCount - 1
                Dim f = fc.Fields.Field(i)
                If f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry AndAlso Not IsMeasureField(fc, f) Then attrs.Add(i)
            Next
            Dim targets(defs.Count - 1) As Integer
            For k As Integer = 0 To targets.Length - 1
                targets(k) = -1
            Next
            For j As Integer = 0 To kept.Count - 1
                targets(kept(j)) = attrs(j)
            Next
            fc.DeferWrites = True
            Return New FeatureOutput With {.FeatureClass = fc, .Targets = targets}
        End Function

        ''' <summary>Writes the output's rows and, when AddOutputsToMap is set, adds it to the running map; gives the output path.</summary>
        Public Function Finish(o As FeatureOutput, path As String) As String
            o.FeatureClass.DeferWrites = False
            Message("Wrote " & o.FeatureClass.Data.Rows.Count & " features to " & path)
            If _addToMap Then
                Dim app = ESRI.ArcGIS.Framework.HostApplication.Current
                If app IsNot Nothing AndAlso app.Map IsNot Nothing Then app.Map.AddLayer(New FeatureLayerClass With {.FeatureClass = o.FeatureClass})
            End If
            Return path
        End Function

        Private Shared Function FieldDefs(input As FeatureInput, indices As List(Of Integer)) As List(Of IField)
            Return indices.Select(Function(i) input.FeatureClass.Fields.Field(i)).ToList()
        End Function

        Private Function CopyRows(input As FeatureInput, output As String) As String
            Dim attrs = input.AttributeFields(True)
            Dim o = CreateOutput(output, input.FeatureClass.ShapeType, input.SpatialReference, FieldDefs(input, attrs))
            For Each r In input.Rows
                CheckCancel()
                o.Write(input.Shape(r), attrs.Select(Function(i) r(i)).ToArray())
            Next
            Return Finish(o, output)
        End Function
#End Region

#Region "CopyFeatures, FeatureClassToFeatureClass"
        ''' <summary>CopyFeatures(in_features, out_feature_class): every attribute and the spatial reference.</summary>
        Private Function CopyFeatures() As Object
            ' Only the input and output arguments are read; the configuration keyword and spatial
            ' grid arguments that ArcGIS CopyFeatures takes are ignored.
            Dim input = Features(Required(0, "Input Features"), "Input Features")
            Dim output = OutputPath(Arg(1), "Output Feature Class")
            Return CopyRows(input, output)
        End Function

        ''' <summary>FeatureClassToFeatureClass(in_features, out_path, out_name [, where_clause]): "out_path\out_name.shp" or "y.gdb\out_name".</summary>
        Private Function FeatureClassToFeatureClass() As Object
            Dim inValue = Required(0, "Input Features")
            Dim folder As String = Text(1, "Output Location")
            Dim name As String = Text(2, "Output Feature Class")
            If folder Is Nothing Then Throw New GPToolException("Output Location: a value is required.")
            If name Is Nothing Then Throw New GPToolException("Output Feature Class: a value is required.")
            If Not IO.Directory.Exists(folder.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Throw New GPToolException("Output Location: the workspace " & folder & " does not exist.")
            ' Field mappings are refused here, while ArcGIS FeatureClassToFeatureClass applies
            ' them to rename, merge or drop the output fields.
            If Arg(4) IsNot Nothing Then Throw New GPToolException("Field Map: field mappings are not supported by this geoprocessor.")
            Dim isGdb As Boolean = folder.TrimEnd("\"c, "/"c).EndsWith(".gdb", StringComparison.OrdinalIgnoreCase)
            If isGdb AndAlso name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 4)
            If Not isGdb AndAlso Not name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then name &= ".shp"
            Dim output = OutputPath(folder.TrimEnd("\"c, "/"c) & "\" & name, "Output Feature Class")
            Dim input = Features(inValue, "Input Features", Text(3, "Expression"))
            Return CopyRows(input, output)
        End Function
#End Region

#Region "Clip"
        ''' <summary>Clip(in_features, clip_features, out_feature_class [, cluster_tolerance]): the input's features cut to the clip polygons, attributes kept.</summary>
        Private Function Clip() As Object
            Dim input = Features(Required(0, "Input Features"), "Input Features")
            Dim clipper = Features(Required(1, "Clip Features"), "Clip Features")
            Dim output = OutputPath(Arg(2), "Output Feature Class")
            ' The XY tolerance is parsed only so that a malformed value fails. It never affects
            ' the overlay, unlike ArcGIS Clip, which applies the cluster tolerance.
            Number(3, "XY Tolerance")
            If clipper.FeatureClass.ShapeType <> esriGeometryType.esriGeometryPolygon Then Throw New GPToolException("Clip Features: " & clipper.Name & " is not a polygon feature class.")
            Dim mt = SpatialReferenceBase.GetTransform(clipper.SpatialReference, input.SpatialReference)
            Dim parts As New List(Of NG.Geometry)
            For Each r In clipper.Rows
                Dim g = clipper.Shape(r)
                If g Is Nothing OrElse g.IsEmpty Then Continue For
                If mt IsNot Nothing Then g = GeometryBase.ProjectNts(g, mt)
                parts.Add(Valid(g))
            Next
            Dim clipGeom As NG.Geometry = If(parts.Count = 0, Nothing, Valid(OverlayNGRobust.Union(parts)))
            Dim prepared = If(clipGeom Is Nothing, Nothing, NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(clipGeom))
            Dim attrs = input.AttributeFields(False)
            Dim o = CreateOutput(output, input.FeatureClass.ShapeType, input.SpatialReference, FieldDefs(input, attrs))
            For Each r In input.Rows
                CheckCancel()
                Dim g = input.Shape(r)
                If g Is Nothing OrElse g.IsEmpty OrElse prepared Is Nothing OrElse Not prepared.Intersects(g) Then Continue For
                If Not prepared.Covers(g) Then
                    g = OfDimension(OverlayNGRobust.Overlay(Valid(g), clipGeom, SpatialFunction.Intersection), g.Dimension)
                    If g Is Nothing Then Continue For
                End If
                o.Write(g, attrs.Select(Function(i) r(i)).ToArray())
            Next
            Return Finish(o, output)
        End Function
#End Region

#Region "Union"
        Private Class Piece
            Public Geometry As NG.Geometry
            Public Rows As DataRow()
        End Class

        ''' <summary>
        ''' Union(in_features, out_feature_class [, join_attributes [, cluster_tolerance]]):
        ''' in_features is a multivalue ("'a';'b'") of polygon classes or layers. Every piece of the overlay
        ''' gets the attributes of the input polygons covering it (blank where an input has none): the
        ''' fields of each input in turn, a name already taken getting "_1" (then "_2" …). ALL and NO_FID
        ''' give those attributes.
        ''' </summary>
        Private Function Union() As Object
            Dim inValue = Required(0, "Input Features")
            Dim values As New List(Of Object)
            If TypeOf inValue Is String Then
                values.AddRange(SplitMulti(CStr(inValue)))
            Else
                values.Add(inValue)
            End If
            If values.Count < 2 Then Throw New GPToolException("Input Features: at least two inputs are needed.")
            Dim inputs = values.Select(Function(v) Features(v, "Input Features")).ToList()
            Dim output = OutputPath(Arg(1), "Output Feature Class")
            ' ALL and NO_FID produce the same fields here, with no FID_ columns, and ONLY_FID is
            ' refused. Under ALL, ArcGIS adds an FID_ field for each input, and it supports
            ' ONLY_FID.
            Keyword(2, "Join Attributes", "ALL", "ALL", "NO_FID")
            ' The tolerance is read and then discarded, and the gaps argument that ArcGIS Union
            ' takes after it is never read, so both settings have no effect here.
            Number(3, "XY Tolerance")
            For Each inp In inputs
                If inp.FeatureClass.ShapeType <> esriGeometryType.esriGeometryPolygon Then Throw New GPToolException("Input Features: " & inp.Name & " is not a polygon feature class.")
            Next
            Dim sr As ISpatialReference = inputs(0).SpatialReference

            ' The output fields: per input, (input index, source field index).
            Dim defs As New List(Of IField)
            Dim sources As New List(Of Tuple(Of Integer, Integer))
            Dim taken As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"FID", "OBJECTID", "Shape", "Shape_Length", "Shape_Area"}
            For k As Integer = 0 To inputs.Count - 1
                For Each i In inputs(k).AttributeFields(False)
                    Dim c As Field = Field.CopyOf(inputs(k).FeatureClass.Fields.Field(i))
                    Dim newName As String = UniqueName(c.Name, taken)
                    If newName <> c.Name Then c.AliasName = newName
                    c.Name = newName
                    defs.Add(c)
                    sources.Add(Tuple.Create(k, i))
                Next
            Next

            Dim pieces As New List(Of Piece)
            For k As Integer = 0 To inputs.Count - 1
                Dim shapes As New List(Of NG.Geometry), rows As New List(Of DataRow)
                Dim mt = SpatialReferenceBase.GetTransform(inputs(k).SpatialReference, sr)
                For Each r In inputs(k).Rows
                    Dim g = inputs(k).Shape(r)
                    If g Is Nothing OrElse g.IsEmpty Then Continue For
                    If mt IsNot Nothing Then g = GeometryBase.ProjectNts(g, mt)
                    g = OfDimension(Valid(g), NG.Dimension.Surface)
                    If g Is Nothing Then Continue For
                    shapes.Add(g) : rows.Add(r)
                Next
                If k = 0 Then
                    For j As Integer = 0 To shapes.Count - 1
                        Dim rs(inputs.Count - 1) As DataRow
                        rs(0) = rows(j)
                        pieces.Add(New Piece With {.Geometry = shapes(j), .Rows = rs})
                    Next
                Else
                    pieces = OverlayPieces(pieces, shapes, rows, k, inputs.Count)
                End If
            Next

            Dim o = CreateOutput(output, esriGeometryType.esriGeometryPolygon, sr, defs)
            For Each p In pieces
                Dim vals(defs.Count - 1) As Object
                For d As Integer = 0 To defs.Count - 1
                    Dim r As DataRow = p.Rows(sources(d).Item1)
                    If r IsNot Nothing Then vals(d) = r(sources(d).Item2)
                Next
                o.Write(p.Geometry, vals)
            Next
            Return Finish(o, output)
        End Function

        Private Shared Function UniqueName(name As String, taken As HashSet(Of String)) As String
            Dim n As String = name
            Dim k As Integer = 0
            While taken.Contains(n)
                k += 1
                n = name & "_" & k
            End While
            taken.Add(n)
            Return n
        End Function

        ''' <summary>The overlay of the pieces so far with the polygons of input k: their intersections, and what of each lies outside the other side.</summary>
        Private Function OverlayPieces(pieces As List(Of Piece), shapes As List(Of NG.Geometry), rows As List(Of DataRow), k As Integer, inputCount As Integer) As List(Of Piece)
            Dim tree As New NetTopologySuite.Index.Strtree.STRtree(Of Integer)()
            For j As Integer = 0 To shapes.Count - 1
                tree.Insert(shapes(j).EnvelopeInternal, j)
            Next
            Dim covering(shapes.Count - 1) As List(Of NG.Geometry)
            Dim result As New List(Of Piece)
            For Each p In pieces
                CheckCancel()
                Dim hits As New List(Of NG.Geometry)
                Dim prepared = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(p.Geometry)
                For Each j In tree.Query(p.Geometry.EnvelopeInternal).OrderBy(Function(x) x)
                    If Not prepared.Intersects(shapes(j)) Then Continue For
                    Dim inter = OfDimension(OverlayNGRobust.Overlay(p.Geometry, shapes(j), SpatialFunction.Intersection), NG.Dimension.Surface)
                    If inter Is Nothing Then Continue For
                    Dim rs = DirectCast(p.Rows.Clone(), DataRow())
                    rs(k) = rows(j)
                    result.Add(New Piece With {.Geometry = inter, .Rows = rs})
                    hits.Add(shapes(j))
                    If covering(j) Is Nothing Then covering(j) = New List(Of NG.Geometry)
                    covering(j).Add(p.Geometry)
                Next
                Dim rest As NG.Geometry = p.Geometry
                If hits.Count > 0 Then rest = OfDimension(OverlayNGRobust.Overlay(p.Geometry, OverlayNGRobust.Union(hits), SpatialFunction.Difference), NG.Dimension.Surface)
                If rest IsNot Nothing Then result.Add(New Piece With {.Geometry = rest, .Rows = p.Rows})
            Next
            For j As Integer = 0 To shapes.Count - 1
                Dim rest As NG.Geometry = shapes(j)
                If covering(j) IsNot Nothing Then rest = OfDimension(OverlayNGRobust.Overlay(shapes(j), OverlayNGRobust.Union(covering(j)), SpatialFunction.Difference), NG.Dimension.Surface)
                If rest Is Nothing Then Continue For
                Dim rs(inputCount - 1) As DataRow
                rs(k) = rows(j)
                result.Add(New Piece With {.Geometry = rest, .Rows = rs})
            Next
            Return result
        End Function
#End Region

#Region "Dissolve"
        ''' <summary>
        ''' Dissolve(in_features, out_feature_class [, dissolve_field [, statistics_fields [, multi_part]]]):
        ''' dissolve fields "A;B"; statistics "F1 MAX;F2 MAX" (MAX only) give fields named MAX_F1 …;
        ''' MULTI_PART (the default) gives one feature per value combination, SINGLE_PART one per
        ''' contiguous part (its statistics from the features in it).
        ''' </summary>
        Private Function Dissolve() As Object
            Dim input = Features(Required(0, "Input Features"), "Input Features")
            Dim output = OutputPath(Arg(1), "Output Feature Class")
            Dim fc = input.FeatureClass
            Dim groupFields As New List(Of Integer)
            Dim fieldText As String = Text(2, "Dissolve Field(s)")
            If fieldText IsNot Nothing Then
                For Each nm In SplitMulti(fieldText)
                    Dim i As Integer = fc.FindField(nm)
                    If i < 0 Then Throw New GPToolException("Dissolve Field(s): the field " & nm & " does not exist in " & input.Name & ".")
                    Dim t = fc.Fields.Field(i).Type
                    If t = esriFieldType.esriFieldTypeGeometry OrElse t = esriFieldType.esriFieldTypeBlob Then Throw New GPToolException("Dissolve Field(s): " & nm & " cannot be a dissolve field.")
                    groupFields.Add(i)
                Next
            End If
            Dim stats As New List(Of Integer)
            Dim statText As String = Text(3, "Statistics Field(s)")
            If statText IsNot Nothing Then
                For Each item In SplitMulti(statText)
                    Dim parts = item.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    If parts.Length <> 2 Then Throw New GPToolException("Statistics Field(s): """ & item & """ is not ""field STATISTIC"".")
                    Dim i As Integer = fc.FindField(parts(0))
                    If i < 0 Then Throw New GPToolException("Statistics Field(s): the field " & parts(0) & " does not exist in " & input.Name & ".")
                    ' Only MAX is accepted, whereas ArcGIS Dissolve also computes statistics such
                    ' as SUM, MEAN, MIN, RANGE, STD, COUNT, FIRST and LAST.
                    If parts(1).ToUpperInvariant() <> "MAX" Then Throw New GPToolException("Statistics Field(s): the statistic " & parts(1) & " is not supported by this geoprocessor.")
                    stats.Add(i)
                Next
            End If
            ' No argument after multi_part is read, so the unsplit_lines option of ArcGIS Dissolve
            ' has no effect here.
            Dim singlePart As Boolean = Keyword(4, "Create multipart features", "MULTI_PART", "MULTI_PART", "SINGLE_PART") = "SINGLE_PART"

            Dim defs As New List(Of IField)
            For Each i In groupFields
                defs.Add(Field.CopyOf(fc.Fields.Field(i)))
            Next
            For Each s In stats
                Dim c As Field = Field.CopyOf(fc.Fields.Field(s))
                Dim nm As String = "MAX_" & c.Name
                c.Name = nm : c.AliasName = nm
                defs.Add(c)
            Next

            ' Groups of rows with equal dissolve values, in value order.
            Dim groups As New Dictionary(Of String, List(Of DataRow))
            Dim keys As New Dictionary(Of String, Object())
            For Each r In input.Rows
                Dim g = input.Shape(r)
                If g Is Nothing OrElse g.IsEmpty Then Continue For
                Dim vals = groupFields.Select(Function(i) r(i)).ToArray()
                Dim key As String = String.Join(ChrW(1), vals.Select(Function(v) If(TypeOf v Is DBNull, ChrW(2).ToString(), Convert.ToString(v, Inv))))
                If Not groups.ContainsKey(key) Then groups(key) = New List(Of DataRow) : keys(key) = vals
                groups(key).Add(r)
            Next
            Dim ordered = groups.Keys.ToList()
            ordered.Sort(Function(a, b) CompareValues(keys(a), keys(b)))

            Dim o = CreateOutput(output, fc.ShapeType, input.SpatialReference, defs)
            For Each key In ordered
                CheckCancel()
                Dim rows = groups(key)
                Dim shapes = rows.Select(Function(r) Valid(input.Shape(r))).ToList()
                Dim dissolved As NG.Geometry = OverlayNGRobust.Union(shapes)
                Dim parts As New List(Of NG.Geometry)
                If singlePart Then
                    For pi As Integer = 0 To dissolved.NumGeometries - 1
                        parts.Add(dissolved.GetGeometryN(pi))
                    Next
                Else
                    parts.Add(dissolved)
                End If
                For Each part In parts
                    If part.IsEmpty Then Continue For
                    Dim members As List(Of DataRow) = rows
                    If parts.Count > 1 Then
                        Dim pp = NetTopologySuite.Geometries.Prepared.PreparedGeometryFactory.Prepare(part)
                        members = New List(Of DataRow)
                        For j As Integer = 0 To rows.Count - 1
                            Dim g = shapes(j)
                            For c As Integer = 0 To g.NumGeometries - 1
                                Dim comp = g.GetGeometryN(c)
                                If comp.IsEmpty Then Continue For
                                Dim probe As NG.Geometry = If(comp.Dimension = NG.Dimension.Surface, comp.InteriorPoint, comp)
                                If pp.Intersects(probe) Then members.Add(rows(j)) : Exit For
                            Next
                        Next
                    End If
                    Dim vals As New List(Of Object)(keys(key))
                    For Each s In stats
                        vals.Add(Maximum(members, s))
                    Next
                    o.Write(part, vals.ToArray())
                Next
            Next
            Return Finish(o, output)
        End Function

        ''' <summary>The largest non-null value of a field over the rows (text by ordinal order), Nothing when there is none.</summary>
        Private Shared Function Maximum(rows As List(Of DataRow), field As Integer) As Object
            Dim values = rows.Select(Function(r) r(field)).Where(Function(v) Not TypeOf v Is DBNull).ToList()
            If values.Count = 0 Then Return Nothing
            If TypeOf values(0) Is String Then Return values.Select(Function(v) CStr(v)).OrderBy(Function(v) v, StringComparer.Ordinal).Last()
            Return values.Select(Function(v) Convert.ToDouble(v, Inv)).Max()
        End Function

        ''' <summary>Orders value lists: nulls first, numbers by value, text by ordinal order.</summary>
        Private Shared Function CompareValues(a As Object(), b As Object()) As Integer
            For i As Integer = 0 To a.Length - 1
                Dim x = a(i), y = b(i)
                Dim c As Integer
                If TypeOf x Is DBNull OrElse TypeOf y Is DBNull Then
                    c = (If(TypeOf x Is DBNull, 0, 1)).CompareTo(If(TypeOf y Is DBNull, 0, 1))
                ElseIf IsNumeric(x) AndAlso IsNumeric(y) AndAlso Not TypeOf x Is String Then
                    c = Convert.ToDouble(x, Inv).CompareTo(Convert.ToDouble(y, Inv))
                Else
                    c = String.CompareOrdinal(Convert.ToString(x, Inv), Convert.ToString(y, Inv))
                End If
                If c <> 0 Then Return c
            Next
            Return 0
        End Function
#End Region

#Region "Geometry helpers"
        ''' <summary>A valid form of a polygonal geometry (others are returned as they are).</summary>
        Public Shared Function Valid(g As NG.Geometry) As NG.Geometry
            If g Is Nothing OrElse g.Dimension <> NG.Dimension.Surface OrElse g.IsValid Then Return g
            Return NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(g)
        End Function

        ''' <summary>The parts of g of one dimension as a Polygon/MultiPolygon, LineString/MultiLineString or Point/MultiPoint; Nothing when none (or none with area, for surfaces).</summary>
        Public Shared Function OfDimension(g As NG.Geometry, want As NG.Dimension) As NG.Geometry
            If g Is Nothing Then Return Nothing
            Dim parts As New List(Of NG.Geometry)
            Collect(g, want, parts)
            If want = NG.Dimension.Surface Then parts.RemoveAll(Function(p) p.Area <= 0)
            If parts.Count = 0 Then Return Nothing
            If parts.Count = 1 Then Return parts(0)
            Dim f = GeometryBase.Factory
            Select Case want
                Case NG.Dimension.Surface : Return f.CreateMultiPolygon(parts.Cast(Of NG.Polygon)().ToArray())
                Case NG.Dimension.Curve : Return f.CreateMultiLineString(parts.Cast(Of NG.LineString)().ToArray())
                Case Else : Return f.CreateMultiPoint(parts.Cast(Of NG.Point)().ToArray())
            End Select
        End Function

        Private Shared Sub Collect(g As NG.Geometry, want As NG.Dimension, parts As List(Of NG.Geometry))
            If g.IsEmpty Then Return
            If TypeOf g Is NG.GeometryCollection Then
                For i As Integer = 0 To g.NumGeometries - 1
                    Collect(g.GetGeometryN(i), want, parts)
                Next
            ElseIf g.Dimension = want Then
                parts.Add(g)
            End If
        End Sub
#End Region

#Region "BuildRasterAttributeTable"
        ''' <summary>
        ''' BuildRasterAttributeTable(in_raster [, overwrite]): in_raster is a raster layer object or a
        ''' GridRaster; writes its Value/Count table (name.vat.dbf). An existing table is kept unless
        ''' overwrite is "OVERWRITE".
        ''' </summary>
        Private Function BuildRasterAttributeTable() As Object
            Dim value As Object = Required(0, "Input Raster")
            Dim overwrite As Boolean = Keyword(1, "Overwrite", "NONE", "NONE", "OVERWRITE") = "OVERWRITE"
            Dim grid As GridRaster = TryCast(value, GridRaster)
            If TypeOf value Is IRasterLayer Then
                Dim rl = CType(value, IRasterLayer)
                grid = TryCast(rl.Raster, GridRaster)
                If grid Is Nothing Then
                    If rl.FilePath Is Nothing OrElse Not IO.File.Exists(rl.FilePath.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Throw New GPToolException("Input Raster: the data of the layer " & rl.Name & " does not exist.")
                    grid = GridRaster.Load(rl.FilePath)
                End If
            End If
            ' A raster given as a path string also ends here, because only a raster layer or a
            ' GridRaster object is taken, though ArcGIS accepts a raster dataset path as input.
            If grid Is Nothing Then Throw New GPToolException("Input Raster: " & Describe(value) & " is not a raster.")
            If Not grid.IsInteger Then Throw New GPToolException("Input Raster: " & grid.Name & " holds floating-point values; only integer rasters have an attribute table.")
            Dim vat As String = If(grid.FilePath Is Nothing, Nothing, grid.FilePath.Substring(0, grid.FilePath.Length - 4) & ".vat.dbf")
            If vat IsNot Nothing AndAlso IO.File.Exists(vat) AndAlso Not overwrite Then
                Warning("The raster " & grid.Name & " already has an attribute table; it is kept.")
            Else
                grid.BuildAttributeTable()
                Message("Built the attribute table of " & grid.Name & " (" & grid.ValueCounts().Count & " values).")
            End If
            Return If(grid.FilePath, grid.Name)
        End Function
#End Region
    End Class

End Namespace
