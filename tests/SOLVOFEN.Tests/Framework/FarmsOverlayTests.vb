Imports System.IO
Imports System.Xml.Serialization
Imports ESRI.ArcGIS.Geodatabase
Imports SOLVOFEN.AO.Framework.Farms
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

Namespace AOFramework

    ''' <summary>
    ''' The Farms overlay layer (from a feature class, XML and plain stored forms) and the
    ''' Overlay results table, on SQLite files the tests write.
    ''' </summary>
    Public Class FarmsOverlayTests
        Inherits TestKit

        ''' <summary>
        ''' Each test starts from a test file holding a Soils class whose columns exercise the
        ''' layer's field filtering, because xUnit makes a new instance, and so runs this
        ''' constructor, for every test. The tests build a FarmsOverlayLayer in three ways: from an
        ''' opened feature class, through XmlSerializer, and from the pipe-separated plain form read
        ''' by Deserialize. They then reopen it and check that per-field overlay settings survive
        ''' the reconnection. The last test builds the Overlay results table as create DDL, then
        ''' alter DDL, against a project database. Layer connection text is compared with the
        ''' TestKit FileName throughout.
        ''' </summary>
        Public Sub New()
            ' OBJECTID, Shape and Photo are the kinds of column the layer drops, which leaves
            ' MUSYM and PI; VARCHAR(10) is where the Length of 10 checked below comes from.
            Execute("CREATE TABLE Soils (OBJECTID INTEGER PRIMARY KEY, Shape POLYGON, MUSYM VARCHAR(10), PI DOUBLE, Photo BLOB)")
        End Sub

        <Fact>
        Public Sub LayerFromAFeatureClassKeepsItsOverlayFieldsThroughXmlAndReopens()
            ' The layer takes its fields, workspace type, connection and class name from the open
            ' class; for this local file the connection info is just the file name.
            Dim layer As New FarmsOverlayLayer(Open().OpenFeatureClass("Soils"))
            layer.LayerIdentifier = "Soils"

            ' OID, geometry and blob fields are left out.
            Assert.Equal(New String() {"MUSYM", "PI"}, layer.Fields.Select(Function(f) f.Name).ToArray)
            Assert.Equal(TypeCode.String, layer.Fields("MUSYM").DataType)
            ' The lookup by "musym" finds MUSYM, so the Fields indexer ignores case.
            Assert.Equal(10, layer.Fields("musym").Length)
            Assert.Equal(TypeCode.Double, layer.Fields("PI").DataType)
            ' Asking for a dropped field gives Nothing rather than an error.
            Assert.Null(layer.Fields("Photo"))
            Assert.Equal(esriWorkspaceType.esriLocalDatabaseWorkspace, layer.GDBType)
            Assert.Equal(FileName, layer.ConnectionInfo)
            Assert.Equal("Soils", layer.FeatureclassName)

            Dim field As FarmsOverlayField = layer.Fields("MUSYM")
            field.IncludeInOverlay = True
            ' SoilTypeColumn is what later reads back as "SoilType" on the deserialized copy.
            field.OverlayColumnName = FarmsOverlayTable.SoilTypeColumn
            layer.Fields("MUSYM") = field
            layer.LabelField = "MUSYM"

            Dim serializer As New XmlSerializer(GetType(FarmsOverlayLayer))
            Dim xml As New StringWriter
            serializer.Serialize(xml, layer)
            ' The copy is made from XML text alone, so it starts with no open connection.
            Dim copy As FarmsOverlayLayer = CType(serializer.Deserialize(New StringReader(xml.ToString)), FarmsOverlayLayer)

            ' A LayerIdentifier of "Soils" comes back as LayerType SoilsLayer.
            Assert.Equal(FarmsLayerType.SoilsLayer, copy.LayerType)
            Assert.Equal(FileName, copy.ConnectionInfo)
            Assert.Equal("MUSYM", copy.LabelField)
            Assert.Equal(2, copy.Fields.Count)
            Assert.True(copy.Fields("MUSYM").IncludeInOverlay)
            Assert.Equal("SoilType", copy.Fields("MUSYM").OverlayColumnName)
            Assert.False(copy.Fields("PI").IncludeInOverlay)
            Assert.False(copy.IsConnectionOpen)

            ' Reopening from the stored connection info and class name keeps the field settings
            ' read from XML.
            copy.OpenFeatureClass(0)
            Assert.True(copy.IsConnectionOpen)
            Assert.True(copy.Fields("MUSYM").IncludeInOverlay)
            copy.CloseConnection()
            Assert.False(copy.IsConnectionOpen)

            ' A clone has its own fields.
            Dim clone As FarmsOverlayLayer = copy.Clone
            ' Changing the clone's PI field must leave the copy's PI field unset.
            clone.Fields("PI").IncludeInOverlay = True
            Assert.False(copy.Fields("PI").IncludeInOverlay)

            ' A missing geodatabase or feature class leaves the connection closed.
            copy.FeatureclassName = "Landuse"
            ' Asking for a class the file lacks fails quietly, with no exception, and leaves the
            ' layer closed.
            copy.OpenFeatureClass(0)
            Assert.False(copy.IsConnectionOpen)
            ' This path in the test folder names no file, so OpenConnection alone also leaves the
            ' layer closed.
            copy.ConnectionInfo = Path.Combine(Folder, "missing.mdb")
            copy.OpenConnection(0)
            Assert.False(copy.IsConnectionOpen)
        End Sub

        <Fact>
        Public Sub PlainStoredLayerOpensItsRemoteGeodatabaseAndRoundTripsAsXml()
            Dim layer As New FarmsOverlayLayer With {.LayerIdentifier = "Soils"}
            ' The CONNECTION value holds its own '=' and ';' characters, so only '|' can separate
            ' entries. FIELDS pairs a field name with its overlay column, here MUSYM with
            ' SoilType.
            layer.Deserialize("FEATURECLASS=Soils|GDBTYPE=esriRemoteDatabaseWorkspace|GDBDESCRIPTION=Remote Database|CONNECTION=SERVER=gis;DATABASE=" & FileName &
                              "|VERSION=SDE.DEFAULT|OSAUTHENTICATION=False|LABELFIELD=MUSYM|FIELDS=MUSYM:SoilType")
            ' With OSAUTHENTICATION=False the layer reports AuthenticationType "Database", and the
            ' login set here is what the opened workspace uses.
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
            ' The layer built from the remote class rebuilds its connection text from the
            ' workspace properties, which adds an empty INSTANCE entry, so the text differs from
            ' the stored one.
            Assert.Equal("SERVER=gis;INSTANCE=;DATABASE=" & FileName, fromClass.ConnectionInfo)
            Assert.Equal("SDE.DEFAULT", fromClass.FeatureclassVersion)

            Dim serializer As New XmlSerializer(GetType(FarmsOverlayLayer))
            Dim xml As New StringWriter
            serializer.Serialize(xml, layer)
            Dim copy As FarmsOverlayLayer = CType(serializer.Deserialize(New StringReader(xml.ToString)), FarmsOverlayLayer)
            Assert.Equal(layer.ConnectionInfo, copy.ConnectionInfo)
            ' The password is kept in the XML form, so a copy can reconnect.
            Assert.Equal("secret", copy.Password)
            ' The data type learned on opening is also written to XML.
            Assert.Equal(TypeCode.String, copy.Fields("MUSYM").DataType)
        End Sub

        <Fact>
        Public Sub OverlayTableIsCreatedThenAlteredToAValidSchema()
            Dim project As SolvofenProject = OpenProject("Farms", SolvofenProductCode.FARMS, False, "CREATE TABLE Other (ID INTEGER)")
            Dim message As String = ""
            ' An empty DataTable has none of the Overlay columns, so the schema is invalid and
            ' GetCreateTable supplies the DDL.
            Dim overlay As New FarmsOverlayTable(project.DBConnection, New DataTable(FarmsOverlayTable.TableName), project.DefaultSchema)
            Assert.False(overlay.SchemaIsValid)
            Assert.True(project.PerformDDL(overlay.GetCreateTable, message), message)

            ' The table is read back from the database through NonSystemTables; with an empty
            ' schema the statements name the bare table.
            overlay = New FarmsOverlayTable(project.DBConnection, project.NonSystemTables("", False, False, "").Tables("Overlay"), "")
            Assert.True(overlay.SchemaIsValid)
            ' A table with every column needs no alter statements.
            Assert.Empty(overlay.GetAlterTable)
            Assert.Equal(GetType(String), overlay.Table.Columns(FarmsOverlayTable.PinColumn).DataType)
            Assert.Equal(FarmsOverlayTable.TextLength, overlay.Table.Columns(FarmsOverlayTable.SoilTypeColumn).MaxLength)
            Assert.Equal(GetType(Double), overlay.Table.Columns(FarmsOverlayTable.AcresColumn).DataType)
            Assert.Equal(GetType(DateTime), overlay.Table.Columns(FarmsOverlayTable.OverlayDateColumn).DataType)

            ' A table with only some of the columns gets the others added.
            Assert.True(project.PerformDDL(New List(Of String) From {"DROP TABLE Overlay", "CREATE TABLE Overlay (PIN VARCHAR(50), Acres FLOAT)"}, message), message)
            overlay = New FarmsOverlayTable(project.DBConnection, project.NonSystemTables("", False, False, "").Tables("Overlay"), "")
            Assert.False(overlay.SchemaIsValid)
            ' Only PIN and Acres exist, so GetAlterTable gives four statements, and running them
            ' makes the table valid.
            Assert.Equal(4, overlay.GetAlterTable.Count)
            Assert.True(project.PerformDDL(overlay.GetAlterTable, message), message)
            overlay = New FarmsOverlayTable(project.DBConnection, project.NonSystemTables("", False, False, "").Tables("Overlay"), "")
            Assert.True(overlay.SchemaIsValid)

            ' With a schema the statements name the schema's table.
            Assert.StartsWith("CREATE TABLE dbo.Overlay (PIN VARCHAR(50), SoilType VARCHAR(50), ProductivityIndex FLOAT",
                              New FarmsOverlayTable(Nothing, New DataTable, "dbo").GetCreateTable.Single)
        End Sub

    End Class

End Namespace
