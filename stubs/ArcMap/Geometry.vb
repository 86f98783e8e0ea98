' Stand-in for the ArcMap host's object model (ESRI.ArcGIS): the Geometry part that the plug-in
' 001 calls. Plain classes instead of COM coclasses; no vendor code.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry
    ''' <summary>
    ''' Imitates the ArcObjects geometry and spatial reference types. Coordinate systems are told
    ''' apart by name. Geometries keep only a spatial reference and an extent, and a polygon is held
    ''' as a single envelope.
    ''' </summary>
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryPolygon = 4
    End Enum

    Public Enum esriTransformDirection
        esriTransformForward = 0
        esriTransformReverse = 1
    End Enum

    Public Interface ISpatialReference
        ReadOnly Property Name As String
        Sub GetDomain(ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double)
        Sub GetZDomain(ByRef outZMin As Double, ByRef outZMax As Double)
    End Interface

    Public Interface ISpatialReference2
        Inherits ISpatialReference
        Sub IsPrecisionEqual(ByVal otherSR As ISpatialReference, ByRef IsPrecisionEqual As Boolean)
        Function IsXYPrecisionEqual(ByVal otherSR As ISpatialReference) As Boolean
        Function IsZPrecisionEqual(ByVal otherSR As ISpatialReference) As Boolean
        Function IsMPrecisionEqual(ByVal otherSR As ISpatialReference) As Boolean
    End Interface

    Public Interface ISpatialReference3
        Inherits ISpatialReference2
    End Interface

    Public Interface IGeographicCoordinateSystem2
        Inherits ISpatialReference3
    End Interface

    Public Interface IProjectedCoordinateSystem5
        Inherits ISpatialReference3
        ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem2
    End Interface

    Public Interface IUnknownCoordinateSystem
        Inherits ISpatialReference3
    End Interface

    Public Interface IControlPrecision2
        Property IsHighPrecision As Boolean
    End Interface

    Public Interface ISpatialReferenceResolution
        Sub ConstructFromHorizon()
        Sub SetDefaultXYResolution()
        Sub SetDefaultZResolution()
    End Interface

    ''' <summary>What the stand-in's coordinate systems share: a system is told by its name, and
    ''' has a code where it is a known one.</summary>
    <Serializable()>
    Public MustInherit Class CoordinateSystem
        Implements ISpatialReference3, IClone, IControlPrecision2, ISpatialReferenceResolution

        Private ReadOnly mName As String
        Public ReadOnly Code As Integer

        Protected Sub New(ByVal aName As String, ByVal aCode As Integer)
            mName = aName
            Code = aCode
        End Sub

        Public ReadOnly Property Name As String Implements ISpatialReference.Name
            Get
                Return mName
            End Get
        End Property

        ''' <summary>
        ''' The X and Y domain is fixed at plus or minus 10,000,000 for every system, and the Z
        ''' domain below at plus or minus 100,000; ArcObjects returns the domain set on the spatial
        ''' reference.
        ''' </summary>
        Public Sub GetDomain(ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double) Implements ISpatialReference.GetDomain
            XMin = -10000000.0 : XMax = 10000000.0 : YMin = -10000000.0 : YMax = 10000000.0
        End Sub

        Public Sub GetZDomain(ByRef outZMin As Double, ByRef outZMax As Double) Implements ISpatialReference.GetZDomain
            outZMin = -100000.0 : outZMax = 100000.0
        End Sub

        ''' <summary>
        ''' Every precision comparison reports equal here, while ArcObjects compares the two
        ''' references' precision settings.
        ''' </summary>
        Public Sub IsPrecisionEqual(ByVal otherSR As ISpatialReference, ByRef IsPrecisionEqual As Boolean) Implements ISpatialReference2.IsPrecisionEqual
            IsPrecisionEqual = True
        End Sub

        Public Function IsXYPrecisionEqual(ByVal otherSR As ISpatialReference) As Boolean Implements ISpatialReference2.IsXYPrecisionEqual
            Return True
        End Function

        Public Function IsZPrecisionEqual(ByVal otherSR As ISpatialReference) As Boolean Implements ISpatialReference2.IsZPrecisionEqual
            Return True
        End Function

        Public Function IsMPrecisionEqual(ByVal otherSR As ISpatialReference) As Boolean Implements ISpatialReference2.IsMPrecisionEqual
            Return True
        End Function

        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function

        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            Return TypeOf other Is ISpatialReference AndAlso CType(other, ISpatialReference).Name = Name
        End Function

        Public Property IsHighPrecision As Boolean = True Implements IControlPrecision2.IsHighPrecision

        ''' <summary>
        ''' These resolution and domain setups do nothing here; ArcObjects sets the domain and
        ''' resolution on the reference.
        ''' </summary>
        Public Sub ConstructFromHorizon() Implements ISpatialReferenceResolution.ConstructFromHorizon
        End Sub

        Public Sub SetDefaultXYResolution() Implements ISpatialReferenceResolution.SetDefaultXYResolution
        End Sub

        Public Sub SetDefaultZResolution() Implements ISpatialReferenceResolution.SetDefaultZResolution
        End Sub
    End Class

    ''' <summary>A coordinate system that is known by its name only.</summary>
    <Serializable()>
    Public Class UnknownCoordinateSystemClass
        Inherits CoordinateSystem
        Implements IUnknownCoordinateSystem

        Public Sub New()
            MyBase.New("Unknown", 0)
        End Sub
    End Class

    ''' <summary>A geographic coordinate system (latitude and longitude on a datum).</summary>
    <Serializable()>
    Public Class GeographicCoordinateSystemClass
        Inherits CoordinateSystem
        Implements IGeographicCoordinateSystem2

        Public Sub New(ByVal aName As String, ByVal aCode As Integer)
            MyBase.New(aName, aCode)
        End Sub
    End Class

    ''' <summary>A projected coordinate system on its geographic one.</summary>
    <Serializable()>
    Public Class ProjectedCoordinateSystemClass
        Inherits CoordinateSystem
        Implements IProjectedCoordinateSystem5

        Private ReadOnly mGeographic As IGeographicCoordinateSystem2

        Public Sub New(ByVal aName As String, ByVal aCode As Integer, ByVal aGeographic As IGeographicCoordinateSystem2)
            MyBase.New(aName, aCode)
            mGeographic = aGeographic
        End Sub

        Public ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem2 Implements IProjectedCoordinateSystem5.GeographicCoordinateSystem
            Get
                Return mGeographic
            End Get
        End Property
    End Class

    Public Interface IGeoTransformation
        Sub GetSpatialReferences(ByRef fromSpatialReference As ISpatialReference, ByRef toSpatialReference As ISpatialReference)
    End Interface

    Public Interface IGeoTransformationOperationSet
        Sub Reset()
        Sub [Next](ByRef direction As esriTransformDirection, ByRef transformation As IGeoTransformation)
    End Interface

    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property IsEmpty As Boolean
        ReadOnly Property Envelope As IEnvelope
        Property SpatialReference As ISpatialReference
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
    End Interface

    Public Interface IGeometry2
        Inherits IGeometry
        Sub ProjectEx(ByVal newReferenceSystem As ISpatialReference, ByVal direction As esriTransformDirection, ByVal GeoTransformation As IGeoTransformation, ByVal bAngularDensify As Boolean, ByVal maxSegmentLength As Double, ByVal maxDeviation As Double)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property XMax As Double
        Property YMin As Double
        Property YMax As Double
        Property Width As Double
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
    End Interface

    Public Interface IPoint
        Inherits IGeometry2
        Property X As Double
        Property Y As Double
        Property Z As Double
        Sub SetEmpty()
    End Interface

    Public Interface IZAware
        Property ZAware As Boolean
    End Interface

    Public Interface IPolygon
        Inherits IGeometry2
        Sub Close()
    End Interface

    Public Interface ISegment
    End Interface

    Public Interface ISegmentCollection
        Sub AddSegment(ByVal inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface

    Public Interface IConstructCircularArc
        Sub ConstructCircle(ByVal centerPoint As IPoint, ByVal radius As Double, ByVal isCCW As Boolean)
    End Interface

    ''' <summary>Common part of the geometries: a spatial reference and an extent.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry2, IClone

        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public MustOverride ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
        Public MustOverride ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        ''' <summary>
        ''' Only the spatial reference is replaced and the coordinates stay as they are, whereas
        ''' ArcObjects reprojects them.
        ''' </summary>
        Public Sub Project(ByVal newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            SpatialReference = newReferenceSystem
        End Sub

        ''' <summary>
        ''' The direction, transformation and densify settings are ignored, so this acts exactly as
        ''' Project.
        ''' </summary>
        Public Sub ProjectEx(ByVal newReferenceSystem As ISpatialReference, ByVal direction As esriTransformDirection, ByVal GeoTransformation As IGeoTransformation, ByVal bAngularDensify As Boolean, ByVal maxSegmentLength As Double, ByVal maxDeviation As Double) Implements IGeometry2.ProjectEx
            SpatialReference = newReferenceSystem
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function

        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            Return other Is Me
        End Function
    End Class

    Public Class Point
        Inherits GeometryBase
        Implements IPoint, IZAware

        Private mEmpty As Boolean = True
        Private mX, mY, mZ As Double

        Public Property X As Double Implements IPoint.X
            Get
                Return mX
            End Get
            Set(ByVal value As Double)
                mX = value : mEmpty = False
            End Set
        End Property

        Public Property Y As Double Implements IPoint.Y
            Get
                Return mY
            End Get
            Set(ByVal value As Double)
                mY = value : mEmpty = False
            End Set
        End Property

        Public Property Z As Double Implements IPoint.Z
            Get
                Return mZ
            End Get
            Set(ByVal value As Double)
                mZ = value
            End Set
        End Property

        Public Property ZAware As Boolean Implements IZAware.ZAware

        Public Sub SetEmpty() Implements IPoint.SetEmpty
            mEmpty = True
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return mEmpty
            End Get
        End Property

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Dim lEnv As New Envelope
                lEnv.PutCoords(mX, mY, mX, mY)
                Return lEnv
            End Get
        End Property
    End Class

    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope

        Public Property XMin As Double Implements IEnvelope.XMin
        Public Property XMax As Double Implements IEnvelope.XMax
        Public Property YMin As Double Implements IEnvelope.YMin
        Public Property YMax As Double Implements IEnvelope.YMax

        Public Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
            Set(ByVal value As Double)
                XMax = XMin + value
            End Set
        End Property

        Public Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = XMin : Me.YMin = YMin : Me.XMax = XMax : Me.YMax = YMax
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                ' An envelope reports the polygon type here; ArcObjects reports an envelope type,
                ' which this enum lacks.
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        ''' <summary>
        ''' A new Envelope has all four bounds at zero, so it counts as not empty, unlike a new
        ''' ArcObjects envelope, which is empty.
        ''' </summary>
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return XMax < XMin OrElse YMax < YMin
            End Get
        End Property

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Return Me
            End Get
        End Property
    End Class

    ''' <summary>A polygon held as the envelope of its segments (circles and rectangles).</summary>
    Public Class Polygon
        Inherits GeometryBase
        Implements IPolygon, ISegmentCollection

        Private mEnv As Envelope

        ''' <summary>
        ''' Only circular arcs count, and each one replaces the whole extent with the circle's
        ''' bounding box; other segments are dropped, where ArcObjects appends every segment to the
        ''' polygon.
        ''' </summary>
        Public Sub AddSegment(ByVal inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            Dim lArc As CircularArc = TryCast(inSegment, CircularArc)
            If lArc Is Nothing Then Return
            mEnv = New Envelope
            mEnv.PutCoords(lArc.Center.X - lArc.Radius, lArc.Center.Y - lArc.Radius, lArc.Center.X + lArc.Radius, lArc.Center.Y + lArc.Radius)
        End Sub

        Public Sub Close() Implements IPolygon.Close
        End Sub

        Friend Sub SetEnvelope(ByVal aEnv As Envelope)
            mEnv = aEnv
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return mEnv Is Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Return mEnv
            End Get
        End Property
    End Class

    Public Class CircularArc
        Implements IConstructCircularArc, ISegment

        Friend Center As IPoint
        Friend Radius As Double

        ''' <summary>
        ''' The isCCW flag is ignored, because only the center and radius are kept.
        ''' </summary>
        Public Sub ConstructCircle(ByVal centerPoint As IPoint, ByVal radius As Double, ByVal isCCW As Boolean) Implements IConstructCircularArc.ConstructCircle
            Center = centerPoint
            Me.Radius = radius
        End Sub
    End Class
End Namespace
