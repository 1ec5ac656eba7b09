Imports System.Timers

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor

Imports solvofenSystem = SOLVOFEN.solvofenSystem

Partial Public MustInherit Class SolvofenBaseExtension

#Region "Class Level Members"

    ''' <summary>
    ''' The interval, in milliseconds, at which VerifyLicenseStatus rechecks the licences.
    ''' </summary>
    Private Const LicenseCheckInterval As Double = 300000

    ''' <summary>
    ''' The document's BeforeCloseDocument handler: its cancel answer is DocEvent_BeforeCloseDocument's.
    ''' </summary>
    Private _beforeCloseDocumentHandler As IDocumentEvents_BeforeCloseDocumentEventHandler = Nothing

#End Region

#Region "IExtension Members"

    ''' <summary>
    ''' Called by the host with its application. Keeps the application (and in ArcMap its document
    ''' and editor), attaches every host event handler, creates the licensing client and its timer,
    ''' and then asks for the Enabled state, which checks the product's licences out.
    ''' </summary>
    Public Sub Startup(ByRef initializationData As Object) Implements ISolvofenExtension.Startup
        _application = TryCast(initializationData, ESRI.ArcGIS.Framework.IApplication)
        If _application Is Nothing Then Exit Sub

        ' the esri product (seat) the host runs with
        Dim licenseInfo As ESRI.ArcGIS.esriSystem.IESRILicenseInfo = New ESRI.ArcGIS.esriSystem.ESRILicenseInfoClass
        _esriProduct = licenseInfo.DefaultProduct

        ' licensing and the timer that rechecks it
        _solvofenLicensing = New solvofenSystem.Net.SolvofenLicensing()
        _timer = New Timers.Timer(LicenseCheckInterval)
        AddHandler _timer.Elapsed, AddressOf VerifyLicenseStatus

        ' the product's commands are added once the application is initialized
        _applicationStatusEvents = TryCast(_application, ESRI.ArcGIS.Framework.IApplicationStatusEvents_Event)
        If Not _applicationStatusEvents Is Nothing Then
            AddHandler _applicationStatusEvents.Initialized, AddressOf ApplicationInitialized
        End If

        ' ArcMap only: document, focus map, page layout and editor events
        If TypeOf _application Is IMxApplication Then
            _mxDocument = TryCast(_application.Document, IMxDocument)
            _documentEvents = TryCast(_application.Document, IDocumentEvents_Event)
            If Not _documentEvents Is Nothing Then
                AddHandler _documentEvents.NewDocument, AddressOf DocEvent_NewOpenDocument
                AddHandler _documentEvents.OpenDocument, AddressOf DocEvent_NewOpenDocument
                AddHandler _documentEvents.ActiveViewChanged, AddressOf DocEvent_ActiveViewChanged
                _beforeCloseDocumentHandler = Sub(ByRef cancel As Boolean) cancel = DocEvent_BeforeCloseDocument()
                AddHandler _documentEvents.BeforeCloseDocument, _beforeCloseDocumentHandler
            End If

            _editor = TryCast(_application.FindExtensionByName("ESRI Object Editor"), IEditor3)
            If Not _editor Is Nothing Then
                _editEvents = TryCast(_editor, IEditEvents_Event)
                _editEvents2 = TryCast(_editor, IEditEvents2_Event)
                _editEvents5 = TryCast(_editor, IEditEvents5_Event)
                AddHandler _editEvents.OnStartEditing, AddressOf EditEvents_OnStartEditing
                AddHandler _editEvents.OnStopEditing, AddressOf EditEvents_OnStopEditing
                AddHandler _editEvents.OnSelectionChanged, AddressOf EditEvents_OnSelectionChanged
                AddHandler _editEvents2.OnSaveEdits, AddressOf EditEvents2_OnSaveEdits
                AddHandler _editEvents5.OnCurrentTemplateChanged, AddressOf EditEvents5_OnEditTemplateChanged
            End If

            If Not _mxDocument Is Nothing Then
                InitializeFocusMapHandlers()
                InitializePageLayoutHandlers()
                _lastActiveMap = _mxDocument.FocusMap
                ProcessTOCLayers()
                ProcessTOCEditableLayers()
            End If
        End If

        ' check out the licences; a refused checkout leaves the extension Unavailable
        State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled
    End Sub

    ''' <summary>
    ''' Called by the host when it closes: detaches every handler, checks the licences in and
    ''' stops the timer.
    ''' </summary>
    Public Sub Shutdown() Implements ISolvofenExtension.Shutdown
        If Not _applicationStatusEvents Is Nothing Then
            RemoveHandler _applicationStatusEvents.Initialized, AddressOf ApplicationInitialized
            _applicationStatusEvents = Nothing
        End If

        If Not _documentEvents Is Nothing Then
            RemoveHandler _documentEvents.NewDocument, AddressOf DocEvent_NewOpenDocument
            RemoveHandler _documentEvents.OpenDocument, AddressOf DocEvent_NewOpenDocument
            RemoveHandler _documentEvents.ActiveViewChanged, AddressOf DocEvent_ActiveViewChanged
            RemoveHandler _documentEvents.BeforeCloseDocument, _beforeCloseDocumentHandler
            _documentEvents = Nothing
        End If

        RemoveFocusMapHandlers()
        RemovePageLayoutHandlers()

        If Not _editor Is Nothing Then
            RemoveHandler _editEvents.OnStartEditing, AddressOf EditEvents_OnStartEditing
            RemoveHandler _editEvents.OnStopEditing, AddressOf EditEvents_OnStopEditing
            RemoveHandler _editEvents.OnSelectionChanged, AddressOf EditEvents_OnSelectionChanged
            RemoveHandler _editEvents2.OnSaveEdits, AddressOf EditEvents2_OnSaveEdits
            RemoveHandler _editEvents5.OnCurrentTemplateChanged, AddressOf EditEvents5_OnEditTemplateChanged
            _editEvents = Nothing : _editEvents2 = Nothing : _editEvents5 = Nothing
            _editor = Nothing
        End If

        ' check in every licence (only when licensing is initialized) and stop the timer
        StateCheck(False)
        If Not _timer Is Nothing Then
            _timer.Stop()
            RemoveHandler _timer.Elapsed, AddressOf VerifyLicenseStatus
            _timer.Dispose()
            _timer = Nothing
        End If

        _lastActiveMap = Nothing
        _mxDocument = Nothing
        _application = Nothing
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Moves the active view and map event handlers to the document's current focus map.
    ''' </summary>
    Private Sub InitializeFocusMapHandlers()
        RemoveFocusMapHandlers()
        If _mxDocument Is Nothing OrElse _mxDocument.FocusMap Is Nothing Then Exit Sub

        _focusMapEvents = TryCast(_mxDocument.FocusMap, IActiveViewEvents_Event)
        If Not _focusMapEvents Is Nothing Then
            AddHandler _focusMapEvents.ContentsChanged, AddressOf AVEvent_ContentsChanged
            AddHandler _focusMapEvents.FocusMapChanged, AddressOf AVEvent_FocusMapChanged
            AddHandler _focusMapEvents.ItemAdded, AddressOf AVEvent_ItemAddedDeleted
            AddHandler _focusMapEvents.ItemDeleted, AddressOf AVEvent_ItemAddedDeleted
            AddHandler _focusMapEvents.SelectionChanged, AddressOf AVEvent_SelectionChanged
            AddHandler _focusMapEvents.AfterDraw, AddressOf AVEvent_AfterDraw
        End If

        _mapEvents = TryCast(_mxDocument.FocusMap, IMapEvents_Event)
        If Not _mapEvents Is Nothing Then
            AddHandler _mapEvents.VersionChanged, AddressOf MapEvents_VersionChanged
        End If
    End Sub

    ''' <summary>
    ''' Listens to the page layout, which raises FocusMapChanged when another data frame gets the
    ''' focus in layout view.
    ''' </summary>
    Private Sub InitializePageLayoutHandlers()
        RemovePageLayoutHandlers()
        If _mxDocument Is Nothing Then Exit Sub

        _pageLayoutEvents = TryCast(_mxDocument.PageLayout, IActiveViewEvents_Event)
        If Not _pageLayoutEvents Is Nothing Then
            AddHandler _pageLayoutEvents.FocusMapChanged, AddressOf AVEvent_FocusMapChanged
        End If
    End Sub

    Private Sub RemoveFocusMapHandlers()
        If Not _focusMapEvents Is Nothing Then
            RemoveHandler _focusMapEvents.ContentsChanged, AddressOf AVEvent_ContentsChanged
            RemoveHandler _focusMapEvents.FocusMapChanged, AddressOf AVEvent_FocusMapChanged
            RemoveHandler _focusMapEvents.ItemAdded, AddressOf AVEvent_ItemAddedDeleted
            RemoveHandler _focusMapEvents.ItemDeleted, AddressOf AVEvent_ItemAddedDeleted
            RemoveHandler _focusMapEvents.SelectionChanged, AddressOf AVEvent_SelectionChanged
            RemoveHandler _focusMapEvents.AfterDraw, AddressOf AVEvent_AfterDraw
            _focusMapEvents = Nothing
        End If
        If Not _mapEvents Is Nothing Then
            RemoveHandler _mapEvents.VersionChanged, AddressOf MapEvents_VersionChanged
            _mapEvents = Nothing
        End If
    End Sub

    Private Sub RemovePageLayoutHandlers()
        If Not _pageLayoutEvents Is Nothing Then
            RemoveHandler _pageLayoutEvents.FocusMapChanged, AddressOf AVEvent_FocusMapChanged
            _pageLayoutEvents = Nothing
        End If
    End Sub

#End Region

End Class
