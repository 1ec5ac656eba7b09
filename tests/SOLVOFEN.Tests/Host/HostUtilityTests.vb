Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports SOLVOFEN.AO.Framework

Namespace AOHost

    ''' <summary>
    ''' Jobs A14 (SolvofenUtility), A16 (SolvofenProgressDialog), A17 (SolvofenAddGraphicElementsOperation)
    ''' and A18 (list and tree wrappers) with the stand-in playing ArcMap.
    ''' </summary>
    Public Class HostUtilityTests
        Inherits HostScene

        ''' <summary>
        ''' The cast is needed because RegisterCommand is called on the concrete class. A command
        ''' registered under a program ID is the one the code under test later finds by that ID.
        ''' </summary>
        Private ReadOnly Property CommandBars As CommandBarsClass
            Get
                Return DirectCast(Me.Document.CommandBars, CommandBarsClass)
            End Get
        End Property

#Region "A5 SolvofenGeometry"

        <Fact>
        Public Sub GeometryScalesTheToleranceWithTheScaleControlAndReadsTheClassDefinitionAndDomain()
            ' With no application the tolerance comes back as -1 rather than raising an error.
            Assert.Equal(-1.0, SolvofenGeometry.AdjustSearchTolerance(Nothing))
            Me.Document.SearchTolerance = 4
            Me.Map.MapScale = 2000
            ' The tolerance is 4, the map scale 2000 and the display ratio 500. While the scale
            ' control is enabled the result is 4 × 500 ÷ 2000 = 1. With the control missing or
            ' disabled the unscaled 4 is returned.
            DirectCast(Me.Application.Display.DisplayTransformation, DisplayTransformationClass).ScaleRatio = 500
            ' No scale control on any toolbar: the tolerance is not scaled.
            Assert.Equal(4.0, SolvofenGeometry.AdjustSearchTolerance(Me.Application))
            Dim scaleControl As New CountingCommand
            ' Registering a command under the scale control's program ID is what lets the lookup
            ' find it. Its IsEnabled flag then decides whether scaling applies.
            CommandBars.RegisterCommand("esriArcMapUI.ScaleControl", scaleControl)
            Assert.Equal(1.0, SolvofenGeometry.AdjustSearchTolerance(Me.Application))
            scaleControl.IsEnabled = False
            Assert.Equal(4.0, SolvofenGeometry.AdjustSearchTolerance(Me.Application))

            ' The definition comes back only with Z.
            Me.Execute("CREATE TABLE Terrain (OBJECTID INTEGER PRIMARY KEY, Shape POLYGON Z)")
            ' Parcels has no Z, so no definition is returned. Terrain is declared POLYGON Z, and
            ' its definition reports HasZ.
            Assert.Null(SolvofenGeometry.CheckZGeometryDef(Me.Parcels.FeatureClass))
            Assert.True(SolvofenGeometry.CheckZGeometryDef(Me.Open().OpenFeatureClass("Terrain")).HasZ)

            Dim domain As New ProjectedCoordinateSystemClass("NAD_1983_UTM_Zone_15N", New LinearUnitClass("Meter"))
            ' The domain spans 0 to 1000 on both axes. The first sketch touches the 1000 edge and
            ' still counts as inside. The second starts at x = -1 and falls outside.
            domain.SetDomain(0, 1000, 0, 1000)
            DirectCast(Me.Parcels.FeatureClass, FeatureClass).SpatialReference = domain
            Dim sketch As IEnvelope2 = New EnvelopeClass
            sketch.PutCoords(10, 10, 1000, 500)
            Assert.True(SolvofenGeometry.IsSketchWithinSpatialRef(sketch, Me.Parcels.FeatureClass))
            sketch.PutCoords(-1, 10, 500, 500)
            Assert.False(SolvofenGeometry.IsSketchWithinSpatialRef(sketch, Me.Parcels.FeatureClass))
        End Sub

#End Region

