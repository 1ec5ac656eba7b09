Imports Path = System.IO.Path
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

''' <summary>
''' The files of one test in a temp folder of their own, removed on Dispose: a geodatabase file (a personal
''' geodatabase is a SQLite file here) and project databases. Test classes inherit it.
''' </summary>
Public Class TestKit
    Implements IDisposable

    Private ReadOnly _projects As New List(Of SolvofenProject)

    Friend ReadOnly Property Folder As String = Path.Combine(Path.GetTempPath, "SolvofenTest" & Guid.NewGuid.ToString("N"))

    ''' <summary>The test's geodatabase file.</summary>
    Friend ReadOnly Property FileName As String = Path.Combine(Folder, "test.mdb")

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>Runs statements on the geodatabase file (created when missing).</summary>
    Friend Sub Execute(ParamArray statements() As String)
        Setup.SetupTestData.Execute(FileName, statements)
    End Sub

    ''' <summary>The geodatabase file opened as a personal geodatabase.</summary>
    Friend Function Open() As IFeatureWorkspace
        Return DirectCast(New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactoryClass().OpenFromFile(FileName, 0), IFeatureWorkspace)
    End Function

    ''' <summary>
    ''' A project of the product on a database file of its own holding what the statements create, opened
    ''' (with its setup table, created, when asked); closed on Dispose.
    ''' </summary>
    Friend Function OpenProject(name As String, productCode As SolvofenProductCode, withSetupTable As Boolean, ParamArray statements() As String) As SolvofenProject
        Dim project As New SolvofenProject With {.ProjectName = name, .ProjectType = productCode, .DatabaseType = DatabaseTypes.Access, .DatabaseName = Path.Combine(Folder, name & ".mdb")}
        Setup.SetupTestData.Execute(project.DatabaseName, statements)
        Dim message As String = ""
        Assert.True(project.OpenConnection(message) AndAlso (Not withSetupTable OrElse project.OpenSetupTable(message, True)), message)
        _projects.Add(project)
        Return project
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        _projects.ForEach(Sub(project) project.CloseConnection())
        Try
            IO.Directory.Delete(Folder, True)
        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>Points, lines and polylines of the stand-in geometry.</summary>
Friend Module TestShapes

    Friend Function Pt(x As Double, y As Double) As IPoint
        Dim point As IPoint = New PointClass
        point.PutCoords(x, y)
        Return point
    End Function

    Friend Function Ln(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As ILine2
        Dim line As ILine2 = New LineClass
        line.PutCoords(Pt(x1, y1), Pt(x2, y2))
        Return line
    End Function

    ''' <summary>A polyline of one path of one line.</summary>
    Friend Function PolylineOf(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As IPolyline
        Dim path As ISegmentCollection = New PathClass
        path.AddSegment(Ln(x1, y1, x2, y2))
        Dim polyline As IGeometryCollection = New PolylineClass
        polyline.AddGeometry(path)
        Return DirectCast(polyline, IPolyline)
    End Function

End Module
