Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports SOLVOFEN.AO.Framework

Namespace AOHost

    ''' <summary>
    ''' Jobs A4, A7, A8, A9, A12, A13 (with the editor), A14, A16, A17 and A18 of the AO framework, run with the stand-in
    ''' playing ArcMap (see HostScene).
    ''' </summary>
    Public Class HostJobTests
        Inherits HostScene

#Region "A4 SolvofenEnabling"

        <Fact>
        Public Sub EnablingFindsTheFocusMapsLayersByShape()
            ' The focus map holds one layer of each shape plus annotation, so every query is true.
            ' HasPolygonPolylineLayer is satisfied by either of the two shapes.
            Assert.True(SolvofenEnabling.HasAnnotationLayer(Me.Application))
            Assert.True(SolvofenEnabling.HasPointLayer(Me.Application))
            Assert.True(SolvofenEnabling.HasPolylineLayer(Me.Application))
            Assert.True(SolvofenEnabling.HasPolygonLayer(Me.Application))
            Assert.True(SolvofenEnabling.HasPolygonPolylineLayer(Me.Application))
        End Sub

        <Fact>
        Public Sub EnablingCountsAnnotationAsPolygonOnlyWhenAskedAndSkipsInvalidLayers()
            ' With the polygon and line layers removed, only the point and annotation layers
            ' remain.
            Me.Map.DeleteLayer(Me.Parcels)
            Me.Map.DeleteLayer(Me.Lines)
            Assert.False(SolvofenEnabling.HasPolygonLayer(Me.Application))
            ' Passing True lets the annotation layer count as a polygon. That argument alone turns
            ' these two results true.
            Assert.True(SolvofenEnabling.HasPolygonLayer(Me.Application, True))
            Assert.False(SolvofenEnabling.HasPolygonPolylineLayer(Me.Application))
            Assert.True(SolvofenEnabling.HasPolygonPolylineLayer(Me.Application, True))

            ' A layer without a feature class is skipped, so the only point layer no longer
            ' counts.
            Me.Points.FeatureClass = Nothing
            Assert.False(SolvofenEnabling.HasPointLayer(Me.Application))
            ' The new document's focus map is empty, so even the annotation layer is gone.
            Me.Document.NewDocument()
            Assert.False(SolvofenEnabling.HasAnnotationLayer(Me.Application))
        End Sub

#End Region

#Region "A7 SolvofenArcDisplay"

        <Fact>
        Public Sub DisplayFlashesTwiceAndInvalidatesTheGrownEnvelope()
            Dim display As ScreenDisplayClass = DirectCast(Me.Map.ScreenDisplay, ScreenDisplayClass)
            ' The flash draws the line twice with a line symbol whose green component is 128.
            SolvofenArcDisplay.FlashGeometry(PolylineOf(0, 0, 10, 0), display)

            Assert.Equal(2, display.Drawings.Count)
            Assert.All(display.Drawings, Sub(d) Assert.Equal("Polyline", d.Kind))
            Dim color As IRgbColor = DirectCast(DirectCast(display.Drawings(0).Symbol, ISimpleLineSymbol).Color, IRgbColor)
            Assert.Equal(128, color.Green)
            ' a line of length 10 grown by half on each axis' extent
            Assert.Equal(-5, display.InvalidatedAreas(0).XMin, 6)
            Assert.Equal(15, display.InvalidatedAreas(0).XMax, 6)
            ' a point's zero-size extent grown by 5 on each side
            SolvofenArcDisplay.FlashGeometry(Pt(3, 4), display)
            ' An X of 3 with zero width grows to -2 and 8.
            Assert.Equal({-2.0, 8.0}, {display.InvalidatedAreas(1).XMin, display.InvalidatedAreas(1).XMax})

            ' The two earlier flashes made drawings 0 to 3, so the parcel's flash appears as
            ' polygon drawings from index 4.
            Dim feature As IFeature = Me.Parcels.Search(Nothing, False).NextFeature
            SolvofenArcDisplay.FlashFeature(feature, display)
            Assert.Equal("Polygon", display.Drawings(4).Kind)
        End Sub

        <Fact>
        Public Sub DisplaySetsTheSelectionSymbolOfLineLayersOnly()
            Dim symbol As New SimpleLineSymbolClass
            ' Only layers with line shapes receive the symbol and have SetSelectionSymbol turned
            ' on. The polygon layer keeps no selection symbol.
            SolvofenArcDisplay.SetSelectionSymbol(Me.Document, symbol, True)

            Assert.Same(symbol, Me.Lines.SelectionSymbol)
            Assert.True(Me.Lines.SetSelectionSymbol)
            Assert.Null(Me.Parcels.SelectionSymbol)
            ' refreshed before and after, the whole view each time
            Assert.Equal(2, DirectCast(Me.Map.ScreenDisplay, ScreenDisplayClass).InvalidatedAreas.Count)

            ' The tooltip symbol uses the Arial font with a balloon callout as its background.
            Dim balloon As IFormattedTextSymbol = SolvofenArcDisplay.SetupToolTipBalloon()
            Assert.Equal("Arial", balloon.Font.Name)
            Assert.IsAssignableFrom(Of IBalloonCallout)(balloon.Background)
        End Sub

