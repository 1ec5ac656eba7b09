' Serves as the shared base for ArcMap and ArcCatalog extensions, combining license handling with
' cached map and editor state. The constructor expands one product code into a list of codes to
' license. The State setter checks that list out or in through StateCheck, and VerifyLicenseStatus
' re-checks it and feeds its verdict back through State. Event handlers refresh private flags and
' counts (TOC layer kinds, map and edit selections, edit template) before re-raising their own
' events, so listeners and the query functions read current values.
Imports System.Timers

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports solvofenSystem = SOLVOFEN.solvofenSystem
Imports solvofenSystemNet = SOLVOFEN.solvofenSystem.Net


Partial Public MustInherit Class SolvofenBaseExtension
    Implements ISolvofenExtension

#Region "Class Level Members"

    ' esri interfaces
    Private _applicationStatusEvents As ESRI.ArcGIS.Framework.IApplicationStatusEvents_Event = Nothing
    ''' <summary>
    ''' Focus map seen at the last active-view change. DocEvent_ActiveViewChanged compares it by
    ''' reference, so focus-map handlers and TOC flags are rebuilt only when the map object itself
    ''' differs.
    ''' </summary>
    Private _lastActiveMap As ESRI.ArcGIS.Carto.IMap = Nothing
    ''' <summary>
    ''' Read by IsArcEditorOrArcInfo, which tests it against the two values 200 and 300.
    ''' </summary>
    Private _esriProduct As ESRI.ArcGIS.esriSystem.esriProductCode

    ' esri editor interfaces
    Private _editor As ESRI.ArcGIS.Editor.IEditor3 = Nothing
    ''' <summary>
    ''' Current edit template, replaced on every template change. Both template processors read it,
    ''' and they leave their results at zero or false when it or its layer is Nothing.
    ''' </summary>
    Private _editTemplate As ESRI.ArcGIS.Carto.IEditTemplate = Nothing
    ''' <summary>
    ''' Three editor event interfaces are held separately because each interface version exposes a
    ''' different set of editor events.
    ''' </summary>
    Private _editEvents As ESRI.ArcGIS.Editor.IEditEvents_Event = Nothing
    Private _editEvents2 As ESRI.ArcGIS.Editor.IEditEvents2_Event = Nothing
    Private _editEvents5 As ESRI.ArcGIS.Editor.IEditEvents5_Event = Nothing

    ' esri editor selectionset
    Private _editAnnotationFeatureCount As Int32 = 0
    ''' <summary>
    ''' Per-geometry counts of the editor's selection, zeroed and rebuilt by
    ''' ProcessEditSelectionCount and returned by EditSelectionCount. Features with a Nothing shape,
    ''' or with a feature type other than annotation or simple, are left out of all six.
    ''' </summary>
    Private _editPointFeatureCount As Int32 = 0
    Private _editPolygonFeatureCount As Int32 = 0
    Private _editPolylineFeatureCount As Int32 = 0
    Private _editMultipointFeatureCount As Int32 = 0
    Private _editMultipatchFeatureCount As Int32 = 0

    ' esri editor edit template
    Private _editTemplateSelectionCount As Int32 = 0
    ''' <summary>
    ''' These six flags describe the edit template's feature class. ProcessEditTemplateShapeType
    ''' clears them all and then sets at most one of them true.
    ''' </summary>
    Private _editTemplateIsAnnotation As Boolean = False
    Private _editTemplateIsMultipatch As Boolean = False
    Private _editTemplateIsMultipoint As Boolean = False
    Private _editTemplateIsPoint As Boolean = False
    Private _editTemplateIsPolygon As Boolean = False
    Private _editTemplateIsPolyline As Boolean = False

    ' esri focus map selectionset
    Private _annotationFeatureCount As Int32 = 0
    ''' <summary>
    ''' Focus-map selection counts by geometry type, rebuilt by ProcessMapSelectionCount on each map
    ''' selection change and read by SelectionCount.
    ''' </summary>
    Private _multipatchFeatureCount As Int32 = 0
    Private _multipointFeatureCount As Int32 = 0
    Private _pointFeatureCount As Int32 = 0
    Private _polygonFeatureCount As Int32 = 0
    Private _polylineFeatureCount As Int32 = 0

    ' esri focus map (toc) contains layers
    Private _tocContainsAnnotation As Boolean = False
    ''' <summary>
    ''' ProcessTOCLayers sets a presence flag when any valid feature layer of that kind exists
    ''' anywhere in the focus map, including layers nested in group layers.
    ''' </summary>
    Private _tocContainsMultipatch As Boolean = False
    Private _tocContainsMultipoint As Boolean = False
    Private _tocContainsPoint As Boolean = False
    Private _tocContainsPolygon As Boolean = False
    Private _tocContainsPolyline As Boolean = False

    ' esri focus map (toc) contains editable layers
    Private _tocContainsEditableAnnotation As Boolean = False
    ''' <summary>
    ''' Set by ProcessTOCEditableLayers only while an edit session runs on the focus map; otherwise
    ''' all six stay false.
    ''' </summary>
    Private _tocContainsEditableMultipatch As Boolean = False
    Private _tocContainsEditableMultipoint As Boolean = False
    Private _tocContainsEditablePoint As Boolean = False
    Private _tocContainsEditablePolygon As Boolean = False
    Private _tocContainsEditablePolyline As Boolean = False

    ' esri focus map (toc) contains selectable layers
    Private _tocContainsSelectableAnnotation As Boolean = False
    ''' <summary>
    ''' Like the presence flags, but they also require the feature layer's Selectable property to be
    ''' set.
    ''' </summary>
    Private _tocContainsSelectableMultipatch As Boolean = False
    Private _tocContainsSelectableMultipoint As Boolean = False
    Private _tocContainsSelectablePoint As Boolean = False
    Private _tocContainsSelectablePolygon As Boolean = False
    Private _tocContainsSelectablePolyline As Boolean = False

    ' esri focus map (toc) contains visible layers
    Private _tocContainsVisibleAnnotation As Boolean = False
    ''' <summary>
    ''' Like the presence flags, but they require the layer's own Visible property; the visibility
    ''' of an enclosing group layer is not consulted.
    ''' </summary>
    Private _tocContainsVisibleMultipatch As Boolean = False
    Private _tocContainsVisibleMultipoint As Boolean = False
    Private _tocContainsVisiblePoint As Boolean = False
    Private _tocContainsVisiblePolygon As Boolean = False
    Private _tocContainsVisiblePolyline As Boolean = False

    ' enabled state
    Private _enableState As ESRI.ArcGIS.esriSystem.esriExtensionState

    ' esri events
    Private _documentEvents As ESRI.ArcGIS.ArcMapUI.IDocumentEvents_Event = Nothing
    ''' <summary>
    ''' Document, map and two active-view event sources. The DocEvent_, MapEvents_ and AVEvent_
    ''' handlers below refresh cached state before re-raising.
    ''' </summary>
    Private _mapEvents As ESRI.ArcGIS.Carto.IMapEvents_Event = Nothing
    Private _focusMapEvents As ESRI.ArcGIS.Carto.IActiveViewEvents_Event = Nothing
    Private _pageLayoutEvents As ESRI.ArcGIS.Carto.IActiveViewEvents_Event = Nothing

    ' local variables to cache productcodes/logging/timer
    Private _logging As solvofenSystem.Net.SolvofenLogging = Nothing
    ''' <summary>
    ''' The codes actually checked out for _solvofenProductCode. Their order is the checkout
    ''' order, and a failed checkout is rolled back in reverse.
    ''' </summary>
    Private _solvofenProductCode As solvofenSystem.SolvofenProductCode
    ''' <summary>
    ''' Filled once by the constructor and never empty, since every branch there adds at least one
    ''' code. StateCheck and VerifyLicenseStatus both walk it by index.
    ''' </summary>
    Private _solvofenProductCodes As List(Of solvofenSystem.SolvofenProductCode) = Nothing
    ''' <summary>
    ''' Optional. Every Start and Stop call is guarded by a Nothing check, so checkout and check-in
    ''' work without it. VerifyLicenseStatus has the sender and ElapsedEventArgs signature of its
    ''' Elapsed handler.
    ''' </summary>
    Private _timer As Timers.Timer

#End Region

#Region "Protected Members"

    ' variables available to inheriting classes
    Protected _application As ESRI.ArcGIS.Framework.IApplication = Nothing
    ''' <summary>
    ''' Shared with subclasses. _mxDocument is reassigned on every new or opened document, and the
    ''' cached-state methods reach the focus map through it.
    ''' </summary>
    Protected _mxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = Nothing
    ''' <summary>
    ''' Licensing object used by StateCheck and VerifyLicenseStatus. While it is Nothing or not
    ''' initialized, both return esriESUnavailable without touching any license.
    ''' </summary>
    Protected _solvofenLicensing As solvofenSystem.Net.SolvofenLicensing = Nothing

#End Region

