' Stand-in for ArcObjects (ESRI.ArcGIS.Geometry) written for this project: geometries backed by NetTopologySuite.
Imports NG = NetTopologySuite.Geometries
Imports NetTopologySuite.Operation.OverlayNG
Imports NetTopologySuite.Operation.Overlay

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>
    ''' Base of every geometry: an NTS geometry plus a spatial reference. FromNts wraps an NTS geometry
    ''' in the matching class (Polygon, Polyline, Point, Multipoint); ToNts gives the NTS geometry of any
    ''' stand-in geometry (an envelope as its rectangle).
    ''' </summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry5, IArea, ITopologicalOperator, IProximityOperator

        Public Shared ReadOnly Factory As New NG.GeometryFactory()
        Protected _nts As NG.Geometry

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        ''' <summary>The NTS geometry (not a copy); setting it replaces the shape.</summary>
        Public Overridable Property Nts As NG.Geometry
            Get
                Return _nts
            End Get
            Set(value As NG.Geometry)
                _nts = value
            End Set
        End Property

        Public Shared Function FromNts(g As NG.Geometry, sr As ISpatialReference) As IGeometry
            Dim r As GeometryBase
            If g Is Nothing Then Return Nothing
            If TypeOf g Is NG.Polygon OrElse TypeOf g Is NG.MultiPolygon Then
                r = New Polygon()
            ElseIf TypeOf g Is NG.LineString OrElse TypeOf g Is NG.MultiLineString Then
                r = New Polyline()
            ElseIf TypeOf g Is NG.Point Then
                r = New Point()
            ElseIf TypeOf g Is NG.MultiPoint Then
                r = New Multipoint()
            Else
                Throw New ArgumentException("Unsupported geometry type " & g.GeometryType)
            End If
            r.Nts = g
            r.SpatialReference = sr
            Return r
        End Function

        Public Shared Function ToNts(g As IGeometry) As NG.Geometry
            If g Is Nothing Then Return Nothing
            Dim b = TryCast(g, GeometryBase)
            If b Is Nothing Then Throw New ArgumentException("Not a stand-in geometry: " & g.GetType().Name)
            Return b.Nts
        End Function

        ''' <summary>The NTS geometry of other, projected into this geometry's spatial reference when both are known and differ.</summary>
        Protected Function OtherNts(other As IGeometry) As NG.Geometry
            Dim g As NG.Geometry = ToNts(other)
            Dim mt = SpatialReferenceBase.GetTransform(other.SpatialReference, SpatialReference)
            Return If(mt Is Nothing, g, ProjectNts(g, mt))
        End Function

        Public Shared Function ProjectNts(g As NG.Geometry, mt As ProjNet.CoordinateSystems.Transformations.MathTransform) As NG.Geometry
            Dim c As NG.Geometry = g.Copy()
            c.Apply(New TransformFilter(mt))
            c.GeometryChanged()
            Return c
        End Function

        Private Class TransformFilter
            Implements NG.ICoordinateSequenceFilter
            Private ReadOnly _mt As ProjNet.CoordinateSystems.Transformations.MathTransform
            Public Sub New(mt As ProjNet.CoordinateSystems.Transformations.MathTransform)
                _mt = mt
            End Sub
            Public Sub Filter(seq As NG.CoordinateSequence, i As Integer) Implements NG.ICoordinateSequenceFilter.Filter
                Dim xy As Double() = _mt.Transform(New Double() {seq.GetX(i), seq.GetY(i)})
                seq.SetX(i, xy(0))
                seq.SetY(i, xy(1))
            End Sub
            Public ReadOnly Property Done As Boolean Implements NG.ICoordinateSequenceFilter.Done
                Get
                    Return False
                End Get
            End Property
            Public ReadOnly Property GeometryChanged As Boolean Implements NG.ICoordinateSequenceFilter.GeometryChanged
                Get
                    Return True
                End Get
            End Property
        End Class

        Public Overridable ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Nts Is Nothing OrElse Nts.IsEmpty
            End Get
        End Property

        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType

        Public Overridable ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim e As New Envelope()
                QueryEnvelope(e)
                Return e
            End Get
        End Property

        Public Overridable Sub QueryEnvelope(outEnvelope As IEnvelope) Implements IGeometry.QueryEnvelope
            Dim target = TryCast(outEnvelope, Envelope)
            If IsEmpty Then
                If target IsNot Nothing Then target.SetEmpty()
            Else
                Dim env = Nts.EnvelopeInternal
                outEnvelope.PutCoords(env.MinX, env.MinY, env.MaxX, env.MaxY)
            End If
            outEnvelope.SpatialReference = SpatialReference
        End Sub

        ''' <summary>Projects in place; with an unknown source or target only the reference is replaced.</summary>
        Public Overridable Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            If newReferenceSystem Is Nothing Then Return
            Dim mt = SpatialReferenceBase.GetTransform(SpatialReference, newReferenceSystem)
            If mt IsNot Nothing AndAlso Not IsEmpty Then Nts = ProjectNts(Nts, mt)
            SpatialReference = newReferenceSystem
        End Sub

        Public Overridable ReadOnly Property CentroidEx As IPoint Implements IGeometry5.CentroidEx
            Get
                Dim c As NG.Point = Nts.Centroid
                If Nts.Dimension = NG.Dimension.Surface AndAlso Not Nts.Contains(c) Then c = Nts.InteriorPoint
                Return DirectCast(FromNts(c, SpatialReference), IPoint)
            End Get
        End Property

        Public Overridable ReadOnly Property Area As Double Implements IArea.Area
            Get
                Return If(IsEmpty, 0.0, Nts.Area)
            End Get
        End Property

        Public Function Buffer(distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Dim g As NG.Geometry = If(IsEmpty, Factory.CreatePolygon(), Nts.Buffer(distance))
            If g.IsEmpty Then g = Factory.CreatePolygon()
            Return FromNts(g, SpatialReference)
        End Function

        Public ReadOnly Property Boundary As IGeometry Implements ITopologicalOperator.Boundary
            Get
                Dim g As NG.Geometry = If(IsEmpty, Factory.CreateLineString(), Nts.Boundary)
                If g.IsEmpty AndAlso Not TypeOf g Is NG.LineString Then g = Factory.CreateLineString()
                Return FromNts(g, SpatialReference)
            End Get
        End Property

        Public Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Dim g As NG.Geometry = Overlay(OtherNts(other), SpatialFunction.Intersection)
            Return FromNts(OfDimension(g, resultDimension), SpatialReference)
        End Function

        Public Function Union(other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Return FromNts(Overlay(OtherNts(other), SpatialFunction.Union), SpatialReference)
        End Function

        Private Function Overlay(other As NG.Geometry, op As SpatialFunction) As NG.Geometry
            Dim a As NG.Geometry = If(Nts, Factory.CreatePolygon())
            Dim r As NG.Geometry = OverlayNGRobust.Overlay(a, other, op)
            If r.IsEmpty AndAlso TypeOf r Is NG.GeometryCollection AndAlso Not (TypeOf r Is NG.MultiPolygon OrElse TypeOf r Is NG.MultiLineString OrElse TypeOf r Is NG.MultiPoint) Then
                r = If(Me.GeometryType = esriGeometryType.esriGeometryPolygon, DirectCast(Factory.CreatePolygon(), NG.Geometry), Factory.CreateLineString())
            End If
            Return OfDimension(r, Nothing)
        End Function

        ''' <summary>The parts of g of one dimension (all of g when dimension is Nothing and g is not a mixed collection).</summary>
        Private Shared Function OfDimension(g As NG.Geometry, resultDimension As esriGeometryDimension?) As NG.Geometry
            Dim want As NG.Dimension
            If resultDimension.HasValue Then
                Select Case resultDimension.Value
                    Case esriGeometryDimension.esriGeometry0Dimension : want = NG.Dimension.Point
                    Case esriGeometryDimension.esriGeometry1Dimension : want = NG.Dimension.Curve
                    Case Else : want = NG.Dimension.Surface
                End Select
            ElseIf TypeOf g Is NG.GeometryCollection AndAlso Not (TypeOf g Is NG.MultiPolygon OrElse TypeOf g Is NG.MultiLineString OrElse TypeOf g Is NG.MultiPoint) Then
                want = g.Dimension
            Else
                Return g
            End If
            Dim parts As New List(Of NG.Geometry)
            For i As Integer = 0 To g.NumGeometries - 1
                Dim p = g.GetGeometryN(i)
                If Not p.IsEmpty AndAlso p.Dimension = want Then parts.Add(p)
            Next
            Select Case want
                Case NG.Dimension.Surface
                    If parts.Count = 0 Then Return Factory.CreatePolygon()
                    If parts.Count = 1 Then Return parts(0)
                    Return Factory.BuildGeometry(parts).Union()
                Case NG.Dimension.Curve
                    Dim lines = parts.SelectMany(Function(p) Enumerable.Range(0, p.NumGeometries).Select(Function(k) DirectCast(p.GetGeometryN(k), NG.LineString))).ToArray()
                    If lines.Length = 0 Then Return Factory.CreateLineString()
                    Return If(lines.Length = 1, DirectCast(lines(0), NG.Geometry), Factory.CreateMultiLineString(lines))
                Case Else
                    Dim pts = parts.SelectMany(Function(p) Enumerable.Range(0, p.NumGeometries).Select(Function(k) DirectCast(p.GetGeometryN(k), NG.Point))).ToArray()
                    Return Factory.CreateMultiPoint(pts)
            End Select
        End Function

        ''' <summary>Makes the shape topologically valid (rings oriented, self-intersections resolved).</summary>
        Public Overridable Sub Simplify() Implements ITopologicalOperator.Simplify
            If IsEmpty Then Return
            Dim g As NG.Geometry = NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(Nts)
            If Nts.Dimension = NG.Dimension.Surface AndAlso Not (TypeOf g Is NG.Polygon OrElse TypeOf g Is NG.MultiPolygon) Then g = OfDimension(g, esriGeometryDimension.esriGeometry2Dimension)
            If Nts.Dimension = NG.Dimension.Curve AndAlso Not (TypeOf g Is NG.LineString OrElse TypeOf g Is NG.MultiLineString) Then g = OfDimension(g, esriGeometryDimension.esriGeometry1Dimension)
            Nts = g
        End Sub

        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Return Nts.Distance(OtherNts(other))
        End Function

        ''' <summary>A deep copy carrying the same spatial reference object.</summary>
        Public Overridable Function Clone() As IGeometry
            Dim c = DirectCast(MemberwiseClone(), GeometryBase)
            If _nts IsNot Nothing Then c._nts = _nts.Copy()
            Return c
        End Function
    End Class

    ''' <summary>
    ''' Implements no point or geometry collection interface here, unlike the ArcObjects polygon, so
    ''' rings and vertices are reached only through Nts.
    ''' </summary>
    Public Class Polygon
        Inherits GeometryBase
        Implements IPolygon, ISegmentCollection

        Public Sub New()
            _nts = Factory.CreatePolygon()
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Public ReadOnly Property ExteriorRingCount As Integer Implements IPolygon.ExteriorRingCount
            Get
                Return If(IsEmpty, 0, Nts.NumGeometries)
            End Get
        End Property

        Public ReadOnly Property Length As Double Implements IPolygon.Length
            Get
                Return If(IsEmpty, 0.0, Nts.Length)
            End Get
        End Property

        Public Sub SimplifyPreserveFromTo() Implements IPolygon.SimplifyPreserveFromTo
            Simplify()
        End Sub

        Public Sub SetRectangle(inEnvelope As IEnvelope) Implements ISegmentCollection.SetRectangle
            If inEnvelope.IsEmpty Then
                Nts = Factory.CreatePolygon()
            Else
                Nts = Factory.ToGeometry(New NG.Envelope(inEnvelope.XMin, inEnvelope.XMax, inEnvelope.YMin, inEnvelope.YMax))
            End If
            SpatialReference = inEnvelope.SpatialReference
        End Sub
    End Class

    Public Class PolygonClass
        Inherits Polygon
    End Class

    ''' <summary>
    ''' Implements only IPolyline here, with none of the point, segment or geometry collection
    ''' interfaces the ArcObjects polyline has, so vertices are reached only through Nts.
    ''' </summary>
    Public Class Polyline
        Inherits GeometryBase
        Implements IPolyline

        Public Sub New()
            _nts = Factory.CreateLineString()
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Public ReadOnly Property Length As Double Implements IPolyline.Length
            Get
                Return If(IsEmpty, 0.0, Nts.Length)
            End Get
        End Property
    End Class

    Public Class Point
        Inherits GeometryBase
        Implements IPoint

        Public Sub New()
            _nts = Factory.CreatePoint()
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        ''' <summary>
        ''' X and Y are read-only here and this Point offers no PutCoords, so its position changes
        ''' only through Nts, unlike ArcObjects, where IPoint.X and Y can be set and PutCoords moves
        ''' the point.
        ''' </summary>
        Public ReadOnly Property X As Double Implements IPoint.X
            Get
                Return If(IsEmpty, Double.NaN, DirectCast(Nts, NG.Point).X)
            End Get
        End Property

        Public ReadOnly Property Y As Double Implements IPoint.Y
            Get
                Return If(IsEmpty, Double.NaN, DirectCast(Nts, NG.Point).Y)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Implements no point collection interface here, unlike the ArcObjects multipoint, which
    ''' offers IPointCollection, so its points are reached only through Nts.
    ''' </summary>
    Public Class Multipoint
        Inherits GeometryBase

        Public Sub New()
            _nts = Factory.CreateMultiPoint()
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property
    End Class

    ''' <summary>An axis-aligned rectangle; as an NTS geometry it is its rectangle polygon.</summary>
    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope

        Private _xmin As Double = Double.NaN, _ymin As Double = Double.NaN, _xmax As Double = Double.NaN, _ymax As Double = Double.NaN

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Public Overrides Property Nts As NG.Geometry
            Get
                If IsEmpty Then Return Factory.CreatePolygon()
                Return Factory.ToGeometry(New NG.Envelope(_xmin, _xmax, _ymin, _ymax))
            End Get
            Set(value As NG.Geometry)
                If value Is Nothing OrElse value.IsEmpty Then
                    SetEmpty()
                Else
                    Dim e = value.EnvelopeInternal
                    PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(_xmin) OrElse Double.IsNaN(_ymin) OrElse Double.IsNaN(_xmax) OrElse Double.IsNaN(_ymax)
            End Get
        End Property

        Public Sub SetEmpty()
            _xmin = Double.NaN : _ymin = Double.NaN : _xmax = Double.NaN : _ymax = Double.NaN
        End Sub

        Private Shared Function ZeroIfNaN(v As Double) As Double
            Return If(Double.IsNaN(v), 0.0, v)
        End Function

        Public Property XMin As Double Implements IEnvelope.XMin
            Get
                Return _xmin
            End Get
            Set(value As Double)
                _xmin = value
            End Set
        End Property

        Public Property XMax As Double Implements IEnvelope.XMax
            Get
                Return _xmax
            End Get
            Set(value As Double)
                _xmax = value
            End Set
        End Property

        Public Property YMin As Double Implements IEnvelope.YMin
            Get
                Return _ymin
            End Get
            Set(value As Double)
                _ymin = value
            End Set
        End Property

        Public Property YMax As Double Implements IEnvelope.YMax
            Get
                Return _ymax
            End Get
            Set(value As Double)
                _ymax = value
            End Set
        End Property

        ''' <summary>Setting the width keeps XMin.</summary>
        Public Property Width As Double Implements IEnvelope.Width
            Get
                Return If(IsEmpty, 0.0, _xmax - _xmin)
            End Get
            Set(value As Double)
                _xmin = ZeroIfNaN(_xmin) : _xmax = _xmin + value
                _ymin = ZeroIfNaN(_ymin) : _ymax = ZeroIfNaN(_ymax)
            End Set
        End Property

        ''' <summary>Setting the height keeps YMin.</summary>
        Public Property Height As Double Implements IEnvelope.Height
            Get
                Return If(IsEmpty, 0.0, _ymax - _ymin)
            End Get
            Set(value As Double)
                _ymin = ZeroIfNaN(_ymin) : _ymax = _ymin + value
                _xmin = ZeroIfNaN(_xmin) : _xmax = ZeroIfNaN(_xmax)
            End Set
        End Property

        Public Sub PutCoords(xMin As Double, yMin As Double, xMax As Double, yMax As Double) Implements IEnvelope.PutCoords
            _xmin = Math.Min(xMin, xMax) : _xmax = Math.Max(xMin, xMax)
            _ymin = Math.Min(yMin, yMax) : _ymax = Math.Max(yMin, yMax)
        End Sub

        Public Sub CenterAt(p As IPoint) Implements IEnvelope.CenterAt
            Dim w As Double = Width, h As Double = Height
            _xmin = p.X - w / 2 : _xmax = p.X + w / 2
            _ymin = p.Y - h / 2 : _ymax = p.Y + h / 2
        End Sub

        ''' <summary>Grows each side by dx/dy, or scales width and height about the centre when asRatio.</summary>
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If IsEmpty Then Return
            If asRatio Then
                Dim cx As Double = (_xmin + _xmax) / 2, cy As Double = (_ymin + _ymax) / 2
                Dim w As Double = Width * dx, h As Double = Height * dy
                PutCoords(cx - w / 2, cy - h / 2, cx + w / 2, cy + h / 2)
            Else
                PutCoords(_xmin - dx, _ymin - dy, _xmax + dx, _ymax + dy)
            End If
        End Sub

        Public Overrides ReadOnly Property Area As Double
            Get
                Return Width * Height
            End Get
        End Property

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Return DirectCast(Clone(), IEnvelope)
            End Get
        End Property

        Public Overrides Sub QueryEnvelope(outEnvelope As IEnvelope)
            Dim target = TryCast(outEnvelope, Envelope)
            If IsEmpty Then
                If target IsNot Nothing Then target.SetEmpty()
            Else
                outEnvelope.PutCoords(_xmin, _ymin, _xmax, _ymax)
            End If
            outEnvelope.SpatialReference = SpatialReference
        End Sub

        ''' <summary>Projects the rectangle's densified outline and keeps its bounds.</summary>
        Public Overrides Sub Project(newReferenceSystem As ISpatialReference)
            If newReferenceSystem Is Nothing Then Return
            Dim mt = SpatialReferenceBase.GetTransform(SpatialReference, newReferenceSystem)
            If mt IsNot Nothing AndAlso Not IsEmpty Then
                Dim outline As NG.Geometry = NetTopologySuite.Densify.Densifier.Densify(Nts.Boundary, Math.Max(Width, Height) / 32 + Double.Epsilon)
                Dim e = ProjectNts(outline, mt).EnvelopeInternal
                PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
            End If
            SpatialReference = newReferenceSystem
        End Sub

        ''' <summary>An envelope is always simple: nothing to change.</summary>
        Public Overrides Sub Simplify()
        End Sub

        Public Overrides Function Clone() As IGeometry
            Return DirectCast(MemberwiseClone(), Envelope)
        End Function
    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

End Namespace
