' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.Geodatabase): how a shape is kept in its column of the
' SQLite file, and the intersection test of spatial filters.
' The text of a shape: its parts separated by ";", each part's vertices separated by ",", each vertex "x y"
' (invariant culture). A point is one vertex ("10 20"); a polyline "0 0, 10 0; 20 0, 30 5" has two paths;
' a polygon's parts are its rings (closed when read back). Curves are kept as their end points.

Imports System.Collections.Generic
Imports System.Globalization
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Friend Module GeometryText

        ''' <summary>The vertices of each part; dimension 0 for points, 1 for lines, 2 for areas.</summary>
        Friend Function Parts(ByVal shape As IGeometry, ByRef dimension As Integer) As List(Of List(Of Double()))
            Dim result As New List(Of List(Of Double()))
            dimension = 1
            If TypeOf shape Is IPoint Then
                Dim point As IPoint = CType(shape, IPoint)
                dimension = 0
                result.Add(New List(Of Double()) From {New Double() {point.X, point.Y}})
            ElseIf TypeOf shape Is IEnvelope Then
                Dim envelope As IEnvelope = CType(shape, IEnvelope)
                dimension = 2
                result.Add(New List(Of Double()) From {New Double() {envelope.XMin, envelope.YMin}, New Double() {envelope.XMin, envelope.YMax},
                                                       New Double() {envelope.XMax, envelope.YMax}, New Double() {envelope.XMax, envelope.YMin}})
            Else
                If TypeOf shape Is IPolygon Then dimension = 2
                Dim collection As IGeometryCollection = TryCast(shape, IGeometryCollection)
                If collection IsNot Nothing AndAlso collection.GeometryCount > 0 Then
                    For i As Integer = 0 To collection.GeometryCount - 1
                        Dim part As List(Of Double()) = SegmentPoints(TryCast(collection.Geometry(i), ISegmentCollection))
                        If part.Count > 0 Then result.Add(part)
                    Next
                ElseIf TypeOf shape Is ISegmentCollection Then
                    Dim part As List(Of Double()) = SegmentPoints(CType(shape, ISegmentCollection))
                    If part.Count > 0 Then result.Add(part)
                ElseIf TypeOf shape Is ISegment Then
                    Dim segment As ISegment = CType(shape, ISegment)
                    result.Add(New List(Of Double()) From {New Double() {segment.FromPoint.X, segment.FromPoint.Y}, New Double() {segment.ToPoint.X, segment.ToPoint.Y}})
                End If
            End If
            Return result
        End Function

        Private Function SegmentPoints(ByVal segments As ISegmentCollection) As List(Of Double())
            Dim points As New List(Of Double())
            If segments Is Nothing OrElse segments.SegmentCount = 0 Then Return points
            points.Add(New Double() {segments.Segment(0).FromPoint.X, segments.Segment(0).FromPoint.Y})
            For i As Integer = 0 To segments.SegmentCount - 1
                points.Add(New Double() {segments.Segment(i).ToPoint.X, segments.Segment(i).ToPoint.Y})
            Next
            Return points
        End Function

        ''' <summary>
        ''' Only X and Y of each vertex are written, so Z and M values do not survive a round trip,
        ''' whereas a geodatabase keeps them for a feature class that has them.
        ''' </summary>
        Friend Function ToText(ByVal shape As IGeometry) As String
            Dim dimension As Integer = 0
            Dim texts As New List(Of String)
            For Each part As List(Of Double()) In Parts(shape, dimension)
                texts.Add(String.Join(", ", part.ConvertAll(Function(p) p(0).ToString("R", CultureInfo.InvariantCulture) & " " & p(1).ToString("R", CultureInfo.InvariantCulture)).ToArray))
            Next
            Return String.Join("; ", texts.ToArray)
        End Function

        ''' <summary>Builds the shape of the text with the geometry classes; Nothing for empty text.</summary>
        Friend Function FromText(ByVal text As String, ByVal shapeType As esriGeometryType) As IGeometry
            Dim parts As New List(Of List(Of IPoint))
            For Each partText As String In text.Split(";"c)
                Dim part As New List(Of IPoint)
                For Each vertexText As String In partText.Split(","c)
                    Dim numbers As String() = vertexText.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If numbers.Length < 2 Then Continue For
                    Dim point As IPoint = New PointClass
                    point.PutCoords(Double.Parse(numbers(0), CultureInfo.InvariantCulture), Double.Parse(numbers(1), CultureInfo.InvariantCulture))
                    part.Add(point)
                Next
                If part.Count > 0 Then parts.Add(part)
            Next
            If parts.Count = 0 Then Return Nothing
            Select Case shapeType
                Case esriGeometryType.esriGeometryPoint
                    Return parts(0)(0)
                Case esriGeometryType.esriGeometryPolyline
                    Dim polyline As IGeometryCollection = New PolylineClass
                    For Each part As List(Of IPoint) In parts
                        Dim path As ISegmentCollection = New PathClass
                        AddLines(path, part)
                        polyline.AddGeometry(CType(path, IGeometry))
                    Next
                    Return CType(polyline, IGeometry)
                Case esriGeometryType.esriGeometryPolygon
                    Dim polygon As IGeometryCollection = New PolygonClass
                    For Each part As List(Of IPoint) In parts
                        Dim first As IPoint = part(0), last As IPoint = part(part.Count - 1)
                        If part.Count > 1 AndAlso (first.X <> last.X OrElse first.Y <> last.Y) Then part.Add(first)
                        Dim ring As ISegmentCollection = New RingClass
                        AddLines(ring, part)
                        polygon.AddGeometry(CType(ring, IGeometry))
                    Next
                    Return CType(polygon, IGeometry)
            End Select
            Return Nothing
        End Function

        Private Sub AddLines(ByVal segments As ISegmentCollection, ByVal points As List(Of IPoint))
            For i As Integer = 1 To points.Count - 1
                Dim line As ILine = New LineClass
                line.PutCoords(points(i - 1), points(i))
                segments.AddSegment(line)
            Next
        End Sub