#Region "Class Constructor(s)"

    ''' <summary>
    ''' Stores the product code, creates its logger and expands the code into the list to license.
    ''' Suite codes stand for several modules: MappingSuite, for example, becomes MappingTools,
    ''' AnnotationTools, CartographyTools and MapPageTools, and the MappingSuite code itself is not
    ''' in the list. Other codes are handled in the branches below.
    ''' </summary>
    Public Sub New(ByVal productCode As solvofenSystem.SolvofenProductCode)
        ' set the product code
        _solvofenProductCode = productCode

        ' initialize logging
        _logging = New solvofenSystem.Net.SolvofenLogging(_solvofenProductCode)

        ' create a new version of the list
        _solvofenProductCodes = New List(Of solvofenSystem.SolvofenProductCode)

        ' add specific product modules based on product code (esri named extensions)
        ' cbm tools
        ' cartographic tools
        ' editing tools
        ' map page tools
        ' utility tools
        ' workflow tools
        Select Case _solvofenProductCode
            ' CbmTools yields four codes in this order: CbmAdmin, EditingTools, UtilityTools,
            ' WorkflowTools. If checkout failed at UtilityTools, StateCheck would check in
            ' UtilityTools, EditingTools and CbmAdmin, in that order.
            Case solvofenSystem.SolvofenProductCode.CbmTools
                With _solvofenProductCodes
                    .Add(solvofenSystem.SolvofenProductCode.CbmAdmin)
                    .Add(solvofenSystem.SolvofenProductCode.EditingTools)
                    .Add(solvofenSystem.SolvofenProductCode.UtilityTools)
                    .Add(solvofenSystem.SolvofenProductCode.WorkflowTools)
                End With
            Case solvofenSystem.SolvofenProductCode.MappingSuite
                With _solvofenProductCodes
                    .Add(solvofenSystem.SolvofenProductCode.MappingTools)
                    .Add(solvofenSystem.SolvofenProductCode.AnnotationTools)
                    .Add(solvofenSystem.SolvofenProductCode.CartographyTools)
                    .Add(solvofenSystem.SolvofenProductCode.MapPageTools)
                End With
            Case solvofenSystem.SolvofenProductCode.LegacyAnnotationTools
                ' Only the legacy editing code is licensed; the LegacyAnnotationTools code itself
                ' never reaches the licensing calls.
                _solvofenProductCodes.Add(solvofenSystem.SolvofenProductCode.LegacyEditingTools)
            Case Else
                ' Any product without a suite mapping licenses exactly its own code.
                _solvofenProductCodes.Add(_solvofenProductCode)
        End Select
    End Sub

#End Region

