Imports System.Data.Common
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports SOLVOFEN.AO.Framework
Imports SOLVOFEN.solvofenSystem

''' <summary>
''' Plays ArcMap with the ArcObjects stand-in: a map with a parcel and a well layer from a small
''' geodatabase, the editor, and an extension built on SolvofenBaseExtension started with the
''' application. Prints what the extension reports and one SolvofenGeometry result.
''' </summary>
Module Program

    ''' <summary>
    ''' A small extension: the framework does all the work for the product it is made for.
    ''' </summary>
    Private Class ExampleExtension
        Inherits SolvofenBaseExtension

        Public Sub New()
            MyBase.New(SolvofenProductCode.EditingTools)
        End Sub
    End Class

    Sub Main()
        ' a geodatabase (a SQLite file here) with two parcels and one well
        Dim gdb As String = IO.Path.Combine(IO.Path.GetTempPath, "AOFrameworkExample.mdb")
        If IO.File.Exists(gdb) Then IO.File.Delete(gdb)
        Using connection As DbConnection = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            connection.ConnectionString = "Data Source=" & gdb
            connection.Open()
            Using command As DbCommand = connection.CreateCommand()
                command.CommandText = "CREATE TABLE Parcels (OBJECTID INTEGER PRIMARY KEY, Shape POLYGON, PIN VARCHAR(20));" &
                                      "INSERT INTO Parcels (Shape, PIN) VALUES ('0 0, 0 10, 10 10, 10 0', '01-001'), ('10 0, 10 10, 20 10, 20 0', '01-002');" &
                                      "CREATE TABLE Wells (OBJECTID INTEGER PRIMARY KEY, Shape POINT, Depth DOUBLE);" &
                                      "INSERT INTO Wells (Shape, Depth) VALUES ('5 5', 120.5)"
                command.ExecuteNonQuery()
            End Using
        End Using
        Dim workspace As IFeatureWorkspace = DirectCast(New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactoryClass().OpenFromFile(gdb, 0), IFeatureWorkspace)

        ' ArcMap with the product's toolbar and the editor; the extension starts with it
        Dim application As New MxApplicationClass
        Dim toolbar As ESRI.ArcGIS.Framework.CommandBarClass = DirectCast(application.Document.CommandBars, ESRI.ArcGIS.Framework.CommandBarsClass).CreateBar("solvofenEditingTools.Toolbar")
        application.AddExtension(New ESRI.ArcGIS.Editor.EditorClass)
        Dim extension As New ExampleExtension
        application.AddExtension(extension)
        application.RaiseInitialized()
        Console.WriteLine("{0}: state {1} (the licence stand-in refuses every checkout)", extension.Name, extension.State)
        Console.WriteLine("Toolbar {0}: {1}", toolbar.Id, String.Join(", ", toolbar.Items.Select(Function(item) item.Id)))

        ' the map's layers: parcels shown, wells hidden
        Dim map As MapClass = DirectCast(DirectCast(application.Document, IMxDocument).FocusMap, MapClass)
        Dim parcels As New FeatureLayerClass With {.FeatureClass = workspace.OpenFeatureClass("Parcels")}
        map.AddLayer(parcels)
        map.AddLayer(New FeatureLayerClass With {.FeatureClass = workspace.OpenFeatureClass("Wells"), .Visible = False})
        Console.WriteLine("TOC polygons: contains {0}, visible {1}, selectable {2}", extension.TOCContainsLayer(esriGeometryType.esriGeometryPolygon),
                          extension.TOCContainsVisibleLayer(esriGeometryType.esriGeometryPolygon), extension.TOCContainsSelectableLayer(esriGeometryType.esriGeometryPolygon))
        Console.WriteLine("TOC points:   contains {0}, visible {1}, editable {2}", extension.TOCContainsLayer(esriGeometryType.esriGeometryPoint),
                          extension.TOCContainsVisibleLayer(esriGeometryType.esriGeometryPoint), extension.TOCContainsEditableLayer(esriGeometryType.esriGeometryPoint))

        ' select both parcels; the host raises SelectionChanged
        Dim cursor As IFeatureCursor = parcels.Search(Nothing, False)
        Dim feature As IFeature = cursor.NextFeature
        While feature IsNot Nothing
            map.SelectFeature(parcels, feature)
            feature = cursor.NextFeature
        End While
        Try
            map.FireSelectionChanged()
        Catch ex As ArgumentException
            ' The framework releases the selection's enumerator as a COM object after counting;
            ' the stand-in's objects are not COM objects, so Mono refuses that last step.
            Console.WriteLine("(after counting: {0})", ex.Message.Split(ChrW(10))(0).Trim)
        End Try
        Console.WriteLine("Selected: {0} polygons, {1} points, {2} in all", extension.SelectionCount(esriGeometryType.esriGeometryPolygon),
                          extension.SelectionCount(esriGeometryType.esriGeometryPoint), extension.SelectionCount(esriGeometryType.esriGeometryAny))

        ' one geometry result
        Dim circle As IPolyline5 = SolvofenGeometry.ConstructThreePointCircle(NewPoint(8, 4), NewPoint(3, 9), NewPoint(-2, 4))
        Dim arc As ICircularArc = DirectCast(DirectCast(circle, ISegmentCollection).Segment(0), ICircularArc)
        Console.WriteLine("Circle through (8 4), (3 9), (-2 4): centre ({0} {1}), radius {2}, length {3:F4}", arc.CenterPoint.X, arc.CenterPoint.Y, arc.Radius, circle.Length)

        application.Shutdown()
        Console.WriteLine("Shut down: state {0}", extension.State)
    End Sub

    Private Function NewPoint(x As Double, y As Double) As IPoint
        Dim point As IPoint = New PointClass
        point.PutCoords(x, y)
        Return point
    End Function

End Module
