Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports SOLVOFEN.AO.Framework
Imports SOLVOFEN.solvofenSystem

Namespace AOHost

    ''' <summary>An extension of the framework as a product derives it.</summary>
    Public Class TrackingExtension
        Inherits SolvofenBaseExtension

        ''' <summary>
        ''' TrackingExtension adds nothing but the product code, so every behaviour tested below
        ''' belongs to SolvofenBaseExtension.
        ''' </summary>
        Public Sub New()
            MyBase.New(SolvofenProductCode.EditingTools)
        End Sub
    End Class

    ''' <summary>
    ''' Job A2: the extension keeps TOC flags and selection counts from the host's map and editor and
    ''' relays the host's events. Counting the selection ends with Marshal.ReleaseComObject on the
    ''' stand-in's enumeration, which throws under Mono: those paths are followed up to there.
    ''' </summary>
    Public Class HostExtensionTests
        Inherits HostScene

        ''' <summary>
        ''' xUnit builds a new instance of the test class for each Fact, so every test starts with a
        ''' fresh extension and an empty event list.
        ''' </summary>
        Private ReadOnly _extension As New TrackingExtension
        ''' <summary>
        ''' Records event names in the order they arrive, so tests can assert exact sequences as
        ''' well as absence.
        ''' </summary>
        Private ReadOnly _events As New List(Of String)

        Public Sub New()
            ' Each handler only records a name, adding the save flag or the draw phase where the
            ' event passes one. The tests therefore see which host events the extension relayed,
            ' and in what order.
            AddHandler _extension.ContentsChanged, Sub() _events.Add("ContentsChanged")
            AddHandler _extension.FocusMapChanged, Sub() _events.Add("FocusMapChanged")
            AddHandler _extension.ItemAddedDeleted, Sub(item) _events.Add("ItemAddedDeleted")
            AddHandler _extension.NewOpenDocument, Sub() _events.Add("NewOpenDocument")
            AddHandler _extension.StartEditing, Sub() _events.Add("StartEditing")
            AddHandler _extension.StopEditing, Sub(save) _events.Add("StopEditing " & save)
            AddHandler _extension.SaveEdits, Sub() _events.Add("SaveEdits")
            AddHandler _extension.AfterDraw, Sub(display, phase) _events.Add("AfterDraw " & phase.ToString)
            AddHandler _extension.VersionChanged, Sub(oldVersion, newVersion) _events.Add("VersionChanged")
            AddHandler _extension.BeforeCloseDocument, Sub(ByRef dontClose As Boolean) _events.Add("BeforeCloseDocument")
            AddHandler _extension.EditTemplateChanged, Sub(template) _events.Add("EditTemplateChanged")
        End Sub

        <Fact>
        Public Sub ExtensionTracksTheTocFlagsPerShape()
            ' Once added, the flags already reflect the scene's point, line, polygon and
            ' annotation layers. No multipoint layer exists, so that query is false.
            Me.Application.AddExtension(_extension)

            Assert.True(_extension.TOCContainsLayer(esriGeometryType.esriGeometryPoint))
            ' Annotation is not asked for by shape but by esriGeometryAny together with the
            ' annotation feature type.
            Assert.True(_extension.TOCContainsLayer(esriGeometryType.esriGeometryAny, esriFeatureType.esriFTAnnotation))
            Assert.False(_extension.TOCContainsLayer(esriGeometryType.esriGeometryMultipoint))
            Assert.True(_extension.TOCContainsVisibleLayer(esriGeometryType.esriGeometryPolygon))

            Me.Parcels.Visible = False
            Me.Lines.Selectable = False
            ' The changed visibility and selectability are asserted only after the map raises
            ' ContentsChanged. That event is also the first entry in the recorded list.
            Me.Map.FireContentsChanged()
            Assert.False(_extension.TOCContainsVisibleLayer(esriGeometryType.esriGeometryPolygon))
            Assert.False(_extension.TOCContainsSelectableLayer(esriGeometryType.esriGeometryPolyline))
            Assert.True(_extension.TOCContainsSelectableLayer(esriGeometryType.esriGeometryPolygon))

            ' Editable flags stay false until the editor starts on the scene's workspace, and they
            ' turn false again after StopEditing.
            Assert.False(_extension.TOCContainsEditableLayer(esriGeometryType.esriGeometryAny))
            Me.Editor.StartEditing(DirectCast(Me.Workspace, IWorkspace))
            Assert.True(_extension.TOCContainsEditableLayer(esriGeometryType.esriGeometryPolygon))
            Assert.True(_extension.TOCContainsEditableLayer(esriGeometryType.esriGeometryAny, esriFeatureType.esriFTAnnotation))
            Me.Editor.SaveEdits()
            Me.Editor.StopEditing(False)
            Assert.False(_extension.TOCContainsEditableLayer(esriGeometryType.esriGeometryPolygon))
            ' Saving and stopping are relayed as separate events, and StopEditing carries its
            ' False save argument.
            Assert.Equal({"ContentsChanged", "StartEditing", "SaveEdits", "StopEditing False"}, _events)
        End Sub

        <Fact>
        Public Sub ExtensionCountsTheMapSelectionByShapeBeforeTheReleaseStops()
            Me.Application.AddExtension(_extension)
            Me.SelectFeature(Me.Parcels, 1)
            Me.SelectFeature(Me.Anno, 1)
            Me.SelectFeature(Me.Points, 1)

            ' The counts below are asserted after the exception, so they are set before the
            ' selection handler fails.
            Assert.Throws(Of ArgumentException)(Sub() Me.Map.FireSelectionChanged())

            Assert.Equal(1, _extension.SelectionCount(esriGeometryType.esriGeometryPolygon))
            Assert.Equal(1, _extension.SelectionCount(esriGeometryType.esriGeometryAny, esriFeatureType.esriFTAnnotation))
            Assert.Equal(1, _extension.SelectionCount(esriGeometryType.esriGeometryPoint))
            ' Asking for any shape counts all three selected features: the polygon, the annotation
            ' and the point.
            Assert.Equal(3, _extension.SelectionCount(esriGeometryType.esriGeometryAny))
        End Sub

        <Fact>
        Public Sub ExtensionCountsTheEditSelectionAndFollowsTheEditTemplate()
            ' Here the edit session begins before the extension is added, unlike the map-selection
            ' test above.
            Me.Editor.StartEditing(DirectCast(Me.Workspace, IWorkspace))
            Me.Application.AddExtension(_extension)
            Me.SelectFeature(Me.Lines, 1)

            ' the editor hears the map's selection first; its handler in the extension ends at the release
            Assert.Throws(Of ArgumentException)(Sub() Me.Map.FireSelectionChanged())
            ' Only the line feature is selected, so the polyline count is 1 and the polygon count
            ' is 0.
            Assert.Equal(1, _extension.EditSelectionCount(esriGeometryType.esriGeometryPolyline))
            Assert.Equal(0, _extension.EditSelectionCount(esriGeometryType.esriGeometryPolygon))

            ' Setting the template raises EditTemplateChanged. The template's layer is Lines, so
            ' only polyline matches, and its one selected feature is counted.
            Me.Editor.CurrentTemplate = New EditTemplate("Roads", Me.Lines)
            Assert.True(_extension.IsEditTemplateLayer(esriGeometryType.esriGeometryPolyline))
            Assert.False(_extension.IsEditTemplateLayer(esriGeometryType.esriGeometryPolygon))
            Assert.Equal(1, _extension.EditTemplateLayerSelectionCount)
            Assert.Contains("EditTemplateChanged", _events)
        End Sub

        <Fact>
        Public Sub ExtensionRaisesFocusMapChangedOnlyForAnotherMap()
            Me.Application.AddExtension(_extension)
            Dim map As MapClass = Me.Map
            ' Setting the map that is already in focus records no event.
            Me.Document.ActiveView = map
            Assert.Empty(_events)

            Dim other As New MapClass With {.Name = "Inset"}
            ' A different map with no layers raises FocusMapChanged once and leaves the TOC
            ' without layers.
            Me.Document.ActiveView = other
            Assert.Equal({"FocusMapChanged"}, _events)
            Assert.False(_extension.TOCContainsLayers)

            ' Switching to the page layout shows up in IsPageLayout without a new event. Pointing
            ' the layout's focus map back at the scene's map raises the second FocusMapChanged,
            ' and the layers are back.
            Me.Document.ActiveView = DirectCast(Me.Document.PageLayout, IActiveView)
            Assert.True(_extension.IsPageLayout)
            DirectCast(Me.Document.PageLayout, PageLayoutClass).FocusMap = map
            Assert.Equal({"FocusMapChanged", "FocusMapChanged"}, _events)
            Assert.True(_extension.TOCContainsLayers)
        End Sub

        <Fact>
        Public Sub ExtensionRelaysTheDocumentAndMapEvents()
            Me.Application.AddExtension(_extension)
            Dim map As MapClass = Me.Map
            ' Adding a layer is relayed as ItemAddedDeleted. The list asserted at the end fixes
            ' the order of all five relayed events.
            map.AddLayer(New FeatureLayerClass With {.FeatureClass = Me.Workspace.OpenFeatureClass("Cogo")})
            map.FireAfterDraw(esriViewDrawPhase.esriViewGraphics)
            map.FireVersionChanged(Nothing, Nothing)
            Me.Document.CloseDocument()
            Me.Document.NewDocument()

            Assert.Equal({"ItemAddedDeleted", "AfterDraw esriViewGraphics", "VersionChanged", "BeforeCloseDocument", "NewOpenDocument"}, _events)
            ' After NewDocument, the new focus map holds no layers.
            Assert.False(_extension.TOCContainsLayers)
        End Sub

        <Fact>
        Public Sub ExtensionChecksTheSelectedLayerAndSetsTheSelectTool()
            Me.Application.AddExtension(_extension)
            ' The polygon layer is the document's selected layer, so only the polygon query holds.
            Me.Document.SelectedLayer = Me.Parcels
            Assert.True(_extension.IsSelectedLayer(esriGeometryType.esriGeometryPolygon))
            Assert.False(_extension.IsSelectedLayer(esriGeometryType.esriGeometryPoint))

            Dim selectTool As New CountingCommand
            ' SetSelectTool is expected to find the tool by this command id. The assertions check
            ' that it becomes the current tool and that OnCreate received the application as its
            ' hook.
            DirectCast(Me.Document.CommandBars, ESRI.ArcGIS.Framework.CommandBarsClass).RegisterCommand("esriArcMapUI.SelectTool", selectTool)
            _extension.SetSelectTool()
            Assert.Same(selectTool, Me.Application.CurrentTool.Command)
            Assert.Same(Me.Application, selectTool.Hook)
        End Sub

    End Class

End Namespace
