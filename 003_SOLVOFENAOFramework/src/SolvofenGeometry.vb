Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' A class of geometry functions for AO users.
''' </summary>
Public NotInheritable Class SolvofenGeometry

    ''' <summary>
    ''' Adjust the search tolerance based on the current map scale.
    ''' Returns -1 if the search tolerance cannot be adjusted.
    ''' Returns the search tolerance in the current map units.
    ''' </summary>
    Public Shared Function AdjustSearchTolerance(application As IApplication) As Double
        Dim adjustedTolerance As Double = -1

        ' -1 tells the caller that no tolerance could be worked out.
        If application Is Nothing Then Return adjustedTolerance

        Dim MxDoc As IMxDocument = CType(application.Document, IMxDocument)
        Dim pMap As IMap = MxDoc.FocusMap
        ' This is the starting value. It is returned unscaled whenever the map scale is not
        ' read below.
        adjustedTolerance = MxDoc.SearchTolerance

        'Determine if the scale textbox control is enabled.
        Dim pUID As IUID = New UIDClass
        pUID.Value = "esriArcMapUI.ScaleControl"
        Dim commandItem As ICommandItem = application.Document.CommandBars.Find(pUID, False, False)
        ' Without the scale control on any toolbar the tolerance is returned unscaled.
        If commandItem Is Nothing Then Return adjustedTolerance
        Dim command As ICommand = commandItem.Command

        'Adjust the search tolerance based on the current map scale.
        Dim mapScale As Double = 0
        Dim scaleRatio As Double = 0
        ' The map scale is read only while the scale control is enabled. Otherwise mapScale
        ' stays 0 and the scaling step is skipped.
        If command.Enabled Then
            Dim mxApp As IMxApplication2 = CType(application, IMxApplication2)
            mapScale = pMap.MapScale
            scaleRatio = mxApp.Display.DisplayTransformation.ScaleRatio
        End If

        ' The mapScale > 0 test keeps a zero scale out of the divisor. For example, tolerance
        ' 3, scale ratio 1000 and map scale 2000 give 3 * 1000 / 2000 = 1.5.
        If mapScale > 0 Then adjustedTolerance *= scaleRatio / mapScale

        Return adjustedTolerance
    End Function

    ''' <summary>
    ''' Checks the geometry definition of a feature class for 
    ''' polyline and polygon geometry types.
    ''' Return Nothing if there are no Z's.
    ''' Returns the geometry definition of the feature class when Z's exist.
    ''' </summary>
    ''' <param name="featureClass">A featureClass object</param>
    ''' <returns>geometryDef</returns>
    Public Shared Function CheckZGeometryDef(featureClass As IFeatureClass) As IGeometryDef
        Dim geometryField As String = featureClass.ShapeFieldName
        Dim fields As IFields2 = CType(featureClass.Fields, IFields2)
        Dim fieldIndex As Integer = fields.FindField(geometryField)
        ' FindField returns -1 when the shape field name is not among the fields, and the
        ' result is then Nothing.
        If fieldIndex = -1 Then Return Nothing

        Dim field As IField2 = CType(fields.Field(fieldIndex), IField2)
        ' Only a geometry field carries a geometry definition.
        If field.Type <> esriFieldType.esriFieldTypeGeometry Then Return Nothing

        Dim geometryDef As IGeometryDef = field.GeometryDef
        If Not geometryDef.HasZ Then Return Nothing

        Return geometryDef
    End Function
    ''' <summary>
    ''' Compares two spatial references for equality.
    ''' </summary>
    ''' <param name="sourceSR">one spatial reference object</param>
    ''' <param name="targetSR">a second spatial reference object</param>
    ''' <returns>The state of the full spatial reference equality</returns>
    Public Shared Function CompareSpatialReference(sourceSR As ISpatialReference2, targetSR As ISpatialReference2) As Boolean

        Dim isEqual As Boolean = False
        ' If either reference is missing, the result is False rather than an exception.
        If sourceSR Is Nothing Or targetSR Is Nothing Then Return isEqual

        Dim sourceClone As IClone = CType(sourceSR, IClone)
        Dim targetClone As IClone = CType(targetSR, IClone)
        ' The comparison goes through IClone.IsEqual. It differs from
        ' CompareSpatialReference2, which ignores the vertical coordinate system.
        isEqual = sourceClone.IsEqual(targetClone)

        Return isEqual
    End Function

    ''' <summary>
    ''' Compares two spatial references with the Isequal function for equality.
    ''' </summary>
    ''' <param name="sourceSR">one spatial reference object</param>
    ''' <param name="targetSR">a second spatial reference object</param>
    ''' <returns>The state of the no vertical coordinate system spatial reference equality</returns>
    Public Shared Function CompareSpatialReference2(sourceSR As ISpatialReference2, targetSR As ISpatialReference2) As Boolean
        Dim isEqual As Boolean = False
        If sourceSR Is Nothing Or targetSR Is Nothing Then Return isEqual

        Dim sourceComparer As ICompareCoordinateSystems = CType(sourceSR, ICompareCoordinateSystems)
        ' Two references that differ only in their vertical coordinate system count as equal
        ' here.
        isEqual = sourceComparer.IsEqualNoVCS(targetSR)
        Return isEqual
    End Function

    ''' <summary>
    ''' Constructs a circle polyline.
    ''' </summary>
    ''' <param name="centerPoint">The center point of the circle</param>
    ''' <param name="radius">The radius distance of the circle</param>
    ''' <param name="isCCW">The flag that determines if a segment is counterclockwise or clockwise</param>
    ''' <returns>atcCircle. A circle polyline</returns>
    Public Shared Function ConstructCircle(centerPoint As IPoint, radius As Double, Optional isCCW As Boolean = True) As IPolyline5
        Dim atcCircle As IPolyline5 = Nothing

        ' A missing center or a radius of zero or less gives Nothing.
        If centerPoint Is Nothing Or radius <= 0 Then Return atcCircle
        ' This test is kept separate because Or evaluates both sides. Calling IsEmpty on a
        ' missing point in the line above would throw.
        If centerPoint.IsEmpty Then Return atcCircle

        'Create a segment object.
        Dim circularArc As IConstructCircularArc2 = New CircularArcClass()
        ' The full-circle arc starts and ends at the same point. isCCW sets its direction.
        circularArc.ConstructCircle(centerPoint, radius, isCCW)
        Dim circleSegment As ISegment = CType(circularArc, ISegment)

        'Create a polyline object.
        Dim segmentColl As ISegmentCollection = New PolylineClass
        ' Missing.Value for both the before and after positions appends the segment at the
        ' end.
        segmentColl.AddSegment(circleSegment, System.Reflection.Missing.Value, System.Reflection.Missing.Value)

        'The segment collection is a circle polyline object.
        atcCircle = CType(segmentColl, IPolyline5)
        Return atcCircle
    End Function

    ''' <summary>
    ''' Constructs a three point circle polyline.
    ''' </summary>
    ''' <param name="fromPoint">The from or start point of the circular arc</param>
    ''' <param name="thruPoint">The through point of the circular arc</param>
    ''' <param name="toPoint">The to or end point of the circular arc</param>
    ''' <param name="useExistingCenter">A flag that determines if the current center point will be used or invalidated</param>
    ''' <returns>atcCircle. A circle polyline</returns>
    Public Shared Function ConstructThreePointCircle(fromPoint As IPoint, thruPoint As IPoint, toPoint As IPoint, Optional useExistingCenter As Boolean = True) As IPolyline5
        Dim atcCircle As IPolyline5 = Nothing

        If fromPoint Is Nothing Or thruPoint Is Nothing Or toPoint Is Nothing Then Return atcCircle
        If fromPoint.IsEmpty Or thruPoint.IsEmpty Or toPoint.IsEmpty Then Return atcCircle

        'Create a segment object.
        Dim circularArc As ICircularArc = New CircularArcClass
        Dim circularArc2 As IConstructCircularArc2 = CType(circularArc, IConstructCircularArc2)
        ' Only the radius and center of this arc are kept. The result is a full circle through
        ' the three points, not the from-thru-to arc, and it uses ConstructCircle's default
        ' counterclockwise direction.
        circularArc2.ConstructThreePoints(fromPoint, thruPoint, toPoint, useExistingCenter)
        Dim radius As Double = circularArc.Radius
        Dim centerPoint As IPoint = circularArc.CenterPoint
        ' This is Nothing when the computed radius is not positive.
        atcCircle = ConstructCircle(centerPoint, radius)
        Return atcCircle
    End Function

    ''' <summary>
    ''' Converts a line segment to a polyline.
    ''' </summary>
    ''' <param name="inLine">The line segment to be converted</param>
    ''' <returns>resultPolyline. Returns a polyline object</returns>
    Public Shared Function LineToPolyline(inLine As ILine2) As IPolyline5
        Dim resultPolyline As IPolyline5 = Nothing

        If inLine Is Nothing Then Return resultPolyline
        ' Empty or zero-length lines give Nothing.
        If inLine.IsEmpty Or inLine.Length = 0.0 Then Return resultPolyline

        'Add the line segment to a segment collection. This collection will become a polyline object.
        Dim segment As ISegment = CType(inLine, ISegment)   'Create a segment from the input line.
        Dim segmentCollection As ISegmentCollection = New PolylineClass 'Create an empty segment collection.
        segmentCollection.AddSegment(segment, System.Reflection.Missing.Value, System.Reflection.Missing.Value) 'Add the segment to the collection.

        'A segment collection is a polyline. Return the segment collection as a polyline. 
        resultPolyline = CType(segmentCollection, IPolyline5)
        Return resultPolyline
    End Function

    ''' <summary>
    ''' Converts an array of line segments to a polyline.
    ''' </summary>
    ''' <param name="inputLines">The line segments to be converted</param>
    ''' <returns>polyline. Returns a polyline object</returns>
    Public Shared Function LinesToPolyline(inputLines() As ILine2) As IPolyline5
        Dim polyline As IPolyline5 = Nothing

        ' An empty array gives Nothing.
        If inputLines.Length = 0 Then Return polyline

        'Add the segments to paths in the polyline.
        Dim geoColl As IGeometryCollection = New PolylineClass
        Dim path As ISegmentCollection = Nothing
        Dim line As ILine2 = Nothing
        For count As Integer = LBound(inputLines) To UBound(inputLines)
            line = inputLines(count)

            'Add the segment to a segment collection. This collection will become a path in a polyline object.
            path = New PathClass
            path.AddSegment(CType(line, ISegment))

            'Add the path to a polyline.
            geoColl.AddGeometry(CType(path, IGeometry))
        Next

        'Only return a polyline if it has enough segments.
        If geoColl.GeometryCount = 0 Then Return polyline

        polyline = CType(geoColl, IPolyline5)
        Return polyline
    End Function

    ''' <summary>
    ''' Converts a closed polyline to a polygon
    ''' </summary>
    ''' <param name="inPolyline">A polyline object to be converted. The polyline must be closed.</param>
    ''' <returns>resultPolygon. Returns a polygon object</returns>
    Public Shared Function PolylineToPolygon(inPolyline As IPolyline5) As IPolygon4
        Dim resultPolygon As IPolygon4 = Nothing

        If inPolyline Is Nothing Then Return resultPolygon
        ' An open polyline gives Nothing here. The overload that takes a tolerance accepts
        ' nearly closed ones.
        If Not inPolyline.IsClosed Then Return resultPolygon
        If inPolyline.IsEmpty OrElse inPolyline.Length = 0.0 Then Return resultPolygon

        'Create a ring.
        Dim pathColl As ISegmentCollection = CType(inPolyline, ISegmentCollection)
        Dim ring As ISegmentCollection = New RingClass
        ring.AddSegmentCollection(pathColl)

        'Add the ring to a temporary geometry collection.
        Dim geomColl As IGeometryCollection = New PolygonClass
        geomColl.AddGeometry(CType(ring, IGeometry),
                             System.Reflection.Missing.Value,
                             System.Reflection.Missing.Value)

        'The geometry collection is a polygon.
        'Return a simplified polygon in case the path contained other geometry. 
        resultPolygon = CType(geomColl, IPolygon4)
        Dim topoOp As ITopologicalOperator = CType(resultPolygon, ITopologicalOperator)
        ' Simplify makes the ring's orientation and topology valid for a polygon.
        topoOp.Simplify()
        Return resultPolygon
    End Function

    ''' <summary>
    ''' Converts a closed polyline to a polygon.
    ''' </summary>
    ''' <param name="inPolyline">A polyline object to be converted. The polyline must be closed.</param>
    ''' <param name="tolerance">A value used in multiplication to determine how far the toPoint and fromPoint must be apart to be considered coincident.</param>
    ''' <returns>resultPolygon. Returns a polygon object</returns>
    Public Shared Function PolylineToPolygon(inPolyline As IPolyline5, tolerance As Double) As IPolygon4
        Dim resultPolygon As IPolygon4 = Nothing

        If inPolyline Is Nothing Then Return resultPolygon
        ' Unlike the other overload, IsClosed is not required here. A closed polyline passes
        ' the gap tests with dx and dy both 0.
        If inPolyline.IsEmpty OrElse inPolyline.Length = 0.0 Then Return resultPolygon
        Dim dx As Double = Math.Abs(inPolyline.FromPoint.X - inPolyline.ToPoint.X)
        ' The X and Y gaps are tested separately, so the limit is a square rather than a
        ' distance. With tolerance 0.5, a gap of dx 0.4 and dy 0.4 passes although the
        ' straight-line gap is about 0.57.
        If dx > tolerance Then Return resultPolygon
        Dim dy As Double = Math.Abs(inPolyline.FromPoint.Y - inPolyline.ToPoint.Y)
        If dy > tolerance Then Return resultPolygon

        'Add the segments to a ring.
        Dim clone As IClone = CType(inPolyline, IClone)
        ' The work is done on a clone so the caller's polyline is left as passed.
        Dim ring As ISegmentCollection = CType(clone.Clone(), ISegmentCollection)

        'Add the ring to a polygon.
        Dim polygon As ISegmentCollection = New PolygonClass
        polygon.AddSegmentCollection(ring)

        'The polygon may have a gap between its fromPoint and toPoint.
        'Close the polygon using a tolerance. 
        resultPolygon = CType(polygon, IPolygon4)
        ' Close adds a segment across the remaining gap, which is at most tolerance on each
        ' axis.
        If resultPolygon.IsClosed = False Then resultPolygon.Close()
        Return resultPolygon
    End Function

    ''' <summary>
    ''' Converts a polygon object to a polyline object.
    ''' </summary>
    ''' <param name="inPolygon">An IPolygon interface that represents a polygon object to be converted</param>
    ''' <returns>resultPolyline. Returns a polyline object</returns>
    Public Shared Function PolygonToPolyline(inPolygon As IPolygon) As IPolyline5
        Dim resultPolyline As IPolyline5 = Nothing

        If inPolygon Is Nothing Then Return resultPolyline
        ' An empty or zero-perimeter polygon gives Nothing.
        If inPolygon.IsEmpty Or inPolygon.Length = 0.0 Then Return resultPolyline

        'Convert the polygon to its boundary path.
        Dim topologicalOperator As ITopologicalOperator4 = CType(inPolygon, ITopologicalOperator4)
        ' Each ring of the polygon becomes a path of the boundary polyline.
        resultPolyline = CType(topologicalOperator.Boundary, IPolyline5)
        Return resultPolyline
    End Function

    ''' <summary>
    ''' Converts a segment to a polyline.
    ''' </summary>
    ''' <param name="inSegment">The ISegment interface that represents a segment object to be converted</param>
    ''' <returns>resultPolyline. Returns a polyline object</returns>
    Public Shared Function SegmentToPolyline(inSegment As ISegment) As IPolyline5
        Dim resultPolyline As IPolyline5 = Nothing

        If inSegment Is Nothing Then Return resultPolyline
        ' An empty or zero-length segment gives Nothing.
        If inSegment.IsEmpty Or inSegment.Length = 0.0 Then Return resultPolyline

        'Add the segment to a segment collection. This collection will become a polyline object.
        Dim segmentCollection As ISegmentCollection = New PolylineClass
        segmentCollection.AddSegment(inSegment, System.Reflection.Missing.Value, System.Reflection.Missing.Value)

        'A segment collection is a polyline. Return the segment collection as a polyline. 
        resultPolyline = CType(segmentCollection, IPolyline5)
        Return resultPolyline
    End Function

    ''' <summary>
    ''' Checks if an envelope is within the spatial reference domain.
    ''' </summary>
    ''' <param name="sketchEnvelope">The envelope to be checked.</param>
    ''' <param name="featureClass">The feature class to check for its spatial reference domain.</param>
    ''' <returns>isWithinSR. Returns a flag that indicates if the envelope is within or out of bounds</returns>
    Public Shared Function IsSketchWithinSpatialRef(sketchEnvelope As IEnvelope2, featureClass As IFeatureClass) As Boolean
        Dim isWithinSR As Boolean = False
        ' featureClass and sketchEnvelope must not be Nothing, and the feature class must have
        ' a spatial reference.
        Dim geoDataset As IGeoDataset = CType(featureClass, IGeoDataset)
        Dim targetSR As ISpatialReference3 = CType(geoDataset.SpatialReference, ISpatialReference3)

        Dim minXDomain As Double = -1, maxXDomain As Double = -1,
            minYDomain As Double = -1, maxYDomain As Double = -1
        ' GetDomain overwrites all four values by reference, so the -1 starting values are
        ' never used.
        targetSR.GetDomain(minXDomain, maxXDomain, minYDomain, maxYDomain)

        Dim targetEnvelope As IEnvelope2 = New EnvelopeClass
        targetEnvelope.PutCoords(minXDomain, minYDomain, maxXDomain, maxYDomain)
        Dim relationalOperator As IRelationalOperator2 = CType(targetEnvelope, IRelationalOperator2)
        ' True only when the sketch envelope lies inside the envelope built from the XY
        ' domain.
        isWithinSR = relationalOperator.Contains(CType(sketchEnvelope, IGeometry))

        Return isWithinSR
    End Function
End Class
