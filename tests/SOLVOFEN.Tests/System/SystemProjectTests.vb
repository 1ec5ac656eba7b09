Imports System.IO
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

Namespace SolvofenSystem

    ''' <summary>
    ''' Projects on SQLite files the tests write (an Access project database is a SQLite file here):
    ''' connection, setup table, tables, DDL, identities and the connection dialog.
    ''' </summary>
    Public Class SystemProjectTests
        Inherits TestKit

        ''' <summary>
        ''' The project opens without its setup table, so the file has no SolvofenSetup table yet;
        ''' the test takes that table through missing, created, dropped with the connection, refused
        ''' while closed and reread from the file.
        ''' </summary>
        <Fact>
        Public Sub SetupTableIsCreatedOnlyWhenAskedAndNeedsAnOpenConnection()
            Dim project As SolvofenProject = OpenProject("County", SolvofenProductCode.FARMS, False)
            Dim message As String = ""

            ' With create False, a missing table is an error reported through message, and
            ' SetupTable stays Nothing rather than holding an empty table.
            Assert.False(project.OpenSetupTable(message, False))
            Assert.Equal("The setup table, SolvofenSetup, does not exist in the project, County.", message)
            Assert.Null(project.SetupTable)

            ' With create True, the same call makes the table in the file and loads it with no
            ' rows.
            Assert.True(project.OpenSetupTable(message, True))
            Assert.Equal(0, project.SetupTable.Table.Rows.Count)
            ' Closing drops both the connection and the setup table, so any later use needs
            ' OpenConnection first.
            project.CloseConnection()
            Assert.Null(project.SetupTable)
            Assert.Null(project.DBConnection)

            ' The closed-connection check comes before the existence check, so the message names
            ' the connection, not the table.
            Assert.False(project.OpenSetupTable(message, False))
            Assert.Equal("The connection to the project, County, is not open.", message)
            Assert.True(project.OpenConnection(message))
            ' The table made earlier is now read back from the file, so create False succeeds.
            Assert.True(project.OpenSetupTable(message, False))
            project.CloseConnection()

            ' The clone points at a file that isn't there; OpenConnection must fail with a message
            ' and must not make an empty database in its place.
            Dim missing As SolvofenProject = project.Clone
            missing.DatabaseName = project.DatabaseName & ".gone"
            Assert.False(missing.OpenConnection(message))
            Assert.Contains("does not exist", message)
            Assert.False(File.Exists(missing.DatabaseName))
        End Sub

        <Fact>
        Public Sub SetupTableSelectsInsertsReplacesDeletesAndListsComponents()
            ' Setup rows are keyed by product, user, section and variable name, and each row also
            ' holds a type and a value.
            Dim setup As SolvofenSetupTable = OpenProject("County", SolvofenProductCode.FARMS, True).SetupTable

            setup.InsertSetting("FARMS", "Any", "FARMS", "CountyName", "String", "Lee")
            ' This has the same four keys as the line before, so it replaces Lee with Ogle rather
            ' than adding a row; six inserts therefore leave five rows.
            setup.InsertSetting("FARMS", "Any", "FARMS", "CountyName", "String", "Ogle")
            setup.InsertSetting("FARMS", "Any", "OverlayLayers", "Soils", "String", "<a>x|y</a>")
            setup.InsertSetting("FARMS", "Any", "OverlayLayers", "Parcels", "String", "plain")
            ' This row is for a named user rather than Any, and SelectComponents for user Any
            ' below does not return it.
            setup.InsertSetting("FARMS", "DOMAIN\user", "OverlayLayers", "Soils", "String", "secret")
            ' An empty variable name is a key of its own, separate from the other names in the
            ' section.
            setup.InsertSetting("FARMS", "Any", "OverlayLayers", "", "String", "blank name")

            Assert.Equal("Ogle", setup.SelectVariableValue("FARMS", "Any", "FARMS", "CountyName"))
            ' An unknown variable gives an empty string rather than Nothing or an error.
            Assert.Equal("", setup.SelectVariableValue("FARMS", "Any", "FARMS", "StateCode"))
            Assert.Equal(5, setup.Table.Rows.Count)
            ' Rows come back Unchanged, so each insert is written and accepted at once rather than
            ' left pending for Update.
            Assert.Equal(DataRowState.Unchanged, setup.Table.Rows(0).RowState)

            ' Name "" deletes only the row named "".
            setup.DeleteSetting("FARMS", "Any", "OverlayLayers", "")
            ' SelectComponents sets the delimiter through this argument and joins each row's name,
            ' type and value with it.
            Dim delimiter As Char = Nothing
            Dim components As String() = setup.SelectComponents("FARMS", "Any", "OverlayLayers", delimiter)
            ' A '|' delimiter would split the Soils value '<a>x|y</a>' into extra parts.
            Assert.NotEqual("|"c, delimiter)
            ' Only the two Any rows remain, and Parcels comes before Soils although it was
            ' inserted after it.
            Assert.Equal(2, components.Length)
            Assert.Equal({"Parcels", "String", "plain"}, components(0).Split(delimiter))
            Assert.Equal({"Soils", "String", "<a>x|y</a>"}, components(1).Split(delimiter))
            ' The five rows less the one named "".
            Assert.Equal(4, setup.Table.Rows.Count)

            ' Values stay parameters: quotes are stored as typed.
            setup.InsertSetting("FARMS", "Any", "FARMS", "O'Brien", "String", "it's")
            ' The name holds a quote too, and the lookup by that name still finds the row.
            Assert.Equal("it's", setup.SelectVariableValue("FARMS", "Any", "FARMS", "O'Brien"))
        End Sub

        <Fact>
        Public Sub SetupTableUpdateWritesTheGridsAddedChangedAndDeletedRows()
            Dim project As SolvofenProject = OpenProject("County", SolvofenProductCode.FARMS, True)
            ' The grid edits below go straight into the DataTable the setup table holds, and
            ' Update then has to write each kind of change back to the file.
            Dim setup As SolvofenSetupTable = project.SetupTable
            setup.InsertSetting("FARMS", "Any", "Report", "Title", "String", "Old")
            setup.InsertSetting("FARMS", "Any", "Report", "Gone", "String", "x")
            setup.InsertSetting("FARMS", "Any", "Report", "Renamed", "String", "r")

            Dim table As DataTable = setup.Table
            ' A DataView sorted on VBVariableName lets Find locate rows by name; the three names
            ' are distinct within this section.
            Dim view As New DataView(table) With {.Sort = "VBVariableName"}
            view(view.Find("Title"))("VBVariableValue") = "New"
            ' This changes a key column, so after reload the old name must be gone and the value
            ' must sit under the new name.
            view(view.Find("Renamed"))("VBVariableName") = "Moved"
            ' Deleting through the view marks the row Deleted in the table, and Update turns that
            ' into a delete.
            view(view.Find("Gone")).Delete()
            ' Values go in the table's column order: product, user, section, name, type, value.
            table.Rows.Add("FARMS", "Any", "Report", "Pages", "Int32", "3")
            ' The same keys twice break the table's primary key, as the grid expects.
            Assert.Throws(Of ConstraintException)(Sub() table.Rows.Add("FARMS", "Any", "Report", "Pages", "Int32", "4"))

            ' Update writes the added, modified and deleted rows and then accepts them, which is
            ' why GetChanges is Nothing afterwards.
            setup.Update(table)

            Assert.Null(table.GetChanges)
            ' Reopening reads the file again, so the checks below see what reached the database
            ' and not what is held in memory.
            project.CloseConnection()
            project.OpenConnection("")
            project.OpenSetupTable("", False)
            setup = project.SetupTable
            Assert.Equal("New", setup.SelectVariableValue("FARMS", "Any", "Report", "Title"))
            Assert.Equal("3", setup.SelectVariableValue("FARMS", "Any", "Report", "Pages"))
            Assert.Equal("r", setup.SelectVariableValue("FARMS", "Any", "Report", "Moved"))
            Assert.Equal("", setup.SelectVariableValue("FARMS", "Any", "Report", "Renamed"))
            Assert.Equal("", setup.SelectVariableValue("FARMS", "Any", "Report", "Gone"))
            ' The three rows are Title, Moved and Pages: three inserted, one deleted and one
            ' added.
            Assert.Equal(3, setup.Table.Rows.Count)
        End Sub

        <Fact>
        Public Sub NonSystemTablesGiveColumnTypesAndLengthsAfterDDL()
            ' PerformDDL runs each statement in order and reports failure through its result and
            ' message; NonSystemTables reads the schema back as DataTables with typed columns.
            Dim project As SolvofenProject = OpenProject("County", SolvofenProductCode.FARMS, False)
            Dim message As String = ""
            ' The second argument to Assert.True shows the DDL error if the call fails.
            Assert.True(project.PerformDDL(New List(Of String) From {
                "CREATE TABLE Overlay (PIN VARCHAR(20), ACRES DOUBLE, SOILS INTEGER, OVERLAID DATETIME, NOTE TEXT)",
                "CREATE VIEW OverlayPins AS SELECT PIN FROM Overlay"}, message), message)

            ' Only the table comes back here, because the view is listed only when the second
            ' argument is True, as the call below shows.
            Dim tables As DataSet = project.NonSystemTables(project.DefaultSchema, False, False, "")
            Assert.Equal({"Overlay"}, tables.Tables.Cast(Of DataTable).Select(Function(t) t.TableName).ToArray)
            Dim overlay As DataTable = tables.Tables("Overlay")
            Assert.Equal(GetType(String), overlay.Columns("PIN").DataType)
            Assert.Equal(20, overlay.Columns("PIN").MaxLength)
            Assert.Equal(GetType(Double), overlay.Columns("ACRES").DataType)
            ' INTEGER maps to Long (Int64), not Integer.
            Assert.Equal(GetType(Long), overlay.Columns("SOILS").DataType)
            Assert.Equal(GetType(DateTime), overlay.Columns("OVERLAID").DataType)
            ' TEXT has no declared length, so the test asks only for a length above 255 and not a
            ' fixed number.
            Assert.True(overlay.Columns("NOTE").MaxLength > 255)
            Assert.Equal(0, overlay.Rows.Count)

            ' An empty schema name works here like DefaultSchema.
            Assert.True(project.NonSystemTables("", True, False, "").Tables.Contains("OverlayPins"))
            ' The last argument is a name pattern; Soil* matches neither Overlay nor OverlayPins.
            Assert.Equal(0, project.NonSystemTables("", True, False, "Soil*").Tables.Count)

            ' The first failing statement stops the run; the ones before it stay done.
            Assert.False(project.PerformDDL(New List(Of String) From {"ALTER TABLE Overlay ADD COLUMN LABEL VARCHAR(30)", "ALTER TABLE Missing ADD COLUMN X INTEGER",
                                                                      "ALTER TABLE Overlay ADD COLUMN NEVER INTEGER"}, message))
            ' The error message names the table that failed.
            Assert.Contains("Missing", message)
            overlay = project.NonSystemTables("", False, False, "").Tables("Overlay")
            ' LABEL was added before the failure and keeps its length of 30, while NEVER came
            ' after it and never ran.
            Assert.Equal(30, overlay.Columns("LABEL").MaxLength)
            Assert.False(overlay.Columns.Contains("NEVER"))
        End Sub

        <Fact>
        Public Sub IdentitiesStartWithTheStandardSetAndRoundTrip()
            Dim identities As New SolvofenFarmsPbaIdentities
            ' Deserializing an empty string gives the standard identities PIN and Acreage with
            ' empty values, and key lookups ignore case.
            identities.Deserialize("")
            Assert.Equal({"PIN", "Acreage"}, identities.Keys.ToArray)
            Assert.True(identities.IsRequiredIdentity("pin"))
            ' Acreage is standard but not required; Owner is neither.
            Assert.False(identities.IsRequiredIdentity("Acreage"))
            Assert.True(identities.IsStandardIdentity("Acreage"))
            Assert.False(identities.IsStandardIdentity("Owner"))

            ' Setting an existing key replaces its value in place, so the key order stays PIN,
            ' Acreage.
            identities("PIN") = "PARCEL_NO"
            identities.Add("Owner", "OWNER_NAME")
            Dim restored As New SolvofenFarmsPbaIdentities
            ' Serialize and Deserialize keep the key order and the empty values, so Owner ends up
            ' third.
            restored.Deserialize(identities.Serialize)
            Assert.Equal({"PIN", "Acreage", "Owner"}, restored.Keys.ToArray)
            Assert.Equal("PARCEL_NO", restored("pin"))
            Assert.Equal("", restored("Acreage"))
            Assert.Equal("OWNER_NAME", restored.Item("Owner"))

            ' A stored set without the standard identities gets them back.
            restored.Clear()
            restored.Add("Owner", "OWNER_NAME")
            identities.Deserialize(restored.Serialize)
            ' Missing standard identities are appended after the stored ones rather than put in
            ' front.
            Assert.Equal({"Owner", "PIN", "Acreage"}, identities.Keys.ToArray)
        End Sub

        <Fact>
        Public Sub ConnectionDialogReturnsTheEditedProjectOnOkAndNothingOnCancel()
            Dim project As New SolvofenProject With {.ProjectName = "Lee", .ProjectType = SolvofenProductCode.FARMS,
                                                     .DatabaseType = DatabaseTypes.Access, .DatabaseName = "lee.mdb"}
            Dim edited As SolvofenProject = Nothing
            ' SetupDialogDriver runs the registered steps when the form shows; EditProject returns
            ' the edited project on OK and Nothing on Cancel.
            Using form As New SolvofenConnectionForm(SolvofenProductCode.FARMS),
                  driver As New Setup.SetupDialogDriver
                driver.Add(Of SolvofenConnectionForm)(
                    Sub(f)
                        ' The project is Access, so the instance box starts disabled.
                        Assert.False(f.TextBoxInstance.Enabled)
                        ' Picking SQL Server enables the server fields, as the user name check
                        ' below confirms.
                        f.Controls("ComboBoxDatabaseType").Text = "SQL Server"
                        f.Controls("TextBoxProjectName").Text = "Ogle"
                        f.TextBoxInstance.Text = "gisserver"
                        f.TextBoxDatabaseName.Text = "farms"
                        f.TextBoxUserName.Text = "assessor"
                        f.TextBoxPassword.Text = "pw"
                        Assert.True(f.TextBoxUserName.Enabled)
                        f.ButtonOK.PerformClick()
                    End Sub)
                edited = form.EditProject(Nothing, project)
                Assert.Empty(driver.Errors)
            End Using
            Assert.Equal("Ogle", edited.ProjectName)
            Assert.Equal(SolvofenProductCode.FARMS, edited.ProjectType)
            Assert.Equal(DatabaseTypes.MSSqlServer, edited.DatabaseType)
            ' The SQL Server default schema dbo is filled in even though no step typed it.
            Assert.Equal("dbo", edited.DefaultSchema)
            Assert.Equal("farms ON gisserver", edited.DatabaseName & " ON " & edited.Instance)
            ' A user name and password were given, so OS authentication is off.
            Assert.False(edited.IsOSAuthentication)
            Assert.Equal("assessor", edited.UserName)
            ' The passed project keeps its name, so EditProject returned a separate object.
            Assert.Equal("Lee", project.ProjectName)

            Using form As New SolvofenConnectionForm(SolvofenProductCode.PBA),
                  driver As New Setup.SetupDialogDriver
                driver.Add(Of SolvofenConnectionForm)(Sub(f) f.ButtonCancel.PerformClick())
                ' Cancel gives Nothing.
                Assert.Null(form.EditProject(Nothing, edited))
                ' The caption follows the product passed to the form, and PBA gives the Parcel
                ' Builder title.
                Assert.Equal("Parcel Builder Project Connection", form.Text)
            End Using
        End Sub

    End Class

End Namespace
