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
        Implements IDisposable

        Private ReadOnly _scene As New HostScene

        Public Sub Dispose() Implements IDisposable.Dispose
            _scene.Dispose()
        End Sub

        Private ReadOnly Property CommandBars As CommandBarsClass
            Get
                Return DirectCast(_scene.Document.CommandBars, CommandBarsClass)
            End Get
        End Property

#Region "A14 SolvofenUtility"

        <Fact>
        Public Sub UtilityScalesTheSearchToleranceWhileTheScaleControlIsEnabled()
            Dim utility As New SolvofenUtility(_scene.Application)
            _scene.Document.SearchTolerance = 3
            _scene.Map.MapScale = 2000
            DirectCast(_scene.Application.Display.DisplayTransformation, DisplayTransformationClass).ScaleRatio = 1000
            Assert.Equal(3.0, utility.GetSearchTolerance())

            Dim scaleControl As New CountingCommand
            CommandBars.RegisterCommand("esriArcMapUI.ScaleControl", scaleControl)
            Assert.Equal(1.5, utility.GetSearchTolerance())
            scaleControl.IsEnabled = False
            Assert.Equal(3.0, utility.GetSearchTolerance())
        End Sub

        <Fact>
        Public Sub UtilitySavesEditsOnlyThroughAnEnabledSaveCommand()
            Dim utility As New SolvofenUtility(_scene.Application)
            Assert.False(utility.SaveEditsInArcMap())

            Dim saveEdits As New CountingCommand With {.IsEnabled = False}
            CommandBars.RegisterCommand("esriEditor.SaveEditsCommand.1", saveEdits)
            Assert.False(utility.SaveEditsInArcMap())
            saveEdits.IsEnabled = True
            Assert.True(utility.SaveEditsInArcMap())
            Assert.Equal(1, saveEdits.Clicks)
        End Sub

        <Fact>
        Public Sub UtilityZoomsToGrownFeatureExtentsAndFlashesOnTheMap()
            Dim utility As New SolvofenUtility(_scene.Application)
            Dim parcel As IFeature = _scene.Parcels.Search(Nothing, False).NextFeature
            utility.ZoomToFeature(_scene.Map, parcel)
            Assert.Equal(-7.5, _scene.Map.Extent.XMin, 6)
            Assert.Equal(17.5, _scene.Map.Extent.XMax, 6)

            Dim features As ESRI.ArcGIS.esriSystem.ISet = New ESRI.ArcGIS.esriSystem.SetClass
            features.Add(parcel)
            features.Add(_scene.Lines.Search(Nothing, False).NextFeature)
            utility.ZoomToFeatures(_scene.Map, features)
            Assert.Equal(-10, _scene.Map.Extent.XMin, 6)
            Assert.Equal(110, _scene.Map.Extent.XMax, 6)

            utility.FlashFeature(parcel)
            Dim display As ScreenDisplayClass = DirectCast(_scene.Map.ScreenDisplay, ScreenDisplayClass)
            Assert.Equal("Polygon", display.Drawings.Single.Kind)
        End Sub

        ''' <summary>
        ''' The locate functions search the layers, then release the feature cursor with
        ''' Marshal.ReleaseComObject, which throws under Mono for a stand-in object: the path ends there.
        ''' </summary>
        <Fact>
        Public Sub UtilityLocateStopsAtReleasingTheStandInCursor()
            Dim utility As New SolvofenUtility(_scene.Application)
            Dim point As IPoint = New PointClass
            point.PutCoords(50, 0)
            Assert.Throws(Of ArgumentException)(Function() utility.LocateAnnotationFeature(point))
        End Sub

#End Region

