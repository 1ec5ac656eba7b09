' Stand-in for ArcGIS Desktop's ArcObjects library esriGeometry (ESRI.ArcGIS.Geometry):
' the geometry classes. This is not the real library: ArcGIS cannot be had here. The
' classes do plain planar geometry (lengths, nearest points, circles through three
' points, envelopes, ring orientation) on the members the callers use.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

#Region "Shared work"
    ''' <summary>The work each segment class does for the paths and rings holding it.</summary>
    Friend Interface ISegmentWork
        Function Copy() As ISegment
        Function Reversed() As ISegment
        ''' <summary>Distance from (x, y) to the segment; the nearest point, its distance along and the side.</summary>
        Function Nearest(x As Double, y As Double, ByRef along As Double, ByRef nx As Double, ByRef ny As Double, ByRef rightSide As Boolean) As Double
        ''' <summary>The point at a distance along and the unit tangent there.</summary>
        Sub PointAt(along As Double, ByRef x As Double, ByRef y As Double, ByRef tx As Double, ByRef ty As Double)
        ''' <summary>The segment's part of the signed area (counterclockwise positive) of a ring.</summary>
        Function AreaTerm() As Double
        Sub AddBounds(bounds As EnvelopeClass)
        Sub Snap(resolution As Double)
    End Interface

    Friend Module GeometryWork
        Friend Const Tolerance As Double = 0.000000001

        Friend Function NewPoint(x As Double, y As Double) As IPoint
            Dim result As New PointClass
            result.PutCoords(x, y)
            Return result
        End Function

        Friend Function SamePlace(a As IPoint, b As IPoint) As Boolean
            If a Is Nothing OrElse b Is Nothing OrElse a.IsEmpty OrElse b.IsEmpty Then Return False
            Return Math.Abs(a.X - b.X) <= Tolerance AndAlso Math.Abs(a.Y - b.Y) <= Tolerance
        End Function

        Friend Function IsGiven(position As Object) As Boolean
            Return position IsNot Nothing AndAlso Not TypeOf position Is System.Reflection.Missing
        End Function

        Friend Function SnapValue(value As Double, resolution As Double) As Double
            Return Math.Round(value / resolution) * resolution
        End Function

        Friend Function ResolutionOf(spatialReference As ISpatialReference) As Double
            Dim sr As SpatialReferenceWork = TryCast(spatialReference, SpatialReferenceWork)
            If sr Is Nothing Then Return 0
            Return sr.XYResolution
        End Function

        ''' <summary>Total length of segments.</summary>
        Friend Function LengthOf(segments As IEnumerable(Of ISegment)) As Double
            Dim total As Double = 0
            For Each seg As ISegment In segments
                total += seg.Length
            Next
            Return total
        End Function

        ''' <summary>Nearest point over segments in order; along is counted from the first segment's start.</summary>
        Friend Function NearestOn(segments As IList(Of ISegment), inPoint As IPoint, ByRef along As Double, ByRef nx As Double, ByRef ny As Double,
                                  ByRef rightSide As Boolean, ByRef segmentIndex As Integer) As Double
            Dim best As Double = Double.MaxValue
            Dim walked As Double = 0
            segmentIndex = -1
            For i As Integer = 0 To segments.Count - 1
                Dim a As Double = 0, x As Double = 0, y As Double = 0, r As Boolean = False
                Dim d As Double = CType(segments(i), ISegmentWork).Nearest(inPoint.X, inPoint.Y, a, x, y, r)
                If d < best Then
                    best = d : along = walked + a : nx = x : ny = y : rightSide = r : segmentIndex = i
                End If
                walked += segments(i).Length
            Next
            Return best
        End Function

        ''' <summary>Fills a curve's query outputs from the nearest point over its segments.</summary>
        Friend Sub QueryNearest(segments As IList(Of ISegment), inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
            Dim along As Double = 0, x As Double = 0, y As Double = 0, index As Integer = -1
            distanceFromCurve = NearestOn(segments, inPoint, along, x, y, bRightSide, index)
            If index < 0 Then Return
            Dim total As Double = LengthOf(segments)
            distanceAlongCurve = If(asRatio AndAlso total > 0, along / total, along)
            If outPoint IsNot Nothing Then outPoint.PutCoords(x, y)
        End Sub

        Friend Function BoundsOf(segments As IEnumerable(Of ISegment)) As EnvelopeClass
            Dim bounds As New EnvelopeClass
            For Each seg As ISegment In segments
                CType(seg, ISegmentWork).AddBounds(bounds)
            Next
            Return bounds
        End Function

        ''' <summary>Signed area enclosed by segments (counterclockwise positive).</summary>
        Friend Function SignedArea(segments As IEnumerable(Of ISegment)) As Double
            Dim area As Double = 0
            For Each seg As ISegment In segments
                area += CType(seg, ISegmentWork).AreaTerm()
            Next
            Return area
        End Function

        ''' <summary>Adds a segment at the end, or before/after the given index.</summary>
        Friend Sub InsertSegment(segments As List(Of ISegment), inSegment As ISegment, before As Object, after As Object)
            If IsGiven(before) Then
                segments.Insert(CInt(before), inSegment)
            ElseIf IsGiven(after) Then
                segments.Insert(CInt(after) + 1, inSegment)
            Else
                segments.Add(inSegment)
            End If
        End Sub
    End Module
#End Region

#Region "Point"
    ''' <summary>A point; empty until its coordinates are put.</summary>
    Public Class PointClass
        Implements IPoint, IGeometry5, IZAware, IClone

        Private _x As Double = Double.NaN
        Private _y As Double = Double.NaN
        Private _z As Double = Double.NaN
        Private _zAware As Boolean = False
        Private _spatialReference As ISpatialReference = Nothing

        Public Property X As Double Implements IPoint.X
            Get
                Return _x
            End Get
            Set(value As Double)
                _x = value
            End Set
        End Property

        Public Property Y As Double Implements IPoint.Y
            Get
                Return _y
            End Get
            Set(value As Double)
                _y = value
            End Set
        End Property

        Public Property Z As Double Implements IPoint.Z
            Get
                Return _z
            End Get
            Set(value As Double)
                _z = value
            End Set
        End Property

        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            _x = X
            _y = Y
        End Sub

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Return esriGeometryDimension.esriGeometry0Dimension
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim result As New EnvelopeClass
                If Not IsEmpty Then result.PutCoords(_x, _y, _x, _y)
                result.SpatialReference = _spatialReference
                Return result
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(_x) OrElse Double.IsNaN(_y)
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return _spatialReference
            End Get
            Set(value As ISpatialReference)
                _spatialReference = value
            End Set
        End Property

        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
            Dim resolution As Double = ResolutionOf(_spatialReference)
            If resolution <= 0 OrElse IsEmpty Then Return
            _x = SnapValue(_x, resolution)
            _y = SnapValue(_y, resolution)
        End Sub

        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return _zAware
            End Get
            Set(value As Boolean)
                _zAware = value
            End Set
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As New PointClass
            result.PutCoords(_x, _y)
            result.Z = _z
            result.ZAware = _zAware
            result.SpatialReference = _spatialReference
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim otherPoint As IPoint = TryCast(other, IPoint)
            If otherPoint Is Nothing Then Return False
            If IsEmpty OrElse otherPoint.IsEmpty Then Return IsEmpty = otherPoint.IsEmpty
            Return otherPoint.X = _x AndAlso otherPoint.Y = _y
        End Function
    End Class

    ''' <summary>A point (creatable under its interface name).</summary>
    Public Class Point
        Inherits PointClass
    End Class
#End Region

#Region "Envelope"
    ''' <summary>A rectangle with sides parallel to the axes; empty until its coordinates are put.</summary>
    Public Class EnvelopeClass
        Implements IEnvelope2, IGeometry5, IRelationalOperator2, IClone

        Private _xMin As Double = Double.NaN
        Private _yMin As Double = Double.NaN
        Private _xMax As Double = Double.NaN
        Private _yMax As Double = Double.NaN
        Private _spatialReference As ISpatialReference = Nothing

        Public Property XMin As Double Implements IEnvelope.XMin
            Get
                Return _xMin
            End Get
            Set(value As Double)
                _xMin = value
            End Set
        End Property

        Public Property YMin As Double Implements IEnvelope.YMin
            Get
                Return _yMin
            End Get
            Set(value As Double)
                _yMin = value
            End Set
        End Property

        Public Property XMax As Double Implements IEnvelope.XMax
            Get
                Return _xMax
            End Get
            Set(value As Double)
                _xMax = value
            End Set
        End Property

        Public Property YMax As Double Implements IEnvelope.YMax
            Get
                Return _yMax
            End Get
            Set(value As Double)
                _yMax = value
            End Set
        End Property

        Public Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double) Implements IEnvelope.PutCoords
            _xMin = Math.Min(XMin, XMax)
            _xMax = Math.Max(XMin, XMax)
            _yMin = Math.Min(YMin, YMax)
            _yMax = Math.Max(YMin, YMax)
        End Sub

        ''' <summary>With asRatio the size is scaled about the centre, otherwise dx and dy are added on each side.</summary>
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If IsEmpty Then Return
            If asRatio Then
                Dim cx As Double = (_xMin + _xMax) / 2, cy As Double = (_yMin + _yMax) / 2
                Dim halfWidth As Double = (_xMax - _xMin) * dx / 2, halfHeight As Double = (_yMax - _yMin) * dy / 2
                PutCoords(cx - halfWidth, cy - halfHeight, cx + halfWidth, cy + halfHeight)
            Else
                PutCoords(_xMin - dx, _yMin - dy, _xMax + dx, _yMax + dy)
            End If
        End Sub

        Public Sub Union(inEnvelope As IEnvelope) Implements IEnvelope.Union
            If inEnvelope Is Nothing OrElse inEnvelope.IsEmpty Then Return
            If IsEmpty Then
                PutCoords(inEnvelope.XMin, inEnvelope.YMin, inEnvelope.XMax, inEnvelope.YMax)
            Else
                PutCoords(Math.Min(_xMin, inEnvelope.XMin), Math.Min(_yMin, inEnvelope.YMin),
                          Math.Max(_xMax, inEnvelope.XMax), Math.Max(_yMax, inEnvelope.YMax))
            End If
        End Sub

        ''' <summary>Grows the envelope to take in a point.</summary>
        Friend Sub Include(x As Double, y As Double)
            If IsEmpty Then
                PutCoords(x, y, x, y)
            Else
                PutCoords(Math.Min(_xMin, x), Math.Min(_yMin, y), Math.Max(_xMax, x), Math.Max(_yMax, y))
            End If
        End Sub

        ''' <summary>True when the other geometry's envelope lies inside this one (edges included).</summary>
        Public Function Contains(other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            If other Is Nothing OrElse IsEmpty OrElse other.IsEmpty Then Return False
            Dim box As IEnvelope = other.Envelope
            Return box.XMin >= _xMin AndAlso box.XMax <= _xMax AndAlso box.YMin >= _yMin AndAlso box.YMax <= _yMax
        End Function

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Return esriGeometryDimension.esriGeometry2Dimension
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Return CType(Clone(), IEnvelope)
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(_xMin) OrElse Double.IsNaN(_yMin) OrElse Double.IsNaN(_xMax) OrElse Double.IsNaN(_yMax)
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return _spatialReference
            End Get
            Set(value As ISpatialReference)
                _spatialReference = value
            End Set
        End Property

        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
            Dim resolution As Double = ResolutionOf(_spatialReference)
            If resolution <= 0 OrElse IsEmpty Then Return
            PutCoords(SnapValue(_xMin, resolution), SnapValue(_yMin, resolution), SnapValue(_xMax, resolution), SnapValue(_yMax, resolution))
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As New EnvelopeClass
            If Not IsEmpty Then result.PutCoords(_xMin, _yMin, _xMax, _yMax)
            result.SpatialReference = _spatialReference
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim box As IEnvelope = TryCast(other, IEnvelope)
            If box Is Nothing Then Return False
            If IsEmpty OrElse box.IsEmpty Then Return IsEmpty = box.IsEmpty
            Return box.XMin = _xMin AndAlso box.YMin = _yMin AndAlso box.XMax = _xMax AndAlso box.YMax = _yMax
        End Function
    End Class

    ''' <summary>An envelope (creatable under its interface name).</summary>
    Public Class Envelope
        Inherits EnvelopeClass
    End Class
