Imports System.Data.Common
Imports System.IO
Imports System.Xml.Serialization
Imports ESRI.ArcGIS.Geodatabase
Imports SOLVOFEN.AO.Framework.Farms
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

Namespace AOFramework

    ''' <summary>
    ''' The Farms overlay layer (from a feature class, XML and plain stored forms, layer type) and the
    ''' Overlay results table, on SQLite files the tests write.
    ''' </summary>
    Public Class FarmsOverlayTests
        Implements IDisposable

        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath, "FarmsOverlayTests" & Guid.NewGuid.ToString("N"))

        Public Sub New()
            Directory.CreateDirectory(_folder)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Directory.Delete(_folder, True)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' A SQLite file holding what the statements create.
        ''' </summary>
        Friend Shared Function CreateDatabase(fileName As String, ParamArray statements() As String) As String
            Using connection As DbConnection = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
                connection.ConnectionString = "Data Source=" & fileName
                connection.Open()
                For Each statement As String In statements
                    Using command As DbCommand = connection.CreateCommand()
                        command.CommandText = statement
                        command.ExecuteNonQuery()
                    End Using
                Next
            End Using
            Return fileName
        End Function

        Private Function CreateSoilsGeodatabase() As String
            Return CreateDatabase(Path.Combine(_folder, "soils.mdb"), "CREATE TABLE Soils (OBJECTID INTEGER PRIMARY KEY, Shape POLYGON, MUSYM VARCHAR(10), PI DOUBLE, Photo BLOB)")
        End Function

        <Fact>
        Public Sub LayerFromAFeatureClassKeepsItsOverlayFieldsThroughXmlAndReopens()
            Dim gdb As String = CreateSoilsGeodatabase()
            Dim workspace As IWorkspace = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactoryClass().OpenFromFile(gdb, 0)
            Dim layer As New FarmsOverlayLayer(DirectCast(workspace, IFeatureWorkspace).OpenFeatureClass("Soils"))
            layer.LayerIdentifier = "Soils"

            ' OID, geometry and blob fields are left out.
            Assert.Equal(New String() {"MUSYM", "PI"}, layer.Fields.Select(Function(f) f.Name).ToArray)
            Assert.Equal(TypeCode.String, layer.Fields("MUSYM").DataType)
            Assert.Equal(10, layer.Fields("musym").Length)
            Assert.Equal(TypeCode.Double, layer.Fields("PI").DataType)
            Assert.Null(layer.Fields("Photo"))
            Assert.Equal(esriWorkspaceType.esriLocalDatabaseWorkspace, layer.GDBType)
            Assert.Equal(gdb, layer.ConnectionInfo)
            Assert.Equal("Soils", layer.FeatureclassName)

            Dim field As FarmsOverlayField = layer.Fields("MUSYM")
            field.IncludeInOverlay = True
            field.OverlayColumnName = FarmsOverlayTable.SoilTypeColumn
            layer.Fields("MUSYM") = field
            layer.LabelField = "MUSYM"

            Dim serializer As New XmlSerializer(GetType(FarmsOverlayLayer))
            Dim xml As New StringWriter
            serializer.Serialize(xml, layer)
            Dim copy As FarmsOverlayLayer = CType(serializer.Deserialize(New StringReader(xml.ToString)), FarmsOverlayLayer)

            Assert.Equal(FarmsLayerType.SoilsLayer, copy.LayerType)
            Assert.Equal(gdb, copy.ConnectionInfo)
            Assert.Equal("MUSYM", copy.LabelField)
            Assert.Equal(2, copy.Fields.Count)
            Assert.True(copy.Fields("MUSYM").IncludeInOverlay)
            Assert.Equal("SoilType", copy.Fields("MUSYM").OverlayColumnName)
            Assert.False(copy.Fields("PI").IncludeInOverlay)
            Assert.False(copy.IsConnectionOpen)

            copy.OpenFeatureClass(0)
            Assert.True(copy.IsConnectionOpen)
            Assert.True(copy.Fields("MUSYM").IncludeInOverlay)
            copy.CloseConnection()
            Assert.False(copy.IsConnectionOpen)

            ' A clone has its own fields.
            Dim clone As FarmsOverlayLayer = copy.Clone
            clone.Fields("PI").IncludeInOverlay = True
            Assert.False(copy.Fields("PI").IncludeInOverlay)

            ' A missing geodatabase or feature class leaves the connection closed.
            copy.FeatureclassName = "Landuse"
            copy.OpenFeatureClass(0)
            Assert.False(copy.IsConnectionOpen)
            copy.ConnectionInfo = Path.Combine(_folder, "missing.mdb")
            copy.OpenConnection(0)
            Assert.False(copy.IsConnectionOpen)
        End Sub

        <Fact>
        Public Sub PlainStoredLayerOpensItsRemoteGeodatabaseAndRoundTripsAsXml()
            Dim gdb As String = CreateSoilsGeodatabase()
            Dim layer As New FarmsOverlayLayer With {.LayerIdentifier = "Soils"}
            layer.Deserialize("FEATURECLASS=Soils|GDBTYPE=esriRemoteDatabaseWorkspace|GDBDESCRIPTION=Remote Database|CONNECTION=SERVER=gis;DATABASE=" & gdb &
                              "|VERSION=SDE.DEFAULT|OSAUTHENTICATION=False|LABELFIELD=MUSYM|FIELDS=MUSYM:SoilType")
            layer.Username = "gis" : layer.Password = "secret"

            Assert.Equal(esriWorkspaceType.esriRemoteDatabaseWorkspace, layer.GDBType)
            Assert.Equal("SDE.DEFAULT", layer.FeatureclassVersion)
            Assert.Equal("Database", layer.AuthenticationType)
            Assert.Equal("SoilType", layer.Fields("MUSYM").OverlayColumnName)

            ' Opening brings the fields up to date with the class and keeps their settings.
            layer.OpenFeatureClass(0)
            Assert.True(layer.IsConnectionOpen)
            Assert.Equal(esriWorkspaceType.esriRemoteDatabaseWorkspace, layer.Workspace.Type)
            Assert.Equal("gis", layer.Workspace.ConnectionProperties.GetProperty("USER"))
            Assert.Equal(New String() {"MUSYM", "PI"}, layer.Fields.Select(Function(f) f.Name).ToArray)
            Assert.True(layer.Fields("MUSYM").IncludeInOverlay)
            Assert.Equal(10, layer.Fields("MUSYM").Length)

            ' The layer taken from the remote class keeps its connection properties and version.
            Dim fromClass As New FarmsOverlayLayer(DirectCast(layer.Workspace, IFeatureWorkspace).OpenFeatureClass("Soils"))
            Assert.Equal("SERVER=gis;INSTANCE=;DATABASE=" & gdb, fromClass.ConnectionInfo)
            Assert.Equal("SDE.DEFAULT", fromClass.FeatureclassVersion)

            Dim serializer As New XmlSerializer(GetType(FarmsOverlayLayer))
            Dim xml As New StringWriter
            serializer.Serialize(xml, layer)
            Dim copy As FarmsOverlayLayer = CType(serializer.Deserialize(New StringReader(xml.ToString)), FarmsOverlayLayer)
            Assert.Equal(layer.ConnectionInfo, copy.ConnectionInfo)
            Assert.Equal("secret", copy.Password)
            Assert.Equal(TypeCode.String, copy.Fields("MUSYM").DataType)
        End Sub

        <Theory>
        <InlineData("Parcels", FarmsLayerType.ParcelLayer)>
        <InlineData("soils", FarmsLayerType.SoilsLayer)>
        <InlineData("Drainage Districts", FarmsLayerType.DrainageDistrictsLayer)>
        <InlineData("CRP", FarmsLayerType.CRPLayer)>
        <InlineData("Roads", FarmsLayerType.Other)>
        <InlineData("", FarmsLayerType.Other)>
        Public Sub LayerTypeFollowsTheIdentifier(identifier As String, expected As FarmsLayerType)
            Assert.Equal(expected, New FarmsOverlayLayer With {.LayerIdentifier = identifier}.LayerType)
        End Sub

        <Fact>
        Public Sub OverlayTableIsCreatedThenAlteredToAValidSchema()
            Dim project As New SolvofenProject With {.ProjectName = "Farms", .ProjectType = SolvofenProductCode.FARMS, .DatabaseType = DatabaseTypes.Access,
                                                     .DatabaseName = CreateDatabase(Path.Combine(_folder, "farms.mdb"), "CREATE TABLE Other (ID INTEGER)")}
            Dim message As String = ""
            Assert.True(project.OpenConnection(message), message)
            Try
                Dim overlay As New FarmsOverlayTable(project.DBConnection, New DataTable(FarmsOverlayTable.TableName), project.DefaultSchema)
                Assert.False(overlay.SchemaIsValid)
                Assert.True(project.PerformDDL(overlay.GetCreateTable, message), message)

                overlay = New FarmsOverlayTable(project.DBConnection, project.NonSystemTables("", False, False, "").Tables("Overlay"), "")
                Assert.True(overlay.SchemaIsValid)
                Assert.Empty(overlay.GetAlterTable)
                Assert.Equal(GetType(String), overlay.Table.Columns(FarmsOverlayTable.PinColumn).DataType)
                Assert.Equal(FarmsOverlayTable.TextLength, overlay.Table.Columns(FarmsOverlayTable.SoilTypeColumn).MaxLength)
                Assert.Equal(GetType(Double), overlay.Table.Columns(FarmsOverlayTable.AcresColumn).DataType)
                Assert.Equal(GetType(DateTime), overlay.Table.Columns(FarmsOverlayTable.OverlayDateColumn).DataType)

                ' A table with only some of the columns gets the others added.
                Assert.True(project.PerformDDL(New List(Of String) From {"DROP TABLE Overlay", "CREATE TABLE Overlay (PIN VARCHAR(50), Acres FLOAT)"}, message), message)
                overlay = New FarmsOverlayTable(project.DBConnection, project.NonSystemTables("", False, False, "").Tables("Overlay"), "")
                Assert.False(overlay.SchemaIsValid)
                Assert.Equal(4, overlay.GetAlterTable.Count)
                Assert.True(project.PerformDDL(overlay.GetAlterTable, message), message)
                overlay = New FarmsOverlayTable(project.DBConnection, project.NonSystemTables("", False, False, "").Tables("Overlay"), "")
                Assert.True(overlay.SchemaIsValid)

                ' With a schema the statements name the schema's table.
                Assert.StartsWith("CREATE TABLE dbo.Overlay (PIN VARCHAR(50), SoilType VARCHAR(50), ProductivityIndex FLOAT",
                                  New FarmsOverlayTable(Nothing, New DataTable, "dbo").GetCreateTable.Single)
            Finally
                project.CloseConnection()
            End Try
        End Sub

    End Class

End Namespace
