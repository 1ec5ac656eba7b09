' Stands in for ArcGIS Desktop itself, the host program: ArcMap's maps, page layout, feature layers
' (over the geodatabase's feature classes), the map's feature selection and edit templates, raising
' the views' events. No ArcGIS is to be had here.

Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    ''' <summary>
    ''' A map: its layers, selection, scale, graphics and screen display. Layer changes raise
    ''' ItemAdded/ItemDeleted; the Fire methods raise the other view and map events, as the host does
    ''' when it changes the contents, the selection, the version or draws.
    ''' </summary>
    Public Class MapClass
        Implements IMap, IActiveView, IGraphicsContainer, IActiveViewEvents_Event, IMapEvents_Event

        Private ReadOnly _layers As New List(Of ILayer)
        Private ReadOnly _screenDisplay As New ScreenDisplayClass

        Public Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler Implements IActiveViewEvents_Event.ContentsChanged
        Public Event FocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler Implements IActiveViewEvents_Event.FocusMapChanged
        Public Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler Implements IActiveViewEvents_Event.ItemDeleted
        Public Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler Implements IActiveViewEvents_Event.SelectionChanged
        Public Event AfterDraw As IActiveViewEvents_AfterDrawEventHandler Implements IActiveViewEvents_Event.AfterDraw
        Public Event VersionChanged As IMapEvents_VersionChangedEventHandler Implements IMapEvents_Event.VersionChanged

        Public Property Name As String = "Layers" Implements IMap.Name
        Public Property MapScale As Double Implements IMap.MapScale
        Public Property SpatialReference As ISpatialReference Implements IMap.SpatialReference
        Public Property Extent As IEnvelope Implements IActiveView.Extent

        ''' <summary>The graphic elements, in drawing order.</summary>
        Public ReadOnly Property Elements As New List(Of IElement)

#Region "Layers and selection"

        Public Sub AddLayer(layer As ILayer)
            _layers.Add(layer)
            RaiseEvent ItemAdded(layer)
        End Sub

        Public Sub DeleteLayer(layer As ILayer)
            _layers.Remove(layer)
            RaiseEvent ItemDeleted(layer)
        End Sub

        ''' <summary>All layers of the map (uid, a layer type filter, is not used here).</summary>
        Public ReadOnly Property Layers(Optional uid As ESRI.ArcGIS.esriSystem.UID = Nothing, Optional recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                ' The recursive flag is ignored as well. The list is always the map's own
                ' top-level layers, whereas in ArcMap a recursive call also descends into group
                ' layers.
                Return New ESRI.ArcGIS.esriSystem.ListEnumerator(_layers)
            End Get
        End Property

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return _layers.Count
            End Get
        End Property

        ''' <summary>Adds the feature to the selection of its feature layer.</summary>
        Public Sub SelectFeature(layer As ILayer, feature As IFeature)
            DirectCast(layer, IFeatureSelection).SelectionSet.Add(feature.OID)
        End Sub

        ''' <summary>Empties the selection of every feature layer.</summary>
        Public Sub ClearSelection()
            For Each layer As ILayer In _layers
                Dim featureLayer As FeatureLayerClass = TryCast(layer, FeatureLayerClass)
                If featureLayer IsNot Nothing Then featureLayer.ClearSelection()
            Next
        End Sub

        Public ReadOnly Property SelectionCount As Integer Implements IMap.SelectionCount
            Get
                Dim count As Integer = 0
                For Each layer As ILayer In _layers
                    Dim featureSelection As IFeatureSelection = TryCast(layer, IFeatureSelection)
                    If featureSelection IsNot Nothing AndAlso featureSelection.SelectionSet IsNot Nothing Then count += featureSelection.SelectionSet.Count
                Next
                Return count
            End Get
        End Property

        ''' <summary>The selected features of all feature layers (also an IEnumFeature).</summary>
        Public ReadOnly Property FeatureSelection As ISelection Implements IMap.FeatureSelection
            Get
                Return SelectedFeatures(_layers, Nothing)
            End Get
        End Property

        ''' <summary>
        ''' The selected features of feature layers, read from their selection sets; with a workspace
        ''' given, only those of layers whose class lies in that workspace.
        ''' </summary>
        Friend Shared Function SelectedFeatures(layers As List(Of ILayer), workspace As IWorkspace) As ESRI.ArcGIS.esriSystem.ListEnumerator
            Dim features As New List(Of IFeature)
            For Each layer As ILayer In layers
                Dim featureLayer As IFeatureLayer = TryCast(layer, IFeatureLayer)
                Dim selectionSet As ISelectionSet2 = Nothing
                If featureLayer IsNot Nothing AndAlso TypeOf layer Is IFeatureSelection Then selectionSet = TryCast(DirectCast(layer, IFeatureSelection).SelectionSet, ISelectionSet2)
                If selectionSet Is Nothing OrElse selectionSet.Count = 0 Then Continue For
                If workspace IsNot Nothing AndAlso DirectCast(featureLayer.FeatureClass, IDataset).Workspace IsNot workspace Then Continue For
                Dim cursor As ICursor = Nothing
                selectionSet.Search(Nothing, False, cursor)
                Dim row As IRow = cursor.NextRow
                While row IsNot Nothing
                    features.Add(DirectCast(row, IFeature))
                    row = cursor.NextRow
                End While
            Next
            Return New ESRI.ArcGIS.esriSystem.ListEnumerator(features)
        End Function