#Region "A14 SolvofenUtility"

        <Fact>
        Public Sub UtilityScalesTheSearchToleranceWhileTheScaleControlIsEnabled()
            Dim utility As New SolvofenUtility(Me.Application)
            Me.Document.SearchTolerance = 3
            Me.Map.MapScale = 2000
            ' While the control is enabled the result is 3 × 1000 ÷ 2000 = 1.5. Otherwise the
            ' document's 3 is returned as is.
            DirectCast(Me.Application.Display.DisplayTransformation, DisplayTransformationClass).ScaleRatio = 1000
            Assert.Equal(3.0, utility.GetSearchTolerance())

            Dim scaleControl As New CountingCommand
            CommandBars.RegisterCommand("esriArcMapUI.ScaleControl", scaleControl)
            Assert.Equal(1.5, utility.GetSearchTolerance())
            scaleControl.IsEnabled = False
            Assert.Equal(3.0, utility.GetSearchTolerance())
        End Sub

        <Fact>
        Public Sub UtilitySavesEditsOnlyThroughAnEnabledSaveCommand()
            Dim utility As New SolvofenUtility(Me.Application)
            ' No save command is registered, so nothing can be clicked and the call reports False.
            Assert.False(utility.SaveEditsInArcMap())

            Dim saveEdits As New CountingCommand With {.IsEnabled = False}
            CommandBars.RegisterCommand("esriEditor.SaveEditsCommand.1", saveEdits)
            Assert.False(utility.SaveEditsInArcMap())
            saveEdits.IsEnabled = True
            Assert.True(utility.SaveEditsInArcMap())
            ' Exactly one click shows the save went through the registered command.
            Assert.Equal(1, saveEdits.Clicks)
        End Sub

        <Fact>
        Public Sub UtilityZoomsToGrownFeatureExtentsAndFlashesOnTheMap()
            Dim utility As New SolvofenUtility(Me.Application)
            Dim parcel As IFeature = Me.Parcels.Search(Nothing, False).NextFeature
            utility.ZoomToFeature(Me.Map, parcel)
            ' The asserted bounds are wider than the parcel's own envelope, because the zoom
            ' expands the envelope before setting the map extent.
            Assert.Equal(-7.5, Me.Map.Extent.XMin, 6)
            Assert.Equal(17.5, Me.Map.Extent.XMax, 6)

            Dim features As ESRI.ArcGIS.esriSystem.ISet = New ESRI.ArcGIS.esriSystem.SetClass
            features.Add(parcel)
            features.Add(Me.Lines.Search(Nothing, False).NextFeature)
            ' The set mixes a polygon and a polyline. The zoom covers both together, hence the
            ' wider -10 to 110 range.
            utility.ZoomToFeatures(Me.Map, features)
            Assert.Equal(-10, Me.Map.Extent.XMin, 6)
            Assert.Equal(110, Me.Map.Extent.XMax, 6)

            utility.FlashFeature(parcel)
            Dim display As ScreenDisplayClass = DirectCast(Me.Map.ScreenDisplay, ScreenDisplayClass)
            ' Flashing a polygon feature records a single drawing of kind "Polygon" on the screen
            ' display.
            Assert.Equal("Polygon", display.Drawings.Single.Kind)
            utility.FlashGeometry(Pt(3, 4))
            ' The refreshed area around the point (3, 4) runs from -2 to 8 in x, which is five
            ' units on either side of the point.
            Assert.Equal({-2.0, 8.0}, {display.InvalidatedAreas.Last.XMin, display.InvalidatedAreas.Last.XMax})
        End Sub

        ''' <summary>
        ''' The locate functions search the layers, then release the feature cursor with
        ''' Marshal.ReleaseComObject, which throws under Mono for a stand-in object: the path ends there.
        ''' </summary>
        <Fact>
        Public Sub UtilityLocateStopsAtReleasingTheStandInCursor()
            Dim utility As New SolvofenUtility(Me.Application)
            ' The expected ArgumentException is raised by the cursor release, so reaching it shows
            ' that the layer search itself completed.
            Assert.Throws(Of ArgumentException)(Function() utility.LocateAnnotationFeature(Pt(50, 0)))
        End Sub

#End Region

