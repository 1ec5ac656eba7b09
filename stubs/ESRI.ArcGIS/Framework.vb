' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.Framework (the host application's
' frame: application, document, command bars, progress dialog). No ArcGIS is to be had here.

Namespace ESRI.ArcGIS.Framework

#Region "Enums"

    ''' <summary>Where a command bar is docked.</summary>
    Public Enum esriDockFlags
        esriDockFloat = 16
    End Enum

    ''' <summary>Progress animation types.</summary>
    Public Enum esriProgressAnimationTypes
        esriProgressGlobe = 0
        esriDownloadFile = 1
        esriNoAnimation = 2
        esriProgressSpiral = 3
    End Enum

#End Region

#Region "Interfaces"

    ''' <summary>The running application (ArcMap or ArcCatalog).</summary>
    Public Interface IApplication
        ReadOnly Property Document As IDocument
        ReadOnly Property hWnd As Integer
        Property CurrentTool As ICommandItem
        Function FindExtensionByName(extensionName As String) As ESRI.ArcGIS.esriSystem.IExtension
    End Interface

    ''' <summary>The application's document.</summary>
    Public Interface IDocument
        ReadOnly Property CommandBars As ICommandBars
    End Interface

    ''' <summary>The command bars of a document.</summary>
    Public Interface ICommandBars
        Function Find(identifier As Object, Optional noRecurse As Boolean = False, Optional noCreate As Boolean = False) As ICommandItem
    End Interface

    ''' <summary>A toolbar, menu or context menu.</summary>
    Public Interface ICommandBar
        Function Add(id As ESRI.ArcGIS.esriSystem.UID, Optional ByRef index As Object = Nothing) As ICommandItem
        ReadOnly Property Count As Integer
        Function IsVisible() As Boolean
        Sub Dock(dockFlags As esriDockFlags, Optional ByRef referenceBar As Object = Nothing)
    End Interface

    ''' <summary>An item on a command bar.</summary>
    Public Interface ICommandItem
        Property Group As Boolean
        Sub Execute()
        ReadOnly Property Command As ESRI.ArcGIS.SystemUI.ICommand
    End Interface

    ''' <summary>Creates progress dialogs.</summary>
    Public Interface IProgressDialogFactory
        Function Create(trackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel, hWnd As Integer) As ESRI.ArcGIS.esriSystem.IStepProgressor
    End Interface

    ''' <summary>A progress dialog.</summary>
    Public Interface IProgressDialog2
        Property Animation As esriProgressAnimationTypes
        Property CancelEnabled As Boolean
        Property Title As String
        Property Description As String
        Sub ShowDialog()
        Sub HideDialog()
    End Interface

#End Region

#Region "Events"

    Public Delegate Sub IApplicationStatusEvents_InitializedEventHandler()

    ''' <summary>Application status events.</summary>
    Public Interface IApplicationStatusEvents_Event
        Event Initialized As IApplicationStatusEvents_InitializedEventHandler
    End Interface

#End Region

End Namespace
