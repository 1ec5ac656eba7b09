' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.ArcMapUI (the ArcMap application
' and its map document). No ArcGIS is to be had here.

Namespace ESRI.ArcGIS.ArcMapUI

#Region "Interfaces"

    ''' <summary>The ArcMap application.</summary>
    Public Interface IMxApplication
        ReadOnly Property Display As ESRI.ArcGIS.Display.IAppDisplay
    End Interface

    ''' <summary>More of the ArcMap application.</summary>
    Public Interface IMxApplication2
        Inherits IMxApplication
    End Interface

    ''' <summary>The ArcMap document.</summary>
    Public Interface IMxDocument
        ReadOnly Property FocusMap As ESRI.ArcGIS.Carto.IMap
        Property ActiveView As ESRI.ArcGIS.Carto.IActiveView
        ReadOnly Property PageLayout As ESRI.ArcGIS.Carto.IPageLayout
        ReadOnly Property SelectedLayer As ESRI.ArcGIS.Carto.ILayer
        Property SearchTolerance As Double
    End Interface

#End Region

#Region "Events"

    Public Delegate Sub IDocumentEvents_ActiveViewChangedEventHandler()
    Public Delegate Sub IDocumentEvents_NewDocumentEventHandler()
    Public Delegate Sub IDocumentEvents_OpenDocumentEventHandler()
    ''' <summary>
    ''' ArcObjects' handler returns True to keep the document open. A Visual Basic event cannot have a
    ''' delegate with a return value, so here the handler sets cancel instead, e.g.
    ''' AddHandler events.BeforeCloseDocument, Sub(ByRef cancel As Boolean) cancel = Handler().
    ''' </summary>
    Public Delegate Sub IDocumentEvents_BeforeCloseDocumentEventHandler(ByRef cancel As Boolean)

    ''' <summary>Events of the map document.</summary>
    Public Interface IDocumentEvents_Event
        Event ActiveViewChanged As IDocumentEvents_ActiveViewChangedEventHandler
        Event NewDocument As IDocumentEvents_NewDocumentEventHandler
        Event OpenDocument As IDocumentEvents_OpenDocumentEventHandler
        Event BeforeCloseDocument As IDocumentEvents_BeforeCloseDocumentEventHandler
    End Interface

#End Region

End Namespace
