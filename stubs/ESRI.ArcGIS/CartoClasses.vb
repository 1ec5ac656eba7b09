' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.Carto: the small creatable objects
' (invalid area, identify object, area-of-interest bookmark, graphics layer scale, annotation class
' description, element collection and line element). No ArcGIS is to be had here.

Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    ''' <summary>
    ''' Collects geometries and features, then invalidates their envelopes on the display.
    ''' </summary>
    Public Class InvalidAreaClass
        Implements IInvalidArea3

        Private ReadOnly _areas As New List(Of IEnvelope)

        Public Property Display As IScreenDisplay Implements IInvalidArea3.Display

        ''' <summary>Adds a geometry (its envelope) or a feature (its extent).</summary>
        Public Sub Add(obj As Object) Implements IInvalidArea3.Add
            If TypeOf obj Is IFeature Then
                _areas.Add(DirectCast(obj, IFeature).Extent)
            ElseIf TypeOf obj Is IGeometry Then
                _areas.Add(DirectCast(obj, IGeometry).Envelope)
            End If
        End Sub

        Public Sub AddFeature(feature As IFeature, symbol As ISymbol) Implements IInvalidArea3.AddFeature
            _areas.Add(feature.Extent)
        End Sub

        Public Sub Invalidate(screenCache As Short) Implements IInvalidArea3.Invalidate
            If Display Is Nothing Then Exit Sub
            For Each area As IEnvelope In _areas
                Display.Invalidate(area, True, screenCache)
            Next
        End Sub
    End Class

    ''' <summary>An identified feature: flashing draws its shape on the display.</summary>
    Public Class FeatureIdentifyObject
        Implements IIdentifyObj, IFeatureIdentifyObj

        Private _feature As IFeature = Nothing

        Public WriteOnly Property Feature As IFeature Implements IFeatureIdentifyObj.Feature
            Set(value As IFeature)
                _feature = value
            End Set
        End Property

        Public Sub Flash(display As IScreenDisplay) Implements IIdentifyObj.Flash
            If _feature Is Nothing OrElse display Is Nothing Then Exit Sub
            Dim shape As IGeometry = _feature.ShapeCopy
            If shape Is Nothing Then Exit Sub
            display.StartDrawing(display.hDC, esriScreenCache.esriNoScreenCache)
            Select Case shape.Dimension
                Case esriGeometryDimension.esriGeometry0Dimension
                    display.SetSymbol(New SimpleMarkerSymbolClass)
                    display.DrawPoint(shape)
                Case esriGeometryDimension.esriGeometry1Dimension
                    display.SetSymbol(New SimpleLineSymbolClass)
                    display.DrawPolyline(shape)
                Case esriGeometryDimension.esriGeometry2Dimension
                    display.SetSymbol(New SimpleFillSymbolClass)
                    display.DrawPolygon(shape)
            End Select
            display.FinishDrawing()
        End Sub
    End Class

    Public Class FeatureIdentifyObjectClass
        Inherits FeatureIdentifyObject
    End Class

    ''' <summary>An area of interest: zooming to it makes it the map's extent.</summary>
    Public Class AOIBookmark
        Implements IAOIBookmark

        Public Property Location As IEnvelope Implements IAOIBookmark.Location

        Public Sub ZoomTo(map As IMap) Implements IAOIBookmark.ZoomTo
            DirectCast(map, IActiveView).Extent = Location
        End Sub
    End Class

    ''' <summary>The reference scale and its units.</summary>
    Public Class GraphicsLayerScale
        Implements IGraphicsLayerScale

        Public Property ReferenceScale As Double Implements IGraphicsLayerScale.ReferenceScale
        Public Property Units As ESRI.ArcGIS.esriSystem.esriUnits Implements IGraphicsLayerScale.Units
    End Class

    ''' <summary>Describes an annotation feature class to be created.</summary>
    Public Class AnnotationFeatureClassDescription
        Implements IFeatureClassDescription
    End Class

    ''' <summary>Elements, each with the feature it is linked to (-1 for none).</summary>
    Public Class ElementCollection
        Implements IElementCollection, IElementCollection2

        Private ReadOnly _elements As New List(Of IElement)
        Private ReadOnly _linkedFeatureIDs As New List(Of Integer)

        Public ReadOnly Property Count As Integer Implements IElementCollection.Count, IElementCollection2.Count
            Get
                Return _elements.Count
            End Get
        End Property

        Public Sub Add(element As IElement, Optional linkedFeatureID As Integer = -1) Implements IElementCollection.Add
            _elements.Add(element)
            _linkedFeatureIDs.Add(linkedFeatureID)
        End Sub

        Public Sub QueryItem(index As Integer, ByRef element As IElement, Optional ByRef linkedFeatureID As Integer = -1) Implements IElementCollection.QueryItem
            element = _elements(index)
            linkedFeatureID = _linkedFeatureIDs(index)
        End Sub

        Public Sub QueryItem(index As Integer, ByRef element As IElement, Optional ByRef linkedFeatureID As Integer = -1, Optional ByRef annotationClassID As Integer = 0, Optional ByRef status As esriAnnotationStatus = esriAnnotationStatus.esriAnnoStatusPlaced) Implements IElementCollection2.QueryItem
            element = _elements(index)
            linkedFeatureID = _linkedFeatureIDs(index)
            annotationClassID = 0
            status = esriAnnotationStatus.esriAnnoStatusPlaced
        End Sub
    End Class

    Public Class ElementCollectionClass
        Inherits ElementCollection
    End Class

    ''' <summary>A graphic line: its bounds are its geometry's envelope.</summary>
    Public Class LineElementClass
        Implements IElement

        Public Property Geometry As IGeometry Implements IElement.Geometry

        Public Sub QueryBounds(display As IDisplay, bounds As IEnvelope) Implements IElement.QueryBounds
            Dim envelope As IEnvelope = Geometry.Envelope
            bounds.PutCoords(envelope.XMin, envelope.YMin, envelope.XMax, envelope.YMax)
        End Sub
    End Class

End Namespace
