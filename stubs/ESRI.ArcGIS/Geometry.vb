' Stand-in for ArcGIS Desktop's ArcObjects library esriGeometry (ESRI.ArcGIS.Geometry).
' This is not the real library: ArcGIS cannot be had here. This file declares the
' enumerations and interfaces the callers use; GeometryClasses.vb and
' GeometrySpatialReference.vb hold the classes doing the plain geometric work.

Namespace ESRI.ArcGIS.Geometry

#Region "Enumerations"
    ''' <summary>Geometry types.</summary>
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryAny = 7
        esriGeometryMultiPatch = 9
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryCircularArc = 14
        esriGeometryBag = 17
    End Enum

    ''' <summary>Topological dimension of a geometry.</summary>
    Public Enum esriGeometryDimension
        esriGeometryNoDimension = -1
        esriGeometry0Dimension = 1
        esriGeometry1Dimension = 2
        esriGeometry2Dimension = 4
    End Enum

    ''' <summary>How a curve is extended past its ends when querying.</summary>
    Public Enum esriSegmentExtension
        esriNoExtension = 0
        esriExtendAtFrom = 3
    End Enum

    ''' <summary>Parts of a geometry a hit test looks at.</summary>
    Public Enum esriGeometryHitPartType
        esriGeometryPartBoundary = 4
    End Enum
#End Region

#Region "Geometry interfaces"
    ''' <summary>Properties common to all geometries.</summary>
    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property Dimension As esriGeometryDimension
        ReadOnly Property Envelope As IEnvelope
        ReadOnly Property IsEmpty As Boolean
        Property SpatialReference As ISpatialReference
        Sub SnapToSpatialReference()
    End Interface

    Public Interface IGeometry5
        Inherits IGeometry
    End Interface

    ''' <summary>Z awareness of a geometry.</summary>
    Public Interface IZAware
        Property ZAware As Boolean
    End Interface

    ''' <summary>A two-dimensional point with an optional Z.</summary>
    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Property Z As Double
        Sub PutCoords(X As Double, Y As Double)
    End Interface

    ''' <summary>A rectangle with sides parallel to the axes.</summary>
    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property YMin As Double
        Property XMax As Double
        Property YMax As Double
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
        Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double)
        Sub Expand(dx As Double, dy As Double, asRatio As Boolean)
        Sub Union(inEnvelope As IEnvelope)
    End Interface

    Public Interface IEnvelope2
        Inherits IEnvelope
    End Interface

    ''' <summary>A one-dimensional geometry.</summary>
    Public Interface ICurve
        Inherits IGeometry
        ReadOnly Property Length As Double
        ReadOnly Property FromPoint As IPoint
        ReadOnly Property ToPoint As IPoint
        ReadOnly Property IsClosed As Boolean
        Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                  ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
    End Interface

    ''' <summary>A part of a path or ring between two points.</summary>
    Public Interface ISegment
        Inherits ICurve
        Sub QueryTangent(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, length As Double, tangent As ILine)
    End Interface

    ''' <summary>A straight segment.</summary>
    Public Interface ILine
        Inherits ISegment
        Sub PutCoords(from As IPoint, [to] As IPoint)
    End Interface

    Public Interface ILine2
        Inherits ILine
    End Interface

    ''' <summary>A segment on a circle.</summary>
    Public Interface ICircularArc
        Inherits ISegment
        ReadOnly Property Radius As Double
        ReadOnly Property CenterPoint As IPoint
    End Interface

    Public Interface IBezierCurve
        Inherits ISegment
    End Interface

    Public Interface IEllipticArc
        Inherits ISegment
    End Interface

    ''' <summary>Building a circular arc.</summary>
    Public Interface IConstructCircularArc2
        Sub ConstructCircle(cp As IPoint, r As Double, isCCW As Boolean)
        Sub ConstructThreePoints(from As IPoint, middle As IPoint, [to] As IPoint, useExistingCenter As Boolean)
    End Interface

    ''' <summary>The segments of a path, ring, polyline or polygon.</summary>
    Public Interface ISegmentCollection
        ReadOnly Property SegmentCount As Integer
        ReadOnly Property Segment(index As Integer) As ISegment
        Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub AddSegmentCollection(segments As ISegmentCollection)
    End Interface

    ''' <summary>The parts of a polyline or polygon.</summary>
    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount As Integer
        ReadOnly Property Geometry(index As Integer) As IGeometry
        Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface

    Public Interface IPolyline
        Inherits ICurve
    End Interface

    Public Interface IPolyline5
        Inherits IPolyline
    End Interface

    Public Interface IPolygon
        Inherits ICurve
        Sub Close()
    End Interface

    Public Interface IPolygon4
        Inherits IPolygon
    End Interface

    ''' <summary>Hit testing against a geometry.</summary>
    Public Interface IHitTest
        Function HitTest(QueryPoint As IPoint, searchRadius As Double, geometryPart As esriGeometryHitPartType, hitPoint As IPoint,
                         ByRef hitDistance As Double, ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean
    End Interface

    ''' <summary>Topological operations.</summary>
    Public Interface ITopologicalOperator
        Sub Simplify()
        ReadOnly Property Boundary As IGeometry
    End Interface

    Public Interface ITopologicalOperator4
        Inherits ITopologicalOperator
    End Interface

    ''' <summary>Spatial relations between geometries.</summary>
    Public Interface IRelationalOperator
        Function Contains(other As IGeometry) As Boolean
    End Interface

    Public Interface IRelationalOperator2
        Inherits IRelationalOperator
    End Interface
#End Region

#Region "Spatial reference interfaces"
    ''' <summary>A unit of measure.</summary>
    Public Interface IUnit
        ReadOnly Property Name As String
    End Interface

    Public Interface ILinearUnit
        Inherits IUnit
    End Interface

    Public Interface IAngularUnit
        Inherits IUnit
    End Interface

    ''' <summary>A spatial reference with its XY domain.</summary>
    Public Interface ISpatialReference
        ReadOnly Property Name As String
        Sub GetDomain(ByRef XMin As Double, ByRef XMax As Double, ByRef YMin As Double, ByRef YMax As Double)
        Sub SetDomain(XMin As Double, XMax As Double, YMin As Double, YMax As Double)
    End Interface

    Public Interface ISpatialReference2
        Inherits ISpatialReference
    End Interface

    Public Interface ISpatialReference3
        Inherits ISpatialReference2
    End Interface

    Public Interface IProjectedCoordinateSystem5
        Inherits ISpatialReference3
        ReadOnly Property CoordinateUnit As ILinearUnit
    End Interface

    Public Interface IGeographicCoordinateSystem2
        Inherits ISpatialReference3
        ReadOnly Property CoordinateUnit As IAngularUnit
    End Interface

    ''' <summary>Comparing coordinate systems.</summary>
    Public Interface ICompareCoordinateSystems
        Function IsEqualNoVCS(other As ISpatialReference) As Boolean
    End Interface
#End Region

End Namespace
