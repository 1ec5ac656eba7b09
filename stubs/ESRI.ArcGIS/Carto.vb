' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.Carto (maps, layers, page layout,
' graphics, selection and their events). No ArcGIS is to be had here.

Namespace ESRI.ArcGIS.Carto

#Region "Enums"

    ''' <summary>Drawing phases of a view.</summary>
    <Flags>
    Public Enum esriViewDrawPhase
        esriViewNone = 0
        esriViewBackground = 1
        esriViewGeography = 2
        esriViewGeoSelection = 4
        esriViewGraphics = 8
        esriViewGraphicSelection = 16
        esriViewLabels = 32
        esriViewForeground = 64
    End Enum

    ''' <summary>Placement status of an annotation element.</summary>
    Public Enum esriAnnotationStatus
        esriAnnoStatusPlaced = 0
        esriAnnoStatusUnplaced = 1
    End Enum

#End Region

#Region "Interfaces"

    ''' <summary>A map.</summary>
    Public Interface IMap
        Property Name As String
        ReadOnly Property Layers(Optional uid As ESRI.ArcGIS.esriSystem.UID = Nothing, Optional recursive As Boolean = False) As IEnumLayer
        ReadOnly Property LayerCount As Integer
        Property MapScale As Double
        ReadOnly Property SelectionCount As Integer
        ReadOnly Property FeatureSelection As ISelection
        Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    ''' <summary>A view that draws: the data view of a map or the page layout.</summary>
    Public Interface IActiveView
        ReadOnly Property FocusMap As IMap
        ReadOnly Property ScreenDisplay As ESRI.ArcGIS.Display.IScreenDisplay
        Property Extent As ESRI.ArcGIS.Geometry.IEnvelope
        Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As ESRI.ArcGIS.Geometry.IEnvelope)
    End Interface

    ''' <summary>The page layout of a map document.</summary>
    Public Interface IPageLayout
    End Interface

    ''' <summary>The graphic elements of a map or page layout.</summary>
    Public Interface IGraphicsContainer
        Sub AddElements(elements As IElementCollection, zorder As Integer)
        Sub DeleteElement(element As IElement)
    End Interface

    ''' <summary>A graphic element.</summary>
    Public Interface IElement
        Property Geometry As ESRI.ArcGIS.Geometry.IGeometry
        Sub QueryBounds(display As ESRI.ArcGIS.Display.IDisplay, bounds As ESRI.ArcGIS.Geometry.IEnvelope)
    End Interface

    ''' <summary>A collection of graphic elements.</summary>
    Public Interface IElementCollection
        ReadOnly Property Count As Integer
        Sub Add(element As IElement, Optional linkedFeatureID As Integer = -1)
        Sub QueryItem(index As Integer, ByRef element As IElement, Optional ByRef linkedFeatureID As Integer = -1)
    End Interface

    ''' <summary>A collection of graphic elements with their annotation details.</summary>
    Public Interface IElementCollection2
        ReadOnly Property Count As Integer
        Sub QueryItem(index As Integer, ByRef element As IElement, Optional ByRef linkedFeatureID As Integer = -1, Optional ByRef annotationClassID As Integer = 0, Optional ByRef status As esriAnnotationStatus = esriAnnotationStatus.esriAnnoStatusPlaced)
    End Interface

    ''' <summary>A selection of a map.</summary>
    Public Interface ISelection
    End Interface

    ''' <summary>A layer of a map.</summary>
    Public Interface ILayer
        Property Name As String
        ReadOnly Property Valid As Boolean
        Property Visible As Boolean
    End Interface

    ''' <summary>A layer drawing a feature class.</summary>
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Property Selectable As Boolean
        Function Search(queryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter, recycling As Boolean) As ESRI.ArcGIS.Geodatabase.IFeatureCursor
    End Interface

    ''' <summary>More of a feature layer.</summary>
    Public Interface IFeatureLayer2
        Inherits IFeatureLayer
    End Interface

    ''' <summary>The selection of a feature layer.</summary>
    Public Interface IFeatureSelection
        Property SelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Property SelectionSymbol As ESRI.ArcGIS.Display.ISymbol
        Property SetSelectionSymbol As Boolean
    End Interface

    ''' <summary>An enumeration of layers.</summary>
    Public Interface IEnumLayer
        Sub Reset()
        Function [Next]() As ILayer
    End Interface

    ''' <summary>An edit template: what new features are created into.</summary>
    Public Interface IEditTemplate
        ReadOnly Property Layer As ILayer
    End Interface

    ''' <summary>The renderer of a feature layer.</summary>
    Public Interface IFeatureRenderer
        ReadOnly Property SymbolByFeature(feature As ESRI.ArcGIS.Geodatabase.IFeature) As ESRI.ArcGIS.Display.ISymbol
    End Interface

    ''' <summary>An area of a display to be redrawn.</summary>
    Public Interface IInvalidArea3
        Property Display As ESRI.ArcGIS.Display.IScreenDisplay
        Sub Add(obj As Object)
        Sub AddFeature(feature As ESRI.ArcGIS.Geodatabase.IFeature, symbol As ESRI.ArcGIS.Display.ISymbol)
        Sub Invalidate(screenCache As Short)
    End Interface

    ''' <summary>An object found by identify.</summary>
    Public Interface IIdentifyObj
        Sub Flash(display As ESRI.ArcGIS.Display.IScreenDisplay)
    End Interface

    ''' <summary>A feature found by identify.</summary>
    Public Interface IFeatureIdentifyObj
        WriteOnly Property Feature As ESRI.ArcGIS.Geodatabase.IFeature
    End Interface

    ''' <summary>A bookmark of an area of interest.</summary>
    Public Interface IAOIBookmark
        Property Location As ESRI.ArcGIS.Geometry.IEnvelope
        Sub ZoomTo(map As IMap)
    End Interface

    ''' <summary>The label properties of one annotation class.</summary>
    Public Interface IAnnotateLayerProperties
        Property [Class] As String
    End Interface

    ''' <summary>The annotation classes of an annotation feature class.</summary>
    Public Interface IAnnotateLayerPropertiesCollection
    End Interface

    ''' <summary>More of the annotation classes.</summary>
    Public Interface IAnnotateLayerPropertiesCollection2
    End Interface

    ''' <summary>The annotation extension of an annotation feature class.</summary>
    Public Interface IAnnotationClassExtension
        ReadOnly Property SymbolCollection As ESRI.ArcGIS.Display.ISymbolCollection
        ReadOnly Property ReferenceScale As Double
        ReadOnly Property ReferenceScaleUnits As ESRI.ArcGIS.esriSystem.esriUnits
        ReadOnly Property AnnoProperties As IAnnotateLayerPropertiesCollection
    End Interface

    ''' <summary>The reference scale of a graphics layer.</summary>
    Public Interface IGraphicsLayerScale
        Property ReferenceScale As Double
        Property Units As ESRI.ArcGIS.esriSystem.esriUnits
    End Interface

#End Region

#Region "Events"

    Public Delegate Sub IActiveViewEvents_ContentsChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_FocusMapChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ItemAddedEventHandler(Item As Object)
    Public Delegate Sub IActiveViewEvents_ItemDeletedEventHandler(Item As Object)
    Public Delegate Sub IActiveViewEvents_SelectionChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_AfterDrawEventHandler(Display As ESRI.ArcGIS.Display.IDisplay, phase As esriViewDrawPhase)
    Public Delegate Sub IMapEvents_VersionChangedEventHandler(oldVersion As ESRI.ArcGIS.Geodatabase.IVersion, newVersion As ESRI.ArcGIS.Geodatabase.IVersion)

    ''' <summary>Events of a view (map or page layout).</summary>
    Public Interface IActiveViewEvents_Event
        Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler
        Event FocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler
        Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler
        Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler
        Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler
        Event AfterDraw As IActiveViewEvents_AfterDrawEventHandler
    End Interface

    ''' <summary>Events of a map.</summary>
    Public Interface IMapEvents_Event
        Event VersionChanged As IMapEvents_VersionChangedEventHandler
    End Interface

#End Region

End Namespace
