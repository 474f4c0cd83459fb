' Stand-in for ArcObjects (ESRI.ArcGIS.Geometry) written for this project: spatial references over ProjNET.
Imports PCS = ProjNet.CoordinateSystems
Imports PCT = ProjNet.CoordinateSystems.Transformations

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>
    ''' A coordinate system read from WKT (a .prj file). FromWkt gives a ProjectedCoordinateSystem,
    ''' a GeographicCoordinateSystem or, for missing or unreadable WKT, an UnknownCoordinateSystem.
    ''' </summary>
    Public MustInherit Class SpatialReferenceBase
        Implements ISpatialReference

        Private Shared ReadOnly _transforms As New Dictionary(Of String, PCT.MathTransform)

        Protected Sub New(wkt As String, cs As PCS.CoordinateSystem)
            Me.Wkt = wkt
            Me.CoordinateSystem = cs
        End Sub

        ''' <summary>The WKT the reference was made from (Nothing for an unknown system); written as the .prj.</summary>
        Public ReadOnly Property Wkt As String
        Public ReadOnly Property CoordinateSystem As PCS.CoordinateSystem

        Public Overridable ReadOnly Property Name As String Implements ISpatialReference.Name
            Get
                Return CoordinateSystem.Name
            End Get
        End Property

        Public Shared Function FromWkt(wkt As String) As ISpatialReference
            If String.IsNullOrWhiteSpace(wkt) Then Return New UnknownCoordinateSystem()
            Dim cs As PCS.CoordinateSystem
            Try
                cs = DirectCast(New PCS.CoordinateSystemFactory().CreateFromWkt(wkt.Trim()), PCS.CoordinateSystem)
            Catch
                Return New UnknownCoordinateSystem()
            End Try
            If TypeOf cs Is PCS.ProjectedCoordinateSystem Then Return New ProjectedCoordinateSystem(wkt.Trim(), DirectCast(cs, PCS.ProjectedCoordinateSystem))
            If TypeOf cs Is PCS.GeographicCoordinateSystem Then Return New GeographicCoordinateSystem(wkt.Trim(), DirectCast(cs, PCS.GeographicCoordinateSystem))
            Return New UnknownCoordinateSystem()
        End Function

        ''' <summary>The spatial reference of a .prj file; unknown when the file is missing.</summary>
        Public Shared Function FromPrjFile(prjPath As String) As ISpatialReference
            If Not System.IO.File.Exists(prjPath) Then Return New UnknownCoordinateSystem()
            Return FromWkt(System.IO.File.ReadAllText(prjPath))
        End Function

        ''' <summary>WKT of a spatial reference, Nothing when it is Nothing or unknown.</summary>
        Public Shared Function ToWkt(sr As ISpatialReference) As String
            Dim b = TryCast(sr, SpatialReferenceBase)
            Return If(b Is Nothing, Nothing, b.Wkt)
        End Function

        Public Shared Function IsKnown(sr As ISpatialReference) As Boolean
            Dim b = TryCast(sr, SpatialReferenceBase)
            Return b IsNot Nothing AndAlso b.CoordinateSystem IsNot Nothing
        End Function

        Public Shared Function SameAs(a As ISpatialReference, b As ISpatialReference) As Boolean
            If a Is b Then Return True
            If Not IsKnown(a) OrElse Not IsKnown(b) Then Return Not IsKnown(a) AndAlso Not IsKnown(b)
            Dim ba = DirectCast(a, SpatialReferenceBase), bb = DirectCast(b, SpatialReferenceBase)
            Return ba.Wkt = bb.Wkt OrElse ba.CoordinateSystem.EqualParams(bb.CoordinateSystem)
        End Function

        ''' <summary>The transform between two known systems, Nothing when either is unknown or both are the same.</summary>
        Public Shared Function GetTransform(source As ISpatialReference, target As ISpatialReference) As PCT.MathTransform
            If Not IsKnown(source) OrElse Not IsKnown(target) OrElse SameAs(source, target) Then Return Nothing
            Dim s = DirectCast(source, SpatialReferenceBase), t = DirectCast(target, SpatialReferenceBase)
            Dim key As String = s.Wkt & ChrW(1) & t.Wkt
            SyncLock _transforms
                Dim mt As PCT.MathTransform = Nothing
                If Not _transforms.TryGetValue(key, mt) Then
                    mt = New PCT.CoordinateTransformationFactory().CreateFromCoordinateSystems(s.CoordinateSystem, t.CoordinateSystem).MathTransform
                    _transforms(key) = mt
                End If
                Return mt
            End SyncLock
        End Function
    End Class

    ''' <summary>
    ''' Unlike the ArcObjects class, this projected system does not implement
    ''' ISpatialReferenceResolution, so casting it to that interface fails here; in this stub only
    ''' GeographicCoordinateSystem implements it.
    ''' </summary>
    Public Class ProjectedCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IProjectedCoordinateSystem

        Public Sub New(wkt As String, cs As PCS.ProjectedCoordinateSystem)
            MyBase.New(wkt, cs)
        End Sub

        Public ReadOnly Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem.CoordinateUnit
            Get
                Dim u = DirectCast(CoordinateSystem, PCS.ProjectedCoordinateSystem).LinearUnit
                Return New LinearUnit(u.Name)
            End Get
        End Property
    End Class

    Public Class GeographicCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IGeographicCoordinateSystem, ISpatialReferenceResolution

        Public Sub New(wkt As String, cs As PCS.GeographicCoordinateSystem)
            MyBase.New(wkt, cs)
        End Sub

        Public ReadOnly Property CoordinateUnit As IAngularUnit Implements IGeographicCoordinateSystem.CoordinateUnit
            Get
                Dim n As String = DirectCast(CoordinateSystem, PCS.GeographicCoordinateSystem).AngularUnit.Name
                If String.Equals(n, "degree", StringComparison.OrdinalIgnoreCase) Then n = "Degree"
                Return New AngularUnit(n)
            End Get
        End Property

        ''' <summary>Resolution and tolerance are not modelled; coordinates keep full double precision.</summary>
        Public Sub ConstructFromHorizon() Implements ISpatialReferenceResolution.ConstructFromHorizon
        End Sub
    End Class

    ''' <summary>
    ''' ArcObjects' UnknownCoordinateSystem also implements ISpatialReferenceResolution, which this
    ''' stub class does not, so that cast fails here too.
    ''' </summary>
    Public Class UnknownCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IUnknownCoordinateSystem

        Public Sub New()
            MyBase.New(Nothing, Nothing)
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Unknown"
            End Get
        End Property
    End Class

    Public Class LinearUnit
        Implements ILinearUnit
        Public Sub New(name As String)
            Select Case If(name, "").ToLowerInvariant()
                Case "metre", "meter", "metres", "meters" : name = "Meter"
            End Select
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String Implements ILinearUnit.Name
    End Class

    Public Class AngularUnit
        Implements IAngularUnit
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String Implements IAngularUnit.Name
    End Class

    Public Class SpatialReferenceEnvironment
        Public Const NAD1983Wkt As String = "GEOGCS[""GCS_North_American_1983"",DATUM[""D_North_American_1983"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]"
        Public Const WGS1984Wkt As String = "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]"

        Public Function CreateGeographicCoordinateSystem(gcsType As Integer) As IGeographicCoordinateSystem
            Select Case gcsType
                Case esriSRGeoCSType.esriSRGeoCS_NAD1983 : Return DirectCast(SpatialReferenceBase.FromWkt(NAD1983Wkt), IGeographicCoordinateSystem)
                ' Only NAD 1983 (4269) is built here, and any other esriSRGeoCSType value throws
                ' ArgumentException, whereas the ArcObjects factory builds each of its predefined
                ' geographic systems.
                Case Else : Throw New ArgumentException("Unsupported geographic coordinate system " & gcsType)
            End Select
        End Function
    End Class

End Namespace
