' Stand-in for ArcObjects (ESRI.ArcGIS.Geometry) written for this project: interfaces and enums.
Namespace ESRI.ArcGIS.Geometry

    ''' <summary>
    ''' Only some of the ArcObjects geometry types are defined here, and 6, which ArcObjects uses
    ''' for paths, is skipped; each value that is kept matches the library.
    ''' </summary>
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryAny = 7
    End Enum

    Public Enum esriGeometryDimension
        esriGeometryNoDimension = 0
        esriGeometry0Dimension = 1
        esriGeometry1Dimension = 2
        esriGeometry2Dimension = 4
    End Enum

    Public Enum esriSRGeoCSType
        esriSRGeoCS_NAD1983 = 4269
    End Enum

    Public Interface ISpatialReference
        ReadOnly Property Name As String
    End Interface

    Public Interface ILinearUnit
        ReadOnly Property Name As String
    End Interface

    Public Interface IAngularUnit
        ReadOnly Property Name As String
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit As ILinearUnit
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit As IAngularUnit
    End Interface

    Public Interface IUnknownCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface ISpatialReferenceResolution
        Sub ConstructFromHorizon()
    End Interface

    Public Interface IGeometry
        ReadOnly Property Envelope As IEnvelope
        Property SpatialReference As ISpatialReference
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property GeometryType As esriGeometryType
        Sub Project(newReferenceSystem As ISpatialReference)
        Sub QueryEnvelope(outEnvelope As IEnvelope)
    End Interface

    Public Interface IGeometry5
        Inherits IGeometry
        ReadOnly Property CentroidEx As IPoint
    End Interface

    Public Interface IArea
        ReadOnly Property Area As Double
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        ''' <summary>
        ''' X and Y are read-only in this stub, whereas the ArcObjects IPoint lets callers set both,
        ''' so code that assigns them does not build against it.
        ''' </summary>
        ReadOnly Property X As Double
        ReadOnly Property Y As Double
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property XMax As Double
        Property YMin As Double
        Property YMax As Double
        Property Width As Double
        Property Height As Double
        Sub PutCoords(xMin As Double, yMin As Double, xMax As Double, yMax As Double)
        Sub CenterAt(p As IPoint)
        Sub Expand(dx As Double, dy As Double, asRatio As Boolean)
    End Interface

    Public Interface IPolygon
        Inherits IGeometry
        ReadOnly Property ExteriorRingCount As Integer
        ReadOnly Property Length As Double
        Sub SimplifyPreserveFromTo()
    End Interface

    Public Interface IPolyline
        Inherits IGeometry
        ReadOnly Property Length As Double
    End Interface

    Public Interface IProximityOperator
        Function ReturnDistance(other As IGeometry) As Double
    End Interface

    Public Interface ISegmentCollection
        Sub SetRectangle(inEnvelope As IEnvelope)
    End Interface

    Public Interface ITopologicalOperator
        Function Buffer(distance As Double) As IGeometry
        ReadOnly Property Boundary As IGeometry
        Function Intersect(other As IGeometry, resultDimension As esriGeometryDimension) As IGeometry
        Function Union(other As IGeometry) As IGeometry
        Sub Simplify()
    End Interface

End Namespace
