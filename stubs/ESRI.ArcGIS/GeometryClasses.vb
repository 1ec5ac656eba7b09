' Stand-in for ArcGIS Desktop's ArcObjects library esriGeometry (ESRI.ArcGIS.Geometry):
' the geometry classes. This is not the real library: ArcGIS cannot be had here. The
' classes do plain planar geometry (lengths, nearest points, circles through three
' points, envelopes, ring orientation) on the members the callers use.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

#Region "Shared work"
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

        ''' <summary>Nearest point over segments in order; along is counted from the first segment's start.</summary>
        Friend Function NearestOn(segments As IList(Of ISegment), inPoint As IPoint, ByRef along As Double, ByRef nx As Double, ByRef ny As Double,
                                  ByRef rightSide As Boolean, ByRef segmentIndex As Integer) As Double
            Dim best As Double = Double.MaxValue
            Dim walked As Double = 0
            segmentIndex = -1
            For i As Integer = 0 To segments.Count - 1
                Dim a As Double = 0, x As Double = 0, y As Double = 0, r As Boolean = False
                Dim d As Double = CType(segments(i), SegmentBase).Nearest(inPoint.X, inPoint.Y, a, x, y, r)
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
            Dim total As Double = 0
            For Each seg As ISegment In segments
                total += seg.Length
            Next
            distanceAlongCurve = If(asRatio AndAlso total > 0, along / total, along)
            If outPoint IsNot Nothing Then outPoint.PutCoords(x, y)
        End Sub

        ''' <summary>Signed area enclosed by segments (counterclockwise positive).</summary>
        Friend Function SignedArea(segments As IEnumerable(Of ISegment)) As Double
            Dim area As Double = 0
            For Each seg As ISegment In segments
                area += CType(seg, SegmentBase).AreaTerm()
            Next
            Return area
        End Function

        ''' <summary>Adds an item at the end, or before/after the given index.</summary>
        Friend Sub InsertAt(Of T)(items As List(Of T), item As T, before As Object, after As Object)
            If IsGiven(before) Then
                items.Insert(CInt(before), item)
            ElseIf IsGiven(after) Then
                items.Insert(CInt(after) + 1, item)
            Else
                items.Add(item)
            End If
        End Sub
    End Module

    ''' <summary>What every geometry class shares: its type, dimension and spatial reference, and snapping to it.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry5

        Private ReadOnly _geometryType As esriGeometryType
        Private ReadOnly _dimension As esriGeometryDimension

        Protected Sub New(geometryType As esriGeometryType, dimension As esriGeometryDimension)
            _geometryType = geometryType
            _dimension = dimension
        End Sub

        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return _geometryType
            End Get
        End Property

        Public ReadOnly Property Dimension As esriGeometryDimension Implements IGeometry.Dimension
            Get
                Return _dimension
            End Get
        End Property

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        Public MustOverride ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope

        Public MustOverride ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty

        ''' <summary>Rounds the coordinates to the resolution of a spatial reference that has one.</summary>
        Public Sub SnapToSpatialReference() Implements IGeometry.SnapToSpatialReference
            Dim sr As SpatialReferenceWork = TryCast(SpatialReference, SpatialReferenceWork)
            If sr IsNot Nothing AndAlso sr.XYResolution > 0 AndAlso Not IsEmpty Then Snap(sr.XYResolution)
        End Sub

        Friend MustOverride Sub Snap(resolution As Double)
    End Class
#End Region

#Region "Point"
    ''' <summary>A point; empty until its coordinates are put.</summary>
    Public Class PointClass
        Inherits GeometryBase
        Implements IPoint, IZAware, IClone

        Public Sub New()
            MyBase.New(esriGeometryType.esriGeometryPoint, esriGeometryDimension.esriGeometry0Dimension)
        End Sub

        Public Property X As Double = Double.NaN Implements IPoint.X
        Public Property Y As Double = Double.NaN Implements IPoint.Y
        Public Property Z As Double = Double.NaN Implements IPoint.Z
        Public Property ZAware As Boolean Implements IZAware.ZAware

        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            Me.X = X
            Me.Y = Y
        End Sub

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Dim result As New EnvelopeClass
                If Not IsEmpty Then result.PutCoords(X, Y, X, Y)
                result.SpatialReference = SpatialReference
                Return result
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(X) OrElse Double.IsNaN(Y)
            End Get
        End Property

        Friend Overrides Sub Snap(resolution As Double)
            PutCoords(SnapValue(X, resolution), SnapValue(Y, resolution))
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim otherPoint As IPoint = TryCast(other, IPoint)
            If otherPoint Is Nothing Then Return False
            If IsEmpty OrElse otherPoint.IsEmpty Then Return IsEmpty = otherPoint.IsEmpty
            Return otherPoint.X = X AndAlso otherPoint.Y = Y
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
        Inherits GeometryBase
        Implements IEnvelope2, IRelationalOperator2, IClone

        Public Sub New()
            MyBase.New(esriGeometryType.esriGeometryEnvelope, esriGeometryDimension.esriGeometry2Dimension)
        End Sub

        Public Property XMin As Double = Double.NaN Implements IEnvelope.XMin
        Public Property YMin As Double = Double.NaN Implements IEnvelope.YMin
        Public Property XMax As Double = Double.NaN Implements IEnvelope.XMax
        Public Property YMax As Double = Double.NaN Implements IEnvelope.YMax

        Public ReadOnly Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
        End Property

        Public ReadOnly Property Height As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
        End Property

        Public Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = Math.Min(XMin, XMax)
            Me.XMax = Math.Max(XMin, XMax)
            Me.YMin = Math.Min(YMin, YMax)
            Me.YMax = Math.Max(YMin, YMax)
        End Sub

        ''' <summary>With asRatio the size is scaled about the centre, otherwise dx and dy are added on each side.</summary>
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If IsEmpty Then Return
            If asRatio Then
                Dim cx As Double = (XMin + XMax) / 2, cy As Double = (YMin + YMax) / 2
                Dim halfWidth As Double = (XMax - XMin) * dx / 2, halfHeight As Double = (YMax - YMin) * dy / 2
                PutCoords(cx - halfWidth, cy - halfHeight, cx + halfWidth, cy + halfHeight)
            Else
                PutCoords(XMin - dx, YMin - dy, XMax + dx, YMax + dy)
            End If
        End Sub

        Public Sub Union(inEnvelope As IEnvelope) Implements IEnvelope.Union
            If inEnvelope Is Nothing OrElse inEnvelope.IsEmpty Then Return
            If IsEmpty Then
                PutCoords(inEnvelope.XMin, inEnvelope.YMin, inEnvelope.XMax, inEnvelope.YMax)
            Else
                PutCoords(Math.Min(XMin, inEnvelope.XMin), Math.Min(YMin, inEnvelope.YMin),
                          Math.Max(XMax, inEnvelope.XMax), Math.Max(YMax, inEnvelope.YMax))
            End If
        End Sub

        ''' <summary>Grows the envelope to take in a point.</summary>
        Friend Sub Include(x As Double, y As Double)
            If IsEmpty Then
                PutCoords(x, y, x, y)
            Else
                PutCoords(Math.Min(XMin, x), Math.Min(YMin, y), Math.Max(XMax, x), Math.Max(YMax, y))
            End If
        End Sub

        ''' <summary>True when the other geometry's envelope lies inside this one (edges included).</summary>
        Public Function Contains(other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            If other Is Nothing OrElse IsEmpty OrElse other.IsEmpty Then Return False
            Dim box As IEnvelope = other.Envelope
            Return box.XMin >= XMin AndAlso box.XMax <= XMax AndAlso box.YMin >= YMin AndAlso box.YMax <= YMax
        End Function

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Return CType(Clone(), IEnvelope)
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(XMin) OrElse Double.IsNaN(YMin) OrElse Double.IsNaN(XMax) OrElse Double.IsNaN(YMax)
            End Get
        End Property

        Friend Overrides Sub Snap(resolution As Double)
            PutCoords(SnapValue(XMin, resolution), SnapValue(YMin, resolution), SnapValue(XMax, resolution), SnapValue(YMax, resolution))
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim box As IEnvelope = TryCast(other, IEnvelope)
            If box Is Nothing Then Return False
            If IsEmpty OrElse box.IsEmpty Then Return IsEmpty = box.IsEmpty
            Return box.XMin = XMin AndAlso box.YMin = YMin AndAlso box.XMax = XMax AndAlso box.YMax = YMax
        End Function
    End Class

    ''' <summary>An envelope (creatable under its interface name).</summary>
    Public Class Envelope
        Inherits EnvelopeClass
    End Class