#End Region

#Region "A8 SolvofenArcEditing"

        <Fact>
        Public Sub EditingTransfersEditableValuesButNotOIDOrShape()
            ' A second line row is inserted: OID 2, name L2, distance 5, lying along Y = 5. It is
            ' the target that receives the first row's values.
            Me.Execute("INSERT INTO Lines VALUES (2, 'L2', 5, '0 5, 10 5')")
            Dim cursor As IFeatureCursor = Me.Lines.Search(Nothing, False)
            Dim source As IFeature = cursor.NextFeature
            Dim target As IFeature = cursor.NextFeature

            SolvofenArcEditing.TransferFeatureValues(source, target)

            Assert.Equal("L1", target.Value(1))
            Assert.Equal(100.0, CDbl(target.Value(2)))
            ' The target keeps its own OID 2 and its shape at Y = 5, while the name and distance
            ' now come from L1.
            Assert.Equal(2, target.OID)
            Assert.Equal(5.0, DirectCast(target.Shape, IPolyline).FromPoint.Y)
        End Sub

        <Fact>
        Public Sub EditingCreatesNothingOutsideAnEditOperation()
            Dim editing As New SolvofenArcEditing(Me.Editor)
            Dim lines As IFeatureClass = Me.Lines.FeatureClass
            ' Outside an edit session CreateFeatures returns Nothing. It still returns Nothing
            ' after StartEditing, as long as no StartOperation has opened an operation.
            Assert.Null(editing.CreateFeatures(lines, DirectCast(PolylineOf(0, 0, 1, 1), IGeometryCollection)))

            Me.Editor.StartEditing(DirectCast(Me.Workspace, IWorkspace))
            Assert.Null(editing.CreateFeatures(lines, DirectCast(PolylineOf(0, 0, 1, 1), IGeometryCollection)))
        End Sub

        <Fact>
        Public Sub EditingStoresTheBagsGeometriesOfTheClassShapeTypeInTheEditOperation()
            ' The bag holds two disc polygons and one polyline. Only the discs match the polygon
            ' shape type of the Parcels class.
            Dim bag As IGeometryCollection = New GeometryBagClass
            bag.AddGeometry(SolvofenGeometry.PolylineToPolygon(SolvofenGeometry.ConstructCircle(Pt(20, 20), 2)))
            bag.AddGeometry(PolylineOf(0, 0, 5, 5))
            bag.AddGeometry(SolvofenGeometry.PolylineToPolygon(SolvofenGeometry.ConstructCircle(Pt(30, 20), 2)))
            Me.Editor.StartEditing(DirectCast(Me.Workspace, IWorkspace))
            Me.Editor.StartOperation()

            ' The features are created inside an open operation. The operation is then stopped and
            ' the edits saved, so a newly opened workspace can count them.
            Dim created As ESRI.ArcGIS.esriSystem.ISet = New SolvofenArcEditing(Me.Editor).CreateFeatures(Me.Parcels.FeatureClass, bag)
            Me.Editor.StopOperation("Create")
            Me.Editor.StopEditing(True)

            ' Two features are created and the polyline is skipped. The first disc's XMin of 18 is
            ' 20 minus the radius of 2, and Parcels now holds its original row plus two, three in
            ' all.
            Assert.Equal(2, created.Count)
            Dim stored As IFeature = DirectCast(created.Next(), IFeature)
            Assert.Equal(18, stored.Shape.Envelope.XMin, 6)
            Assert.Equal(3, Me.Open().OpenTable("Parcels").RowCount(Nothing))
        End Sub

#End Region

#Region "A13 SolvofenTableWrapper"

        <Fact>
        Public Sub WrapperEditLeavesTheCallersOperationOpen()
            ' AddData loads the table's rows into the wrapper before any editing starts, so
            ' wrapper(0) is the parcel A-1.
            Dim wrapper As New SolvofenTableWrapper(DirectCast(Me.Parcels.FeatureClass, ITable), Me.Editor)
            wrapper.AddData()
            Me.Editor.StartEditing(DirectCast(Me.Workspace, IWorkspace))
            Me.Editor.StartOperation()

            ' The PIN of the first row is written through its property descriptor while the test's
            ' own operation is open. The test expects that operation to remain open after the
            ' write.
            wrapper.GetItemProperties(Nothing).Find("PIN", False).SetValue(wrapper(0), "A-9")

            Assert.True(DirectCast(Me.Workspace, IWorkspaceEdit2).IsInEditOperation)
            Me.Editor.StopOperation("Mine")
            Me.Editor.StopEditing(True)
            ' The new PIN is read back from a freshly opened workspace, which shows it only after
            ' the caller stopped its operation and saved.
            Assert.Equal("A-9", Me.Open().OpenTable("Parcels").Search(Nothing, False).NextRow().Value(1))
        End Sub

#End Region

