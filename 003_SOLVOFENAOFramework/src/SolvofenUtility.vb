Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports System.Threading.Thread
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Display
Imports System.Runtime.InteropServices

''' <summary>
''' Map helper bound to one IApplication. Every method that reads the map returns Nothing, 0 or
''' nothing at all when the application is Nothing.
''' </summary>
Public NotInheritable Class SolvofenUtility
    Private _application As IApplication

    Public Sub New(application As IApplication)
        _application = application
    End Sub

    ''' <summary>
    ''' Converts a line to a polyline. If the output polyline is nothing, then the function creates a new polyline.
    ''' </summary>
    ''' <param name="geomColl">Null or initialized polyline where the function adds the resulting line</param>
    ''' <param name="inputLine">Input line</param>
    Public Sub ConvertLineToPolyline(ByRef geomColl As IGeometryCollection, inputLine As ILine2)

        ' geomColl is ByRef, so a caller passing Nothing receives the new polyline. Each call
        ' appends one new path to the collection.
        If geomColl Is Nothing Then geomColl = New Polyline
        Dim segPath As ISegmentCollection
        segPath = New Path
        segPath.AddSegment(inputLine)

        geomColl.AddGeometry(segPath)
    End Sub

    ''' <summary>
    ''' Converts collection of lines to a polyline. If the output polyline is nothing, then the function creates a new polyline.
    ''' </summary>
    ''' <param name="geomColl">Null or initialized polyline where the function adds the resulting line</param>
    ''' <param name="inputLines">Array of input lines</param>
    Public Sub ConvertLinesToPolyline(ByRef geomColl As IGeometryCollection, inputLines() As ILine2)

        If geomColl Is Nothing Then geomColl = New Polyline

        Dim segPath As ISegmentCollection = Nothing
        Dim line As ILine2 = Nothing
        ' Each line becomes its own path, so n lines give n parts. An empty array adds nothing.
        For i = LBound(inputLines) To UBound(inputLines)
            line = inputLines(i)
            segPath = New Path
            segPath.AddSegment(line)
            geomColl.AddGeometry(segPath)
        Next
    End Sub

    ''' <summary>
    ''' Converts segment from the given feature to line geometry. If the given feature isn't polygon or polyline, then the function returns nothing.
    ''' Clicked segment is selected on the closest segment to the InPoint.
    ''' </summary>
    ''' <param name="curFeature">Shape of this feature will be converted to ILine2</param>
    ''' <param name="inPoint">The closest segment to this point will be selected (may be IPoint or IHitPoint)</param>
    ''' <param name="clickedSegment">The closest segment to the InPoint</param>
    ''' <returns>Closest segment as line geometry</returns>
    Public Function ConvertToLineGeometry(ByVal curFeature As IFeature, ByVal inPoint As IPoint, Optional ByRef clickedSegment As ISegment = Nothing) As ILine2
        Dim line As ILine2 = Nothing
        ' ShapeCopy keeps the feature's stored shape untouched.
        Dim feaGeo As IGeometry5 = curFeature.ShapeCopy
        ' Points and multipoints return Nothing. Only line and area shapes have segments.
        If Not (feaGeo.Dimension = esriGeometryDimension.esriGeometry1Dimension) And Not (feaGeo.Dimension = esriGeometryDimension.esriGeometry2Dimension) Then Exit Function

        Dim searchTolerance As Double = GetSearchTolerance()
        Dim nearestPoint As IPoint = New Point
        Dim polyline As IPolyline = Nothing
        Dim distFromStart As Double = 0
        Dim distFromCurve As Double = 0
        Dim bRightSide As Boolean = False

        If feaGeo.GeometryType = esriGeometryType.esriGeometryPolygon Then
            Dim polygon As IPolygon = curFeature.ShapeCopy
            Dim topoOper As ITopologicalOperator = polygon
            Dim boundary As IPolyline = topoOper.Boundary
            ' With asRatio True, distFromStart receives the position of the nearest point as a 0
            ' to 1 ratio along the boundary. distFromCurve receives the distance from inPoint to
            ' the boundary, and nearestPoint receives the nearest point on it.
            boundary.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, inPoint, True, nearestPoint, distFromStart, distFromCurve, bRightSide)
            polyline = boundary
            ' A click on a polygon that lies farther from its boundary than the tolerance (for
            ' example, deep inside the interior) returns Nothing. Polylines get no distance check
            ' here.
            If distFromCurve - searchTolerance > 0 Then Exit Function
        ElseIf feaGeo.GeometryType = esriGeometryType.esriGeometryPolyline Then
            polyline = curFeature.ShapeCopy
            polyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, inPoint, True, nearestPoint, distFromStart, distFromCurve, bRightSide)
        End If

        If polyline Is Nothing Then Exit Function

        Dim outPoint As IPoint = New Point
        Dim partIndex As Integer = Nothing
        Dim segmentIndex As Integer = Nothing
        Dim outDistFromStart As Double = Nothing
        Dim geomColl As IGeometryCollection = polyline
        Dim hitTest As IHitTest = geomColl
        ' The hit test starts from nearestPoint, which already lies on the curve. Its only job is to
        ' recover which part and which segment hold that point.
        Dim hasHit As Boolean = hitTest.HitTest(nearestPoint, searchTolerance, esriGeometryHitPartType.esriGeometryPartBoundary, outPoint, outDistFromStart, partIndex, segmentIndex, bRightSide)

        If hasHit Then
            Dim segmentCollection As ISegmentCollection = geomColl.Geometry(partIndex)
            Dim segment As ISegment = segmentCollection.Segment(segmentIndex)

            Dim tempLine As ILine2 = New Line
            If TypeOf segment Is ICircularArc Or TypeOf segment Is IBezierCurve Or TypeOf segment Is IEllipticArc Then
                ' Curved segments cannot be returned as ILine2, so a tangent line of length 1000
                ' is taken instead. It is taken at distFromStart, first made the ratio of nearestPoint
                ' along this segment, and extended from the segment's start when needed.
                segment.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, nearestPoint, True, outPoint, distFromStart, distFromCurve, bRightSide)
                segment.QueryTangent(esriSegmentExtension.esriExtendAtFrom, distFromStart, True, 1000, tempLine)
            Else
                ' A straight segment is passed on as it is. It belongs to the copied shape, so
                ' changing it does not touch the stored feature.
                tempLine = segment
            End If

            ' clickedSegment always gets the real segment, even when the returned line is a
            ' tangent built from a curve.
            clickedSegment = segment
            line = tempLine
        End If

        Return line
    End Function
    ''' <summary>
    ''' Converts the given segment to polyline. If the output polyline is nothing, then the function creates a new polyline.
    ''' </summary>
    ''' <param name="geomColl">Null or initialized polyline where the function adds the resulting segment</param>
    ''' <param name="inSegment">Input segment</param>
    Public Sub ConvertToPolyline(ByRef geomColl As IGeometryCollection, inSegment As ISegment)

        If geomColl Is Nothing Then geomColl = New Polyline
        Dim segPath As ISegmentCollection
        segPath = New Path
        segPath.AddSegment(inSegment)

        geomColl.AddGeometry(segPath)
    End Sub

    ''' <summary>
    ''' Flashes feature.
    ''' </summary>
    ''' <param name="feature">Feature for flashing</param>
    Public Sub FlashFeature(ByVal feature As IFeature)
        If _application Is Nothing Then Exit Sub
        If feature Is Nothing Then Return
        Dim mxDoc As IMxDocument = _application.Document
        Dim activeView As IActiveView = mxDoc.FocusMap

        ' The identify object does the flashing on the focus map's screen display.
        Dim identify As IIdentifyObj = New FeatureIdentifyObject
        Dim featIdentify As IFeatureIdentifyObj = identify
        featIdentify.Feature = feature
        identify.Flash(activeView.ScreenDisplay)
    End Sub

    ''' <summary>
    ''' Flashes segment.
    ''' </summary>
    ''' <param name="inSegment">Segment for flashing</param>
    Public Sub FlashSegment(ByVal inSegment As ISegment)
        If _application Is Nothing Then Exit Sub
        If inSegment Is Nothing Then Return
        ' Empty or zero-length segments are not flashed.
        If inSegment.IsEmpty = True Or inSegment.Length = 0 Then Exit Sub

        'convert segment to polyline
        Dim segPath As ISegmentCollection
        ' The segment is wrapped in a path and polyline because DrawPolyline takes a polyline.
        segPath = New Path
        segPath.AddSegment(inSegment)

        Dim geomcoll As IGeometryCollection
        geomcoll = New Polyline
        geomcoll.AddGeometry(segPath)

        Dim line As IPolyline5
        line = geomcoll

        Dim mxDoc As IMxDocument
        Dim activeView As IActiveView
        mxDoc = _application.Document
        activeView = mxDoc.FocusMap

        Dim symbol As ISimpleLineSymbol = New SimpleLineSymbol
        With symbol
            .Color = SolvofenArcDisplay.GetRGBColor(0, 128, 0, True)
            .Style = esriSimpleLineStyle.esriSLSSolid
            .Width = 4
        End With

        Dim originalReferenceScale As Double = 0
        Dim screenDisplay As IScreenDisplay = activeView.ScreenDisplay
        With screenDisplay
            originalReferenceScale = .DisplayTransformation.ReferenceScale
            .StartDrawing(screenDisplay.hDC, esriScreenCache.esriNoScreenCache)
            ' A reference scale of 0 makes the 4-wide stroke draw at screen size whatever the
            ' map's reference scale is. The original value is restored before FinishDrawing.
            .DisplayTransformation.ReferenceScale = 0
            .SetSymbol(symbol)
            .DrawPolyline(line)
            ' The polyline is drawn twice with a 200 ms pause, blocking the calling thread. The
            ' invalidation below then repaints the area and removes the flash.
            Sleep(200)
            .DrawPolyline(line)
            .DisplayTransformation.ReferenceScale = originalReferenceScale
            .FinishDrawing()
        End With

        Dim flashEnvelope As IEnvelope2
        flashEnvelope = line.Envelope
        ' The ratio expansion grows each dimension by 50% around the centre, so a 100 by 40
        ' envelope becomes 150 by 60.
        flashEnvelope.Expand(1.5, 1.5, True)
        SolvofenArcDisplay.InvalidateDisplay(screenDisplay, flashEnvelope)
    End Sub

    ''' <summary>
    ''' Flashes line.
    ''' </summary>
    ''' <param name="lineGeometry">Line geometry for flashing</param>
    Public Sub FlashLineGeometry(ByVal lineGeometry As IGeometry)
        If _application Is Nothing Then Exit Sub
        If lineGeometry Is Nothing Then Exit Sub
        ' Polygons and points are rejected. Only 1-dimensional polylines are flashed.
        If Not lineGeometry.Dimension = esriGeometryDimension.esriGeometry1Dimension Then Exit Sub
        If Not TypeOf lineGeometry Is IPolyline Then Exit Sub
        Dim line As IPolyline5
        line = lineGeometry

        Dim mxDoc As IMxDocument
        Dim activeView As IActiveView
        mxDoc = _application.Document
        activeView = mxDoc.FocusMap

        Dim symbol As ISimpleLineSymbol = New SimpleLineSymbol
        With symbol
            .Color = SolvofenArcDisplay.GetRGBColor(0, 128, 0, True)
            .Style = esriSimpleLineStyle.esriSLSSolid
            .Width = 4
        End With

        Dim originalReferenceScale As Double = 0
        Dim screenDisplay As IScreenDisplay = activeView.ScreenDisplay
        With screenDisplay
            originalReferenceScale = .DisplayTransformation.ReferenceScale
            .StartDrawing(screenDisplay.hDC, esriScreenCache.esriNoScreenCache)
            .DisplayTransformation.ReferenceScale = 0
            .SetSymbol(symbol)
            .DrawPolyline(line)
            Sleep(200)
            .DrawPolyline(line)
            .DisplayTransformation.ReferenceScale = originalReferenceScale
            .FinishDrawing()
        End With

        Dim flashEnvelope As IEnvelope2
        flashEnvelope = line.Envelope
        flashEnvelope.Expand(1.5, 1.5, True)
        SolvofenArcDisplay.InvalidateDisplay(activeView.ScreenDisplay, flashEnvelope)
    End Sub

    ''' <summary>
    ''' Flashes geometry.
    ''' </summary>
    ''' <param name="geometry">Geometry for flashing</param>
    Public Sub FlashGeometry(ByVal geometry As IGeometry)
        If _application Is Nothing Then Exit Sub
        If geometry Is Nothing Then Return

        Dim mxDoc As IMxDocument
        Dim activeView As IActiveView
        mxDoc = _application.Document
        activeView = mxDoc.FocusMap

        'create symbol by geometry
        Dim symbol As ISymbol = Nothing
        Dim color As IColor = SolvofenArcDisplay.GetRGBColor(0, 128, 0, True)
        Select Case geometry.Dimension
            Case esriGeometryDimension.esriGeometry0Dimension
                Dim simpleMarker As ISimpleMarkerSymbol = New SimpleMarkerSymbol
                With simpleMarker
                    .Angle = 0
                    .Color = color
                    .Size = 6
                    .Style = esriSimpleMarkerStyle.esriSMSCircle
                End With
                symbol = simpleMarker
            Case esriGeometryDimension.esriGeometry1Dimension
                Dim simpleLine As ISimpleLineSymbol = New SimpleLineSymbol
                With simpleLine
                    .Color = color
                    .Style = esriSimpleLineStyle.esriSLSSolid
                    .Width = 4
                End With
                symbol = simpleLine
            Case esriGeometryDimension.esriGeometry2Dimension
                Dim simpleFill As ISimpleFillSymbol = New SimpleFillSymbol
                With simpleFill
                    .Color = color
                    .Style = esriSimpleFillStyle.esriSFSSolid
                End With
                symbol = simpleFill
            ' Geometries of any other dimension are not flashed.
            Case Else : Exit Sub
        End Select

        Dim originalReferenceScale As Double = 0
        Dim screenDisplay As IScreenDisplay = activeView.ScreenDisplay
        With screenDisplay
            originalReferenceScale = .DisplayTransformation.ReferenceScale
            .StartDrawing(screenDisplay.hDC, esriScreenCache.esriNoScreenCache)
            .DisplayTransformation.ReferenceScale = 0
            .SetSymbol(symbol)
            ' The draw call must match the symbol type chosen above for the same dimension.
            Select Case geometry.Dimension
                Case esriGeometryDimension.esriGeometry0Dimension
                    If geometry.GeometryType = esriGeometryType.esriGeometryMultipoint Then .DrawMultipoint(geometry) Else .DrawPoint(geometry)
                Case esriGeometryDimension.esriGeometry1Dimension
                    .DrawPolyline(geometry)
                Case esriGeometryDimension.esriGeometry2Dimension
                    .DrawPolygon(geometry)
            End Select
            Sleep(200)
            Select Case geometry.Dimension
                Case esriGeometryDimension.esriGeometry0Dimension
                    If geometry.GeometryType = esriGeometryType.esriGeometryMultipoint Then .DrawMultipoint(geometry) Else .DrawPoint(geometry)
                Case esriGeometryDimension.esriGeometry1Dimension
                    .DrawPolyline(geometry)
                Case esriGeometryDimension.esriGeometry2Dimension
                    .DrawPolygon(geometry)
            End Select
            .DisplayTransformation.ReferenceScale = originalReferenceScale
            .FinishDrawing()
        End With
        Dim flashEnvelope As IEnvelope2
        flashEnvelope = geometry.Envelope
        ' An empty or zero-size (a point's) envelope grows by 5 map units on each side. Otherwise
        ' the size doubles, so 10 by 4 becomes 20 by 8.
        If flashEnvelope.IsEmpty OrElse (flashEnvelope.Width = 0 AndAlso flashEnvelope.Height = 0) Then
            flashEnvelope.Expand(5, 5, False)
        Else
            flashEnvelope.Expand(2, 2, True)
        End If
        SolvofenArcDisplay.InvalidateDisplay(activeView.ScreenDisplay, flashEnvelope)
    End Sub

    ''' <summary>
    ''' Gets search tolerance with calculation of the current map scale.
    ''' </summary>
    ''' <returns>Search tolerance</returns>
    Public Function GetSearchTolerance() As Double
        Dim searchTolerance As Double = 0.0
        ' Without an application the result is 0. Callers then search with a zero-size envelope
        ' around the point.
        If _application Is Nothing Then Exit Function
        'get current search tolerance value  
        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap
        ' The document's own search tolerance is the base value for every search in this class.
        searchTolerance = mxDoc.SearchTolerance

        Dim uid As New UID
        uid.Value = "esriArcMapUI.ScaleControl"
        Dim cmdItem As ICommandItem = _application.Document.CommandBars.Find(uid, False, False)
        ' Without the scale control on any command bar, the document tolerance is returned
        ' unscaled.
        If cmdItem Is Nothing Then Return searchTolerance

        Dim curMapScale As Double = 0
        Dim curScaleRatio As Double = 0
        ' While the scale control is disabled, curMapScale stays 0 and the unscaled document
        ' tolerance is returned.
        If cmdItem.Command.Enabled Then
            Dim mxApp2 As IMxApplication2 = _application
            curMapScale = map.MapScale
            curScaleRatio = mxApp2.Display.DisplayTransformation.ScaleRatio
        End If
        Dim scaledTolerance As Double = 0.0
        If curMapScale > 0 Then
            ' The tolerance is rescaled by display scale ratio over map scale. For example, a
            ' tolerance of 5 with ScaleRatio 2000 and MapScale 1000 gives 10.
            scaledTolerance = searchTolerance * (curScaleRatio / curMapScale)
        Else
            scaledTolerance = searchTolerance
        End If
        Return scaledTolerance
    End Function

    ''' <summary>
    ''' Locates anno feature by coordinates of the point
    ''' </summary>
    ''' <param name="point">Coordinates of this point will be used to locate a feature</param>
    ''' <returns>Annotation feature | Nothing - if annotation feature wasn''t located</returns>
    Public Function LocateAnnotationFeature(point As IPoint) As IFeature
        Dim locatedFeature As IFeature = Nothing
        If _application Is Nothing Then Exit Function

        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap

        Dim searchTolerance As Double = GetSearchTolerance()
        Dim searchEnvelope As IEnvelope2 = point.Envelope
        ' With asRatio False the tolerance is added on each side. A point at (100, 200) with
        ' tolerance 3 gives the envelope 97 to 103 by 197 to 203.
        searchEnvelope.Expand(searchTolerance, searchTolerance, False)

        Dim spatialFilter As ISpatialFilter = New SpatialFilter
        With spatialFilter
            .Geometry = searchEnvelope
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        End With

        'Iterate through layers to find an annotation feature layer that is visible.
        Dim layers As IEnumLayer = Nothing
        Try
            ' Passing True also lists layers nested in group layers. If enumeration throws, the
            ' method returns Nothing.
            layers = map.Layers(Nothing, True)
        Catch ex As Exception
            Exit Function
        End Try
        Dim annoFeatLayer As IFeatureLayer2 = Nothing
        Dim featureClass As IFeatureClass = Nothing
        Dim shapeFieldName As String = ""
        Dim featureCursor As IFeatureCursor = Nothing
        layers.Reset()
        Dim layer As ILayer = layers.Next
        Do Until layer Is Nothing
            ' Invalid layers (for example, ones with a broken data source) are skipped before
            ' FeatureClass is read.
            If layer.Valid = True Then
                If layer.Visible = True Then
                    If TypeOf layer Is IFeatureLayer2 Then
                        annoFeatLayer = layer
                        featureClass = annoFeatLayer.FeatureClass
                        shapeFieldName = featureClass.ShapeFieldName
                        If featureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            With spatialFilter
                                ' The filter is shared by all layers, so the geometry field is
                                ' reset for each class. Shapes come back in the map's spatial
                                ' reference.
                                .OutputSpatialReference(shapeFieldName) = map.SpatialReference
                                .GeometryField = shapeFieldName
                            End With
                            ' With a non-recycling cursor the returned feature stays usable after
                            ' the cursor is released.
                            featureCursor = featureClass.Search(spatialFilter, False)
                            locatedFeature = featureCursor.NextFeature
                            ' The cursor is released right away because only the first row is
                            ' needed.
                            Marshal.ReleaseComObject(featureCursor)
                            ' Layers are visited in map order, so the first layer with a hit wins.
                            If Not locatedFeature Is Nothing Then Exit Do
                        End If
                    End If
                End If
            End If
            layer = layers.Next
        Loop

        Return locatedFeature
    End Function

    ''' <summary>
    ''' Locates any feature by coordinates of the point: Polyline or Polygon.
    ''' </summary>
    ''' <param name="point">Coordinates of this point will be used to locate a feature</param>
    ''' <returns>Feature | Nothing - if feature wasn''t located</returns>
    Public Function LocateFeature(point As IPoint) As IFeature
        Dim locatedFeature As IFeature = Nothing
        If _application Is Nothing Then Exit Function

        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap

        Dim searchTolerance As Double = GetSearchTolerance()
        Dim searchEnvelope As IEnvelope2 = point.Envelope
        searchEnvelope.Expand(searchTolerance, searchTolerance, False)

        Dim spatialFilter As ISpatialFilter = New SpatialFilter
        With spatialFilter
            .Geometry = searchEnvelope
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects

        End With

        'Iterate through layers to find a feature layer that is visible.
        Dim layers As IEnumLayer = Nothing
        Try
            layers = map.Layers(Nothing, True)
        Catch ex As Exception
            Exit Function
        End Try
        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featureClass As IFeatureClass = Nothing
        Dim shapeFieldName As String = ""
        Dim featureCursor As IFeatureCursor = Nothing
        layers.Reset()
        Dim layer As ILayer = layers.Next
        Do Until layer Is Nothing
            If layer.Valid = True Then
                If layer.Visible = True Then
                    If TypeOf layer Is IFeatureLayer2 Then
                        featLayer = layer
                        featureClass = featLayer.FeatureClass
                        shapeFieldName = featureClass.ShapeFieldName
                        ' And binds tighter than Or, so the annotation exclusion applies only to
                        ' polygon classes. Polyline classes pass whatever their feature type.
                        If featureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or _
                        featureClass.ShapeType = esriGeometryType.esriGeometryPolygon And featureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                            With spatialFilter
                                .OutputSpatialReference(shapeFieldName) = map.SpatialReference
                                .GeometryField = shapeFieldName
                            End With
                            featureCursor = featureClass.Search(spatialFilter, False)
                            locatedFeature = featureCursor.NextFeature
                            Marshal.ReleaseComObject(featureCursor)
                            If Not locatedFeature Is Nothing Then Exit Do
                        End If
                    End If
                End If
            End If
            layer = layers.Next
        Loop

        Return locatedFeature
    End Function

    ''' <summary>
    ''' Locates polygon feature by coordinates of the point.
    ''' </summary>
    ''' <param name="featureLayer">Feature layer for feature searching</param>
    ''' <param name="point">Coordinates of this point will be used to locate a feature</param>
    ''' <returns>Polygon feature | Nothing - if feature wasn''t located</returns>
    Public Function LocatePolygonFeature(featureLayer As IFeatureLayer, point As IPoint) As IFeature
        Dim locatedFeature As IFeature = Nothing
        If _application Is Nothing Then Exit Function

        If featureLayer Is Nothing Or point Is Nothing Then Exit Function
        Dim featureClass As IFeatureClass = featureLayer.FeatureClass
        If featureClass.ShapeType <> esriGeometryType.esriGeometryPolygon Then Exit Function
        If featureClass.FeatureType = esriFeatureType.esriFTAnnotation Then Exit Function

        'Define shapeFieldName
        Dim shapeFieldName As String = featureClass.ShapeFieldName

        ' The tolerance and spatial reference come from the focus map.
        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap

        Dim searchTolerance As Double = GetSearchTolerance()
        Dim searchEnvelope As IEnvelope2 = point.Envelope
        searchEnvelope.Expand(searchTolerance, searchTolerance, False)

        Dim spatialFilter As ISpatialFilter = New SpatialFilter
        With spatialFilter
            .Geometry = searchEnvelope
            .GeometryField = shapeFieldName
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            .OutputSpatialReference(shapeFieldName) = map.SpatialReference
        End With
        Dim table As ITable = featureLayer
        ' A zero count returns Nothing without opening a cursor.
        If table.RowCount(spatialFilter) = 0 Then Exit Function

        ' Unlike the other locate methods, this one searches through the layer rather than the
        ' feature class.
        Dim featureCursor As IFeatureCursor = featureLayer.Search(spatialFilter, False)
        locatedFeature = featureCursor.NextFeature

        Marshal.ReleaseComObject(featureCursor)

        Return locatedFeature
    End Function

    ''' <summary>
    ''' Locates polyline shape in the Polyline or Polygon features
    ''' </summary>
    ''' <param name="point">Coordinates of this point will be used as the searching center</param>
    ''' <returns>Polyline</returns>
    Public Function LocatePolylineShape(point As IPoint) As IPolyline5
        Dim polyline As IPolyline5 = Nothing

        If _application Is Nothing Then Exit Function

        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap

        Dim searchTolerance As Double = GetSearchTolerance()
        Dim searchEnvelope As IEnvelope2 = point.Envelope
        searchEnvelope.Expand(searchTolerance, searchTolerance, False)

        Dim spatialFilter As ISpatialFilter = New SpatialFilter
        With spatialFilter
            .Geometry = searchEnvelope
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        End With

        'Iterate through layers to find a feature layer that is visible.
        Dim layers As IEnumLayer = Nothing
        Try
            layers = map.Layers(Nothing, True)
        Catch ex As Exception
            Exit Function
        End Try
        Dim featLayer As IFeatureLayer = Nothing
        Dim featureClass As IFeatureClass = Nothing
        Dim shapeFieldName As String = ""
        Dim featureCursor As IFeatureCursor = Nothing
        Dim feature As IFeature = Nothing
        layers.Reset()
        Dim layer As ILayer = layers.Next
        Do Until layer Is Nothing
            If layer.Valid = True Then
                If layer.Visible = True Then
                    If TypeOf layer Is IFeatureLayer Then
                        featLayer = layer
                        featureClass = featLayer.FeatureClass
                        shapeFieldName = featureClass.ShapeFieldName
                        ' And binds tighter than Or, so only polygon classes are checked for
                        ' annotation.
                        If featureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or _
                            featureClass.ShapeType = esriGeometryType.esriGeometryPolygon And featureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                            With spatialFilter
                                .OutputSpatialReference(shapeFieldName) = map.SpatialReference
                                .GeometryField = shapeFieldName
                            End With
                            ' This cursor is recycling, and only the first row is used.
                            featureCursor = featureClass.Search(spatialFilter, True)
                            feature = featureCursor.NextFeature
                            Marshal.ReleaseComObject(featureCursor)
                            If Not feature Is Nothing Then
                                If featureClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                    Dim polygon As IPolygon4 = feature.ShapeCopy
                                    Dim topoOper As ITopologicalOperator4 = polygon
                                    polyline = topoOper.Boundary
                                    Dim pPoint As IPoint = New Point
                                    Dim distFromCurve As Double = -1
                                    ' The along-curve output is discarded, so the comparison
                                    ' below tests how far the point lies from the boundary.
                                    polyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, point, True, pPoint, 0, distFromCurve, True)
                                    ' A polygon hit only counts when the point is within tolerance
                                    ' of its edge. A click well inside the polygon releases the
                                    ' boundary and moves on to the next layer.
                                    If distFromCurve - searchTolerance <= 0 Then
                                        Exit Do
                                    Else
                                        Marshal.ReleaseComObject(polyline)
                                        polyline = Nothing
                                    End If
                                ElseIf featureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                    ' A polyline hit needs no edge test and ends the search at
                                    ' once.
                                    polyline = feature.ShapeCopy
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            layer = layers.Next
        Loop

        Return polyline
    End Function

    ''' <summary>
    ''' Locates polyline feature by coordinates of the point
    ''' </summary>
    ''' <param name="point">Coordinates of this point will be used to locate a feature</param>
    ''' <returns>Feature | Nothing - if feature wasn''t located</returns>
    Public Function LocatePolylineFeature(point As IPoint) As IFeature
        Dim locatedFeature As IFeature = Nothing
        If _application Is Nothing Then Exit Function

        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap

        Dim searchTolerance As Double = GetSearchTolerance()
        Dim searchEnvelope As IEnvelope2 = point.Envelope
        searchEnvelope.Expand(searchTolerance, searchTolerance, False)

        Dim spatialFilter As ISpatialFilter = New SpatialFilter
        With spatialFilter
            .Geometry = searchEnvelope
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects

        End With

        'Iterate through layers to find a polyline feature layer that is visible.
        Dim layers As IEnumLayer = Nothing
        Try
            layers = map.Layers(Nothing, True)
        Catch ex As Exception
            Exit Function
        End Try
        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featureClass As IFeatureClass = Nothing
        Dim shapeFieldName As String = ""
        Dim featureCursor As IFeatureCursor = Nothing
        layers.Reset()
        Dim layer As ILayer = layers.Next
        Do Until layer Is Nothing
            If layer.Valid = True Then
                If layer.Visible = True Then
                    If TypeOf layer Is IFeatureLayer2 Then
                        featLayer = layer
                        featureClass = featLayer.FeatureClass
                        shapeFieldName = featureClass.ShapeFieldName
                        If featureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                            With spatialFilter
                                .OutputSpatialReference(shapeFieldName) = map.SpatialReference
                                .GeometryField = shapeFieldName
                            End With
                            featureCursor = featureClass.Search(spatialFilter, False)
                            locatedFeature = featureCursor.NextFeature
                            Marshal.ReleaseComObject(featureCursor)
                            If Not locatedFeature Is Nothing Then Exit Do
                        End If
                    End If
                End If
            End If
            layer = layers.Next
        Loop

        Return locatedFeature
    End Function

    ''' <summary>
    ''' Locates polyline feature by coordinates of the envelope
    ''' </summary>
    ''' <param name="envelope">Poligon envelope by which point is searching polyline feature</param>
    ''' <returns>Feature | Nothing - if feature wasn''t located</returns>
    Public Function LocatePolylineFeature(envelope As IEnvelope2) As IFeature
        Dim locatedFeature As IFeature = Nothing
        If _application Is Nothing Then Exit Function

        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap

        Dim spatialFilter As ISpatialFilter = New SpatialFilter
        With spatialFilter
            ' The envelope is used exactly as given, with no tolerance added.
            .Geometry = envelope
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects

        End With

        'Iterate through layers to find a polyline feature layer that is visible.
        Dim layers As IEnumLayer = Nothing
        Try
            layers = map.Layers(Nothing, True)
        Catch ex As Exception
            Exit Function
        End Try
        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featureClass As IFeatureClass = Nothing
        Dim shapeFieldName As String = ""
        Dim featureCursor As IFeatureCursor = Nothing
        layers.Reset()
        Dim layer As ILayer = layers.Next
        Do Until layer Is Nothing
            If layer.Valid = True Then
                If layer.Visible = True Then
                    If TypeOf layer Is IFeatureLayer2 Then
                        featLayer = layer
                        featureClass = featLayer.FeatureClass
                        shapeFieldName = featureClass.ShapeFieldName
                        If featureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                            With spatialFilter
                                .OutputSpatialReference(shapeFieldName) = map.SpatialReference
                                .GeometryField = shapeFieldName
                            End With
                            featureCursor = featureClass.Search(spatialFilter, False)
                            locatedFeature = featureCursor.NextFeature
                            Marshal.ReleaseComObject(featureCursor)
                            If Not locatedFeature Is Nothing Then Exit Do
                        End If
                    End If
                End If
            End If
            layer = layers.Next
        Loop

        Return locatedFeature
    End Function

    ''' <summary>
    ''' Locates polyline feature by coordinates of the point and returns feature layer of this feature
    ''' </summary>
    ''' <param name="point">Coordinates of this point will be used as a searching center</param>
    ''' <param name="featureLayer">Feature layer of the located feature | nothing</param>
    ''' <returns>Feature | Nothing - if feature wasn''t located</returns>
    Public Function LocatePolylineFeature(point As IPoint, ByRef featureLayer As IFeatureLayer2) As IFeature
        Dim locatedFeature As IFeature = Nothing
        If _application Is Nothing Then Exit Function

        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap

        Dim searchTolerance As Double = GetSearchTolerance()
        Dim searchEnvelope As IEnvelope2 = point.Envelope
        searchEnvelope.Expand(searchTolerance, searchTolerance, False)

        Dim spatialFilter As ISpatialFilter = New SpatialFilter
        With spatialFilter
            .Geometry = searchEnvelope
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects

        End With

        'Iterate through layers to find a polyline feature layer that is visible.
        Dim layers As IEnumLayer = Nothing
        Try
            layers = map.Layers(Nothing, True)
        Catch ex As Exception
            Exit Function
        End Try
        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featureClass As IFeatureClass = Nothing
        Dim shapeFieldName As String = ""
        Dim featureCursor As IFeatureCursor = Nothing
        layers.Reset()
        Dim layer As ILayer = layers.Next
        Do Until layer Is Nothing
            If layer.Valid = True Then
                If layer.Visible = True Then
                    If TypeOf layer Is IFeatureLayer2 Then
                        featLayer = layer
                        featureClass = featLayer.FeatureClass
                        shapeFieldName = featureClass.ShapeFieldName
                        If featureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                            With spatialFilter
                                .OutputSpatialReference(shapeFieldName) = map.SpatialReference
                                .GeometryField = shapeFieldName
                            End With
                            featureCursor = featureClass.Search(spatialFilter, False)
                            locatedFeature = featureCursor.NextFeature
                            Marshal.ReleaseComObject(featureCursor)
                            If Not locatedFeature Is Nothing Then
                                ' featureLayer is assigned only on a hit. With no hit it keeps
                                ' whatever value the caller passed.
                                featureLayer = featLayer
                                Exit Do
                            End If
                        End If
                    End If
                End If
            End If
            layer = layers.Next
        Loop

        Return locatedFeature
    End Function

    ''' <summary>
    ''' Locates polyline feature by coordinates of the envelope and returns feature layer of this feature
    ''' </summary>
    ''' <param name="envelope">Poligon envelope by which point is searching polyline feature</param>
    ''' <param name="featureLayer">Feature layer of the located feature | nothing</param>
    ''' <returns>Feature | Nothing - if feature wasn''t located</returns>
    Public Function LocatePolylineFeature(envelope As IEnvelope2, ByRef featureLayer As IFeatureLayer2) As IFeature
        Dim locatedFeature As IFeature = Nothing
        If _application Is Nothing Then Exit Function

        Dim mxDoc As IMxDocument = _application.Document
        Dim map As IMap = mxDoc.FocusMap

        Dim spatialFilter As ISpatialFilter = New SpatialFilter
        With spatialFilter
            ' The envelope is used exactly as given, with no tolerance added.
            .Geometry = envelope
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects

        End With

        'Iterate through layers to find a polyline feature layer that is visible.
        Dim layers As IEnumLayer = Nothing
        Try
            layers = map.Layers(Nothing, True)
        Catch ex As Exception
            Exit Function
        End Try
        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featureClass As IFeatureClass = Nothing
        Dim shapeFieldName As String = ""
        Dim featureCursor As IFeatureCursor = Nothing
        layers.Reset()
        Dim layer As ILayer = layers.Next
        Do Until layer Is Nothing
            If layer.Valid = True Then
                If layer.Visible = True Then
                    If TypeOf layer Is IFeatureLayer2 Then
                        featLayer = layer
                        featureClass = featLayer.FeatureClass
                        shapeFieldName = featureClass.ShapeFieldName
                        If featureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                            With spatialFilter
                                .OutputSpatialReference(shapeFieldName) = map.SpatialReference
                                .GeometryField = shapeFieldName
                            End With
                            featureCursor = featureClass.Search(spatialFilter, False)
                            locatedFeature = featureCursor.NextFeature
                            Marshal.ReleaseComObject(featureCursor)
                            If Not locatedFeature Is Nothing Then
                                ' featureLayer is assigned only on a hit. With no hit it keeps
                                ' whatever value the caller passed.
                                featureLayer = featLayer
                                Exit Do
                            End If
                        End If
                    End If
                End If
            End If
            layer = layers.Next
        Loop

        Return locatedFeature
    End Function

    ''' <summary>
    ''' Saves edits in the current edit session
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function SaveEditsInArcMap() As Boolean
        Dim result As Boolean = False
        Dim cmdItemID As UIDClass = New UIDClass
        ' This is the ProgID of the Editor's Save Edits command, which is looked up on the command
        ' bars.
        cmdItemID.Value = "esriEditor.SaveEditsCommand.1"
        Dim cmdItem As ICommandItem = _application.Document.CommandBars.Find(cmdItemID, False, False)
        ' If the command is not found, the result is False and nothing is saved.
        If cmdItem Is Nothing Then Exit Function
        'save edits
        If Not cmdItem.Command Is Nothing Then
            ' A disabled command returns False without executing.
            If Not cmdItem.Command.Enabled Then Exit Function
            Try
                cmdItem.Execute()
            Catch ex As Exception
                Throw ex
            End Try
            ' True means only that the command ran without throwing.
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Zooms to the feature
    ''' </summary>
    ''' <param name="inMap">Zooming map</param>
    ''' <param name="inFeature">Zooming feature</param>
    Public Sub ZoomToFeature(inMap As IMap, inFeature As IFeature)
        If inMap Is Nothing Or inFeature Is Nothing Then Return

        Dim zoomExtent As IEnvelope2 = inFeature.Extent
        ' A point's extent has zero size, so a ratio expansion would leave it empty. Adding 250
        ' map units on each side gives a 500 by 500 box instead.
        If inFeature.Shape.Dimension = esriGeometryDimension.esriGeometry0Dimension Then
            zoomExtent.Expand(250, 250, False)
        Else
            ' With asRatio True the extent is scaled about its centre, so 100 by 40 becomes 250 by
            ' 100.
            zoomExtent.Expand(2.5, 2.5, True)
        End If

        ' The bookmark is used only to zoom the given map to the computed extent.
        Dim aoiBookmark As IAOIBookmark = New AOIBookmark()
        With aoiBookmark
            .Location = zoomExtent
            .ZoomTo(inMap)
        End With
    End Sub

    ''' <summary>
    ''' Zooms to the features
    ''' </summary>
    ''' <param name="inMap">Zooming map</param>
    ''' <param name="features">Zooming features</param>
    Public Sub ZoomToFeatures(inMap As IMap, features As ESRI.ArcGIS.esriSystem.ISet)
        If inMap Is Nothing Or features Is Nothing Then Return
        If features.Count = 0 Then Return

        ' The envelope starts empty and grows by the union of every feature extent.
        Dim zoomExtent As IEnvelope2 = New Envelope
        Dim featureExtent As IEnvelope2 = Nothing

        features.Reset()
        ' The loop stops at the end of the set. It also stops at the first item that is not an
        ' IFeature, because TryCast then yields Nothing.
        Dim feature As IFeature = TryCast(features.Next, IFeature)
        While feature IsNot Nothing
            featureExtent = TryCast(feature.Extent, IEnvelope2)
            If featureExtent IsNot Nothing Then
                zoomExtent.Union(featureExtent)
            End If
            feature = TryCast(features.Next, IFeature)
        End While
        'zoom to features
        zoomExtent.Expand(1.2, 1.2, True)

        Dim aoiBookmark As IAOIBookmark = New AOIBookmark()
        With aoiBookmark
            .Location = zoomExtent
            .ZoomTo(inMap)
        End With
    End Sub

End Class
