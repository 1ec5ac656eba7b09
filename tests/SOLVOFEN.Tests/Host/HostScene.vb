Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase

Namespace AOHost

    ''' <summary>
    ''' ArcMap played by the stand-in: a geodatabase file with a point, a line, a polygon and an
    ''' annotation class, one feature layer for each in the focus map, and the editor and snapping
    ''' environment added to the application. Test classes inherit it.
    ''' </summary>
    Public Class HostScene
        Inherits TestKit

        ''' <summary>
        ''' Each test class instance gets its own application, editor and snapping environment, all
        ''' released again in Dispose.
        ''' </summary>
        Public ReadOnly Property Application As New MxApplicationClass
        Public ReadOnly Property Editor As New EditorClass
        Public ReadOnly Property Snapping As New ESRI.ArcGIS.Controls.SnappingEnvironment
        Public ReadOnly Property Workspace As IFeatureWorkspace
        Public ReadOnly Property Points As FeatureLayerClass
        Public ReadOnly Property Lines As FeatureLayerClass
        Public ReadOnly Property Parcels As FeatureLayerClass
        Public ReadOnly Property Anno As FeatureLayerClass

        Public Sub New()
            ' Each shape has one row, and the coordinates are what other tests rely on: the line
            ' from 0,0 to 100,0, the point at 5,5 and the 10 by 10 parcel. Cogo carries the whole
            ' set of cogo fields.
            Execute("CREATE TABLE Points (OBJECTID INTEGER PRIMARY KEY, Name VARCHAR(10), Shape POINT)",
                    "INSERT INTO Points VALUES (1, 'P1', '5 5')",
                    "CREATE TABLE Lines (OBJECTID INTEGER PRIMARY KEY, Name VARCHAR(10), Distance DOUBLE, Shape POLYLINE)",
                    "INSERT INTO Lines VALUES (1, 'L1', 100, '0 0, 100 0')",
                    "CREATE TABLE Parcels (OBJECTID INTEGER PRIMARY KEY, PIN VARCHAR(12), Shape POLYGON)",
                    "INSERT INTO Parcels VALUES (1, 'A-1', '0 0, 10 0, 10 10, 0 10')",
                    "CREATE TABLE Anno (OBJECTID INTEGER PRIMARY KEY, TextString VARCHAR(50), Shape ANNOTATION)",
                    "INSERT INTO Anno VALUES (1, 'Main St', '40 -2, 60 -2, 60 2, 40 2')",
                    "CREATE TABLE Cogo (OBJECTID INTEGER PRIMARY KEY, Direction VARCHAR(20), ArcLength DOUBLE, Delta VARCHAR(20), Distance DOUBLE, Radius DOUBLE, Side VARCHAR(1), Tangent DOUBLE, Shape POLYLINE)",
                    "INSERT INTO Cogo VALUES (1, 'N 0 E', 0, '', 10, 0, '', 0, '0 0, 0 10')")
            ' The workspace must be open before the layers are built, because AddLayer opens each
            ' feature class from it.
            Workspace = Open()
            Points = AddLayer("Points")
            Lines = AddLayer("Lines")
            Parcels = AddLayer("Parcels")
            Anno = AddLayer("Anno")
            ' Both are added to this scene's application. The hidden-toolbar snapping test builds
            ' a separate application without them.
            Application.AddExtension(Editor)
            Application.AddExtension(Snapping)
        End Sub

        Public ReadOnly Property Document As MxDocumentClass
            Get
                ' The concrete classes give tests the members for firing events and setting state
                ' directly, such as FireContentsChanged.
                Return DirectCast(Application.Document, MxDocumentClass)
            End Get
        End Property

        Public ReadOnly Property Map As MapClass
            Get
                Return DirectCast(Document.FocusMap, MapClass)
            End Get
        End Property

        Private Function AddLayer(name As String) As FeatureLayerClass
            Dim layer As New FeatureLayerClass With {.FeatureClass = Workspace.OpenFeatureClass(name)}
            Map.AddLayer(layer)
            Return layer
        End Function

        ''' <summary>Selects the layer's feature with this OID in the map.</summary>
        Public Function SelectFeature(layer As FeatureLayerClass, oid As Integer) As IFeature
            ' The where clause is built from the OID, so the number must be an existing OBJECTID
            ' of the layer for the map to select a feature.
            Dim filter As New SpatialFilter With {.WhereClause = "OBJECTID = " & oid}
            Dim feature As IFeature = layer.Search(filter, False).NextFeature
            Map.SelectFeature(layer, feature)
            Return feature
        End Function

        Public Overrides Sub Dispose()
            ' The application is shut down before the base class disposes its own resources.
            Application.Shutdown()
            MyBase.Dispose()
        End Sub

    End Class

    ''' <summary>A host command that counts its clicks; Enabled as the test sets it.</summary>
    Public Class CountingCommand
        Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

        ''' <summary>
        ''' Enabled returns this value, which defaults to True, so a test can disable the command.
        ''' </summary>
        Public Property IsEnabled As Boolean = True
        Public Property Clicks As Integer
        Public Property Hook As Object

        Public Overrides ReadOnly Property Enabled As Boolean
            Get
                Return IsEnabled
            End Get
        End Property

        ''' <summary>
        ''' The hook is kept so tests can check which application created the command.
        ''' </summary>
        Public Overrides Sub OnCreate(hook As Object)
            Me.Hook = hook
        End Sub

        ''' <summary>
        ''' Each click adds one, so tests can assert that the host ran the command exactly once or
        ''' not at all.
        ''' </summary>
        Public Overrides Sub OnClick()
            Clicks += 1
        End Sub
    End Class

End Namespace