#End Region

#Region "Segments"
    ''' <summary>What the segment classes share, and the work each does for the paths and rings holding it.</summary>
    Public MustInherit Class SegmentBase
        Inherits GeometryBase
        Implements ISegment, IClone

        Protected Sub New(geometryType As esriGeometryType)
            MyBase.New(geometryType, esriGeometryDimension.esriGeometry1Dimension)
        End Sub

        Public MustOverride ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint

        Public MustOverride ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint

        Public MustOverride ReadOnly Property Length As Double Implements ICurve.Length

        Public ReadOnly Property IsClosed As Boolean Implements ICurve.IsClosed
            Get
                Return SamePlace(FromPoint, ToPoint)
            End Get
        End Property

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                         ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            ' The extension argument is ignored here, so the nearest point always lies on the
            ' segment itself. In ArcObjects, esriExtendAtFrom measures against the segment
            ' extended past its from point.
            QueryNearest(New ISegment() {Me}, inPoint, asRatio, outPoint, distanceAlongCurve, distanceFromCurve, bRightSide)
        End Sub

        ''' <summary>The tangent line of the given length starting at the given distance along the segment.</summary>
        Public Sub QueryTangent(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, length As Double, tangent As ILine) Implements ISegment.QueryTangent
            ' The extension argument is ignored. Past either end, PointAt keeps a line going
            ' straight and keeps an arc turning round its circle, whatever is passed. In
            ' ArcObjects, esriNoExtension holds the tangent at the end point instead.
            Dim along As Double = If(asRatio, distanceAlongCurve * Me.Length, distanceAlongCurve)
            Dim x As Double = 0, y As Double = 0, tx As Double = 0, ty As Double = 0
            PointAt(along, x, y, tx, ty)
            tangent.PutCoords(NewPoint(x, y), NewPoint(x + tx * length, y + ty * length))
        End Sub

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Dim bounds As New EnvelopeClass
                AddBounds(bounds)
                Return bounds
            End Get
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function

        Public MustOverride Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual

        ''' <summary>Distance from (x, y) to the segment; the nearest point, its distance along and the side.</summary>
        Friend MustOverride Function Nearest(x As Double, y As Double, ByRef along As Double, ByRef nx As Double, ByRef ny As Double, ByRef rightSide As Boolean) As Double
        ''' <summary>The point at a distance along and the unit tangent there.</summary>
        Friend MustOverride Sub PointAt(along As Double, ByRef x As Double, ByRef y As Double, ByRef tx As Double, ByRef ty As Double)
        ''' <summary>The segment's part of the signed area (counterclockwise positive) of a ring.</summary>
        Friend MustOverride Function AreaTerm() As Double
        Friend MustOverride Sub AddBounds(bounds As EnvelopeClass)
        Friend MustOverride Function Reversed() As ISegment
    End Class

    ''' <summary>A straight segment between two points.</summary>
    Public Class LineClass
        Inherits SegmentBase
        Implements ILine2

        Private _fromX As Double = Double.NaN, _fromY As Double = Double.NaN
        Private _toX As Double = Double.NaN, _toY As Double = Double.NaN

        Public Sub New()
            MyBase.New(esriGeometryType.esriGeometryLine)
        End Sub

        Public Sub PutCoords(from As IPoint, [to] As IPoint) Implements ILine.PutCoords
            _fromX = from.X : _fromY = from.Y
            _toX = [to].X : _toY = [to].Y
        End Sub

        Public Overrides ReadOnly Property FromPoint As IPoint
            Get
                Return NewPoint(_fromX, _fromY)
            End Get
        End Property

        Public Overrides ReadOnly Property ToPoint As IPoint
            Get
                Return NewPoint(_toX, _toY)
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Double
            Get
                If IsEmpty Then Return 0
                Return Math.Sqrt((_toX - _fromX) ^ 2 + (_toY - _fromY) ^ 2)
            End Get
        End Property

        Friend Overrides Function Nearest(x As Double, y As Double, ByRef along As Double, ByRef nx As Double, ByRef ny As Double, ByRef rightSide As Boolean) As Double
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

        Friend Overrides Sub PointAt(along As Double, ByRef x As Double, ByRef y As Double, ByRef tx As Double, ByRef ty As Double)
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

        Friend Overrides Function AreaTerm() As Double
            Return (_fromX * _toY - _toX * _fromY) / 2
        End Function

        Friend Overrides Sub AddBounds(bounds As EnvelopeClass)
            If IsEmpty Then Return
            bounds.Include(_fromX, _fromY)
            bounds.Include(_toX, _toY)
        End Sub

        Friend Overrides Sub Snap(resolution As Double)
            _fromX = SnapValue(_fromX, resolution) : _fromY = SnapValue(_fromY, resolution)
            _toX = SnapValue(_toX, resolution) : _toY = SnapValue(_toY, resolution)
        End Sub

        Friend Overrides Function Reversed() As ISegment
            Dim result As New LineClass
            result.PutCoords(ToPoint, FromPoint)
            Return result
        End Function

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(_fromX) OrElse Double.IsNaN(_fromY) OrElse Double.IsNaN(_toX) OrElse Double.IsNaN(_toY)
            End Get
        End Property

        Public Overrides Function IsEqual(other As IClone) As Boolean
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
        Inherits SegmentBase
        Implements ICircularArc, IConstructCircularArc2

        Private _centerX As Double = Double.NaN, _centerY As Double = Double.NaN
        Private _radius As Double = 0
        Private _fromAngle As Double = 0
        Private _centralAngle As Double = 0

        Public Sub New()
            MyBase.New(esriGeometryType.esriGeometryCircularArc)
        End Sub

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

        Public Overrides ReadOnly Property FromPoint As IPoint
            Get
                Return PointAtAngle(_fromAngle)
            End Get
        End Property

        Public Overrides ReadOnly Property ToPoint As IPoint
            Get
                ' A full circle ends where it starts.
                If Math.Abs(Math.Abs(_centralAngle) - 2 * Math.PI) < Tolerance Then Return PointAtAngle(_fromAngle)
                Return PointAtAngle(_fromAngle + _centralAngle)
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Double
            Get
                Return _radius * Math.Abs(_centralAngle)
            End Get
        End Property

        ''' <summary>How far round from the start, in the arc's direction, an angle lies (0 to 2 pi).</summary>
        Private Function SweepTo(angle As Double) As Double
            Dim offset As Double = If(_centralAngle >= 0, angle - _fromAngle, _fromAngle - angle)
            offset = offset Mod (2 * Math.PI)
            If offset < 0 Then offset += 2 * Math.PI
            Return offset
        End Function

        Friend Overrides Function Nearest(x As Double, y As Double, ByRef along As Double, ByRef nx As Double, ByRef ny As Double, ByRef rightSide As Boolean) As Double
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

        Friend Overrides Sub PointAt(along As Double, ByRef x As Double, ByRef y As Double, ByRef tx As Double, ByRef ty As Double)
            Dim direction As Double = If(_centralAngle >= 0, 1.0, -1.0)
            Dim angle As Double = _fromAngle
            If _radius > 0 Then angle += direction * along / _radius
            x = _centerX + _radius * Math.Cos(angle)
            y = _centerY + _radius * Math.Sin(angle)
            tx = -direction * Math.Sin(angle)
            ty = direction * Math.Cos(angle)
        End Sub

        ''' <summary>Half the integral of x dy - y dx along the arc.</summary>
        Friend Overrides Function AreaTerm() As Double
            If IsEmpty Then Return 0
            Dim a0 As Double = _fromAngle, a1 As Double = _fromAngle + _centralAngle
            Return (_radius * (_centerX * (Math.Sin(a1) - Math.Sin(a0)) - _centerY * (Math.Cos(a1) - Math.Cos(a0))) + _radius * _radius * _centralAngle) / 2
        End Function

        Friend Overrides Sub AddBounds(bounds As EnvelopeClass)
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

        Friend Overrides Sub Snap(resolution As Double)
            ' Only the centre is rounded. The radius and angles stay as they were, so the arc's
            ' end points are not put on the resolution grid. In ArcObjects, SnapToSpatialReference
            ' snaps a segment's end points.
            _centerX = SnapValue(_centerX, resolution)
            _centerY = SnapValue(_centerY, resolution)
        End Sub

        Friend Overrides Function Reversed() As ISegment
            Dim result As CircularArcClass = CType(Clone(), CircularArcClass)
            result._fromAngle = _fromAngle + _centralAngle
            result._centralAngle = -_centralAngle
            Return result
        End Function

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(_centerX) OrElse Double.IsNaN(_centerY)
            End Get
        End Property

        Public Overrides Function IsEqual(other As IClone) As Boolean
            Dim arc As CircularArcClass = TryCast(other, CircularArcClass)
            If arc Is Nothing Then Return False
            Return arc._centerX = _centerX AndAlso arc._centerY = _centerY AndAlso arc._radius = _radius AndAlso
                arc._fromAngle = _fromAngle AndAlso arc._centralAngle = _centralAngle
        End Function
    End Class