#End Region

#Region "Segments"
    ''' <summary>A straight segment between two points.</summary>
    Public Class LineClass
        Implements ILine2, IGeometry5, IClone, ISegmentWork

        Private _fromX As Double = Double.NaN, _fromY As Double = Double.NaN
        Private _toX As Double = Double.NaN, _toY As Double = Double.NaN
        Private _spatialReference As ISpatialReference = Nothing

        Public Sub PutCoords(from As IPoint, [to] As IPoint) Implements ILine.PutCoords
            _fromX = from.X : _fromY = from.Y
            _toX = [to].X : _toY = [to].Y
        End Sub

        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return NewPoint(_fromX, _fromY)
            End Get
        End Property

        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Return NewPoint(_toX, _toY)
            End Get
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                If IsEmpty Then Return 0
                Return Math.Sqrt((_toX - _fromX) ^ 2 + (_toY - _fromY) ^ 2)
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean Implements ICurve.IsClosed
            Get
                Return SamePlace(FromPoint, ToPoint)
            End Get
        End Property

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                         ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            QueryNearest(New ISegment() {Me}, inPoint, asRatio, outPoint, distanceAlongCurve, distanceFromCurve, bRightSide)
        End Sub

        ''' <summary>The tangent of a line is the line's own direction, starting at the given distance.</summary>
        Public Sub QueryTangent(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, length As Double, tangent As ILine) Implements ISegment.QueryTangent
            Dim along As Double = If(asRatio, distanceAlongCurve * Me.Length, distanceAlongCurve)
            Dim x As Double = 0, y As Double = 0, tx As Double = 0, ty As Double = 0
            CType(Me, ISegmentWork).PointAt(along, x, y, tx, ty)
            tangent.PutCoords(NewPoint(x, y), NewPoint(x + tx * length, y + ty * length))
        End Sub

        Private Function Nearest(x As Double, y As Double, ByRef along As Double, ByRef nx As Double, ByRef ny As Double, ByRef rightSide As Boolean) As Double Implements ISegmentWork.Nearest
            Dim dx As Double = _toX - _fromX, dy As Double = _toY - _fromY
            Dim lengthSquared As Double = dx * dx + dy * dy
            Dim t As Double = 0
            If lengthSquared > 0 Then t = Math.Max(0, Math.Min(1, ((x - _fromX) * dx + (y - _fromY) * dy) / lengthSquared))
            nx = _fromX + t * dx
            ny = _fromY + t * dy
            along = t * Math.Sqrt(lengthSquared)
            rightSide = (dx * (y - _fromY) - dy * (x - _fromX)) < 0
            Return Math.Sqrt((x - nx) ^ 2 + (y - ny) ^ 2)
        End Function

        Private Sub PointAt(along As Double, ByRef x As Double, ByRef y As Double, ByRef tx As Double, ByRef ty As Double) Implements ISegmentWork.PointAt
            Dim total As Double = Length
            If total = 0 Then
                x = _fromX : y = _fromY : tx = 0 : ty = 0
                Return
            End If
            tx = (_toX - _fromX) / total
            ty = (_toY - _fromY) / total
            x = _fromX + tx * along
            y = _fromY + ty * along
        End Sub

        Private Function AreaTerm() As Double Implements ISegmentWork.AreaTerm
            Return (_fromX * _toY - _toX * _fromY) / 2
        End Function

        Private Sub AddBounds(bounds As EnvelopeClass) Implements ISegmentWork.AddBounds
            If IsEmpty Then Return
            bounds.Include(_fromX, _fromY)
            bounds.Include(_toX, _toY)
        End Sub

        Private Sub Snap(resolution As Double) Implements ISegmentWork.Snap
            _fromX = SnapValue(_fromX, resolution) : _fromY = SnapValue(_fromY, resolution)
            _toX = SnapValue(_toX, resolution) : _toY = SnapValue(_toY, resolution)
        End Sub

        Private Function Copy() As ISegment Implements ISegmentWork.Copy
            Return CType(Clone(), ISegment)
        End Function

        Private Function Reversed() As ISegment Implements ISegmentWork.Reversed
            Dim result As New LineClass
            result.PutCoords(ToPoint, FromPoint)
            Return result
        End Function

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Return esriGeometryDimension.esriGeometry1Dimension
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim bounds As New EnvelopeClass
                AddBounds(bounds)
                Return bounds
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(_fromX) OrElse Double.IsNaN(_fromY) OrElse Double.IsNaN(_toX) OrElse Double.IsNaN(_toY)
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return _spatialReference
            End Get
            Set(value As ISpatialReference)
                _spatialReference = value
            End Set
        End Property

        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
            Dim resolution As Double = ResolutionOf(_spatialReference)
            If resolution > 0 AndAlso Not IsEmpty Then Snap(resolution)
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As New LineClass
            result._fromX = _fromX : result._fromY = _fromY
            result._toX = _toX : result._toY = _toY
            result.SpatialReference = _spatialReference
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim otherLine As ILine = TryCast(other, ILine)
            If otherLine Is Nothing Then Return False
            Return CType(FromPoint, IClone).IsEqual(CType(otherLine.FromPoint, IClone)) AndAlso CType(ToPoint, IClone).IsEqual(CType(otherLine.ToPoint, IClone))
        End Function
    End Class

    ''' <summary>A line (creatable under its interface name).</summary>
    Public Class Line
        Inherits LineClass
    End Class

    ''' <summary>
    ''' An arc of a circle: a centre, a radius, the angle of its start point and its signed
    ''' central angle (counterclockwise positive). A full circle has a central angle of 2 pi.
    ''' </summary>
    Public Class CircularArcClass
        Implements ICircularArc, IConstructCircularArc2, IGeometry5, IClone, ISegmentWork

        Private _centerX As Double = Double.NaN, _centerY As Double = Double.NaN
        Private _radius As Double = 0
        Private _fromAngle As Double = 0
        Private _centralAngle As Double = 0
        Private _spatialReference As ISpatialReference = Nothing

        ''' <summary>A full circle about the centre, starting and ending east of it.</summary>
        Public Sub ConstructCircle(cp As IPoint, r As Double, isCCW As Boolean) Implements IConstructCircularArc2.ConstructCircle
            _centerX = cp.X : _centerY = cp.Y
            _radius = r
            _fromAngle = 0
            _centralAngle = If(isCCW, 2 * Math.PI, -2 * Math.PI)
        End Sub

        ''' <summary>
        ''' The arc from the from point through the middle point to the to point. The centre is
        ''' where the perpendicular bisectors meet; collinear points leave the arc empty. When
        ''' from and to coincide the arc is the full circle with the middle point opposite.
        ''' </summary>
        Public Sub ConstructThreePoints(from As IPoint, middle As IPoint, [to] As IPoint, useExistingCenter As Boolean) Implements IConstructCircularArc2.ConstructThreePoints
            Dim ax As Double = from.X, ay As Double = from.Y
            Dim bx As Double = middle.X, by As Double = middle.Y
            Dim cx As Double = [to].X, cy As Double = [to].Y
            If SamePlace(from, [to]) Then
                If SamePlace(from, middle) Then
                    SetEmpty()
                    Return
                End If
                _centerX = (ax + bx) / 2 : _centerY = (ay + by) / 2
                _radius = Math.Sqrt((ax - _centerX) ^ 2 + (ay - _centerY) ^ 2)
                _fromAngle = Math.Atan2(ay - _centerY, ax - _centerX)
                _centralAngle = 2 * Math.PI
                Return
            End If

            Dim d As Double = 2 * (ax * (by - cy) + bx * (cy - ay) + cx * (ay - by))
            If Math.Abs(d) < Tolerance Then
                SetEmpty()
                Return
            End If
            Dim a2 As Double = ax * ax + ay * ay, b2 As Double = bx * bx + by * by, c2 As Double = cx * cx + cy * cy
            _centerX = (a2 * (by - cy) + b2 * (cy - ay) + c2 * (ay - by)) / d
            _centerY = (a2 * (cx - bx) + b2 * (ax - cx) + c2 * (bx - ax)) / d
            _radius = Math.Sqrt((ax - _centerX) ^ 2 + (ay - _centerY) ^ 2)
            _fromAngle = Math.Atan2(ay - _centerY, ax - _centerX)
            Dim sweep As Double = Math.Atan2(cy - _centerY, cx - _centerX) - _fromAngle
            ' d > 0 means from, middle and to turn counterclockwise.
            If d > 0 Then
                While sweep <= 0 : sweep += 2 * Math.PI : End While
            Else
                While sweep >= 0 : sweep -= 2 * Math.PI : End While
            End If
            _centralAngle = sweep
        End Sub

        Private Sub SetEmpty()
            _centerX = Double.NaN : _centerY = Double.NaN
            _radius = 0 : _fromAngle = 0 : _centralAngle = 0
        End Sub

        Public ReadOnly Property Radius As Double Implements ICircularArc.Radius
            Get
                Return _radius
            End Get
        End Property

        Public ReadOnly Property CenterPoint As IPoint Implements ICircularArc.CenterPoint
            Get
                Return NewPoint(_centerX, _centerY)
            End Get
        End Property

        Private Function PointAtAngle(angle As Double) As IPoint
            Return NewPoint(_centerX + _radius * Math.Cos(angle), _centerY + _radius * Math.Sin(angle))
        End Function

        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return PointAtAngle(_fromAngle)
            End Get
        End Property

        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                ' A full circle ends where it starts.
                If Math.Abs(Math.Abs(_centralAngle) - 2 * Math.PI) < Tolerance Then Return PointAtAngle(_fromAngle)
                Return PointAtAngle(_fromAngle + _centralAngle)
            End Get
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return _radius * Math.Abs(_centralAngle)
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean Implements ICurve.IsClosed
            Get
                Return Not IsEmpty AndAlso SamePlace(FromPoint, ToPoint)
            End Get
        End Property

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                         ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            QueryNearest(New ISegment() {Me}, inPoint, asRatio, outPoint, distanceAlongCurve, distanceFromCurve, bRightSide)
        End Sub

        Public Sub QueryTangent(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, length As Double, tangent As ILine) Implements ISegment.QueryTangent
            Dim along As Double = If(asRatio, distanceAlongCurve * Me.Length, distanceAlongCurve)
            Dim x As Double = 0, y As Double = 0, tx As Double = 0, ty As Double = 0
            PointAt(along, x, y, tx, ty)
            tangent.PutCoords(NewPoint(x, y), NewPoint(x + tx * length, y + ty * length))
        End Sub

        ''' <summary>How far round from the start, in the arc's direction, an angle lies (0 to 2 pi).</summary>
        Private Function SweepTo(angle As Double) As Double
            Dim offset As Double = If(_centralAngle >= 0, angle - _fromAngle, _fromAngle - angle)
            offset = offset Mod (2 * Math.PI)
            If offset < 0 Then offset += 2 * Math.PI
            Return offset
        End Function

        Private Function Nearest(x As Double, y As Double, ByRef along As Double, ByRef nx As Double, ByRef ny As Double, ByRef rightSide As Boolean) As Double Implements ISegmentWork.Nearest
            Dim fromCentre As Double = Math.Sqrt((x - _centerX) ^ 2 + (y - _centerY) ^ 2)
            ' Right of a counterclockwise arc is outside the circle, right of a clockwise one inside.
            rightSide = If(_centralAngle >= 0, fromCentre > _radius, fromCentre < _radius)
            Dim sweep As Double = SweepTo(Math.Atan2(y - _centerY, x - _centerX))
            If fromCentre > 0 AndAlso sweep <= Math.Abs(_centralAngle) Then
                nx = _centerX + (x - _centerX) * _radius / fromCentre
                ny = _centerY + (y - _centerY) * _radius / fromCentre
                along = sweep * _radius
                Return Math.Abs(fromCentre - _radius)
            End If
            Dim startPoint As IPoint = FromPoint, endPoint As IPoint = ToPoint
            Dim toStart As Double = Math.Sqrt((x - startPoint.X) ^ 2 + (y - startPoint.Y) ^ 2)
            Dim toEnd As Double = Math.Sqrt((x - endPoint.X) ^ 2 + (y - endPoint.Y) ^ 2)
            If toStart <= toEnd Then
                nx = startPoint.X : ny = startPoint.Y : along = 0
                Return toStart
            End If
            nx = endPoint.X : ny = endPoint.Y : along = Length
            Return toEnd
        End Function

        Private Sub PointAt(along As Double, ByRef x As Double, ByRef y As Double, ByRef tx As Double, ByRef ty As Double) Implements ISegmentWork.PointAt
            Dim direction As Double = If(_centralAngle >= 0, 1.0, -1.0)
            Dim angle As Double = _fromAngle
            If _radius > 0 Then angle += direction * along / _radius
            x = _centerX + _radius * Math.Cos(angle)
            y = _centerY + _radius * Math.Sin(angle)
            tx = -direction * Math.Sin(angle)
            ty = direction * Math.Cos(angle)
        End Sub

        ''' <summary>Half the integral of x dy - y dx along the arc.</summary>
        Private Function AreaTerm() As Double Implements ISegmentWork.AreaTerm
            If IsEmpty Then Return 0
            Dim a0 As Double = _fromAngle, a1 As Double = _fromAngle + _centralAngle
            Return (_radius * (_centerX * (Math.Sin(a1) - Math.Sin(a0)) - _centerY * (Math.Cos(a1) - Math.Cos(a0))) + _radius * _radius * _centralAngle) / 2
        End Function

        Private Sub AddBounds(bounds As EnvelopeClass) Implements ISegmentWork.AddBounds
            If IsEmpty Then Return
            Dim startPoint As IPoint = FromPoint, endPoint As IPoint = ToPoint
            bounds.Include(startPoint.X, startPoint.Y)
            bounds.Include(endPoint.X, endPoint.Y)
            For quarter As Integer = 0 To 3
                Dim angle As Double = quarter * Math.PI / 2
                If SweepTo(angle) <= Math.Abs(_centralAngle) Then
                    bounds.Include(_centerX + _radius * Math.Cos(angle), _centerY + _radius * Math.Sin(angle))
                End If
            Next
        End Sub

        Private Sub Snap(resolution As Double) Implements ISegmentWork.Snap
            _centerX = SnapValue(_centerX, resolution)
            _centerY = SnapValue(_centerY, resolution)
        End Sub

        Private Function Copy() As ISegment Implements ISegmentWork.Copy
            Return CType(Clone(), ISegment)
        End Function

        Private Function Reversed() As ISegment Implements ISegmentWork.Reversed
            Dim result As CircularArcClass = CType(Clone(), CircularArcClass)
            result._fromAngle = _fromAngle + _centralAngle
            result._centralAngle = -_centralAngle
            Return result
        End Function

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryCircularArc
            End Get
        End Property

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Return esriGeometryDimension.esriGeometry1Dimension
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim bounds As New EnvelopeClass
                AddBounds(bounds)
                Return bounds
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(_centerX) OrElse Double.IsNaN(_centerY)
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return _spatialReference
            End Get
            Set(value As ISpatialReference)
                _spatialReference = value
            End Set
        End Property

        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
            Dim resolution As Double = ResolutionOf(_spatialReference)
            If resolution > 0 AndAlso Not IsEmpty Then Snap(resolution)
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As CircularArcClass = CType(MemberwiseClone(), CircularArcClass)
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim arc As CircularArcClass = TryCast(other, CircularArcClass)
            If arc Is Nothing Then Return False
            Return arc._centerX = _centerX AndAlso arc._centerY = _centerY AndAlso arc._radius = _radius AndAlso
                arc._fromAngle = _fromAngle AndAlso arc._centralAngle = _centralAngle
        End Function
    End Class
#End Region

#Region "Paths and rings"
    ''' <summary>A connected sequence of segments.</summary>
    Public Class PathClass
        Implements ISegmentCollection, ICurve, IGeometry5, IClone

        Friend ReadOnly Segments As New List(Of ISegment)
        Private _spatialReference As ISpatialReference = Nothing

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return Segments.Count
            End Get
        End Property

        Public ReadOnly Property Segment(index As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                Return Segments(index)
            End Get
        End Property

        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            InsertSegment(Segments, inSegment, before, after)
        End Sub

        Public Sub AddSegmentCollection(segments As ISegmentCollection) Implements ISegmentCollection.AddSegmentCollection
            For i As Integer = 0 To segments.SegmentCount - 1
                Me.Segments.Add(segments.Segment(i))
            Next
        End Sub

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return LengthOf(Segments)
            End Get
        End Property

        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                If Segments.Count = 0 Then Return New PointClass
                Return Segments(0).FromPoint
            End Get
        End Property

        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                If Segments.Count = 0 Then Return New PointClass
                Return Segments(Segments.Count - 1).ToPoint
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean Implements ICurve.IsClosed
            Get
                Return Segments.Count > 0 AndAlso SamePlace(FromPoint, ToPoint)
            End Get
        End Property

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                         ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            QueryNearest(Segments, inPoint, asRatio, outPoint, distanceAlongCurve, distanceFromCurve, bRightSide)
        End Sub

        Public Overridable ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryPath
            End Get
        End Property

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Return esriGeometryDimension.esriGeometry1Dimension
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Return BoundsOf(Segments)
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Segments.Count = 0
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return _spatialReference
            End Get
            Set(value As ISpatialReference)
                _spatialReference = value
            End Set
        End Property

        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
            Dim resolution As Double = ResolutionOf(_spatialReference)
            If resolution <= 0 Then Return
            For Each seg As ISegment In Segments
                CType(seg, ISegmentWork).Snap(resolution)
            Next
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As PathClass = CType(Activator.CreateInstance(Me.GetType()), PathClass)
            For Each seg As ISegment In Segments
                result.Segments.Add(CType(seg, ISegmentWork).Copy())
            Next
            result.SpatialReference = _spatialReference
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim path As PathClass = TryCast(other, PathClass)
            If path Is Nothing OrElse path.GeometryType <> GeometryType OrElse path.Segments.Count <> Segments.Count Then Return False
            For i As Integer = 0 To Segments.Count - 1
                If Not CType(Segments(i), IClone).IsEqual(CType(path.Segments(i), IClone)) Then Return False
            Next
            Return True
        End Function
    End Class

    ''' <summary>A path (creatable under its interface name).</summary>
    Public Class Path
        Inherits PathClass
    End Class

    ''' <summary>A closed path bounding an area of a polygon.</summary>
    Public Class RingClass
        Inherits PathClass

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property
    End Class
#End Region

#Region "Polylines and polygons"
    ''' <summary>The parts of a polyline (paths) or a polygon (rings) and the work on them.</summary>
    Friend Class PartList
        Friend ReadOnly Parts As New List(Of PathClass)
        Private ReadOnly _ringParts As Boolean

        Friend Sub New(ringParts As Boolean)
            _ringParts = ringParts
        End Sub

        Friend Function NewPart() As PathClass
            If _ringParts Then Return New RingClass
            Return New PathClass
        End Function

        Friend Iterator Function AllSegments() As IEnumerable(Of ISegment)
            For Each part As PathClass In Parts
                For Each seg As ISegment In part.Segments
                    Yield seg
                Next
            Next
        End Function

        Friend Function SegmentList() As List(Of ISegment)
            Return New List(Of ISegment)(AllSegments())
        End Function

        ''' <summary>Finds the part and the index in it of a segment counted over all parts.</summary>
        Friend Sub Locate(index As Integer, ByRef part As PathClass, ByRef localIndex As Integer)
            For Each candidate As PathClass In Parts
                If index < candidate.Segments.Count Then
                    part = candidate
                    localIndex = index
                    Return
                End If
                index -= candidate.Segments.Count
            Next
            Throw New ArgumentOutOfRangeException(NameOf(index))
        End Sub

        Friend Function Segment(index As Integer) As ISegment
            Dim part As PathClass = Nothing, localIndex As Integer = 0
            Locate(index, part, localIndex)
            Return part.Segments(localIndex)
        End Function

        ''' <summary>Adds a segment to the last part (a first part is made when there is none).</summary>
        Friend Sub AddSegment(inSegment As ISegment, before As Object, after As Object)
            Dim part As PathClass = Nothing, localIndex As Integer = 0
            If IsGiven(before) Then
                Locate(CInt(before), part, localIndex)
                part.Segments.Insert(localIndex, inSegment)
            ElseIf IsGiven(after) Then
                Locate(CInt(after), part, localIndex)
                part.Segments.Insert(localIndex + 1, inSegment)
            Else
                If Parts.Count = 0 Then Parts.Add(NewPart())
                Parts(Parts.Count - 1).Segments.Add(inSegment)
            End If
        End Sub

        ''' <summary>Adds a path or ring as a part; one of the other kind is copied into a part of this kind.</summary>
        Friend Sub AddGeometry(inGeometry As IGeometry, before As Object, after As Object)
            Dim part As PathClass = TryCast(inGeometry, PathClass)
            If part Is Nothing OrElse (TypeOf part Is RingClass) <> _ringParts Then
                Dim source As ISegmentCollection = CType(inGeometry, ISegmentCollection)
                part = NewPart()
                For i As Integer = 0 To source.SegmentCount - 1
                    part.Segments.Add(source.Segment(i))
                Next
            End If
            If IsGiven(before) Then
                Parts.Insert(CInt(before), part)
            ElseIf IsGiven(after) Then
                Parts.Insert(CInt(after) + 1, part)
            Else
                Parts.Add(part)
            End If
        End Sub

        Friend ReadOnly Property FromPoint As IPoint
            Get
                If Parts.Count = 0 Then Return New PointClass
                Return Parts(0).FromPoint
            End Get
        End Property

        Friend ReadOnly Property ToPoint As IPoint
            Get
                If Parts.Count = 0 Then Return New PointClass
                Return Parts(Parts.Count - 1).ToPoint
            End Get
        End Property

        ''' <summary>Closed when there is a part and every part ends where it starts.</summary>
        Friend ReadOnly Property IsClosed As Boolean
            Get
                If Parts.Count = 0 Then Return False
                For Each part As PathClass In Parts
                    If Not part.IsClosed Then Return False
                Next
                Return True
            End Get
        End Property

        Friend Function HitBoundary(queryPoint As IPoint, searchRadius As Double, hitPoint As IPoint, ByRef hitDistance As Double,
                                    ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean
            Dim best As Double = Double.MaxValue
            For partIndex As Integer = 0 To Parts.Count - 1
                Dim along As Double = 0, x As Double = 0, y As Double = 0, right As Boolean = False, index As Integer = -1
                Dim distance As Double = NearestOn(Parts(partIndex).Segments, queryPoint, along, x, y, right, index)
                If index >= 0 AndAlso distance <= searchRadius AndAlso distance < best Then
                    best = distance
                    hitDistance = distance : hitPartIndex = partIndex : hitSegmentIndex = index : bRightSide = right
                    If hitPoint IsNot Nothing Then hitPoint.PutCoords(x, y)
                End If
            Next
            Return best <> Double.MaxValue
        End Function

        Friend Sub Snap(resolution As Double)
            If resolution <= 0 Then Return
            For Each seg As ISegment In AllSegments()
                CType(seg, ISegmentWork).Snap(resolution)
            Next
        End Sub

        Friend Sub CopyInto(target As PartList)
            For Each part As PathClass In Parts
                target.Parts.Add(CType(part.Clone(), PathClass))
            Next
        End Sub

        Friend Function SameParts(other As PartList) As Boolean
            If other.Parts.Count <> Parts.Count Then Return False
            For i As Integer = 0 To Parts.Count - 1
                If Not Parts(i).IsEqual(other.Parts(i)) Then Return False
            Next
            Return True
        End Function
    End Class

    ''' <summary>A line geometry made of paths.</summary>
    Public Class PolylineClass
        Implements IPolyline5, IGeometry5, ISegmentCollection, IGeometryCollection, IHitTest, IZAware, IClone

        Friend ReadOnly Work As New PartList(False)
        Private _spatialReference As ISpatialReference = Nothing
        Private _zAware As Boolean = False

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return Work.SegmentList().Count
            End Get
        End Property

        Public ReadOnly Property Segment(index As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                Return Work.Segment(index)
            End Get
        End Property

        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            Work.AddSegment(inSegment, before, after)
        End Sub

        Public Sub AddSegmentCollection(segments As ISegmentCollection) Implements ISegmentCollection.AddSegmentCollection
            For i As Integer = 0 To segments.SegmentCount - 1
                Work.AddSegment(segments.Segment(i), Nothing, Nothing)
            Next
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Work.Parts.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Work.Parts(index)
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Work.AddGeometry(inGeometry, before, after)
        End Sub

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return LengthOf(Work.AllSegments())
            End Get
        End Property

        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return Work.FromPoint
            End Get
        End Property

        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Return Work.ToPoint
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean Implements ICurve.IsClosed
            Get
                Return Work.IsClosed
            End Get
        End Property

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                         ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            QueryNearest(Work.SegmentList(), inPoint, asRatio, outPoint, distanceAlongCurve, distanceFromCurve, bRightSide)
        End Sub

        Public Function HitTest(QueryPoint As IPoint, searchRadius As Double, geometryPart As esriGeometryHitPartType, hitPoint As IPoint,
                                ByRef hitDistance As Double, ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean Implements IHitTest.HitTest
            Return Work.HitBoundary(QueryPoint, searchRadius, hitPoint, hitDistance, hitPartIndex, hitSegmentIndex, bRightSide)
        End Function

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Return esriGeometryDimension.esriGeometry1Dimension
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim bounds As EnvelopeClass = BoundsOf(Work.AllSegments())
                bounds.SpatialReference = _spatialReference
                Return bounds
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Not Work.AllSegments().Any()
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return _spatialReference
            End Get
            Set(value As ISpatialReference)
                _spatialReference = value
            End Set
        End Property

        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
            Work.Snap(ResolutionOf(_spatialReference))
        End Sub

        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return _zAware
            End Get
            Set(value As Boolean)
                _zAware = value
            End Set
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As New PolylineClass
            Work.CopyInto(result.Work)
            result.SpatialReference = _spatialReference
            result.ZAware = _zAware
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim polyline As PolylineClass = TryCast(other, PolylineClass)
            Return polyline IsNot Nothing AndAlso Work.SameParts(polyline.Work)
        End Function
    End Class

    ''' <summary>A polyline (creatable under its interface name).</summary>
    Public Class Polyline
        Inherits PolylineClass
    End Class

    ''' <summary>An area geometry bounded by rings.</summary>
    Public Class PolygonClass
        Implements IPolygon4, IGeometry5, ISegmentCollection, IGeometryCollection, IHitTest, ITopologicalOperator4, IZAware, IClone

        Friend ReadOnly Work As New PartList(True)
        Private _spatialReference As ISpatialReference = Nothing
        Private _zAware As Boolean = False

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return Work.SegmentList().Count
            End Get
        End Property

        Public ReadOnly Property Segment(index As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                Return Work.Segment(index)
            End Get
        End Property

        Public Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            Work.AddSegment(inSegment, before, after)
        End Sub

        Public Sub AddSegmentCollection(segments As ISegmentCollection) Implements ISegmentCollection.AddSegmentCollection
            For i As Integer = 0 To segments.SegmentCount - 1
                Work.AddSegment(segments.Segment(i), Nothing, Nothing)
            Next
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Work.Parts.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Work.Parts(index)
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Work.AddGeometry(inGeometry, before, after)
        End Sub

        ''' <summary>The perimeter.</summary>
        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return LengthOf(Work.AllSegments())
            End Get
        End Property

        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return Work.FromPoint
            End Get
        End Property

        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Return Work.ToPoint
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean Implements ICurve.IsClosed
            Get
                Return Work.IsClosed
            End Get
        End Property

        ''' <summary>Closes each open ring with a line from its end back to its start.</summary>
        Public Sub Close() Implements IPolygon.Close
            For Each ring As PathClass In Work.Parts
                If ring.Segments.Count > 0 AndAlso Not ring.IsClosed Then
                    Dim closing As New LineClass
                    closing.PutCoords(ring.ToPoint, ring.FromPoint)
                    ring.Segments.Add(closing)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Drops zero-length segments, closes the rings, drops rings enclosing no area and orients the rest: outer
        ''' rings clockwise, rings lying inside another ring's extent counterclockwise.
        ''' </summary>
        Public Sub Simplify() Implements ITopologicalOperator.Simplify
            For Each ring As PathClass In Work.Parts
                ring.Segments.RemoveAll(Function(seg) seg.Length = 0)
            Next
            Work.Parts.RemoveAll(Function(ring) ring.Segments.Count = 0)
            Close()
            Work.Parts.RemoveAll(Function(ring) Math.Abs(SignedArea(ring.Segments)) < Tolerance)
            For Each ring As PathClass In Work.Parts
                Dim isInner As Boolean = False
                For Each other As PathClass In Work.Parts
                    If other IsNot ring AndAlso CType(other.Envelope, IRelationalOperator).Contains(ring.Envelope) AndAlso
                        Not CType(ring.Envelope, IRelationalOperator).Contains(other.Envelope) Then isInner = True
                Next
                Dim area As Double = SignedArea(ring.Segments)
                If (area > 0 AndAlso Not isInner) OrElse (area < 0 AndAlso isInner) Then
                    Dim reversedSegments As New List(Of ISegment)
                    For i As Integer = ring.Segments.Count - 1 To 0 Step -1
                        reversedSegments.Add(CType(ring.Segments(i), ISegmentWork).Reversed())
                    Next
                    ring.Segments.Clear()
                    ring.Segments.AddRange(reversedSegments)
                End If
            Next
        End Sub

        ''' <summary>A polyline with one path for each ring.</summary>
        Public ReadOnly Property Boundary As IGeometry Implements ITopologicalOperator.Boundary
            Get
                Dim result As New PolylineClass
                For Each ring As PathClass In Work.Parts
                    Dim path As New PathClass
                    For Each seg As ISegment In ring.Segments
                        path.Segments.Add(CType(seg, ISegmentWork).Copy())
                    Next
                    result.Work.Parts.Add(path)
                Next
                result.SpatialReference = _spatialReference
                Return result
            End Get
        End Property

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                         ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            QueryNearest(Work.SegmentList(), inPoint, asRatio, outPoint, distanceAlongCurve, distanceFromCurve, bRightSide)
        End Sub

        Public Function HitTest(QueryPoint As IPoint, searchRadius As Double, geometryPart As esriGeometryHitPartType, hitPoint As IPoint,
                                ByRef hitDistance As Double, ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean Implements IHitTest.HitTest
            Return Work.HitBoundary(QueryPoint, searchRadius, hitPoint, hitDistance, hitPartIndex, hitSegmentIndex, bRightSide)
        End Function

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Return esriGeometryDimension.esriGeometry2Dimension
            End Get
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim bounds As EnvelopeClass = BoundsOf(Work.AllSegments())
                bounds.SpatialReference = _spatialReference
                Return bounds
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Not Work.AllSegments().Any()
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return _spatialReference
            End Get
            Set(value As ISpatialReference)
                _spatialReference = value
            End Set
        End Property

        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
            Work.Snap(ResolutionOf(_spatialReference))
        End Sub

        Public Property ZAware As Boolean Implements IZAware.ZAware
            Get
                Return _zAware
            End Get
            Set(value As Boolean)
                _zAware = value
            End Set
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As New PolygonClass
            Work.CopyInto(result.Work)
            result.SpatialReference = _spatialReference
            result.ZAware = _zAware
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim polygon As PolygonClass = TryCast(other, PolygonClass)
            Return polygon IsNot Nothing AndAlso Work.SameParts(polygon.Work)
        End Function
    End Class
#End Region

End Namespace
