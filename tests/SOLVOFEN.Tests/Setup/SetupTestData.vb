Imports System.Data.Common
Imports System.IO
Imports System.Xml.Serialization
Imports ESRI.ArcGIS.Geodatabase
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net
Imports SOLVOFEN.AO.Framework.Farms

Namespace Setup

    ''' <summary>
    ''' The SQLite files a Farms Setup test works on, in a folder of its own: the Farms project
    ''' database, a PBA project database whose setup table names its parcel table, and a personal
    ''' geodatabase with polygon feature classes for the overlay layers.
    ''' </summary>
    Friend Class SetupTestData

        ''' <summary>The folders made since the last RemoveFolders.</summary>
        Private Shared ReadOnly _folders As New List(Of String)

        Friend ReadOnly Property Folder As String
        Friend ReadOnly Property FarmsFile As String
        Friend ReadOnly Property PbaFile As String
        Friend ReadOnly Property GeodatabaseFile As String

        Friend Sub New()
            Folder = Path.Combine(Path.GetTempPath, "FarmsSetupTest_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Folder)
            _folders.Add(Folder)
            FarmsFile = Path.Combine(Folder, "farms.db")
            PbaFile = Path.Combine(Folder, "pba.db")
            GeodatabaseFile = Path.Combine(Folder, "overlay.db")
            Execute(FarmsFile, "PRAGMA user_version = 1")
            Execute(PbaFile, "CREATE TABLE Parcels (PIN VARCHAR(20), OWNER VARCHAR(50), ACRES DOUBLE)")
            Execute(GeodatabaseFile,
                    "CREATE TABLE Parcels (OBJECTID INTEGER PRIMARY KEY, SHAPE POLYGON, PIN VARCHAR(20), OWNER VARCHAR(80))",
                    "CREATE TABLE Soils (OBJECTID INTEGER PRIMARY KEY, SHAPE POLYGON, MUSYM VARCHAR(10), PI DOUBLE, SURVEYED DATE)",
                    "CREATE TABLE Landuse (OBJECTID INTEGER PRIMARY KEY, SHAPE POLYGON, LANDUSE VARCHAR(200))",
                    "CREATE TABLE Wells (OBJECTID INTEGER PRIMARY KEY, SHAPE POINT, NAME VARCHAR(20))")
        End Sub

        ''' <summary>
        ''' Deletes the folders made since the last call; the test classes call it on Dispose.
        ''' </summary>
        Friend Shared Sub RemoveFolders()
            For Each made As String In _folders
                If Directory.Exists(made) Then Directory.Delete(made, True)
            Next
            _folders.Clear()
        End Sub

        ''' <summary>
        ''' The Farms project as the project choice gives it.
        ''' </summary>
        Friend Function FarmsProject() As SolvofenProject
            Return New SolvofenProject With {.ProjectName = "Test County", .ProjectType = SolvofenProductCode.FARMS, .DatabaseType = DatabaseTypes.Access, .DatabaseName = FarmsFile}
        End Function

        ''' <summary>
        ''' The PBA project; its setup table names Parcels as its parcel table.
        ''' </summary>
        Friend Function PbaProject() As SolvofenProject
            Dim project As New SolvofenProject With {.ProjectName = "Test County", .ProjectType = SolvofenProductCode.ParcelBuilder, .DatabaseType = DatabaseTypes.Access, .DatabaseName = PbaFile}
            project.OpenConnection("")
            project.OpenSetupTable("", True)
            project.SetupTable.InsertSetting("ParcelBuilder", "Any", "", "PARCELTABLE", "String", "Parcels")
            project.CloseConnection()
            Return project
        End Function

        ''' <summary>
        ''' A layer of the geodatabase's feature class with its label field and included fields, each
        ''' "field" or "field:overlay column".
        ''' </summary>
        Friend Function Layer(identifier As String, featureClass As String, labelField As String, ParamArray included As String()) As FarmsOverlayLayer
            Dim workspace As IWorkspace = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactoryClass().OpenFromFile(GeodatabaseFile, 0)
            Dim result As New FarmsOverlayLayer(DirectCast(workspace, IFeatureWorkspace).OpenFeatureClass(featureClass))
            result.LayerIdentifier = identifier
            result.LabelField = labelField
            For Each entry As String In included
                Dim parts As String() = entry.Split(":"c)
                result.Fields.Item(parts(0)).IncludeInOverlay = True
                If parts.Length > 1 Then result.Fields.Item(parts(0)).OverlayColumnName = parts(1)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Stores what the first pages need in the Farms project's setup table, as Finish stores it:
        ''' county and state, the PBA connection with PIN mapped, and the given overlay layers with
        ''' PIN as the parcel pin field.
        ''' </summary>
        Friend Sub Seed(withPba As Boolean, ParamArray layers As FarmsOverlayLayer())
            Dim project As SolvofenProject = FarmsProject()
            project.OpenConnection("")
            project.OpenSetupTable("", True)
            With project.SetupTable
                .InsertSetting("FARMS", "Any", "FARMS", "CountyName", "String", "Champaign")
                .InsertSetting("FARMS", "Any", "FARMS", "StateCode", "String", "IL")
                If withPba Then
                    .InsertSetting("FARMS", "Any", "FARMS", "PBAConnection", "String", ToXml(PbaProject()))
                    .InsertSetting("FARMS", "Any", "FARMS", "PBAParcelTableColumns", "String", "<Identities><Identity Name=""PIN"" Column=""PIN"" /></Identities>")
                End If
                If layers.Length > 0 Then .InsertSetting("FARMS", "Any", "Overlay", "ParcelLayerPinField", "String", "PIN")
                For Each overlayLayer As FarmsOverlayLayer In layers
                    .InsertSetting("FARMS", "Any", "OverlayLayers", overlayLayer.LayerIdentifier, "String", ToXml(overlayLayer))
                Next
            End With
            project.CloseConnection()
        End Sub

        Friend Shared Function ToXml(value As Object) As String
            Using writer As New StringWriter
                Dim serializer As New XmlSerializer(value.GetType)
                serializer.Serialize(writer, value)
                Return writer.ToString
            End Using
        End Function

        ''' <summary>
        ''' Runs DDL statements on a SQLite file (created when missing).
        ''' </summary>
        Friend Shared Sub Execute(file As String, ParamArray statements As String())
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("Mono.Data.Sqlite")
            Using connection As DbConnection = factory.CreateConnection
                connection.ConnectionString = "Data Source=" & file
                connection.Open()
                For Each statement As String In statements
                    Using command As DbCommand = connection.CreateCommand
                        command.CommandText = statement
                        command.ExecuteNonQuery()
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The rows of a query on a SQLite file, each as its values.
        ''' </summary>
        Friend Shared Function Query(file As String, sql As String) As List(Of Object())
            Dim rows As New List(Of Object())
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("Mono.Data.Sqlite")
            Using connection As DbConnection = factory.CreateConnection
                connection.ConnectionString = "Data Source=" & file
                connection.Open()
                Using command As DbCommand = connection.CreateCommand
                    command.CommandText = sql
                    Using reader As DbDataReader = command.ExecuteReader
                        While reader.Read
                            Dim values(reader.FieldCount - 1) As Object
                            reader.GetValues(values)
                            rows.Add(values)
                        End While
                    End Using
                End Using
            End Using
            Return rows
        End Function

    End Class

End Namespace
