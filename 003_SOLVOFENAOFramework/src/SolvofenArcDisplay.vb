Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.esriSystem


''' <summary>Contains functions specific to the esriDisplay library.</summary>
''' 
Public NotInheritable Class SolvofenArcDisplay


    ''' Public Functions ''''''''''''''''''''''''
    Public Shared Function GetRGBColor(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer, _
                                       Optional ByVal useWindowsDithering As Boolean = True) As ESRI.ArcGIS.Display.IRgbColor
        'Gets the RGB color based on the input

        Dim rgbColor As IRgbColor = New RgbColorClass
        ' Components are not range-checked; they are passed straight to the color object.
        With rgbColor
            .Red = red
            .Green = green
            .Blue = blue
            .UseWindowsDithering = useWindowsDithering
        End With

        Return rgbColor
    End Function
    Public Shared Sub FlashFeature(ByVal feature As ESRI.ArcGIS.Geodatabase.IFeature, ByVal screenDisplay As ESRI.ArcGIS.Display.IScreenDisplay)
        'Flashes geometry in ArcMap. 

        If feature Is Nothing Then Return
        If screenDisplay Is Nothing Then Return

        'Can flash shape and annotation
        Dim featIdObj As IFeatureIdentifyObj = New FeatureIdentifyObjectClass
        featIdObj.Feature = feature

        ' Flash is exposed on IIdentifyObj, so the same object is used through that interface.
        Dim identifyObject As IIdentifyObj = featIdObj
        identifyObject.Flash(screenDisplay)

    End Sub

    Public Shared Sub FlashGeometry(ByVal geometry As ESRI.ArcGIS.Geometry.IGeometry, _
                       ByVal screenDisplay As ESRI.ArcGIS.Display.IScreenDisplay)
        'Flashes geometry in ArcMap. 

        If geometry Is Nothing Then Return
        If screenDisplay Is Nothing Then Return

        Dim symbol As ESRI.ArcGIS.Display.ISymbol = Nothing
        ' Dark green (0, 128, 0), the same color FlashSegment uses. Points get a 6-point circle,
        ' lines a width of 4, and areas a solid fill.
        Dim symbolColor As ESRI.ArcGIS.Display.IColor = GetRGBColor(0, 128, 0)

        ' Geometries of any other dimension return before anything is drawn.
        Select Case geometry.Dimension
            Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry0Dimension
                Dim simpleMarkerSymbol As ISimpleMarkerSymbol = New SimpleMarkerSymbolClass
                With simpleMarkerSymbol
                    .Angle = 0
                    .Color = symbolColor
                    .Size = 6
                    .Style = esriSimpleMarkerStyle.esriSMSCircle
                End With
                symbol = simpleMarkerSymbol
            Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry1Dimension
                Dim simpleLineSymbol As ISimpleLineSymbol = New SimpleLineSymbolClass
                With simpleLineSymbol
                    .Color = symbolColor
                    .Style = esriSimpleLineStyle.esriSLSSolid
                    .Width = 4
                End With
                symbol = simpleLineSymbol
            Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry2Dimension
                Dim simpleFillSymbol As ISimpleFillSymbol = New SimpleFillSymbolClass
                With simpleFillSymbol
                    .Color = symbolColor
                    .Style = esriSimpleFillStyle.esriSFSSolid
                End With
                symbol = simpleFillSymbol
            Case Else
                Return
        End Select

        Dim originalReferenceScale As Double = 0
        With screenDisplay
            originalReferenceScale = .DisplayTransformation.ReferenceScale
            ' No screen cache, so the flash draws straight to the window.
            .StartDrawing(screenDisplay.hDC, esriScreenCache.esriNoScreenCache)

            'Setting the ReferenceScale to zero seems to ensure that the same sized symbol is always 
            'flashed, regardless of the map's current scale.
            .DisplayTransformation.ReferenceScale = 0
            .SetSymbol(symbol)

            'Draw the geometry using the display object.
            Select Case geometry.Dimension
                Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry0Dimension
                    If geometry.GeometryType = esriGeometryType.esriGeometryMultipoint Then .DrawMultipoint(geometry) Else .DrawPoint(geometry)
                Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry1Dimension
                    .DrawPolyline(geometry)
                Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry2Dimension
                    .DrawPolygon(geometry)
            End Select

            ' The symbol is drawn, held for 200 ms, then drawn again. The invalidation after
            ' FinishDrawing repaints the area so the flash does not stay on screen.
            System.Threading.Thread.Sleep(200)

            'Draw again to flash
            Select Case geometry.Dimension
                Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry0Dimension
                    If geometry.GeometryType = esriGeometryType.esriGeometryMultipoint Then .DrawMultipoint(geometry) Else .DrawPoint(geometry)
                Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry1Dimension
                    .DrawPolyline(geometry)
                Case ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry2Dimension
                    .DrawPolygon(geometry)
            End Select

            ' The saved reference scale is restored before FinishDrawing, so later map draws keep
            ' their scaled symbols.
            .DisplayTransformation.ReferenceScale = originalReferenceScale
            .FinishDrawing()
        End With

        'Redraw the geometry using the ActiveView.
        Dim envelope As IEnvelope2 = geometry.Envelope
        ' An empty envelope, or a point's zero-size one, has no size to scale, so it is grown by
        ' fixed amounts. Otherwise width and height are doubled about the center: 10 by 4 becomes
        ' 20 by 8.
        If envelope.IsEmpty OrElse (envelope.Width = 0 AndAlso envelope.Height = 0) Then
            envelope.Expand(5, 5, False)
        Else
            envelope.Expand(2, 2, True)
        End If
        InvalidateDisplay(screenDisplay, envelope)

    End Sub

    Public Shared Sub FlashSegment(ByVal inSegment As ESRI.ArcGIS.Geometry.ISegment, _
                       ByVal screenDisplay As ESRI.ArcGIS.Display.IScreenDisplay)
        'Flashes geometry in ArcMap. 

        If inSegment Is Nothing Then Return
        ' Empty or zero-length segments return without drawing.
        If inSegment.IsEmpty Or inSegment.Length = 0 Then Return
        If screenDisplay Is Nothing Then Return

        'Recast this segment as part of a polyline geometry
        Dim segPath As ISegmentCollection = New PathClass
        segPath.AddSegment(inSegment)
        Dim geomCollection As IGeometryCollection = New PolylineClass
        geomCollection.AddGeometry(segPath)
        Dim geometry As IPolyline5 = geomCollection

        'Flash a green, wide line symbol
        Dim lineSymbol As ESRI.ArcGIS.Display.ISimpleLineSymbol = New ESRI.ArcGIS.Display.SimpleLineSymbolClass
        With lineSymbol
            .Color = GetRGBColor(0, 128, 0)
            .Style = ESRI.ArcGIS.Display.esriSimpleLineStyle.esriSLSSolid
            .Width = 4
        End With

        Dim originalReferenceScale As Double = 0
        With screenDisplay
            originalReferenceScale = .DisplayTransformation.ReferenceScale
            .StartDrawing(screenDisplay.hDC, esriScreenCache.esriNoScreenCache)

            'Setting the ReferenceScale to zero seems to ensure that the same sized symbol is always 
            'flashed, regardless of the map's current scale.
            .DisplayTransformation.ReferenceScale = 0
            .SetSymbol(lineSymbol)

            'Draw the geometry using the display object.
            .DrawPolyline(geometry)

            System.Threading.Thread.Sleep(200)

            'Draw again to flash
            .DrawPolyline(geometry)
            .DisplayTransformation.ReferenceScale = originalReferenceScale
            .FinishDrawing()
        End With

        'Redraw the geometry using the ActiveView.
        Dim envelope As IEnvelope2 = geometry.Envelope
        ' A ratio of 1.5 about the center: a 10 by 4 envelope becomes 15 by 6.
        envelope.Expand(1.5, 1.5, True)
        InvalidateDisplay(screenDisplay, envelope)


    End Sub

    ''' <summary>
    ''' The renderer's symbol for the feature is added with it, so the invalid area is sized to the
    ''' drawn symbol rather than the bare geometry. All screen caches are invalidated.
    ''' </summary>
    Public Shared Sub InvalidateDisplay(ByVal display As ESRI.ArcGIS.Display.IScreenDisplay, ByVal feature As ESRI.ArcGIS.Geodatabase.IFeature, ByVal featRenderer As ESRI.ArcGIS.Carto.IFeatureRenderer)
        'Invalidate Display routine expects a display,
        'a feature, and its feature renderer.

        If display Is Nothing OrElse feature Is Nothing OrElse featRenderer Is Nothing Then Return

        'Get symbol
        Dim symbol As ESRI.ArcGIS.Display.ISymbol = featRenderer.SymbolByFeature(feature)

        'Invalidate the Display using an Invalidate Area object
        Dim invalidArea As ESRI.ArcGIS.Carto.IInvalidArea3 = New ESRI.ArcGIS.Carto.InvalidAreaClass
        With invalidArea
            .Display = display
            .AddFeature(feature, symbol)
            .Invalidate(ESRI.ArcGIS.Display.esriScreenCache.esriAllScreenCaches)
        End With

    End Sub
    ''' <summary>
    ''' Only display is checked here. geometry goes to Add as given.
    ''' </summary>
    Public Shared Sub InvalidateDisplay(ByVal display As ESRI.ArcGIS.Display.IScreenDisplay, _
                                        ByVal geometry As Object)
        'Invalidate Display routine expects a display
        'and a geometry to redraw.

        If display Is Nothing Then Return

        'Invalidate the Display using an Invalidate Area object
        Dim invalidArea As ESRI.ArcGIS.Carto.IInvalidArea3 = New ESRI.ArcGIS.Carto.InvalidAreaClass
        With invalidArea
            .Add(geometry)
            .Display = display
            .Invalidate(ESRI.ArcGIS.Display.esriScreenCache.esriAllScreenCaches)
        End With

    End Sub

    ''' <summary>
    ''' Applies to every valid, visible polyline layer, including layers inside group layers. Hidden
    ''' layers keep their current selection symbol.
    ''' </summary>
    Public Shared Sub SetSelectionSymbol(ByVal mxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument, ByVal lineSymbol As ISymbol, ByVal useSymbol As Boolean)
        'Sets a line hightlight for currently selected feature.

        If mxDocument Is Nothing Then Return
        ' A Nothing symbol is accepted only when useSymbol is False, and is then assigned as it
        ' is.
        If lineSymbol Is Nothing And useSymbol = True Then Return

        Dim activeView As IActiveView = mxDocument.ActiveView
        ' The geography and selection phases are refreshed over the whole view, once before the
        ' symbols change and once after.
        activeView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

        'Loops through all layers in the map
        Dim map As IMap = activeView.FocusMap
        ' An empty map returns after only the first refresh.
        If map.LayerCount < 1 Then Return

        Dim enumLayer As IEnumLayer = map.Layers(Nothing, True)
        enumLayer.Reset()

        Dim layer As ILayer = enumLayer.Next
        Dim featLayer As IFeatureLayer2 = Nothing
        Dim featClass As IFeatureClass = Nothing
        Dim featSelect As ESRI.ArcGIS.Carto.IFeatureSelection = Nothing

        Do While Not layer Is Nothing
            If layer.Valid = True AndAlso layer.Visible = True AndAlso TypeOf layer Is IFeatureLayer2 Then
                featLayer = layer
                featClass = featLayer.FeatureClass

                If featClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                    featSelect = featLayer
                    With featSelect
                        .SelectionSymbol = lineSymbol
                        .SetSelectionSymbol = useSymbol
                    End With
                End If
            End If
            layer = enumLayer.Next()
        Loop

        activeView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

    End Sub
    Public Shared Sub SetSelectionSymbol(ByVal mxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument, ByVal featureLayer As IFeatureLayer2, ByVal lineSymbol As ISymbol, ByVal useSymbol As Boolean)
        'Sets a line hightlight for a passed in feature layer

        If mxDocument Is Nothing OrElse featureLayer Is Nothing Then Return
        If lineSymbol Is Nothing And useSymbol = True Then Return

        Dim featClass As IFeatureClass = featureLayer.FeatureClass
        ' Layers that are not polylines return silently, before any refresh.
        If featClass.ShapeType <> esriGeometryType.esriGeometryPolyline Then Return

        Dim activeView As IActiveView = mxDocument.ActiveView
        activeView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

        'set the symbol
        Dim featSelect As IFeatureSelection = featureLayer
        With featSelect
            .SelectionSymbol = lineSymbol
            .SetSelectionSymbol = useSymbol
        End With

        activeView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)


    End Sub

    ''' <summary>
    ''' Each call builds new objects: a pale yellow rectangular balloon with 1-point margins and
    ''' black 8-point Arial text. Callers can change the result without affecting other tooltips.
    ''' </summary>
    Public Shared Function SetupToolTipBalloon() As ESRI.ArcGIS.Display.IFormattedTextSymbol
        'Sets up the tool tip symbology - font and color
        Dim fillSymbol As ESRI.ArcGIS.Display.ISimpleFillSymbol = New ESRI.ArcGIS.Display.SimpleFillSymbolClass
        With fillSymbol
            .Color = GetRGBColor(255, 255, 220)
            .Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
        End With

        Dim balloonCallout As ESRI.ArcGIS.Display.IBalloonCallout = New ESRI.ArcGIS.Display.BalloonCalloutClass
        With balloonCallout
            .Style = ESRI.ArcGIS.Display.esriBalloonCalloutStyle.esriBCSRectangle
            .Symbol = fillSymbol
        End With

        Dim textMargins As ESRI.ArcGIS.Display.ITextMargins = balloonCallout
        With textMargins
            .BottomMargin = 1
            .LeftMargin = 1
            .RightMargin = 1
            .TopMargin = 1
        End With

        Dim font As stdole.IFontDisp = New stdole.StdFont
        With font
            .Name = "Arial"
            .Size = 8
        End With

        Dim textSymbol As ESRI.ArcGIS.Display.IFormattedTextSymbol = New ESRI.ArcGIS.Display.TextSymbol
        With textSymbol
            .Angle = 0
            .Background = balloonCallout
            .Color = GetRGBColor(0, 0, 0)
            .Font = font
        End With

        Return textSymbol
    End Function

End Class
