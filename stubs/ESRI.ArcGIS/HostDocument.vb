' Stands in for ArcGIS Desktop itself, the host program: ArcMap's map document with its maps,
' page layout, selected layer and search tolerance, raising the document's events.
' No ArcGIS is to be had here.

Imports ESRI.ArcGIS.Carto

Namespace ESRI.ArcGIS.ArcMapUI

    ''' <summary>
    ''' The map document. It starts as a new document with one map named "Layers", which is the
    ''' focus map and the active view.
    ''' </summary>
    Public Class MxDocumentClass
        Inherits ESRI.ArcGIS.Framework.DocumentClass
        Implements IMxDocument, IDocumentEvents_Event

        Private _focusMap As IMap = Nothing
        Private _activeView As IActiveView = Nothing
        Private ReadOnly _pageLayout As PageLayoutClass

        Public Event ActiveViewChanged As IDocumentEvents_ActiveViewChangedEventHandler Implements IDocumentEvents_Event.ActiveViewChanged
        Public Event NewDocumentCreated As IDocumentEvents_NewDocumentEventHandler Implements IDocumentEvents_Event.NewDocument
        Public Event DocumentOpened As IDocumentEvents_OpenDocumentEventHandler Implements IDocumentEvents_Event.OpenDocument
        Public Event BeforeCloseDocument As IDocumentEvents_BeforeCloseDocumentEventHandler Implements IDocumentEvents_Event.BeforeCloseDocument

        Public Sub New(application As ESRI.ArcGIS.Framework.IApplication)
            MyBase.New(application)
            _pageLayout = New PageLayoutClass(Me)
            SetMaps(New IMap() {New MapClass With {.Name = "Layers"}})
        End Sub

        Public ReadOnly Property Maps As New List(Of IMap)

        ''' <summary>The layer selected in the table of contents.</summary>
        Public Property SelectedLayer As ILayer = Nothing

        Public Property SearchTolerance As Double Implements IMxDocument.SearchTolerance

        Private ReadOnly Property IMxDocument_SelectedLayer As ILayer Implements IMxDocument.SelectedLayer
            Get
                Return SelectedLayer
            End Get
        End Property

        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return _focusMap
            End Get
        End Property

        Public ReadOnly Property PageLayout As IPageLayout Implements IMxDocument.PageLayout
            Get
                Return _pageLayout
            End Get
        End Property

        ''' <summary>
        ''' The data view of a map (which becomes the focus map) or the page layout. Setting it raises
        ''' ActiveViewChanged.
        ''' </summary>
        Public Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                Return _activeView
            End Get
            Set(value As IActiveView)
                If TypeOf value Is IMap Then
                    _focusMap = DirectCast(value, IMap)
                    If Not Maps.Contains(_focusMap) Then Maps.Add(_focusMap)
                End If
                _activeView = value
                RaiseEvent ActiveViewChanged()
            End Set
        End Property

        ''' <summary>The focus map as the page layout sets it.</summary>
        Friend Sub SetFocusMap(map As IMap)
            _focusMap = map
            If Not Maps.Contains(map) Then Maps.Add(map)
            If Not TypeOf _activeView Is IPageLayout Then _activeView = DirectCast(map, IActiveView)
        End Sub

        ''' <summary>Replaces the document with a new one holding one empty map; raises NewDocument.</summary>
        Public Sub NewDocument()
            SetMaps(New IMap() {New MapClass With {.Name = "Layers"}})
            RaiseEvent NewDocumentCreated()
        End Sub

        ''' <summary>Opens a document with these maps, the first being the focus map; raises OpenDocument.</summary>
        Public Sub OpenDocument(ParamArray maps() As IMap)
            SetMaps(maps)
            RaiseEvent DocumentOpened()
        End Sub

        ''' <summary>Asks the handlers of BeforeCloseDocument; True when none keeps the document open.</summary>
        Public Function CloseDocument() As Boolean
            Dim cancel As Boolean = False
            RaiseEvent BeforeCloseDocument(cancel)
            Return Not cancel
        End Function

        Private Sub SetMaps(maps() As IMap)
            Me.Maps.Clear()
            Me.Maps.AddRange(maps)
            SelectedLayer = Nothing
            _focusMap = maps(0)
            _activeView = DirectCast(_focusMap, IActiveView)
        End Sub
    End Class

End Namespace