#End Region

#Region "Paths, rings, polylines and polygons"
    ''' <summary>What paths, polylines and polygons share: the work over all their segments in order.</summary>
    Public MustInherit Class SegmentsGeometry
        Inherits GeometryBase
        Implements ICurve, ISegmentCollection

        Protected Sub New(geometryType As esriGeometryType, dimension As esriGeometryDimension)
            MyBase.New(geometryType, dimension)
        End Sub

        ''' <summary>All the segments, in order.</summary>
        Friend MustOverride Function SegmentList() As List(Of ISegment)

        Public MustOverride Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment

        Public MustOverride ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint

        Public MustOverride ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint

        Public MustOverride ReadOnly Property IsClosed As Boolean Implements ICurve.IsClosed

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Return SegmentList().Count
            End Get
        End Property

        Public ReadOnly Property Segment(index As Integer) As ISegment Implements ISegmentCollection.Segment
            Get
                Return SegmentList()(index)
            End Get
        End Property

        Public Sub AddSegmentCollection(segments As ISegmentCollection) Implements ISegmentCollection.AddSegmentCollection
            For i As Integer = 0 To segments.SegmentCount - 1
                AddSegment(segments.Segment(i))
            Next
        End Sub

        ''' <summary>The total length (a polygon's perimeter).</summary>
        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Dim total As Double = 0
                For Each seg As ISegment In SegmentList()
                    total += seg.Length
                Next
                Return total
            End Get
        End Property

        Public Sub QueryPointAndDistance(extension As esriSegmentExtension, inPoint As IPoint, asRatio As Boolean, outPoint As IPoint,
                                         ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            ' The extension argument is ignored, so the nearest point is always taken on the
            ' segments as they stand. In ArcObjects, esriExtendAtFrom lets the query reach past
            ' the curve's start.
            QueryNearest(SegmentList(), inPoint, asRatio, outPoint, distanceAlongCurve, distanceFromCurve, bRightSide)
        End Sub

        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Dim bounds As New EnvelopeClass
                For Each seg As ISegment In SegmentList()
                    CType(seg, SegmentBase).AddBounds(bounds)
                Next
                bounds.SpatialReference = SpatialReference
                Return bounds
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return SegmentList().Count = 0
            End Get
        End Property

        Friend Overrides Sub Snap(resolution As Double)
            For Each seg As ISegment In SegmentList()
                CType(seg, SegmentBase).Snap(resolution)
            Next
        End Sub
    End Class

    ''' <summary>A connected sequence of segments.</summary>
    Public Class PathClass
        Inherits SegmentsGeometry
        Implements IClone

        Friend ReadOnly Segments As New List(Of ISegment)

        Public Sub New()
            Me.New(esriGeometryType.esriGeometryPath)
        End Sub

        Protected Sub New(geometryType As esriGeometryType)
            MyBase.New(geometryType, esriGeometryDimension.esriGeometry1Dimension)
        End Sub

        Friend Overrides Function SegmentList() As List(Of ISegment)
            Return Segments
        End Function

        Public Overrides Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
            InsertAt(Segments, inSegment, before, after)
        End Sub

        Public Overrides ReadOnly Property FromPoint As IPoint
            Get
                If Segments.Count = 0 Then Return New PointClass
                Return Segments(0).FromPoint
            End Get
        End Property

        Public Overrides ReadOnly Property ToPoint As IPoint
            Get
                If Segments.Count = 0 Then Return New PointClass
                Return Segments(Segments.Count - 1).ToPoint
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Segments.Count > 0 AndAlso SamePlace(FromPoint, ToPoint)
            End Get
        End Property

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As PathClass = CType(Activator.CreateInstance(Me.GetType()), PathClass)
            For Each seg As SegmentBase In Segments
                result.Segments.Add(CType(seg.Clone(), ISegment))
            Next
            result.SpatialReference = SpatialReference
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

        Public Sub New()
            MyBase.New(esriGeometryType.esriGeometryRing)
        End Sub
    End Class

    ''' <summary>What a polyline (made of paths) and a polygon (made of rings) share: the parts and the work on them.</summary>
    Public MustInherit Class PartsGeometry
        Inherits SegmentsGeometry
        Implements IGeometryCollection, IHitTest, IZAware, IClone

        Friend ReadOnly Parts As New List(Of PathClass)
        Private ReadOnly _ringParts As Boolean

        Protected Sub New(geometryType As esriGeometryType, dimension As esriGeometryDimension, ringParts As Boolean)
            MyBase.New(geometryType, dimension)
            _ringParts = ringParts
        End Sub

        Public Property ZAware As Boolean Implements IZAware.ZAware

        Private Function NewPart() As PathClass
            If _ringParts Then Return New RingClass
            Return New PathClass
        End Function

        Friend Overrides Function SegmentList() As List(Of ISegment)
            Dim result As New List(Of ISegment)
            For Each part As PathClass In Parts
                result.AddRange(part.Segments)
            Next
            Return result
        End Function

        ''' <summary>Finds the part and the index in it of a segment counted over all parts.</summary>
        Private Sub Locate(index As Integer, ByRef part As PathClass, ByRef localIndex As Integer)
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

        ''' <summary>Adds a segment to the last part (a first part is made when there is none).</summary>
        Public Overrides Sub AddSegment(inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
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

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Parts(index)
            End Get
        End Property

        ''' <summary>Adds a path or ring as a part; one of the other kind is copied into a part of this kind.</summary>
        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Dim part As PathClass = TryCast(inGeometry, PathClass)
            If part Is Nothing OrElse (TypeOf part Is RingClass) <> _ringParts Then
                Dim source As ISegmentCollection = CType(inGeometry, ISegmentCollection)
                part = NewPart()
                For i As Integer = 0 To source.SegmentCount - 1
                    part.Segments.Add(source.Segment(i))
                Next
            End If
            InsertAt(Parts, part, before, after)
        End Sub

        Public Overrides ReadOnly Property FromPoint As IPoint
            Get
                If Parts.Count = 0 Then Return New PointClass
                Return Parts(0).FromPoint
            End Get
        End Property

        Public Overrides ReadOnly Property ToPoint As IPoint
            Get
                If Parts.Count = 0 Then Return New PointClass
                Return Parts(Parts.Count - 1).ToPoint
            End Get
        End Property

        ''' <summary>Closed when there is a part and every part ends where it starts.</summary>
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Parts.Count > 0 AndAlso Parts.TrueForAll(Function(part) part.IsClosed)
            End Get
        End Property

        Public Function HitTest(QueryPoint As IPoint, searchRadius As Double, geometryPart As esriGeometryHitPartType, hitPoint As IPoint,
                                ByRef hitDistance As Double, ByRef hitPartIndex As Integer, ByRef hitSegmentIndex As Integer, ByRef bRightSide As Boolean) As Boolean Implements IHitTest.HitTest
            ' The geometryPart argument is ignored, and every call tests the segments as for
            ' esriGeometryPartBoundary. In ArcObjects the part type chooses what is tested, such
            ' as vertices or the boundary.
            Dim best As Double = Double.MaxValue
            For partIndex As Integer = 0 To Parts.Count - 1
                Dim along As Double = 0, x As Double = 0, y As Double = 0, right As Boolean = False, index As Integer = -1
                Dim distance As Double = NearestOn(Parts(partIndex).Segments, QueryPoint, along, x, y, right, index)
                If index >= 0 AndAlso distance <= searchRadius AndAlso distance < best Then
                    best = distance
                    hitDistance = distance : hitPartIndex = partIndex : hitSegmentIndex = index : bRightSide = right
                    If hitPoint IsNot Nothing Then hitPoint.PutCoords(x, y)
                End If
            Next
            Return best <> Double.MaxValue
        End Function

        Public Function Clone() As IClone Implements IClone.Clone
            Dim result As PartsGeometry = CType(Activator.CreateInstance(Me.GetType()), PartsGeometry)
            For Each part As PathClass In Parts
                result.Parts.Add(CType(part.Clone(), PathClass))
            Next
            result.SpatialReference = SpatialReference
            result.ZAware = ZAware
            Return result
        End Function

        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Dim geometry As PartsGeometry = TryCast(other, PartsGeometry)
            If geometry Is Nothing OrElse geometry.GeometryType <> GeometryType OrElse geometry.Parts.Count <> Parts.Count Then Return False
            For i As Integer = 0 To Parts.Count - 1
                If Not Parts(i).IsEqual(geometry.Parts(i)) Then Return False
            Next
            Return True
        End Function
    End Class

    ''' <summary>A line geometry made of paths.</summary>
    Public Class PolylineClass
        Inherits PartsGeometry
        Implements IPolyline5

        Public Sub New()
            MyBase.New(esriGeometryType.esriGeometryPolyline, esriGeometryDimension.esriGeometry1Dimension, False)
        End Sub
    End Class

    ''' <summary>A polyline (creatable under its interface name).</summary>
    Public Class Polyline
        Inherits PolylineClass
    End Class

    ''' <summary>An area geometry bounded by rings.</summary>
    Public Class PolygonClass
        Inherits PartsGeometry
        Implements IPolygon4, ITopologicalOperator4

        Public Sub New()
            MyBase.New(esriGeometryType.esriGeometryPolygon, esriGeometryDimension.esriGeometry2Dimension, True)
        End Sub

        ''' <summary>Closes each open ring with a line from its end back to its start.</summary>
        Public Sub Close() Implements IPolygon.Close
            For Each ring As PathClass In Parts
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
            ' Unlike ITopologicalOperator.Simplify in ArcObjects, this stub does not resolve
            ' crossing or overlapping rings. It also judges a ring inner only by envelope
            ' containment, not by the rings' actual shapes, so a ring whose extent lies within
            ' another's is turned counterclockwise even when it lies outside that ring.
            For Each ring As PathClass In Parts
                ring.Segments.RemoveAll(Function(seg) seg.Length = 0)
            Next
            Parts.RemoveAll(Function(ring) ring.Segments.Count = 0)
            Close()
            Parts.RemoveAll(Function(ring) Math.Abs(SignedArea(ring.Segments)) < Tolerance)
            For Each ring As PathClass In Parts
                Dim isInner As Boolean = False
                For Each other As PathClass In Parts
                    If other IsNot ring AndAlso CType(other.Envelope, IRelationalOperator).Contains(ring.Envelope) AndAlso
                        Not CType(ring.Envelope, IRelationalOperator).Contains(other.Envelope) Then isInner = True
                Next
                Dim area As Double = SignedArea(ring.Segments)
                If (area > 0 AndAlso Not isInner) OrElse (area < 0 AndAlso isInner) Then
                    Dim reversedSegments As New List(Of ISegment)
                    For i As Integer = ring.Segments.Count - 1 To 0 Step -1
                        reversedSegments.Add(CType(ring.Segments(i), SegmentBase).Reversed())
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
                For Each ring As PathClass In Parts
                    Dim path As New PathClass
                    For Each seg As SegmentBase In ring.Segments
                        path.Segments.Add(CType(seg.Clone(), ISegment))
                    Next
                    result.Parts.Add(path)
                Next
                result.SpatialReference = SpatialReference
                Return result
            End Get
        End Property
    End Class
#End Region

#Region "Geometry bag"
    ''' <summary>A collection of whole geometries of any kind, each kept as added.</summary>
    Public Class GeometryBagClass
        Inherits GeometryBase
        Implements IGeometryCollection

        Private ReadOnly _geometries As New List(Of IGeometry)

        Public Sub New()
            MyBase.New(esriGeometryType.esriGeometryBag, esriGeometryDimension.esriGeometryNoDimension)
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return _geometries.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return _geometries(index)
            End Get
        End Property

        Public Sub AddGeometry(inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            InsertAt(_geometries, inGeometry, before, after)
        End Sub

        ''' <summary>The union of the members' envelopes.</summary>
        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Dim bounds As New EnvelopeClass
                For Each member As IGeometry In _geometries
                    bounds.Union(member.Envelope)
                Next
                bounds.SpatialReference = SpatialReference
                Return bounds
            End Get
        End Property

        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return _geometries.TrueForAll(Function(member) member.IsEmpty)
            End Get
        End Property

        Friend Overrides Sub Snap(resolution As Double)
            For Each member As GeometryBase In _geometries
                If Not member.IsEmpty Then member.Snap(resolution)
            Next
        End Sub
    End Class
#End Region

End Namespace
