Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports SOLVOFEN.AO.Framework

Namespace AOGeometry

    ''' <summary>
    ''' Job A5: the framework's geometry functions on the stand-in geometry.
    ''' </summary>
    Public Class GeometryTests

        ''' <summary>A 10 by 10 square polygon built ring by ring.</summary>
        Private Shared Function Square() As IPolygon4
            ' Each segment has to end where the next one starts for the ring to close. The later
            ' tests expect a perimeter of 40 and an XMax of 10 from this square.
            Dim ring As ISegmentCollection = New RingClass
            ring.AddSegment(Ln(0, 0, 0, 10))
            ring.AddSegment(Ln(0, 10, 10, 10))
            ring.AddSegment(Ln(10, 10, 10, 0))
            ring.AddSegment(Ln(10, 0, 0, 0))
            ' The single ring becomes the polygon's only part. A polygon with no ring at all, a
            ' bare PolygonClass, is the case PolygonToPolyline is expected to reject.
            Dim polygon As IGeometryCollection = New PolygonClass
            polygon.AddGeometry(CType(ring, IGeometry))
            Return CType(polygon, IPolygon4)
        End Function

        <Fact>
        Public Sub CircleByCentreAndRadiusIsAClosedPolylineOfOneArc()
            ' A radius of 5 gives a circumference of 2π·5 = 10π. The length is checked to 9
            ' decimal places because π makes it inexact.
            Dim circle As IPolyline5 = SolvofenGeometry.ConstructCircle(Pt(3, 4), 5)

            Assert.True(circle.IsClosed)
            Assert.Equal(10 * Math.PI, circle.Length, 9)
            ' The closed polyline is expected to hold one circular arc as its first segment, and
            ' that arc carries the centre and radius.
            Dim arc As ICircularArc = CType(CType(circle, ISegmentCollection).Segment(0), ICircularArc)
            Assert.Equal(5, arc.Radius)
            Assert.Equal(3, arc.CenterPoint.X)
            Assert.Equal(4, arc.CenterPoint.Y)

            ' Each of these must return Nothing: a radius of zero, a PointClass whose coordinates
            ' were never set, and no point at all.
            Assert.Null(SolvofenGeometry.ConstructCircle(Pt(3, 4), 0))
            Assert.Null(SolvofenGeometry.ConstructCircle(New PointClass, 5))
            Assert.Null(SolvofenGeometry.ConstructCircle(Nothing, 5))
        End Sub

        <Fact>
        Public Sub CircleThroughThreePointsHasTheComputedCentreAndRadius()
            ' The coordinate pairs (8, 4), (3, 9) and (-2, 4) each lie at distance 5 from (3, 4).
            ' That is why the arc's asserted centre is (3, 4) and its radius 5.
            Dim circle As IPolyline5 = SolvofenGeometry.ConstructThreePointCircle(Pt(8, 4), Pt(3, 9), Pt(-2, 4))

            Dim arc As ICircularArc = CType(CType(circle, ISegmentCollection).Segment(0), ICircularArc)
            Assert.Equal(3, arc.CenterPoint.X, 9)
            Assert.Equal(4, arc.CenterPoint.Y, 9)
            Assert.Equal(5, arc.Radius, 9)
            Assert.True(circle.IsClosed)

            ' Points on one line have no circle.
            Assert.Null(SolvofenGeometry.ConstructThreePointCircle(Pt(0, 0), Pt(1, 1), Pt(2, 2)))
            ' A point that was never set is rejected in the same way as three points on one line.
            Assert.Null(SolvofenGeometry.ConstructThreePointCircle(Pt(0, 0), New PointClass, Pt(2, 2)))
        End Sub

        <Fact>
        Public Sub LinesAndSegmentsBecomePolylines()
            ' From 0,0 to 3,4 is the hypotenuse of a 3-4-5 triangle, so the length is exactly 5
            ' and the end has X = 3.
            Dim oneLine As IPolyline5 = SolvofenGeometry.LineToPolyline(Ln(0, 0, 3, 4))
            Assert.Equal(5, oneLine.Length)
            Assert.Equal(3, oneLine.ToPoint.X)
            ' Ends that coincide give a length of zero, and LineToPolyline answers that with
            ' Nothing.
            Assert.Null(SolvofenGeometry.LineToPolyline(Ln(1, 1, 1, 1)))

            ' The two lines are not connected, so each becomes its own path and the count is 2.
            ' Their lengths 5 and 2 add to 7, and the result is not closed.
            Dim twoPaths As IPolyline5 = SolvofenGeometry.LinesToPolyline(New ILine2() {Ln(0, 0, 3, 4), Ln(10, 0, 10, 2)})
            Assert.Equal(2, CType(twoPaths, IGeometryCollection).GeometryCount)
            Assert.Equal(7, twoPaths.Length)
            Assert.False(twoPaths.IsClosed)
            ' An empty array yields Nothing, not an empty polyline.
            Assert.Null(SolvofenGeometry.LinesToPolyline(New ILine2() {}))

            Dim arc As IConstructCircularArc2 = New CircularArcClass
            ' An arc through 1,0, then 0,1, then -1,0 is half of a unit circle. Its length is π
            ' and it ends at X = -1.
            arc.ConstructThreePoints(Pt(1, 0), Pt(0, 1), Pt(-1, 0), True)
            Dim half As IPolyline5 = SolvofenGeometry.SegmentToPolyline(CType(arc, ISegment))
            Assert.Equal(Math.PI, half.Length, 9)
            Assert.Equal(-1, half.ToPoint.X, 9)
        End Sub

        <Fact>
        Public Sub PolygonBecomesItsBoundaryAndBackAPolygon()
            ' The square's boundary comes back as a closed polyline whose length is the square's
            ' perimeter of 40.
            Dim boundary As IPolyline5 = SolvofenGeometry.PolygonToPolyline(Square())
            Assert.Equal(40, boundary.Length)
            Assert.True(boundary.IsClosed)
            ' Even with a tolerance of 0, the boundary is already closed, so it still converts. It
            ' keeps the 40 perimeter and an extent reaching X = 10.
            Dim filled As IPolygon4 = SolvofenGeometry.PolylineToPolygon(boundary, 0)
            Assert.Equal(40, filled.Length)
            Assert.Equal(10, filled.Envelope.XMax)
            ' Without a tolerance the whole closed line becomes the one ring.
            Dim ring As IPolygon4 = SolvofenGeometry.PolylineToPolygon(boundary)
            ' One part with four segments shows that the square's segments are carried over as
            ' they are, neither merged nor split.
            Assert.Equal(1, CType(ring, IGeometryCollection).GeometryCount)
            Assert.Equal(4, CType(ring, ISegmentCollection).SegmentCount)
            Assert.Equal(40, ring.Length)

            ' A circle line becomes a disc and the disc's boundary the circle again.
            Dim disc As IPolygon4 = SolvofenGeometry.PolylineToPolygon(SolvofenGeometry.ConstructCircle(Pt(0, 0), 2))
            ' The circle of radius 2 must give a polygon whose extent reaches down to Y = -2.
            ' Turning it back into a polyline gives a circumference of 2π·2 = 4π.
            Assert.Equal(esriGeometryType.esriGeometryPolygon, disc.GeometryType)
            Assert.True(disc.IsClosed)
            Assert.Equal(-2, disc.Envelope.YMin, 9)
            Dim circle As IPolyline5 = SolvofenGeometry.PolygonToPolyline(disc)
            Assert.Equal(4 * Math.PI, circle.Length, 9)
            Assert.True(circle.IsClosed)

            ' A polygon with no ring has no boundary, so Nothing comes back.
            Assert.Null(SolvofenGeometry.PolygonToPolyline(New PolygonClass))
        End Sub

        <Fact>
        Public Sub PolylineToPolygonRefusesAnOpenLineAndAGapPastTheTolerance()
            ' The one-line polyline is extended in place through its first path. It ends with
            ' three segments finishing at 0.4,0.3, which leaves a gap of √(0.4² + 0.3²) = 0.5 back
            ' to its start at 0,0.
            Dim open As IPolyline5 = SolvofenGeometry.LinesToPolyline(New ILine2() {Ln(0, 0, 10, 0)})
            Dim more As ISegmentCollection = CType(CType(open, IGeometryCollection).Geometry(0), ISegmentCollection)
            more.AddSegment(Ln(10, 0, 10, 10))
            more.AddSegment(Ln(10, 10, 0.4, 0.3))

            ' Without a tolerance, an open line is refused. A tolerance of 0.35 is below the 0.5
            ' gap, so that line is refused too.
            Assert.Null(SolvofenGeometry.PolylineToPolygon(open))
            Assert.Null(SolvofenGeometry.PolylineToPolygon(open, 0.35))

            ' Within the tolerance the gap is closed by one more segment; the line itself is left as passed.
            Dim closed As IPolygon4 = SolvofenGeometry.PolylineToPolygon(open, 0.5)
            Assert.True(closed.IsClosed)
            Assert.Equal(4, CType(closed, ISegmentCollection).SegmentCount)
            Assert.Equal(3, CType(open, ISegmentCollection).SegmentCount)
        End Sub

        <Fact>
        Public Sub SpatialReferencesCompareByNameUnitAndDomain()
            ' The first two systems share a name and a unit, so they must compare equal. The third
            ' differs in both name and unit.
            Dim feet As New ProjectedCoordinateSystemClass("NAD_1983_StatePlane_Iowa_North_FIPS_1401_Feet", New LinearUnitClass("Foot_US"))
            Dim same As New ProjectedCoordinateSystemClass("NAD_1983_StatePlane_Iowa_North_FIPS_1401_Feet", New LinearUnitClass("Foot_US"))
            Dim meters As New ProjectedCoordinateSystemClass("NAD_1983_UTM_Zone_15N", New LinearUnitClass("Meter"))

            ' Both comparison functions give the same answer on the equal pair and on the unequal
            ' pair.
            Assert.True(SolvofenGeometry.CompareSpatialReference(feet, same))
            Assert.True(SolvofenGeometry.CompareSpatialReference2(feet, same))
            Assert.False(SolvofenGeometry.CompareSpatialReference(feet, meters))
            Assert.False(SolvofenGeometry.CompareSpatialReference2(feet, meters))
            ' A missing second system compares unequal instead of raising an error.
            Assert.False(SolvofenGeometry.CompareSpatialReference(feet, Nothing))

            ' Only the XY domain of the second system changes here, yet CompareSpatialReference
            ' now reports a difference. CompareSpatialReference2 is not asserted after this
            ' change.
            same.SetDomain(0, 1000, 0, 1000)
            Assert.False(SolvofenGeometry.CompareSpatialReference(feet, same))
        End Sub

    End Class

End Namespace