#Region "Intersection"
        ''' <summary>True when the two shapes touch or overlap.</summary>
        Friend Function Intersects(ByVal first As IGeometry, ByVal second As IGeometry) As Boolean
            ' Coordinates are compared exactly, with none of the XY tolerance that ArcObjects
            ' takes from the spatial reference, so shapes that only come within tolerance of each
            ' other do not intersect here.
            Dim firstDimension As Integer = 0, secondDimension As Integer = 0
            Dim firstParts As List(Of List(Of Double())) = Parts(first, firstDimension)
            Dim secondParts As List(Of List(Of Double())) = Parts(second, secondDimension)
            Dim firstSegments As List(Of Double()()) = Segments(firstParts, firstDimension)
            Dim secondSegments As List(Of Double()()) = Segments(secondParts, secondDimension)
            For Each a As Double()() In firstSegments
                For Each b As Double()() In secondSegments
                    If SegmentsIntersect(a(0), a(1), b(0), b(1)) Then Return True
                Next
            Next
            If secondDimension = 2 Then
                For Each part As List(Of Double()) In firstParts
                    If part.Count > 0 AndAlso Inside(part(0), secondParts) Then Return True
                Next
            End If
            If firstDimension = 2 Then
                For Each part As List(Of Double()) In secondParts
                    If part.Count > 0 AndAlso Inside(part(0), firstParts) Then Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>Segments of the parts; a point is a segment of length zero, rings are closed.</summary>
        Private Function Segments(ByVal parts As List(Of List(Of Double())), ByVal dimension As Integer) As List(Of Double()())
            Dim result As New List(Of Double()())
            For Each part As List(Of Double()) In parts
                If part.Count = 1 Then result.Add(New Double()() {part(0), part(0)})
                For i As Integer = 1 To part.Count - 1
                    result.Add(New Double()() {part(i - 1), part(i)})
                Next
                If dimension = 2 AndAlso part.Count > 2 Then result.Add(New Double()() {part(part.Count - 1), part(0)})
            Next
            Return result
        End Function

        Private Function Orientation(ByVal p As Double(), ByVal q As Double(), ByVal r As Double()) As Integer
            Dim value As Double = (q(1) - p(1)) * (r(0) - q(0)) - (q(0) - p(0)) * (r(1) - q(1))
            If value = 0 Then Return 0
            Return If(value > 0, 1, 2)
        End Function

        Private Function OnSegment(ByVal p As Double(), ByVal q As Double(), ByVal r As Double()) As Boolean
            Return q(0) <= Math.Max(p(0), r(0)) AndAlso q(0) >= Math.Min(p(0), r(0)) AndAlso q(1) <= Math.Max(p(1), r(1)) AndAlso q(1) >= Math.Min(p(1), r(1))
        End Function

        Private Function SegmentsIntersect(ByVal p1 As Double(), ByVal q1 As Double(), ByVal p2 As Double(), ByVal q2 As Double()) As Boolean
            Dim o1 As Integer = Orientation(p1, q1, p2), o2 As Integer = Orientation(p1, q1, q2)
            Dim o3 As Integer = Orientation(p2, q2, p1), o4 As Integer = Orientation(p2, q2, q1)
            If o1 <> o2 AndAlso o3 <> o4 Then Return True
            If o1 = 0 AndAlso OnSegment(p1, p2, q1) Then Return True
            If o2 = 0 AndAlso OnSegment(p1, q2, q1) Then Return True
            If o3 = 0 AndAlso OnSegment(p2, p1, q2) Then Return True
            If o4 = 0 AndAlso OnSegment(p2, q1, q2) Then Return True
            Return False
        End Function

        ''' <summary>Even-odd test of a vertex against the rings of an area.</summary>
        Private Function Inside(ByVal point As Double(), ByVal rings As List(Of List(Of Double()))) As Boolean
            Dim result As Boolean = False
            For Each ring As List(Of Double()) In rings
                Dim j As Integer = ring.Count - 1
                For i As Integer = 0 To ring.Count - 1
                    If (ring(i)(1) > point(1)) <> (ring(j)(1) > point(1)) AndAlso
                       point(0) < (ring(j)(0) - ring(i)(0)) * (point(1) - ring(i)(1)) / (ring(j)(1) - ring(i)(1)) + ring(i)(0) Then result = Not result
                    j = i
                Next
            Next
            Return result
        End Function
#End Region

    End Module

End Namespace