#Region "ISolvofenExtension Members"

    ReadOnly Property Description As String Implements ISolvofenExtension.Description
        Get
            ' obtain the current version from ArcMap and override specific product versions
            Dim displayVersion As String = solvofenSystem.Net.SolvofenProductInformation.GetDisplayVersion(_solvofenProductCode, solvofenSystem.SolvofenVersionDisplayFormats.ProductName_VersionText_VersionNumber)

            ' get the product specific description
            Dim productDescription As String = solvofenSystem.Net.SolvofenProductInformation.GetProductDescription(_solvofenProductCode)

            ' return the class description (default esri about info)
            Return ProductName + " " + displayVersion + Environment.NewLine + My.Application.Info.Copyright + Environment.NewLine + Environment.NewLine + productDescription
        End Get
    End Property

    ''' <summary>
    ''' Same text as ProductName: a fixed prefix followed by the product name looked up for the
    ''' constructor's product code.
    ''' </summary>
    ReadOnly Property Name As String Implements ISolvofenExtension.Name
        Get
            Return "Zenlalia's " + solvofenSystem.Net.SolvofenProductInformation.GetProductName(_solvofenProductCode)
        End Get
    End Property

    ''' <summary>
    ''' Also used at the start of Description and in the checkout-failure log messages.
    ''' </summary>
    ReadOnly Property ProductName As String Implements ISolvofenExtension.ProductName
        Get
            Return "Zenlalia's " + solvofenSystem.Net.SolvofenProductInformation.GetProductName(_solvofenProductCode)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the cached state. The setter acts only on first use (while _enableState
    ''' still holds its default zero) or when the requested value differs from the current state.
    ''' esriESEnabled checks the list out and esriESDisabled checks it in, each through StateCheck,
    ''' and StateCheck's result, not the requested value, becomes the new state. Any other requested
    ''' value leaves solvofenState at its zero default. _enableState then drops to zero, so the next
    ''' set runs unconditionally.
    ''' </summary>
    Public Overridable Property State As ESRI.ArcGIS.esriSystem.esriExtensionState Implements ISolvofenExtension.State
        Get
            Return _enableState
        End Get
        Set(ByVal value As ESRI.ArcGIS.esriSystem.esriExtensionState)
            ' exit this method if the caller attempts to set the license state to the same license state
            If (_enableState = 0) OrElse (value <> _enableState) Then
                Dim solvofenState As ESRI.ArcGIS.esriSystem.esriExtensionState
                Select Case value
                    Case ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled
                        ' Once StateCheck has returned esriESUnavailable (licensing not ready, or
                        ' a checkout failed), every later enable request throws here. A disable
                        ' request that StateCheck resolves to esriESDisabled is what clears this
                        ' state.
                        If (_enableState = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESUnavailable) Then
                            Throw New Runtime.InteropServices.COMException("Cannot enable extension")
                        End If
                        ' check out and enable
                        solvofenState = StateCheck(True)
                    Case ESRI.ArcGIS.esriSystem.esriExtensionState.esriESDisabled
                        ' disable and check in
                        solvofenState = StateCheck(False)
                End Select

                ' The comparison only skips a redundant store; afterwards _enableState equals
                ' solvofenState either way.
                If (_enableState <> solvofenState) Then
                    ' set the new license state
                    _enableState = solvofenState
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the GUID of the runtime type, so each concrete subclass reports its own identifier.
    ''' Format "B" produces the hyphenated digits wrapped in braces.
    ''' </summary>
    ReadOnly Property ID As ESRI.ArcGIS.esriSystem.UID Implements ISolvofenExtension.ID
        Get
            Dim extGuid As ESRI.ArcGIS.esriSystem.UID
            extGuid = New ESRI.ArcGIS.esriSystem.UID
            extGuid.Value = Me.GetType.GUID.ToString("B")
            Return extGuid
        End Get
    End Property

    ''' <summary>
    ''' Reads nothing: no extension settings are restored from the document stream.
    ''' </summary>
    Public Sub Load(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ISolvofenExtension.Load
        Runtime.InteropServices.Marshal.ReleaseComObject(Stream)
    End Sub

    ''' <summary>
    ''' Writes nothing, so no extension data is stored with the document.
    ''' </summary>
    Public Sub Save(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ISolvofenExtension.Save
        Runtime.InteropServices.Marshal.ReleaseComObject(Stream)
    End Sub

#Region "ISolvofenExtension Events"

    ''' <summary>
    ''' Events re-raised for subclasses and other listeners. Handlers that refresh cached state do
    ''' so before raising. A listener that calls TOCContainsLayer, SelectionCount or a similar
    ''' function during the event therefore sees the updated values.
    ''' </summary>
    Public Event AfterDraw As ISolvofenExtension.AfterDrawEventHandler Implements ISolvofenExtension.AfterDraw
    Public Event ContentsChanged As ISolvofenExtension.ContentsChangedEventHandler Implements ISolvofenExtension.ContentsChanged
    Public Event FocusMapChanged As ISolvofenExtension.FocusMapChangedEventHandler Implements ISolvofenExtension.FocusMapChanged
    Public Event ItemAddedDeleted As ISolvofenExtension.ItemAddedDeletedEventHandler Implements ISolvofenExtension.ItemAddedDeleted
    Public Event NewOpenDocument As ISolvofenExtension.NewOpenDocumentEventHandler Implements ISolvofenExtension.NewOpenDocument
    Public Event VersionChanged As ISolvofenExtension.VersionChangedEventHandler Implements ISolvofenExtension.VersionChanged

    Public Event BeforeCloseDocument As ISolvofenExtension.BeforeCloseDocumentEventHandler Implements ISolvofenExtension.BeforeCloseDocument

    Public Event StartEditing As ISolvofenExtension.StartEditingEventHandler Implements ISolvofenExtension.StartEditing
    Public Event StopEditing As ISolvofenExtension.StopEditingEventHandler Implements ISolvofenExtension.StopEditing
    ''' <summary>
    ''' EditSelectionChanged fires only after both the edit selection counts and the template
    ''' layer's selection count have been recomputed.
    ''' </summary>
    Public Event EditSelectionChanged As ISolvofenExtension.EditSelectionChangedEventHandler Implements ISolvofenExtension.EditSelectionChanged
    Public Event EditTemplateChanged As ISolvofenExtension.EditTemplateChangedEventHandler Implements ISolvofenExtension.EditTemplateChanged
    Public Event SelectionChanged As ISolvofenExtension.SelectionChangedEventHandler Implements ISolvofenExtension.SelectionChanged
    Public Event SaveEdits As ISolvofenExtension.SaveEditsEventHandler Implements ISolvofenExtension.SaveEdits

#End Region

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Adds this product's commands to the host's menus, choosing by the constructor's product code
    ''' and by host type. In ArcCatalog (IGxApplication) the register and unregister commands go
    ''' into geodatabase and feature class context menus. In ArcMap (IMxApplication) an About
    ''' command is appended to the product's toolbar through AddAboutCommand. Codes with no case,
    ''' such as LegacyAnnotationTools, add nothing.
    ''' </summary>
    Private Sub ApplicationInitialized()
        Select Case _solvofenProductCode
            ' annotation tools
            Case solvofenSystem.SolvofenProductCode.AnnotationTools
                If TypeOf _application Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                    AddAboutCommand("solvofenAnnotationTools.Toolbar", "solvofenAnnotationTools.AboutCommand")
                End If

            ' cartography tools
            Case solvofenSystem.SolvofenProductCode.CartographyTools, solvofenSystem.SolvofenProductCode.MappingSuite
                ' In the catalog branch, the unregister command goes on the three database-level
                ' menus and the register command on the two feature class menus. Each is inserted
                ' at Count - 1, one slot before the menu's current last item, and Group = True
                ' starts a separator group at it. A menu that Find does not return is skipped.
                If TypeOf _application Is ESRI.ArcGIS.CatalogUI.IGxApplication Then
                    ' the command that unregisters cartography feature classes
                    Dim unregisterCartographyToolUID As ESRI.ArcGIS.esriSystem.UIDClass
                    unregisterCartographyToolUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    unregisterCartographyToolUID.Value = "solvofenCartographic.UnregisterCartographyCommand"

                    ' obtain a reference to the GxDatabaseContextMenu
                    Dim menuUID As ESRI.ArcGIS.esriSystem.UID = Nothing
                    Dim contextMenu As ESRI.ArcGIS.Framework.ICommandBar = Nothing
                    Dim commandItem As ESRI.ArcGIS.Framework.ICommandItem = Nothing

                    ' get gxdatabasecontext menu
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxDatabaseContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(unregisterCartographyToolUID, contextMenu.Count - 1)
                        commandItem.Group = True
                    End If

                    ' get gxremotedatabasecontext menu
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxRemoteDatabaseContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(unregisterCartographyToolUID, contextMenu.Count - 1)
                        commandItem.Group = True
                    End If

                    ' get gxgdsgeodatabasecontext menu
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxGDSGeodatabaseContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(unregisterCartographyToolUID, contextMenu.Count - 1)
                        commandItem.Group = True
                    End If

                    ' the command that registers cartography feature classes
                    Dim registerCartographyToolUID As ESRI.ArcGIS.esriSystem.UIDClass
                    registerCartographyToolUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    registerCartographyToolUID.Value = "solvofenCartographic.RegisterCartographyCommand"

                    ' obtain a reference to the GxFeatureClassContextMenu
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxFeatureClassContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(registerCartographyToolUID, contextMenu.Count - 1)
                        commandItem.Group = True
                    End If

                    ' get gxenterprisefeatureclasscontext menu
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxEnterpriseFeatureClassContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(registerCartographyToolUID, contextMenu.Count - 1)
                        commandItem.Group = True
                    End If
                ElseIf (_solvofenProductCode = solvofenSystem.SolvofenProductCode.CartographyTools) Then
                    If TypeOf _application Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                        AddAboutCommand("solvofenCartographyTools.Toolbar", "solvofenCartographyTools.AboutCommand")
                    End If
                End If

            ' cbm tools
            Case solvofenSystem.SolvofenProductCode.CbmTools, solvofenSystem.SolvofenProductCode.CbmAdmin
                ' CBM commands for ArcCatalog. Each database menu receives the administrator,
                ' validation and unregister commands. Count - 1 is re-read after every Add, so
                ' they land in order before the menu's original last item. On a five-item menu the
                ' administrator goes to index 4, validation to 5 and unregister to 6, and the
                ' original last item moves to 7.
                If TypeOf _application Is ESRI.ArcGIS.CatalogUI.IGxApplication Then
                    ' administrator...
                    Dim administratorToolUID As ESRI.ArcGIS.esriSystem.UIDClass
                    administratorToolUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    administratorToolUID.Value = "solvofenCbmTools.CBMAdministratorCommand"

                    ' synchronization validation...
                    Dim validateBoundariesToolUID As ESRI.ArcGIS.esriSystem.UIDClass
                    validateBoundariesToolUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    validateBoundariesToolUID.Value = "solvofenCbmTools.ValidateSyncBoundariesCommand"

                    ' setup boundary feature classes...
                    Dim registerCbmLineUID As ESRI.ArcGIS.esriSystem.UIDClass
                    registerCbmLineUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    registerCbmLineUID.Value = "solvofenCbmTools.RegisterAsCBMLineCommand"

                    ' remove setup of boundary feature classes...
                    Dim unregisterCbmLineUID As ESRI.ArcGIS.esriSystem.UIDClass
                    unregisterCbmLineUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    unregisterCbmLineUID.Value = "solvofenCbmTools.UnregisterCBMLineCommand"

                    ' obtain a reference to the GxDatabaseContextMenu
                    Dim menuUID As ESRI.ArcGIS.esriSystem.UID = Nothing
                    Dim contextMenu As ESRI.ArcGIS.Framework.ICommandBar = Nothing
                    Dim commandItem As ESRI.ArcGIS.Framework.ICommandItem = Nothing

                    ' get gxdatabasecontext menu; custom menu items at top [group]
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxDatabaseContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(administratorToolUID, contextMenu.Count - 1)
                        commandItem.Group = True
                        ' Only the first of the three items sets Group. The separator therefore
                        ' falls before the administrator command, and the next two join its group.
                        commandItem = contextMenu.Add(validateBoundariesToolUID, contextMenu.Count - 1)
                        commandItem = contextMenu.Add(unregisterCbmLineUID, contextMenu.Count - 1)
                    End If

                    ' get gxremotedatabasecontext menu; custom menu items at top [group]
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxRemoteDatabaseContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(administratorToolUID, contextMenu.Count - 1)
                        commandItem.Group = True
                        commandItem = contextMenu.Add(validateBoundariesToolUID, contextMenu.Count - 1)
                        commandItem = contextMenu.Add(unregisterCbmLineUID, contextMenu.Count - 1)
                    End If

                    ' get gxgdsgeodatabasecontext menu; custom menu items at top [group]
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxGDSGeodatabaseContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(administratorToolUID, contextMenu.Count - 1)
                        commandItem.Group = True
                        commandItem = contextMenu.Add(validateBoundariesToolUID, contextMenu.Count - 1)
                        commandItem = contextMenu.Add(unregisterCbmLineUID, contextMenu.Count - 1)
                    End If

                    ' obtain a reference to the GxFeatureClassContextMenu
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxFeatureClassContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        ' The register command is offered only on feature class menus, and there
                        ' it starts its own group.
                        commandItem = contextMenu.Add(registerCbmLineUID, contextMenu.Count - 1)
                        commandItem.Group = True
                    End If

                    ' get gxenterprisefeatureclasscontext menu
                    menuUID = New ESRI.ArcGIS.esriSystem.UIDClass
                    menuUID.Value = "esriCatalogUI.GxEnterpriseFeatureClassContextMenu"
                    contextMenu = _application.Document.CommandBars.Find(menuUID, False, False)
                    If Not contextMenu Is Nothing Then
                        commandItem = contextMenu.Add(registerCbmLineUID, contextMenu.Count - 1)
                        commandItem.Group = True
                    End If
                End If

            ' editing tools
            Case solvofenSystem.SolvofenProductCode.EditingTools
                If TypeOf _application Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                    AddAboutCommand("solvofenEditingTools.Toolbar", "solvofenEditingTools.AboutCommand")
                End If

            ' map page tools
            Case solvofenSystem.SolvofenProductCode.MapPageTools
                If TypeOf _application Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                    AddAboutCommand("solvofenMapPageTools_MapPageToolbar", "solvofenMapPageTools.AboutCommand")
                End If

            ' utility tools
            Case solvofenSystem.SolvofenProductCode.UtilityTools
                If TypeOf _application Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                    AddAboutCommand("solvofenUtilityTools.Toolbar", "solvofenUtilityTools.AboutCommand")
                End If

            ' workflow tools
            Case solvofenSystem.SolvofenProductCode.WorkflowTools
                If TypeOf _application Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                    AddAboutCommand("solvofenWorkflowTools.Toolbar", "solvofenWorkflowTools.AboutCommand")
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Returns the flag value the BeforeCloseDocument listeners leave behind, which is False when
    ''' none of them changes it.
    ''' </summary>
    Private Function DocEvent_BeforeCloseDocument() As Boolean
        Dim bCancel As Boolean = False
        RaiseEvent BeforeCloseDocument(bCancel)
        Return bCancel
    End Function

    ''' <summary>
    ''' Rebuilds focus-map state only when a data view shows a different map object than last time.
    ''' Switching to the layout is ignored entirely and leaves _lastActiveMap unchanged. Example:
    ''' data view A, then the layout, then data view A again raises nothing. Data view B instead
    ''' rebinds handlers, recomputes both TOC flag sets and raises FocusMapChanged.
    ''' </summary>
    Private Sub DocEvent_ActiveViewChanged()
        ' reset the map event handlers whenever the active view is no longer the page layout
        ' exit the method if page layout is the active view
        If TypeOf (_mxDocument.ActiveView) Is ESRI.ArcGIS.Carto.IPageLayout Then
            Exit Sub
        End If
        ' FocusMapChanged?
        Dim currentFocusMap As ESRI.ArcGIS.Carto.IMap = _mxDocument.FocusMap
        If Not _lastActiveMap Is currentFocusMap Then
            ' reinitialize focus map events
            InitializeFocusMapHandlers()
            ' TOC flags are recomputed after the handlers are rebound and before FocusMapChanged
            ' is raised, so listeners read the flags of the new map.
            ProcessTOCLayers()
            ProcessTOCEditableLayers()
            RaiseEvent FocusMapChanged()
        End If
        ' Stored even when unchanged, so the next comparison is made against the map seen now.
        _lastActiveMap = currentFocusMap
    End Sub

    ''' <summary>
    ''' Takes the new document from the application, binds focus-map and page-layout handlers for it
    ''' and rebuilds the TOC flags. DirectCast throws if the document is not an IMxDocument, so this
    ''' path expects an ArcMap host.
    ''' </summary>
    Private Sub DocEvent_NewOpenDocument()
        ' assign the document reference
        _mxDocument = DirectCast(_application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)

        ' initialize map event handlers
        InitializeFocusMapHandlers()

        ' initialize page layout specific events
        InitializePageLayoutHandlers()

        ProcessTOCLayers()
        ProcessTOCEditableLayers()
        ' Raised only after the new document's presence, selectable, visible and editable flags
        ' are in place.
        RaiseEvent NewOpenDocument()
    End Sub

    ''' <summary>
    ''' Passed straight through without touching cached state. The draw phase is forwarded so
    ''' listeners can act on the phase they need.
    ''' </summary>
    Private Sub AVEvent_AfterDraw(ByVal Display As ESRI.ArcGIS.Display.IDisplay, ByVal phase As ESRI.ArcGIS.Carto.esriViewDrawPhase)
        RaiseEvent AfterDraw(Display, phase)
    End Sub

    ''' <summary>
    ''' Only the presence, selectable and visible flags are rebuilt here. Editable flags are
    ''' refreshed by the edit-session, focus-map and layer add/remove handlers.
    ''' </summary>
    Private Sub AVEvent_ContentsChanged()
        ProcessTOCLayers()
        RaiseEvent ContentsChanged()
    End Sub

    ''' <summary>
    ''' Unlike DocEvent_ActiveViewChanged, this path always rebinds and refreshes without comparing
    ''' maps. It records the new focus map first, so a following active-view change that shows the
    ''' same map does not repeat the work.
    ''' </summary>
    Private Sub AVEvent_FocusMapChanged()
        ' re initialize focus map event handlers
        InitializeFocusMapHandlers()

        ' assign the current live map
        _lastActiveMap = _mxDocument.FocusMap

        ' update the toc layer variables
        ProcessTOCLayers()
        ProcessTOCEditableLayers()

        ' raise the event
        RaiseEvent FocusMapChanged()
    End Sub

    ''' <summary>
    ''' Adding or removing a layer can change both which geometry kinds exist and which are being
    ''' edited, so both flag sets are rebuilt before ItemAddedDeleted is raised.
    ''' </summary>
    Private Sub AVEvent_ItemAddedDeleted(ByVal item As Object)
        ' update the toc layer variables
        ProcessTOCLayers()
        ProcessTOCEditableLayers()

        ' raise the event
        RaiseEvent ItemAddedDeleted(item)
    End Sub

    ''' <summary>
    ''' The per-type counts are rebuilt before listeners run. SelectionCount with esriGeometryAny
    ''' reads the focus map directly instead of using these counts.
    ''' </summary>
    Private Sub AVEvent_SelectionChanged()
        ProcessMapSelectionCount()
        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' Editable flags depend on the editor's edit state, so they are recomputed both when an edit
    ''' session starts and when it stops.
    ''' </summary>
    Private Sub EditEvents_OnStartEditing()
        ProcessTOCEditableLayers()
        RaiseEvent StartEditing()
    End Sub

    Private Sub EditEvents_OnStopEditing(ByVal save As Boolean)
        ProcessTOCEditableLayers()
        RaiseEvent StopEditing(save)
    End Sub

    ''' <summary>
    ''' Both the edit selection counts and the template layer's selection count are refreshed, since
    ''' a change to the edit selection can alter either.
    ''' </summary>
    Private Sub EditEvents_OnSelectionChanged()
        ProcessEditSelectionCount()
        ProcessEditTemplateSelectionCount()
        RaiseEvent EditSelectionChanged()
    End Sub

    Private Sub EditEvents2_OnSaveEdits()
        RaiseEvent SaveEdits()
    End Sub

    ''' <summary>
    ''' The new template is stored first because both processors read _editTemplate. A Nothing
    ''' template clears the count and every shape flag.
    ''' </summary>
    Private Sub EditEvents5_OnEditTemplateChanged(ByVal editTemplate As ESRI.ArcGIS.Carto.IEditTemplate)
        _editTemplate = editTemplate
        ProcessEditTemplateSelectionCount()
        ProcessEditTemplateShapeType()
        RaiseEvent EditTemplateChanged(editTemplate)
    End Sub

    ''' <summary>
    ''' Passed through unchanged; no cached state depends on the geodatabase version.
    ''' </summary>
    Private Sub MapEvents_VersionChanged(ByVal oldVersion As ESRI.ArcGIS.Geodatabase.IVersion, ByVal newVersion As ESRI.ArcGIS.Geodatabase.IVersion)
        RaiseEvent VersionChanged(oldVersion, newVersion)
    End Sub

    ' Tscs routine that will check the in the Solvofen Enable state as well
    ' as the ArcGIS enable state.
    Private Function StateCheck(ByVal requestEnable As Boolean) As ESRI.ArcGIS.esriSystem.esriExtensionState
        ' cache the default return value as not licensed
        Dim itemReturn As ESRI.ArcGIS.esriSystem.esriExtensionState = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESUnavailable

        ' check to see if the license manager has been initialized
        If ((Not _solvofenLicensing Is Nothing) AndAlso _solvofenLicensing.IsInitialized) Then
            ' When the licensing object is missing or not initialized, control skips to the final
            ' return without touching any license. Enabling checks out each code in list order. On
            ' the first failure it checks in from the failing index back to zero, logs the status
            ' description and returns esriESUnavailable, not esriESDisabled. Disabling checks
            ' every code in, in forward order, and returns esriESDisabled. The timer starts only
            ' after a complete checkout and stops on disable.
            If requestEnable Then
                Dim checkOutResult As Int32 = -1

                ' attempt to checkout the product code...
                For i As Integer = 0 To _solvofenProductCodes.Count - 1
                    Dim solvofenProductCode = _solvofenProductCodes.Item(i)
                    checkOutResult = _solvofenLicensing.Checkout(solvofenProductCode)

                    ' exit the for-next loop at any point, should any product code checkout fail
                    If (Not checkOutResult = solvofenSystem.Net.SolvofenLicenseCheckOutStatus.Okay) Then
                        ' Built before the rollback so it carries the failing status and its
                        ' description. It is logged at info level through LogInfo, not as an
                        ' error.
                        Dim errorMessage As String = $"Checkout failed for product {ProductName}.{Environment.NewLine}{checkOutResult}: {solvofenSystem.Net.SolvofenLicenseInformation.CheckOutStatusDescription(checkOutResult)}"

                        ' check in all previously checked out product codes
                        For j As Integer = i To 0 Step -1
                            ' The rollback starts at i, so the code whose checkout just failed is
                            ' checked in as well. For a failure at index 2 the check-in order is
                            ' 2, 1, 0.
                            solvofenProductCode = _solvofenProductCodes.Item(j)
                            _solvofenLicensing.CheckInByProduct(solvofenProductCode)
                        Next

                        ' log that there was an error checking out a license
                        _logging.LogInfo(errorMessage)

                        ' exit this method
                        Return itemReturn
                    End If
                Next

                ' all license(s) could be checked out; enable the extension
                itemReturn = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled

                ' allow control of the license through the functionality provided by the timer
                If (Not _timer Is Nothing) Then
                    ' Periodic re-verification starts only once every code in the list is held.
                    _timer.Start()
                End If
            Else
                ' process the productcodes and check everything back in
                For i As Integer = 0 To _solvofenProductCodes.Count - 1
                    Dim solvofenProductCode = _solvofenProductCodes.Item(i)
                    _solvofenLicensing.CheckInByProduct(solvofenProductCode)
                Next
                itemReturn = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESDisabled

                ' stop allowing control of the license through the timer
                If (Not _timer Is Nothing) Then
                    _timer.Stop()
                End If
            End If
        End If

        ' Also reached directly when licensing is not ready, still carrying the initial
        ' esriESUnavailable.
        Return itemReturn
    End Function

    ''' <summary>
    ''' Counts the editor's selected features by kind. Annotation features count regardless of
    ''' geometry, and simple features count by the geometry type of their shape copy. Other feature
    ''' types, and features whose ShapeCopy is Nothing, are not counted. With no editor or an empty
    ''' selection all six counts stay zero, so their sum can be lower than _editor.SelectionCount.
    ''' </summary>
    Private Sub ProcessEditSelectionCount()
        _editAnnotationFeatureCount = 0
        _editPointFeatureCount = 0
        _editPolygonFeatureCount = 0
        _editPolylineFeatureCount = 0
        _editMultipatchFeatureCount = 0
        _editMultipointFeatureCount = 0

        ' exit this sub if _editor is nothing or there is no current selection
        If _editor Is Nothing OrElse _editor.SelectionCount = 0 Then
            Exit Sub
        End If

        Dim enumFeature As ESRI.ArcGIS.Geodatabase.IEnumFeature
        enumFeature = _editor.EditSelection
        enumFeature.Reset()

        Dim shape As ESRI.ArcGIS.Geometry.IGeometry = Nothing
        Dim feature As ESRI.ArcGIS.Geodatabase.IFeature = enumFeature.Next

        While Not feature Is Nothing
            shape = feature.ShapeCopy
            If Not shape Is Nothing Then
                Select Case feature.FeatureType
                    Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                        _editAnnotationFeatureCount += 1

                    Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                        Select Case shape.GeometryType
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultiPatch
                                _editMultipatchFeatureCount += 1
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                                _editMultipointFeatureCount += 1
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                                _editPointFeatureCount += 1
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                                _editPolygonFeatureCount += 1
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                                _editPolylineFeatureCount += 1
                        End Select

                End Select
            End If

            feature = enumFeature.Next
        End While

        ' The enumerator's COM wrapper is released, then a forced collection of its generation and
        ' a finalizer wait follow. This lets the runtime wrappers picked up by the loop be
        ' finalized before the method returns.
        Runtime.InteropServices.Marshal.ReleaseComObject(enumFeature)
        GC.Collect(GC.GetGeneration(enumFeature), GCCollectionMode.Forced)
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Reads the selection size of the current template's layer. Every early exit leaves the count
    ''' at zero: no active template, a layer that is not a feature layer or lacks IFeatureSelection,
    ''' or no selection set.
    ''' </summary>
    Private Sub ProcessEditTemplateSelectionCount()
        _editTemplateSelectionCount = 0

        ' exit this sub if _editTemplate is nothing
        If _editTemplate Is Nothing OrElse _editTemplate.Layer Is Nothing Then
            Exit Sub
        End If

        ' assign the featurelayer from the edit template; exit if it cannot be cast
        If Not TypeOf (_editTemplate.Layer) Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            Exit Sub
        End If
        Dim featureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = DirectCast(_editTemplate.Layer, ESRI.ArcGIS.Carto.IFeatureLayer)

        ' assign the featureselection object from the featurelayer; exit if it cannot be cast
        If Not TypeOf (featureLayer) Is ESRI.ArcGIS.Carto.IFeatureSelection Then
            Exit Sub
        End If
        Dim featureSelection As ESRI.ArcGIS.Carto.IFeatureSelection = DirectCast(featureLayer, ESRI.ArcGIS.Carto.IFeatureSelection)

        ' exit the sub if the selection object is nothing
        Dim selectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet = featureSelection.SelectionSet
        If selectionSet Is Nothing Then
            Exit Sub
        End If
        _editTemplateSelectionCount = selectionSet.Count

    End Sub

    ''' <summary>
    ''' Sets at most one of the six template flags from the template layer's feature class.
    ''' Annotation classes set only the annotation flag whatever their shape type, simple classes
    ''' map their ShapeType to one flag, and other feature types set none. A class with no dataset
    ''' or workspace, or whose workspace lacks IWorkspaceEdit2, leaves all flags false.
    ''' </summary>
    Private Sub ProcessEditTemplateShapeType()
        _editTemplateIsAnnotation = False
        _editTemplateIsMultipatch = False
        _editTemplateIsMultipoint = False
        _editTemplateIsPoint = False
        _editTemplateIsPolygon = False
        _editTemplateIsPolyline = False

        ' exit this sub if _editTemplate is nothing
        If _editTemplate Is Nothing OrElse _editTemplate.Layer Is Nothing Then
            Exit Sub
        End If

        ' assign the featurelayer from the edit template; exit if it cannot be cast
        If Not TypeOf (_editTemplate.Layer) Is ESRI.ArcGIS.Carto.IFeatureLayer Then
            Exit Sub
        End If
        Dim featureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = DirectCast(_editTemplate.Layer, ESRI.ArcGIS.Carto.IFeatureLayer)

        ' assign the featureclass from the featurelayer; exit if it is nothing
        Dim featureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = featureLayer.FeatureClass
        If featureClass Is Nothing Then
            Exit Sub
        End If

        ' get dataset interface
        Dim dataset = TryCast(featureClass, ESRI.ArcGIS.Geodatabase.IDataset)

        ' exit if data set is nothing
        If dataset Is Nothing Then Exit Sub

        ' get workspace
        Dim workspace As IWorkspace = dataset.Workspace

        ' exit if workspace is nothing
        If workspace Is Nothing Then
            Exit Sub
        End If

        ' check workspace edit
        If Not TypeOf (workspace) Is ESRI.ArcGIS.Geodatabase.IWorkspaceEdit2 Then
            Exit Sub
        End If

        ' comment on conditionals: enums are different for feature and annotation classes
        ' must check the featuretype and, if simple, also check the shapetype
        Select Case featureClass.FeatureType
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                _editTemplateIsAnnotation = True
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                Select Case featureClass.ShapeType
                    Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultiPatch
                        _editTemplateIsMultipatch = True
                    Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                        _editTemplateIsMultipoint = True
                    Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                        _editTemplateIsPoint = True
                    Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                        _editTemplateIsPolygon = True
                    Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                        _editTemplateIsPolyline = True
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Counts the focus map's selected features by kind, using the same rules as
    ''' ProcessEditSelectionCount. It exits with zero counts when the focus map has no layers or no
    ''' selection. The TOCContainsLayers check also keeps a Nothing _mxDocument from being
    ''' dereferenced.
    ''' </summary>
    Private Sub ProcessMapSelectionCount()
        _annotationFeatureCount = 0
        _multipatchFeatureCount = 0
        _multipointFeatureCount = 0
        _pointFeatureCount = 0
        _polygonFeatureCount = 0
        _polylineFeatureCount = 0

        ' exit this sub if there are no layers in the toc
        If Not TOCContainsLayers Then
            Exit Sub
        End If

        ' exit this sub if there is no current selection
        If _mxDocument.FocusMap.SelectionCount = 0 Then
            Exit Sub
        End If

        Dim enumFeature As ESRI.ArcGIS.Geodatabase.IEnumFeature
        ' The map's FeatureSelection object is used directly as a feature enumerator, and Reset
        ' starts it from the first feature.
        enumFeature = DirectCast(_mxDocument.FocusMap.FeatureSelection, ESRI.ArcGIS.Geodatabase.IEnumFeature)
        enumFeature.Reset()

        Dim esriGeometry As ESRI.ArcGIS.Geometry.IGeometry = Nothing
        Dim esriFeature As ESRI.ArcGIS.Geodatabase.IFeature = enumFeature.Next
        While Not esriFeature Is Nothing
            esriGeometry = esriFeature.ShapeCopy
            If Not esriGeometry Is Nothing Then
                Select Case esriFeature.FeatureType
                    Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                        _annotationFeatureCount += 1

                    Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                        Select Case esriGeometry.GeometryType
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultiPatch
                                _multipatchFeatureCount += 1
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                                _multipointFeatureCount += 1
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                                _pointFeatureCount += 1
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                                _polygonFeatureCount += 1
                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                                _polylineFeatureCount += 1
                        End Select

                End Select
            End If
            esriFeature = enumFeature.Next()
        End While

        ' Same release and forced-collection sequence as in ProcessEditSelectionCount, run on
        ' every map selection change.
        Runtime.InteropServices.Marshal.ReleaseComObject(enumFeature)
        GC.Collect(GC.GetGeneration(enumFeature), GCCollectionMode.Forced)
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Rebuilds the 18 presence, selectable and visible flags for the focus map in one pass.
    ''' Layers(Nothing, True) enumerates layers of every type and descends into group layers.
    ''' Invalid layers and non-feature layers are skipped. A matching layer sets its kind's presence
    ''' flag and, independently, its selectable and visible flags. Example: one hidden, selectable
    ''' polygon layer sets _tocContainsPolygon and _tocContainsSelectablePolygon true but leaves
    ''' _tocContainsVisiblePolygon false.
    ''' </summary>
    Private Sub ProcessTOCLayers()
        _tocContainsAnnotation = False
        _tocContainsMultipatch = False
        _tocContainsMultipoint = False
        _tocContainsPoint = False
        _tocContainsPolygon = False
        _tocContainsPolyline = False

        _tocContainsSelectableAnnotation = False
        _tocContainsSelectableMultipatch = False
        _tocContainsSelectableMultipoint = False
        _tocContainsSelectablePoint = False
        _tocContainsSelectablePolygon = False
        _tocContainsSelectablePolyline = False

        _tocContainsVisibleAnnotation = False
        _tocContainsVisibleMultipatch = False
        _tocContainsVisibleMultipoint = False
        _tocContainsVisiblePoint = False
        _tocContainsVisiblePolygon = False
        _tocContainsVisiblePolyline = False

        ' exit this sub if there are no layers in the toc
        If Not TOCContainsLayers Then
            Exit Sub
        End If

        ' assign the IEnumLayer
        Dim enumLayer As ESRI.ArcGIS.Carto.IEnumLayer = _mxDocument.FocusMap.Layers(Nothing, True)
        enumLayer.Reset()

        Dim featureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim featureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        ' iterate through the toc...
        Dim layer As ESRI.ArcGIS.Carto.ILayer = enumLayer.Next
        While Not layer Is Nothing
            If layer.Valid Then
                ' make sure that we are only testing feature layers (no group layers, etc)
                If TypeOf layer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                    ' found a featurelayer; test the feature class
                    featureLayer = DirectCast(layer, ESRI.ArcGIS.Carto.IFeatureLayer)
                    featureClass = featureLayer.FeatureClass

                    ' annotation & annotation tools
                    Select Case featureClass.FeatureType
                        Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                            _tocContainsAnnotation = True

                            ' test for selectable
                            If featureLayer.Selectable Then
                                _tocContainsSelectableAnnotation = True
                            End If

                            ' test for visibility
                            If layer.Visible Then
                                _tocContainsVisibleAnnotation = True
                            End If

                            ' basic features
                        Case esriFeatureType.esriFTSimple
                            Select Case featureClass.ShapeType
                                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultiPatch
                                    _tocContainsMultipatch = True
                                    If featureLayer.Selectable Then
                                        _tocContainsSelectableMultipatch = True
                                    End If
                                    If layer.Visible Then
                                        _tocContainsVisibleMultipatch = True
                                    End If
                                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                                    _tocContainsMultipoint = True
                                    If featureLayer.Selectable Then
                                        _tocContainsSelectableMultipoint = True
                                    End If
                                    If layer.Visible Then
                                        _tocContainsVisibleMultipoint = True
                                    End If
                                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                                    _tocContainsPoint = True
                                    If featureLayer.Selectable Then
                                        _tocContainsSelectablePoint = True
                                    End If
                                    If layer.Visible Then
                                        _tocContainsVisiblePoint = True
                                    End If
                                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                                    _tocContainsPolygon = True
                                    If featureLayer.Selectable Then
                                        _tocContainsSelectablePolygon = True
                                    End If
                                    If layer.Visible Then
                                        _tocContainsVisiblePolygon = True
                                    End If
                                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                                    _tocContainsPolyline = True
                                    If featureLayer.Selectable Then
                                        _tocContainsSelectablePolyline = True
                                    End If
                                    If layer.Visible Then
                                        _tocContainsVisiblePolyline = True
                                    End If
                            End Select

                    End Select
                End If
            End If

            ' next layer...
            layer = enumLayer.Next
        End While
    End Sub

    ''' <summary>
    ''' Finds which geometry kinds have a feature class currently being edited. It runs only during
    ''' an active edit session on an IWorkspaceEdit2 workspace, and only when the editor's map is
    ''' the focus map; otherwise all six flags stay false. Each valid feature layer whose class
    ''' supports IDatasetEdit and reports IsBeingEdited sets the flag for its kind, with the same
    ''' annotation/simple split as the other processors.
    ''' </summary>
    Private Sub ProcessTOCEditableLayers()
        _tocContainsEditableAnnotation = False
        _tocContainsEditableMultipatch = False
        _tocContainsEditableMultipoint = False
        _tocContainsEditablePoint = False
        _tocContainsEditablePolygon = False
        _tocContainsEditablePolyline = False

        ' exit this sub if editor is nothing
        If _editor Is Nothing OrElse _editor.EditState <> ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
            Exit Sub
        End If

        ' make sure that editor is editing a workspace with the workspace edit2 interface
        If Not TypeOf (_editor.EditWorkspace) Is ESRI.ArcGIS.Geodatabase.IWorkspaceEdit2 Then
            Exit Sub
        End If

        ' if focusmap and editor.map are not the same leave this module as well
        If _mxDocument.FocusMap IsNot _editor.Map Then
            Exit Sub
        End If

        ' assign the ienumlayer
        Dim enumLayer As ESRI.ArcGIS.Carto.IEnumLayer = _editor.Map.Layers(Nothing, True)
        enumLayer.Reset()

        Dim featureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = Nothing
        Dim featureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim datasetEdit As ESRI.ArcGIS.Geodatabase.IDatasetEdit = Nothing

        ' iterate through the toc...
        Dim layer As ESRI.ArcGIS.Carto.ILayer = enumLayer.Next
        While Not layer Is Nothing
            If layer.Valid Then
                ' cad geodatabase layers get cast properly but return nothing
                ' IEditEvents5_OnEditTemplateChanged
                ' loops back into this module in an endless loop
                ' test for icaddrawinglayers and skip them if that is the case.
                If Not TypeOf (layer) Is ESRI.ArcGIS.DataSourcesFile.ICadDrawingLayers Then
                    ' make sure that we are only testing feature layers (no group layers, etc)
                    If TypeOf layer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                        ' found a featurelayer; test the feature class
                        featureLayer = DirectCast(layer, ESRI.ArcGIS.Carto.IFeatureLayer)
                        featureClass = featureLayer.FeatureClass
                        ' TryCast yields Nothing for classes without IDatasetEdit, and those
                        ' layers are then passed over instead of raising an error.
                        datasetEdit = TryCast(featureClass, ESRI.ArcGIS.Geodatabase.IDatasetEdit)

                        If Not datasetEdit Is Nothing Then
                            If datasetEdit.IsBeingEdited Then
                                Select Case featureClass.FeatureType
                                    Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                                        _tocContainsEditableAnnotation = True
                                    Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                                        Select Case featureClass.ShapeType
                                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultiPatch
                                                _tocContainsEditableMultipatch = True
                                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                                                _tocContainsEditableMultipoint = True
                                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                                                _tocContainsEditablePoint = True
                                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                                                _tocContainsEditablePolygon = True
                                            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                                                _tocContainsEditablePolyline = True
                                        End Select
                                End Select
                            End If
                        End If
                    End If
                End If
            End If

            ' Once all six kinds have been found, no later layer can change the result, so the
            ' walk stops early.
            If _tocContainsEditableAnnotation = True And _
               _tocContainsEditableMultipatch = True And _
               _tocContainsEditableMultipoint = True And _
               _tocContainsEditablePoint = True And _
               _tocContainsEditablePolygon = True And _
               _tocContainsEditablePolyline = True Then
                Exit Sub
            End If

            ' next layer...
            layer = enumLayer.Next
        End While

    End Sub

    ''' <summary>
    ''' Looks up the toolbar by its ProgID and adds the About command to it as a new group. An
    ''' exception from the lookup or from the Add is logged through _logging and otherwise ignored.
    ''' If no toolbar is found, nothing is added and nothing is logged.
    ''' </summary>
    Private Sub AddAboutCommand(ByVal toolbarProgId As String, ByVal aboutProgId As String)
        Dim toolbarUID As ESRI.ArcGIS.esriSystem.UID
        toolbarUID = New ESRI.ArcGIS.esriSystem.UID
        toolbarUID.Value = toolbarProgId

        ' find or add the toolbar; for all classes, the parent is the toolbar
        Dim solvofenToolbar As ESRI.ArcGIS.Framework.ICommandBar = Nothing

        ' Try and detect a toolbar by the progid
        Try
            solvofenToolbar = _application.Document.CommandBars.Find(toolbarUID, False, True)
        Catch ex As Exception
            _logging.LogError(ex, Nothing, False)
            solvofenToolbar = Nothing
        End Try

        If (solvofenToolbar IsNot Nothing) Then
            Dim aboutToolUID As ESRI.ArcGIS.esriSystem.UID
            aboutToolUID = New ESRI.ArcGIS.esriSystem.UID
            aboutToolUID.Value = aboutProgId

            Try
                ' add the about button
                With solvofenToolbar
                    ' Add is called without a position, so the About button is appended after the
                    ' toolbar's existing commands, with Group separating it.
                    Dim ciItem As ESRI.ArcGIS.Framework.ICommandItem = .Add(aboutToolUID)
                    ciItem.Group = True
                End With
            Catch ex As Exception
                _logging.LogError(ex, Nothing, False)
            End Try
        End If
    End Sub

    ' verify the vendor licensing is working properly by methodically dissecting
    ' results of the licensing and manually turning off/on the checkout process by
    ' forcing the checkin and then checkout of the product code repeatedly
    Private Sub VerifyLicenseStatus(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Get the result from the license
        Dim solvofenState As ESRI.ArcGIS.esriSystem.esriExtensionState = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESUnavailable

        ' Any exception is swallowed here. Finally then assigns whatever solvofenState held at
        ' that moment: Unavailable if licensing was never initialized, otherwise Disabled or
        ' Enabled.
        Try
            ' Check to see if the license manager has been initialized
            If ((Not _solvofenLicensing Is Nothing) AndAlso _solvofenLicensing.IsInitialized) Then
                ' set this so at any point the result will be false
                solvofenState = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESDisabled

                ' accessing the license status always returns a negative result if _isinitialized flag is false
                ' therefore, no need to explicitly verify that the engine is initialized
                Dim licenseResult As Int32 = -1
                ' Reads the status of each code in list order and stops at the first one that is
                ' not Okay, leaving that status in licenseResult. The list always holds at least
                ' one code, so the initial -1 is always replaced.
                For i As Integer = 0 To _solvofenProductCodes.Count - 1
                    Dim solvofenProductCode = _solvofenProductCodes.Item(i)
                    licenseResult = _solvofenLicensing.LicenseStatus(solvofenProductCode)
                    If Not licenseResult = solvofenSystem.Net.SolvofenLicenseStatus.Okay Then
                        Exit For
                    End If
                Next

                ' On a bad status the timer is stopped for the whole recovery, so no further ticks
                ' arrive while it runs. Every code is then checked in before a fresh checkout is
                ' attempted.
                If Not licenseResult = solvofenSystem.Net.SolvofenLicenseStatus.Okay Then
                    ' stop the license status timer
                    If (Not _timer Is Nothing) Then
                        _timer.Stop()
                    End If

                    ' check in on any export productcodes that may be checked out
                    For i As Integer = 0 To _solvofenProductCodes.Count - 1
                        _solvofenLicensing.CheckInByProduct(_solvofenProductCodes.Item(i))
                    Next

                    ' check out
                    Dim checkOutResult As Int32 = -9999
                    ' start of the checkout attempts
                    Dim startTime As DateTime = Now
                    ' time difference in seconds
                    Dim timeSecondsDifference As Int64 = 0

                    ' Makes five checkout passes over the whole list. A failed pass checks
                    ' everything back in and busy-waits, re-reading the clock, until 30 seconds
                    ' have passed since startTime. Later failed passes find the difference already
                    ' at 30 or more and continue at once. A run of failures therefore takes about
                    ' 30 seconds plus the time of the five passes.
                    For index As Integer = 0 To 4
                        ' attempt to checkout all productcodes
                        For i As Integer = 0 To _solvofenProductCodes.Count - 1
                            ' The inner loop stops at the first code that is not Okay.
                            ' checkOutResult is therefore Okay after the loop only when every code
                            ' in the list was checked out.
                            checkOutResult = _solvofenLicensing.Checkout(_solvofenProductCodes.Item(i))

                            ' exit this for-next loop at any point that result in a negative response
                            If Not checkOutResult = solvofenSystem.Net.SolvofenLicenseCheckOutStatus.Okay Then
                                Exit For
                            End If
                        Next

                        If checkOutResult <> solvofenSystem.Net.SolvofenLicenseCheckOutStatus.Okay Then
                            ' ensure everything was checked in
                            For i As Integer = 0 To _solvofenProductCodes.Count - 1
                                _solvofenLicensing.CheckInByProduct(_solvofenProductCodes.Item(i))
                            Next

                            ' wait until 30 seconds have passed since the first attempt
                            While timeSecondsDifference < 30
                                ' DateDiff with DateInterval.Second counts whole seconds between
                                ' startTime and Now.
                                timeSecondsDifference = DateDiff(DateInterval.Second, startTime, Now)
                            End While
                        End If
                    Next

                    ' check to see if it was possible to check out the productcodes
                    If checkOutResult <> solvofenSystem.Net.SolvofenLicenseCheckOutStatus.Okay Then
                        ' log that there was an error checking out a license
                        Dim errorMessage As String = $"Checkout failed for product {ProductName}.{Environment.NewLine}{checkOutResult}: {solvofenSystem.Net.SolvofenLicenseInformation.CheckOutStatusDescription(checkOutResult)}"
                        ' Logged only after all five passes, and only with the status of the last
                        ' failed checkout.
                        _logging.LogInfo(errorMessage)

                        ' ensure that the extension state is disabled; exit the method
                        For i As Integer = 0 To _solvofenProductCodes.Count - 1
                            _solvofenLicensing.CheckInByProduct(_solvofenProductCodes.Item(i))
                        Next
                        ' Leaving here still runs Finally with solvofenState at
                        ' esriESDisabled. The State setter then calls StateCheck(False), which
                        ' checks everything in again and keeps the timer stopped.
                        Exit Sub
                    End If

                    ' everything checked out; restart the timer if it exists
                    If Not _timer Is Nothing Then
                        ' After a recovered checkout the timer resumes, and solvofenState becomes
                        ' esriESEnabled below. When the state is already esriESEnabled, the State
                        ' setter then does nothing, so no second checkout happens.
                        _timer.Start()
                    End If
                End If

                ' if both conditional statements pass, set the tscstate to "enable"
                solvofenState = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled
            End If
        Catch ex As Exception
            ' this event must exist to handle situations where the event is invoked
            ' but the object has been deallocated
        Finally
            ' set the enable state, which will be either true or false
            State = solvofenState
        End Try
    End Sub

#End Region

#Region "Public Methods"

#Region "Public Properties"

    ''' <summary>
    ''' Exposes the cached editor. While it is Nothing, the editor-based counts and editable flags
    ''' stay at zero or false.
    ''' </summary>
    ReadOnly Property Editor As ESRI.ArcGIS.Editor.IEditor3
        Get
            Return _editor
        End Get
    End Property

    ''' <summary>
    ''' Answers from the counts cached by ProcessEditSelectionCount. For annotation the shapeType
    ''' argument is ignored. For simple features, esriGeometryAny returns the editor's live
    ''' SelectionCount, which includes features the per-type counts skip. Other combinations return
    ''' 0. Example: two selected polylines and one annotation give 2 for esriGeometryPolyline, 1 for
    ''' esriFTAnnotation and 3 for esriGeometryAny.
    ''' </summary>
    Function EditSelectionCount(ByVal shapeType As ESRI.ArcGIS.Geometry.esriGeometryType, _
                                Optional ByVal featureType As ESRI.ArcGIS.Geodatabase.esriFeatureType = esriFeatureType.esriFTSimple) As Int32 Implements ISolvofenExtension.EditSelectionCount
        Select Case featureType
            ' annotation template layer
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                Return _editAnnotationFeatureCount

            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                Select Case shapeType
                    Case esriGeometryType.esriGeometryMultiPatch
                        Return _editMultipatchFeatureCount
                    Case esriGeometryType.esriGeometryMultipoint
                        Return _editMultipointFeatureCount
                    Case esriGeometryType.esriGeometryPoint
                        Return _editPointFeatureCount
                    Case esriGeometryType.esriGeometryPolygon
                        Return _editPolygonFeatureCount
                    Case esriGeometryType.esriGeometryPolyline
                        Return _editPolylineFeatureCount
                    Case esriGeometryType.esriGeometryAny
                        ' total how many were selected
                        Return _editor.SelectionCount
                End Select

        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Cached selection size of the edit template's layer, refreshed on edit selection changes and
    ''' template changes.
    ''' </summary>
    ReadOnly Property EditTemplateLayerSelectionCount As Int32
        Get
            Return _editTemplateSelectionCount
        End Get
    End Property

    ''' <summary>
    ''' True when the cached product code equals 200 or 300.
    ''' </summary>
    ReadOnly Property IsArcEditorOrArcInfo As Boolean
        Get
            Return (_esriProduct = 200 OrElse _
                    _esriProduct = 300)
        End Get
    End Property

    ''' <summary>
    ''' Reports the template flags set by ProcessEditTemplateShapeType. esriGeometryAny has no case
    ''' here, so it returns False even when a template is set. For annotation the shapeType argument
    ''' is ignored.
    ''' </summary>
    Function IsEditTemplateLayer(ByVal shapeType As ESRI.ArcGIS.Geometry.esriGeometryType, _
                                 Optional ByVal featureType As ESRI.ArcGIS.Geodatabase.esriFeatureType = esriFeatureType.esriFTSimple) As Boolean Implements ISolvofenExtension.IsEditTemplateLayer
        Select Case featureType
            ' annotation template layer
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                Return _editTemplateIsAnnotation

            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                Select Case shapeType
                    Case esriGeometryType.esriGeometryMultiPatch
                        Return _editTemplateIsMultipatch
                    Case esriGeometryType.esriGeometryMultipoint
                        Return _editTemplateIsMultipoint
                    Case esriGeometryType.esriGeometryPoint
                        Return _editTemplateIsPoint
                    Case esriGeometryType.esriGeometryPolygon
                        Return _editTemplateIsPolygon
                    Case esriGeometryType.esriGeometryPolyline
                        Return _editTemplateIsPolyline

                End Select

        End Select

        Return False
    End Function

    ''' <summary>
    ''' Reads the application's current document on every call instead of the cached _mxDocument.
    ''' Returns False when there is no application, no ArcMap document or no active view.
    ''' </summary>
    ReadOnly Property IsPageLayout As Boolean
        Get
            ' use the application reference 
            If _application IsNot Nothing Then
                ' obtain a reference to the current mxdocument
                Dim mxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = TryCast(_application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
                If mxDocument IsNot Nothing Then
                    Dim esriActiveView As ESRI.ArcGIS.Carto.IActiveView = mxDocument.ActiveView
                    If esriActiveView IsNot Nothing Then
                        ' is layoutview active?
                        If TypeOf esriActiveView Is IPageLayout Then
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Tests the layer selected in the table of contents against the requested kind. For a feature
    ''' layer the feature class decides: annotation requests match annotation classes whatever
    ''' shapeType says, and simple requests match by ShapeType, with esriGeometryAny matching any
    ''' class. A selected layer that is not a feature layer, such as a group layer, matches only
    ''' esriGeometryAny, under either feature type. With no selected layer, no document, or a
    ''' feature layer without a class, the result is False.
    ''' </summary>
    Function IsSelectedLayer(ByVal shapeType As ESRI.ArcGIS.Geometry.esriGeometryType, _
                                 Optional ByVal featureType As ESRI.ArcGIS.Geodatabase.esriFeatureType = esriFeatureType.esriFTSimple) As Boolean Implements ISolvofenExtension.IsSelectedLayer
        Dim mxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = TryCast(_application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)

        If mxDocument Is Nothing Then
            Return False
        End If

        ' exit this method if the selected layer is nothing
        If mxDocument.SelectedLayer Is Nothing Then
            Return False
        End If

        If TypeOf (mxDocument.SelectedLayer) Is IFeatureLayer Then
            Dim featureLayer As IFeatureLayer = DirectCast(mxDocument.SelectedLayer, IFeatureLayer)
            Dim featureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = featureLayer.FeatureClass
            If (featureClass Is Nothing) Then
                Return False
            End If

            Select Case featureType
                Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                    If featureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                        Return True
                    End If
                Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                    Select Case shapeType
                        Case esriGeometryType.esriGeometryMultiPatch
                            If featureClass.ShapeType = esriGeometryType.esriGeometryMultiPatch Then
                                Return True
                            End If
                        Case esriGeometryType.esriGeometryMultipoint
                            If featureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                Return True
                            End If
                        Case esriGeometryType.esriGeometryPoint
                            If featureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                                Return True
                            End If
                        Case esriGeometryType.esriGeometryPolygon
                            If featureClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                Return True
                            End If
                        Case esriGeometryType.esriGeometryPolyline
                            If featureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                Return True
                            End If
                        Case esriGeometryType.esriGeometryAny
                            Return True
                    End Select
            End Select
        Else
            If shapeType = esriGeometryType.esriGeometryAny Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' The same logger this class uses for checkout failures and command errors, created in the
    ''' constructor for the product code.
    ''' </summary>
    ReadOnly Property Logging As solvofenSystemNet.SolvofenLogging
        Get
            Return _logging
        End Get
    End Property

    ''' <summary>
    ''' Returns the per-type counts cached by ProcessMapSelectionCount. esriGeometryAny instead asks
    ''' the current focus map for its live SelectionCount, which includes selected features the
    ''' cached counts skip. For annotation the shapeType argument is ignored, and unmatched
    ''' combinations return 0.
    ''' </summary>
    Function SelectionCount(ByVal shapeType As ESRI.ArcGIS.Geometry.esriGeometryType, _
                            Optional ByVal featureType As ESRI.ArcGIS.Geodatabase.esriFeatureType = esriFeatureType.esriFTSimple) As Int32 Implements ISolvofenExtension.SelectionCount
        Select Case featureType
            ' capture all annotation selections
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                Return _annotationFeatureCount

            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                Select Case shapeType
                    Case esriGeometryType.esriGeometryMultiPatch
                        Return _multipatchFeatureCount
                    Case esriGeometryType.esriGeometryMultipoint
                        Return _multipointFeatureCount
                    Case esriGeometryType.esriGeometryPoint
                        Return _pointFeatureCount
                    Case esriGeometryType.esriGeometryPolygon
                        Return _polygonFeatureCount
                    Case esriGeometryType.esriGeometryPolyline
                        Return _polylineFeatureCount
                    Case esriGeometryType.esriGeometryAny
                        ' total how many were selected
                        Dim mxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = DirectCast(_application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
                        Dim focusMap As ESRI.ArcGIS.Carto.IMap = mxDocument.FocusMap
                        Return focusMap.SelectionCount
                End Select

        End Select

        Return 0
    End Function

    ''' <summary>
    ''' Answers from the flags set by ProcessTOCEditableLayers, so every kind reads False outside an
    ''' edit session on the focus map. esriGeometryAny ORs all six flags, annotation included, even
    ''' though the default featureType is simple.
    ''' </summary>
    Function TOCContainsEditableLayer(ByVal shapeType As ESRI.ArcGIS.Geometry.esriGeometryType, _
                                      Optional ByVal featureType As ESRI.ArcGIS.Geodatabase.esriFeatureType = esriFeatureType.esriFTSimple) As Boolean Implements ISolvofenExtension.TOCContainsEditableLayer
        ' see if an editable layer exists
        Select Case featureType
            ' capture all annotation layers
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                Return _tocContainsEditableAnnotation

            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                Select Case shapeType
                    Case esriGeometryType.esriGeometryMultiPatch
                        Return _tocContainsEditableMultipatch
                    Case esriGeometryType.esriGeometryMultipoint
                        Return _tocContainsEditableMultipoint
                    Case esriGeometryType.esriGeometryPoint
                        Return _tocContainsEditablePoint
                    Case esriGeometryType.esriGeometryPolygon
                        Return _tocContainsEditablePolygon
                    Case esriGeometryType.esriGeometryPolyline
                        Return _tocContainsEditablePolyline
                    Case esriGeometryType.esriGeometryAny
                        ' evaluate all layer types
                        Return _tocContainsEditableAnnotation Or _tocContainsEditableMultipatch Or _tocContainsEditableMultipoint Or _
                               _tocContainsEditablePoint Or _tocContainsEditablePolygon Or _tocContainsEditablePolyline

                End Select

        End Select

        ' default return value
        Return False
    End Function

    ''' <summary>
    ''' Reads the presence flags set by ProcessTOCLayers. For esriGeometryAny the result includes
    ''' annotation layers: a map whose only layer is an annotation layer returns True for
    ''' TOCContainsLayer(esriGeometryAny).
    ''' </summary>
    Function TOCContainsLayer(ByVal shapeType As ESRI.ArcGIS.Geometry.esriGeometryType, _
                              Optional ByVal featureType As ESRI.ArcGIS.Geodatabase.esriFeatureType = esriFeatureType.esriFTSimple) As Boolean Implements ISolvofenExtension.TOCContainsLayer
        Select Case featureType
            ' capture all annotation layers
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                Return _tocContainsAnnotation

            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                Select Case shapeType
                    Case esriGeometryType.esriGeometryMultiPatch
                        Return _tocContainsMultipatch
                    Case esriGeometryType.esriGeometryMultipoint
                        Return _tocContainsMultipoint
                    Case esriGeometryType.esriGeometryPoint
                        Return _tocContainsPoint
                    Case esriGeometryType.esriGeometryPolygon
                        Return _tocContainsPolygon
                    Case esriGeometryType.esriGeometryPolyline
                        Return _tocContainsPolyline
                    Case esriGeometryType.esriGeometryAny
                        ' evaluate all layer types
                        Return _tocContainsAnnotation Or _tocContainsMultipatch Or _tocContainsMultipoint Or _
                               _tocContainsPoint Or _tocContainsPolygon Or _tocContainsPolyline

                End Select

        End Select

        ' default return value
        Return False
    End Function

    ''' <summary>
    ''' Same lookup over the selectable flags. A kind counts only if at least one of its layers has
    ''' Selectable set.
    ''' </summary>
    Function TOCContainsSelectableLayer(ByVal shapeType As ESRI.ArcGIS.Geometry.esriGeometryType, _
                                        Optional ByVal featureType As ESRI.ArcGIS.Geodatabase.esriFeatureType = esriFeatureType.esriFTSimple) As Boolean Implements ISolvofenExtension.TOCContainsSelectableLayer
        ' see if a selectable layer exists
        Select Case featureType
            ' capture all annotation layers
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                Return _tocContainsSelectableAnnotation

            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                Select Case shapeType
                    Case esriGeometryType.esriGeometryMultiPatch
                        Return _tocContainsSelectableMultipatch
                    Case esriGeometryType.esriGeometryMultipoint
                        Return _tocContainsSelectableMultipoint
                    Case esriGeometryType.esriGeometryPoint
                        Return _tocContainsSelectablePoint
                    Case esriGeometryType.esriGeometryPolygon
                        Return _tocContainsSelectablePolygon
                    Case esriGeometryType.esriGeometryPolyline
                        Return _tocContainsSelectablePolyline
                    Case esriGeometryType.esriGeometryAny
                        ' evaluate all layer types
                        Return _tocContainsSelectableAnnotation Or _tocContainsSelectableMultipatch Or _tocContainsSelectableMultipoint Or _
                               _tocContainsSelectablePoint Or _tocContainsSelectablePolygon Or _tocContainsSelectablePolyline

                End Select

        End Select

        ' default return value
        Return False
    End Function

    ''' <summary>
    ''' Same lookup over the visible flags, which test each layer's own Visible property.
    ''' </summary>
    Function TOCContainsVisibleLayer(ByVal shapeType As ESRI.ArcGIS.Geometry.esriGeometryType, _
                                     Optional ByVal featureType As ESRI.ArcGIS.Geodatabase.esriFeatureType = esriFeatureType.esriFTSimple) As Boolean Implements ISolvofenExtension.TOCContainsVisibleLayer
        Select Case featureType
            ' capture all annotation layers
            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                Return _tocContainsVisibleAnnotation

            Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                Select Case shapeType
                    Case esriGeometryType.esriGeometryMultiPatch
                        Return _tocContainsVisibleMultipatch
                    Case esriGeometryType.esriGeometryMultipoint
                        Return _tocContainsVisibleMultipoint
                    Case esriGeometryType.esriGeometryPoint
                        Return _tocContainsVisiblePoint
                    Case esriGeometryType.esriGeometryPolygon
                        Return _tocContainsVisiblePolygon
                    Case esriGeometryType.esriGeometryPolyline
                        Return _tocContainsVisiblePolyline
                    Case esriGeometryType.esriGeometryAny
                        ' evaluate all layer types
                        Return _tocContainsVisibleAnnotation Or _tocContainsVisibleMultipatch Or _tocContainsVisibleMultipoint Or _
                               _tocContainsVisiblePoint Or _tocContainsVisiblePolygon Or _tocContainsVisiblePolyline

                End Select
        End Select
        ' default return value
        Return False
    End Function

    ''' <summary>
    ''' Checked before any focus-map walk. It is False when no document has been assigned yet, when
    ''' there is no focus map, or when the focus map has zero layers.
    ''' </summary>
    ReadOnly Property TOCContainsLayers As Boolean
        Get
            ' make sure that there are layers in the focusmap
            Return _mxDocument IsNot Nothing AndAlso Not _mxDocument.FocusMap Is Nothing AndAlso (_mxDocument.FocusMap.LayerCount > 0)
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Makes the standard select tool current when the command bars can be reached. If the document
    ''' or its command bars are missing, the current tool is set to Nothing instead; with no
    ''' application nothing changes.
    ''' </summary>
    Sub SetSelectTool() Implements ISolvofenExtension.SetSelectTool
        Dim pDocument As ESRI.ArcGIS.Framework.IDocument
        Dim pCommandBars As ESRI.ArcGIS.Framework.ICommandBars
        Dim pCommandItem As ESRI.ArcGIS.Framework.ICommandItem

        If _application IsNot Nothing Then
            pDocument = _application.Document
            If pDocument IsNot Nothing Then
                pCommandBars = pDocument.CommandBars
                If pCommandBars IsNot Nothing Then
                    Dim SelectToolUID As ESRI.ArcGIS.esriSystem.UID
                    SelectToolUID = New ESRI.ArcGIS.esriSystem.UIDClass()
                    SelectToolUID.Value = "esriArcMapUI.SelectTool"

                    ' Whatever Find returns is assigned, so a select tool that cannot be found
                    ' results in CurrentTool being set to Nothing.
                    pCommandItem = pCommandBars.Find(SelectToolUID, False, False)
                    _application.CurrentTool = pCommandItem
                    Exit Sub
                End If
            End If
            _application.CurrentTool = Nothing
        End If
    End Sub

#End Region

#End Region

End Class