#End Region

#Region "View"

        Private ReadOnly Property FocusMap As IMap Implements IActiveView.FocusMap
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return _screenDisplay
            End Get
        End Property

        ''' <summary>Invalidates the envelope (the whole view when Nothing) on the screen display.</summary>
        Public Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope) Implements IActiveView.PartialRefresh
            ' Phase and data are ignored here, so the envelope alone decides what is invalidated.
            ' In ArcMap, the phase picks which drawing phase is redrawn (geography, selection,
            ' graphics) and data can narrow it to one layer or element.
            _screenDisplay.Invalidate(envelope, True, esriScreenCache.esriNoScreenCache)
        End Sub

        Public Sub AddElements(elements As IElementCollection, zorder As Integer) Implements IGraphicsContainer.AddElements
            Dim element As IElement = Nothing
            ' The z-order argument is ignored: elements are always appended in collection order,
            ' so they draw above the existing ones, whereas ArcMap inserts them at the given
            ' z-order.
            For i As Integer = 0 To elements.Count - 1
                elements.QueryItem(i, element)
                Me.Elements.Add(element)
            Next
        End Sub

        Public Sub DeleteElement(element As IElement) Implements IGraphicsContainer.DeleteElement
            Elements.Remove(element)
        End Sub

#End Region

#Region "Raising events"

        Public Sub FireContentsChanged()
            RaiseEvent ContentsChanged()
        End Sub

        Public Sub FireSelectionChanged()
            RaiseEvent SelectionChanged()
        End Sub

        Public Sub FireAfterDraw(phase As esriViewDrawPhase)
            RaiseEvent AfterDraw(_screenDisplay, phase)
        End Sub

        Public Sub FireVersionChanged(oldVersion As IVersion, newVersion As IVersion)
            RaiseEvent VersionChanged(oldVersion, newVersion)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The page layout of a document. Giving it another focus map (a data frame clicked in layout
    ''' view) raises its FocusMapChanged.
    ''' </summary>
    Public Class PageLayoutClass
        Implements IPageLayout, IActiveView, IActiveViewEvents_Event

        Private ReadOnly _document As ESRI.ArcGIS.ArcMapUI.MxDocumentClass
        Private ReadOnly _screenDisplay As New ScreenDisplayClass

        Public Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler Implements IActiveViewEvents_Event.ContentsChanged
        Public Event FocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler Implements IActiveViewEvents_Event.FocusMapChanged
        Public Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler Implements IActiveViewEvents_Event.ItemDeleted
        Public Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler Implements IActiveViewEvents_Event.SelectionChanged
        Public Event AfterDraw As IActiveViewEvents_AfterDrawEventHandler Implements IActiveViewEvents_Event.AfterDraw

        Friend Sub New(document As ESRI.ArcGIS.ArcMapUI.MxDocumentClass)
            _document = document
        End Sub

        Public Property Extent As IEnvelope Implements IActiveView.Extent

        Public Property FocusMap As IMap
            Get
                Return _document.FocusMap
            End Get
            Set(value As IMap)
                _document.SetFocusMap(value)
                RaiseEvent FocusMapChanged()
            End Set
        End Property

        Private ReadOnly Property IActiveView_FocusMap As IMap Implements IActiveView.FocusMap
            Get
                Return FocusMap
            End Get
        End Property

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return _screenDisplay
            End Get
        End Property

        Public Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope) Implements IActiveView.PartialRefresh
            ' As for the map, phase and data are ignored here; only the envelope reaches the
            ' screen display.
            _screenDisplay.Invalidate(envelope, True, esriScreenCache.esriNoScreenCache)
        End Sub
    End Class

    ''' <summary>
    ''' A layer drawing a feature class (an annotation layer when the class holds annotation).
    ''' Its selection is a selection set of the class; as a table it is its feature class.
    ''' </summary>
    Public Class FeatureLayerClass
        Implements IFeatureLayer2, IFeatureSelection, ITable

        Private _featureClass As IFeatureClass = Nothing

        Public Property Name As String Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property Selectable As Boolean = True Implements IFeatureLayer.Selectable
        Public Property SelectionSet As ISelectionSet Implements IFeatureSelection.SelectionSet
        Public Property SelectionSymbol As ISymbol Implements IFeatureSelection.SelectionSymbol
        Public Property SetSelectionSymbol As Boolean Implements IFeatureSelection.SetSelectionSymbol

        ''' <summary>Valid while the layer has its feature class.</summary>
        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return _featureClass IsNot Nothing
            End Get
        End Property

        ''' <summary>Setting the class also gives the layer an empty selection.</summary>
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
            Get
                Return _featureClass
            End Get
            Set(value As IFeatureClass)
                _featureClass = value
                If Not value Is Nothing Then
                    If String.IsNullOrEmpty(Name) Then Name = DirectCast(value, IDataset).Name
                    ClearSelection()
                End If
            End Set
        End Property

        Public Sub ClearSelection()
            SelectionSet = New SelectionSet(DirectCast(_featureClass, ITable))
        End Sub

        Public Function Search(queryFilter As IQueryFilter, recycling As Boolean) As IFeatureCursor Implements IFeatureLayer.Search
            Return _featureClass.Search(queryFilter, recycling)
        End Function

#Region "ITable (the feature class)"

        Public ReadOnly Property Fields As IFields Implements IClass.Fields
            Get
                Return _featureClass.Fields
            End Get
        End Property

        Public ReadOnly Property CLSID As ESRI.ArcGIS.esriSystem.UID Implements IClass.CLSID
            Get
                Return _featureClass.CLSID
            End Get
        End Property

        Public ReadOnly Property EXTCLSID As ESRI.ArcGIS.esriSystem.UID Implements IClass.EXTCLSID
            Get
                Return _featureClass.EXTCLSID
            End Get
        End Property

        Public ReadOnly Property Extension As Object Implements IClass.Extension
            Get
                Return _featureClass.Extension
            End Get
        End Property

        Public Function SearchRows(queryFilter As IQueryFilter, recycling As Boolean) As ICursor Implements ITable.Search
            Return DirectCast(_featureClass, ITable).Search(queryFilter, recycling)
        End Function

        Public Function RowCount(queryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return DirectCast(_featureClass, ITable).RowCount(queryFilter)
        End Function

#End Region

    End Class

    ''' <summary>An edit template: its name and the layer new features go to.</summary>
    Public Class EditTemplate
        Implements IEditTemplate

        Public Sub New(name As String, layer As ILayer)
            Me.Name = name
            Me.Layer = layer
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Layer As ILayer Implements IEditTemplate.Layer
    End Class

End Namespace