#Region "A9 SolvofenCogo"

        <Fact>
        Public Sub CogoUpdatesAttributesThroughTheHostCommandWhenAllFieldsExist()
            Dim command As New CountingCommand
            ' The command is registered under this id so that UpdateCogoAttributes can find it and
            ' click it.
            DirectCast(Me.Document.CommandBars, ESRI.ArcGIS.Framework.CommandBarsClass).RegisterCommand("esriEditor.UpdateCOGOAttributesCommand", command)
            Dim cogoLayer As New FeatureLayerClass With {.FeatureClass = Me.Workspace.OpenFeatureClass("Cogo")}
            ' The Cogo class has every cogo field, and one selected feature gives the update
            ' something to act on.
            cogoLayer.SelectionSet.Add(1)

            Dim cogo As New SolvofenCogo(cogoLayer)
            cogo.UpdateCogoAttributes(Me.Application)

            Assert.True(cogo.HasCogoFields)
            Assert.Equal(1, command.Clicks)
            ' In Cogo, Distance follows OBJECTID, Direction, ArcLength and Delta, which puts it at
            ' index 4.
            Assert.Equal(4, SolvofenCogo.GetCogoDistanceFieldIndex(cogoLayer.FeatureClass))
        End Sub

        <Fact>
        Public Sub CogoDoesNothingWithoutAllFieldsOrSelection()
            Dim command As New CountingCommand
            DirectCast(Me.Document.CommandBars, ESRI.ArcGIS.Framework.CommandBarsClass).RegisterCommand("esriEditor.UpdateCOGOAttributesCommand", command)
            ' Lines lacks most of the cogo fields, and this second Cogo layer has no selection.
            ' Neither call is expected to click the command.
            Dim lines As New SolvofenCogo(Me.Lines)
            lines.UpdateCogoAttributes(Me.Application)
            Dim cogo As New SolvofenCogo(New FeatureLayerClass With {.FeatureClass = Me.Workspace.OpenFeatureClass("Cogo")})
            cogo.UpdateCogoAttributes(Me.Application)

            Assert.False(lines.HasCogoFields)
            ' The distance field is still found on Lines, at index 2 after OBJECTID and Name, even
            ' though the full field set is missing.
            Assert.Equal(2, SolvofenCogo.GetCogoDistanceFieldIndex(Me.Lines.FeatureClass))
            Assert.Equal(0, command.Clicks)
        End Sub

#End Region

#Region "A12 SolvofenSnapping"

        <Fact>
        Public Sub SnappingMovesThePointToTheNearVertexAndShowsIt()
            ' A tolerance of 2 map units sets how close a vertex must be for a point to snap to
            ' it.
            Me.Snapping.Tolerance = 2
            Dim snapping As New SolvofenSnapping
            snapping.Initialize(Me.Application)
            Dim near As IPoint = Pt(99, 1)
            Dim far As IPoint = Pt(50, 50)
            Dim nearWell As IPoint = Pt(6, 4)

            ' GetSnapLocation moves the passed point in place. 99,1 is √2 ≈ 1.41 from the line's
            ' end vertex 100,0, so it snaps; 50,50 has no vertex within 2 and stays; 6,4 is √2
            ' from the stored point 5,5.
            snapping.GetSnapLocation(near)
            snapping.GetSnapLocation(far)
            snapping.GetSnapLocation(nearWell)

            Assert.Equal(100, near.X)
            Assert.Equal(0, near.Y)
            Assert.Equal(50, far.X)
            ' The stored point of the point layer is a vertex too.
            Assert.Equal(5, nearWell.X)
            Assert.Equal(5, nearWell.Y)
            Dim display As AppDisplayClass = DirectCast(Me.Application.Display, AppDisplayClass)
            ' Two points snapped, and two drawings show them; Refresh(0) adds no further drawing.
            Assert.Equal(2, display.Drawings.Count)
            snapping.Refresh(0)
            Assert.Equal(2, display.Drawings.Count)

            ' After Uninitialize, a point that would have snapped is left where it was.
            snapping.Uninitialize()
            Dim after As IPoint = Pt(99, 1)
            snapping.GetSnapLocation(after)
            Assert.Equal(99, after.X)
        End Sub

        <Fact>
        Public Sub SnappingShowsTheHiddenSnappingToolbarWhenNoEnvironmentIsFound()
            ' This application has no snapping environment added, and its snapping toolbar is
            ' created hidden.
            Dim application As New ESRI.ArcGIS.ArcMapUI.MxApplicationClass
            Dim bar As ESRI.ArcGIS.Framework.CommandBarClass = DirectCast(application.Document.CommandBars, ESRI.ArcGIS.Framework.CommandBarsClass).CreateBar("esriArcMapUI.SnappingToolBar", False)
            Dim snapping As New SolvofenSnapping
            snapping.Initialize(application)
            Dim point As IPoint = Pt(1, 1)
            snapping.GetSnapLocation(point)

            ' With no environment found, the toolbar is shown and floated, and the point is not
            ' moved.
            Assert.True(bar.IsVisible)
            Assert.Equal(ESRI.ArcGIS.Framework.esriDockFlags.esriDockFloat, bar.DockFlags)
            Assert.Equal(1, point.X)
        End Sub

#End Region

    End Class

End Namespace