#Region "A16 SolvofenProgressDialog"

        <Fact>
        Public Sub ProgressDialogShowsStepsAndCancels()
            Dim progress As New SolvofenProgressDialog
            progress.ShowDialog("Loading parcels", _scene.Application.hWnd, 10, "Parcel 1", 1, esriProgressAnimationTypes.esriProgressGlobe)
            progress.StepMessage = "Parcel 2"
            progress.ProgressDescription = "Reading"

            Dim window As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Loading parcels")
            Assert.True(window.Visible)
            Assert.Contains(window.Controls.Cast(Of Control), Function(c) c.Text = "Parcel 2")
            Assert.Contains(window.Controls.Cast(Of Control), Function(c) c.Text = "Reading")
            Assert.True(progress.ContinueProcessing)
            progress.Cancel()
            Assert.False(progress.ContinueProcessing)

            ' HideDialog hides the window, then releases the stand-in objects with Marshal.ReleaseComObject,
            ' which throws under Mono: the path ends there.
            Assert.Throws(Of ArgumentException)(Sub() progress.HideDialog())
            Assert.False(progress.IsVisible)
            Assert.False(window.Visible)
            window.Dispose()
        End Sub

#End Region

#Region "A17 SolvofenAddGraphicElementsOperation"

        <Fact>
        Public Sub GraphicElementsOperationAddsRemovesAndAddsAgain()
            Dim polyline As IGeometryCollection = New PolylineClass
            Dim path As ISegmentCollection = New PathClass
            Dim line As ILine2 = New LineClass
            Dim fromPoint As IPoint = New PointClass
            Dim toPoint As IPoint = New PointClass
            fromPoint.PutCoords(0, 0)
            toPoint.PutCoords(10, 20)
            line.PutCoords(fromPoint, toPoint)
            path.AddSegment(line)
            polyline.AddGeometry(path)
            Dim elements As New ElementCollectionClass
            elements.Add(New LineElementClass With {.Geometry = DirectCast(polyline, IGeometry)})

            Dim operation As New SolvofenAddGraphicElementsOperation(_scene.Map, elements, "Add Lines")
            operation.Do()
            Assert.Single(_scene.Map.Elements)
            operation.Undo()
            Assert.Empty(_scene.Map.Elements)
            operation.Redo()
            Assert.Single(_scene.Map.Elements)

            Assert.Equal("Add Lines", operation.MenuString)
            ' each refresh covers the elements' bounds grown by a tenth
            Dim refreshed As IEnvelope = DirectCast(_scene.Map.ScreenDisplay, ScreenDisplayClass).InvalidatedAreas.Last
            Assert.Equal(-0.5, refreshed.XMin, 6)
            Assert.Equal(21, refreshed.YMax, 6)
        End Sub

#End Region

#Region "A18 wrappers"

        <Fact>
        Public Sub WrappersShowNamesOrTheirPrompts()
            Assert.Equal("Parcels", New SolvofenLayerObject(_scene.Parcels).ToString)
            Assert.Equal("<Select Layer>", New SolvofenLayerObject(Nothing).ToString)
            Assert.Equal("Lines", New SolvofenLayerTreeNode(_scene.Lines).Text)
            Assert.Equal("Layers", New SolvofenMapListItem(_scene.Map).ToString)
            Assert.Equal("Points", New SolvofenDatasetObject(DirectCast(_scene.Points.FeatureClass, IDataset)).ToString)

            _scene.Execute("INSERT INTO Lines VALUES (2, NULL, 0, '0 5, 10 5')")
            Dim cursor As IFeatureCursor = _scene.Lines.Search(Nothing, False)
            Assert.Equal("L1", New SolvofenFeatureTreeNode(cursor.NextFeature, 1).Text)
            Dim unnamed As IFeature = cursor.NextFeature
            Assert.Equal("<Null>", New SolvofenFeatureTreeNode(unnamed, 1).Text)
            Assert.Equal("2", New SolvofenFeatureTreeNode(unnamed).Text)

            Dim comparer As New SolvofenListViewItemComparer(1)
            Assert.True(comparer.Compare(New ListViewItem({"x", "a"}), New ListViewItem({"y", "b"})) < 0)
        End Sub

#End Region

    End Class

End Namespace