#Region "A16 SolvofenProgressDialog"

        <Fact>
        Public Sub ProgressDialogShowsStepsAndCancels()
            Dim progress As New SolvofenProgressDialog
            ' The call asks for ten steps starting at step 1 and is owned by the main window
            ' handle. The form is then located by its title among the open forms.
            progress.ShowDialog("Loading parcels", Me.Application.hWnd, 10, "Parcel 1", 1, esriProgressAnimationTypes.esriProgressGlobe)
            progress.StepMessage = "Parcel 2"
            progress.ProgressDescription = "Reading"

            Dim window As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Loading parcels")
            Assert.True(window.Visible)
            Assert.Contains(window.Controls.Cast(Of Control), Function(c) c.Text = "Parcel 2")
            Assert.Contains(window.Controls.Cast(Of Control), Function(c) c.Text = "Reading")
            Assert.True(progress.ContinueProcessing)
            ' Cancel flips ContinueProcessing to False, the flag a processing loop polls to decide
            ' whether to stop.
            progress.Cancel()
            Assert.False(progress.ContinueProcessing)

            ' HideDialog hides the window, then releases the stand-in objects with Marshal.ReleaseComObject,
            ' which throws under Mono: the path ends there.
            Assert.Throws(Of ArgumentException)(Sub() progress.HideDialog())
            ' The window is hidden before the release throws, so both visibility checks hold
            ' despite the exception.
            Assert.False(progress.IsVisible)
            Assert.False(window.Visible)
            ' The form is disposed here so the hidden window does not stay among OpenForms for
            ' later tests.
            window.Dispose()
        End Sub

#End Region

#Region "A17 SolvofenAddGraphicElementsOperation"

        <Fact>
        Public Sub GraphicElementsOperationAddsRemovesAndAddsAgain()
            Dim elements As New ElementCollectionClass
            elements.Add(New LineElementClass With {.Geometry = PolylineOf(0, 0, 10, 20)})

            Dim operation As New SolvofenAddGraphicElementsOperation(Me.Map, elements, "Add Lines")
            ' Do, Undo and Redo add, remove and re-add the same collection, so the map holds
            ' exactly one element after Do and after Redo.
            operation.Do()
            Assert.Single(Me.Map.Elements)
            operation.Undo()
            Assert.Empty(Me.Map.Elements)
            operation.Redo()
            Assert.Single(Me.Map.Elements)

            Assert.Equal("Add Lines", operation.MenuString)
            ' each refresh covers the elements' bounds grown by a tenth
            Dim refreshed As IEnvelope = DirectCast(Me.Map.ScreenDisplay, ScreenDisplayClass).InvalidatedAreas.Last
            ' The line spans 0 to 10 in x and 0 to 20 in y. A tenth of each size is split between
            ' the two sides, so XMin = 0 − 0.5 and YMax = 20 + 1.
            Assert.Equal(-0.5, refreshed.XMin, 6)
            Assert.Equal(21, refreshed.YMax, 6)
        End Sub

#End Region

#Region "A18 wrappers"

        <Fact>
        Public Sub WrappersShowNamesOrTheirPrompts()
            Assert.Equal("Parcels", New SolvofenLayerObject(Me.Parcels).ToString)
            ' A wrapper around Nothing shows a prompt instead of a name, which gives list controls
            ' an empty choice.
            Assert.Equal("<Select Layer>", New SolvofenLayerObject(Nothing).ToString)
            Assert.Equal("Lines", New SolvofenLayerTreeNode(Me.Lines).Text)
            Assert.Equal("Layers", New SolvofenMapListItem(Me.Map).ToString)
            Assert.Equal("Points", New SolvofenDatasetObject(DirectCast(Me.Points.FeatureClass, IDataset)).ToString)

            ' This adds a second line with NULL in field 1, so the cursor's second feature
            ' exercises the null text.
            Me.Execute("INSERT INTO Lines VALUES (2, NULL, 0, '0 5, 10 5')")
            Dim cursor As IFeatureCursor = Me.Lines.Search(Nothing, False)
            ' With a field index, the node shows that field's value: "L1" for the seeded line and
            ' "<Null>" for the inserted row. Without an index it shows the object ID, 2.
            Assert.Equal("L1", New SolvofenFeatureTreeNode(cursor.NextFeature, 1).Text)
            Dim unnamed As IFeature = cursor.NextFeature
            Assert.Equal("<Null>", New SolvofenFeatureTreeNode(unnamed, 1).Text)
            Assert.Equal("2", New SolvofenFeatureTreeNode(unnamed).Text)

            Dim comparer As New SolvofenListViewItemComparer(1)
            ' Column 1 compares the second sub-items, "a" against "b", so the first item sorts
            ' lower whatever the first column holds.
            Assert.True(comparer.Compare(New ListViewItem({"x", "a"}), New ListViewItem({"y", "b"})) < 0)
        End Sub

#End Region

    End Class

End Namespace
