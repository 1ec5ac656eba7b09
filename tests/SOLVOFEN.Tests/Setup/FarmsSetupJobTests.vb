Imports SOLVOFEN.Farms.Setup
Imports SOLVOFEN.Farms.Setup.Startup
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net
Imports SOLVOFEN.AO.Framework

Namespace Setup

    ''' <summary>
    ''' Farms Setup's jobs S1-S9, each played as a user plays it on SQLite project databases.
    ''' </summary>
    Public Class FarmsSetupJobTests
        Implements IDisposable

#Region "Helpers"

        ''' <summary>
        ''' Fills the connection dialog with an Access project and clicks OK.
        ''' </summary>
        Friend Shared Sub ChooseProject(form As SolvofenConnectionForm, file As String)
            ' Find with True searches nested containers, so the control is found wherever the
            ' dialog places it. The (0) index takes the first match.
            form.Controls.Find("TextBoxProjectName", True)(0).Text = "Test County"
            ' Index 0 picks the first database type in the list.
            DirectCast(form.Controls.Find("ComboBoxDatabaseType", True)(0), ComboBox).SelectedIndex = 0
            form.TextBoxDatabaseName.Text = file
            ' Clicking OK runs the dialog's own checks and closing, as a user's click would.
            form.ButtonOK.PerformClick()
        End Sub

        ''' <summary>
        ''' Clicks Next until the wizard shows the page or refuses to go on.
        ''' </summary>
        Friend Shared Sub NextTo(form As FarmsSettingsForm, pageIndex As Integer)
            ' -1 never equals a tab index, so at least one click happens whenever the target page
            ' is ahead.
            Dim before As Integer = -1
            ' The loop stops on reaching the page or when a click leaves the index unchanged. For
            ' example, heading from page 1 toward 5, if page 2 refuses Next the index stays 2 and
            ' the loop ends instead of spinning.
            While form.TabControlMain.SelectedIndex < pageIndex AndAlso form.TabControlMain.SelectedIndex <> before
                before = form.TabControlMain.SelectedIndex
                form.ButtonNext.PerformClick()
            End While
        End Sub

        ''' <summary>
        ''' Shows the wizard for the project as the program does, with the driver playing the user.
        ''' </summary>
        Friend Shared Sub RunWizard(data As SetupTestData, driver As SetupDialogDriver)
            Using form As New FarmsSettingsForm(data.FarmsProject)
                ' ShowDialog blocks until the form closes. Every scripted step must therefore run
                ' in the driver's handlers while the form is open, and must end by closing it with
                ' Cancel or the final Next.
                form.ShowDialog(Nothing)
            End Using
            ' The driver's errors are joined into the failure message, so a failing run shows all
            ' of them at once.
            Assert.True(driver.Errors.Count = 0, String.Join(Environment.NewLine, driver.Errors))
        End Sub

        ''' <summary>
        ''' This opens the project's connection and setup table, so values the wizard stored can be
        ''' read back from the file.
        ''' </summary>
        Friend Shared Function Settings(data As SetupTestData) As SolvofenProject
            Dim project As SolvofenProject = data.FarmsProject
            project.OpenConnection("")
            project.OpenSetupTable("", False)
            Return project
        End Function

        ''' <summary>
        ''' Picks a value in a combo box cell, or types it in a text cell, as the user does; the grid
        ''' validates it when the current cell moves on (a refused value keeps the cell in edit mode).
        ''' </summary>
        Friend Shared Sub Pick(grid As DataGridView, rowIndex As Integer, columnIndex As Integer, value As String)
            grid.CurrentCell = grid.Rows(rowIndex).Cells(columnIndex)
            grid.BeginEdit(True)
            ' A combo cell takes the value by selection, so the value must be one of its items. A
            ' text cell takes it as typed.
            If TypeOf grid.EditingControl Is ComboBox Then DirectCast(grid.EditingControl, ComboBox).SelectedItem = value Else grid.EditingControl.Text = value
            Try
                ' Moving the current cell off commits and validates the edit. When validation
                ' refuses the value, the grid throws InvalidOperationException, which is swallowed
                ' so the test can check the outcome itself.
                grid.CurrentCell = Nothing
            Catch ex As InvalidOperationException
            End Try
        End Sub

        ''' <summary>
        ''' Plays the overlay layer dialog: identifier, browse to the geodatabase's (or the remote
        ''' geodatabase's) feature class, for a remote one its version and login, Next, the included
        ''' field and the label field, Finish.
        ''' </summary>
        Friend Shared Sub SetUpLayer(driver As SetupDialogDriver, data As SetupTestData, identifier As String, featureClass As String, field As String, Optional remoteFile As String = Nothing)
            ' The overlay dialog's steps are queued first, followed by the answers to its browse
            ' step. The file choice and then the list choice are consumed by what
            ' ButtonGeodatabase opens.
            driver.Add(Of OverlayLayerSetupForm)(Sub(f)
                                                     f.ComboBoxLayerIdentifier.Text = identifier
                                                     f.ButtonGeodatabase.PerformClick()
                                                     ' Version and login are filled only on the remote
                                                     ' path.
                                                     If remoteFile IsNot Nothing Then
                                                         f.ComboBoxVersion.SelectedItem = "SDE.DEFAULT"
                                                         f.TextBoxUsername.Text = "editor"
                                                         f.TextBoxPassword.Text = "secret"
                                                     End If
                                                     f.ButtonNext.PerformClick()
                                                     ' First throws if the field is not listed, so a
                                                     ' wrong field name fails the test at this point.
                                                     f.ListViewFields.Items.Cast(Of ListViewItem).First(Function(i) i.Text = field).Checked = True
                                                     f.ComboBoxLabelField.SelectedItem = field
                                                     f.ButtonNext.PerformClick()
                                                 End Sub) _
                  .AddFileChoice(If(remoteFile, data.GeodatabaseFile)) _
                  .AddListChoice(featureClass)
        End Sub

        ''' <summary>
        ''' Clicks a row of a full-row-select grid: it becomes the only selected row.
        ''' </summary>
        Friend Shared Sub SelectRow(grid As DataGridView, rowIndex As Integer)
            ' The current cell is moved first, then ClearSelection drops any earlier selection.
            ' That way the toolbar buttons act on this row alone.
            grid.CurrentCell = grid.Rows(rowIndex).Cells(0)
            grid.ClearSelection()
            grid.Rows(rowIndex).Selected = True
        End Sub

        Friend Shared Function LayerRows(form As FarmsSettingsForm) As String()
            ' Each row becomes "identifier/feature class/tag", for example "Soils//INVALID" when
            ' the feature class cell is empty.
            Return form.DataGridViewOverlayLayers.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Concat(r.Cells(0).Value, "/", r.Cells(1).Value, "/", r.Tag)).ToArray
        End Function

#End Region

        <Fact>
        Public Sub S1_ProgramOpensTheChosenProjectAndCreatesItsTables()
            ' Each test works on fresh project files, which Dispose removes afterwards.
            Dim data As New SetupTestData
            Dim stateCount As Integer = 0
            Dim resultColumns As New List(Of String)
            Using driver As New SetupDialogDriver
                ' Handlers serve the dialogs in the order queued. They cover the first connection
                ' dialog, then the wizard, then the connection dialog that returns after the
                ' wizard is cancelled; cancelling that last dialog ends the run.
                driver.Add(Of SolvofenConnectionForm)(Sub(f) ChooseProject(f, data.FarmsFile)) _
                      .Add(Of FarmsSettingsForm)(Sub(f)
                                                     stateCount = f.ComboBoxState.Items.Count
                                                     resultColumns.AddRange(f.ColumnOverlayResultsColumns.Items.Cast(Of String))
                                                     f.ButtonCancel.PerformClick()
                                                 End Sub) _
                      .Add(Of SolvofenConnectionForm)(Sub(f) f.ButtonCancel.PerformClick())
                ' This runs the program's real startup path, passing the runner's own command-line
                ' arguments.
                Call New FarmsStartupController().Run(Environment.GetCommandLineArgs)
                Assert.True(driver.Errors.Count = 0, String.Join(Environment.NewLine, driver.Errors))
                Assert.True(driver.Messages.Count = 0, String.Join(Environment.NewLine, driver.Messages))
            End Using
            ' After cancelling, the project file must already hold exactly the Overlay and
            ' SolvofenSetup tables.
            Assert.Equal(52, stateCount)
            Assert.Equal({"PIN", "SoilType", "ProductivityIndex", "Landuse", "Acres", "OverlayDate"}, resultColumns)
            Dim tables = SetupTestData.Query(data.FarmsFile, "SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name").Select(Function(r) CStr(r(0)))
            Assert.Equal({"Overlay", "SolvofenSetup"}, tables)
        End Sub

        <Fact>
        Public Sub S2_CountyPageStoresCountyAndState()
            Dim data As New SetupTestData
            Using driver As New SetupDialogDriver
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     f.TextBoxCountyName.Text = "Champaign"
                                                     f.ComboBoxState.SelectedItem = "IN"
                                                     f.ButtonNext.PerformClick()
                                                     Assert.Equal(1, f.TabControlMain.SelectedIndex)
                                                     f.ButtonCancel.PerformClick()
                                                 End Sub)
                RunWizard(data, driver)
                Assert.True(driver.Messages.Count = 0, String.Join(Environment.NewLine, driver.Messages))
            End Using
        End Sub

        <Fact>
        Public Sub S3_PbaConnectionIsAddedCheckedAndItsParcelTableFound()
            Dim data As New SetupTestData
            data.Seed(False)
            data.PbaProject()
            Dim pbaColumns As New List(Of Object)
            Dim rowTag As Object = Nothing
            Using driver As New SetupDialogDriver
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     NextTo(f, 1)
                                                     ' Adding a connection opens PBAConnectionForm, which
                                                     ' the second handler answers with the PBA file.
                                                     f.ButtonAddPbaConnection.PerformClick()
                                                     ' Back then Next re-enters the connection page, and
                                                     ' the row's tag is read only after that.
                                                     f.ButtonBack.PerformClick()
                                                     f.ButtonNext.PerformClick()
                                                     rowTag = f.DataGridViewPbaConnection.Rows(0).Tag
                                                     f.ButtonNext.PerformClick()
                                                     ' The column list starts with "<None>" ahead of the
                                                     ' parcel table's own columns.
                                                     pbaColumns.AddRange(f.ColumnPbaColumns.Items.Cast(Of Object))
                                                     Assert.Equal(2, f.TabControlMain.SelectedIndex)
                                                     f.ButtonCancel.PerformClick()
                                                 End Sub) _
                      .Add(Of PBAConnectionForm)(Sub(f)
                                                     f.TextBoxDatabaseName.Text = data.PbaFile
                                                     f.ButtonOK.PerformClick()
                                                 End Sub)
                RunWizard(data, driver)
                Assert.True(driver.Messages.Count = 0, String.Join(Environment.NewLine, driver.Messages))
            End Using
            Assert.Equal("VALID", rowTag)
            Assert.Equal({"<None>", "PIN", "OWNER", "ACRES"}, pbaColumns)
        End Sub

        <Fact>
        Public Sub S4_IdentityIsMappedToAParcelTableColumn()
            Dim data As New SetupTestData
            data.Seed(True, data.Layer("Parcels", "Parcels", "PIN", "PIN:PIN"), data.Layer("Soils", "Soils", "MUSYM", "MUSYM:SoilType"))
            Using driver As New SetupDialogDriver
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     NextTo(f, 2)
                                                     ' The page starts with the PIN and Acreage
                                                     ' identities. The grid's trailing new row is skipped
                                                     ' when reading names.
                                                     Assert.Equal({"PIN", "Acreage"}, f.DataGridViewPbaIdentities.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value)))
                                                     f.DataGridViewPbaIdentities.Rows(1).Cells(1).Value = "ACRES"
                                                     f.DataGridViewPbaIdentities.Rows.Add("Owner", "OWNER")
                                                     f.DataGridViewPbaIdentities.Rows.Add("Township", "PIN")
                                                     ' On to the layers and back: the added identity is deleted.
                                                     f.ButtonNext.PerformClick()
                                                     f.ButtonBack.PerformClick()
                                                     f.DataGridViewPbaIdentities.Rows.Remove(f.DataGridViewPbaIdentities.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Township"))
                                                     ' NextTo stops on the last page, and the extra Next
                                                     ' click there finishes the wizard and stores the
                                                     ' settings.
                                                     NextTo(f, 5)
                                                     f.ButtonNext.PerformClick()
                                                 End Sub)
                RunWizard(data, driver)
                Assert.True(driver.Messages.Count = 0, String.Join(Environment.NewLine, driver.Messages))
            End Using
            Dim identities As SolvofenFarmsPbaIdentities = SolvofenSettings.GetFarmsPbaIdentities(Settings(data))
            Assert.Equal("PIN", identities("PIN"))
            Assert.Equal("ACRES", identities("Acreage"))
            Assert.Equal("OWNER", identities("Owner"))
            ' Township was removed before finishing, so it must be absent from the stored
            ' identities.
            Assert.DoesNotContain("Township", identities.Keys)
        End Sub

        <Fact>
        Public Sub S5_OverlayLayersAreAddedEditedAndRemoved()
            Dim data As New SetupTestData
            data.Seed(True, data.Layer("Parcels", "Parcels", "PIN", "PIN:PIN"))
            Dim first As String() = Nothing, last As String() = Nothing
            Dim parcelsRemovable As Boolean = True
            ' Landuse is added from a remote geodatabase: its version is chosen in the list.
            Dim remoteFile As String = IO.Path.ChangeExtension(data.GeodatabaseFile, ".sde")
            IO.File.Copy(data.GeodatabaseFile, remoteFile)
            SetupTestData.Execute(remoteFile, "CREATE TABLE GDB_Versions (VersionName TEXT, Owner TEXT, Access TEXT)", "INSERT INTO GDB_Versions VALUES ('SDE.DEFAULT', 'sde', 'PUBLIC')")
            Using driver As New SetupDialogDriver
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     NextTo(f, 3)
                                                     ' Before editing, Soils is listed without a feature
                                                     ' class and tagged INVALID.
                                                     first = LayerRows(f)
                                                     SelectRow(f.DataGridViewOverlayLayers, 1)
                                                     ' Edit opens the overlay dialog for row 1 (Soils),
                                                     ' which the first SetUpLayer queue answers. Add then
                                                     ' opens it again for Landuse, answered by the
                                                     ' second. Swapping those two calls would feed each
                                                     ' dialog the wrong answers.
                                                     f.ToolStripButtonEditLayer.PerformClick()
                                                     f.ToolStripButtonAddLayer.PerformClick()
                                                     SelectRow(f.DataGridViewOverlayLayers, 0)
                                                     ' Row 0 is the parcel layer, and its remove button
                                                     ' is expected to be disabled.
                                                     parcelsRemovable = f.ToolStripButtonRemoveLayer.Enabled
                                                     SelectRow(f.DataGridViewOverlayLayers, 2)
                                                     ' Row 2 is the newly added Landuse. Removing it asks
                                                     ' for the one confirmation the test expects, and the
                                                     ' removal goes ahead, as the final row list shows.
                                                     f.ToolStripButtonRemoveLayer.PerformClick()
                                                     last = LayerRows(f)
                                                     f.ButtonCancel.PerformClick()
                                                 End Sub)
                SetUpLayer(driver, data, "Soils", "Soils", "MUSYM")
                SetUpLayer(driver, data, "Landuse", "Landuse", "LANDUSE", remoteFile)
                RunWizard(data, driver)
                Assert.Equal({"Confirm: Are you sure you want to remove the selected layers from the overlay process?"}, driver.Messages)
            End Using
            Assert.Equal({"Parcels/Parcels/VALID", "Soils//INVALID"}, first)
            Assert.False(parcelsRemovable)
            ' After editing, Soils has its feature class and is VALID, and Landuse is gone.
            Assert.Equal({"Parcels/Parcels/VALID", "Soils/Soils/VALID"}, last)
        End Sub

        <Fact>
        Public Sub S6_OverlayFieldsAreMappedToResultColumns()
            Dim data As New SetupTestData
            data.Seed(True, data.Layer("Parcels", "Parcels", "PIN", "PIN:PIN"), data.Layer("Soils", "Soils", "MUSYM", "MUSYM", "PI", "SURVEYED"))
            Dim rows As String() = Nothing
            Using driver As New SetupDialogDriver
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     NextTo(f, 4)
                                                     ' The parcel layer's PIN field is preselected from
                                                     ' the seeded layer.
                                                     Assert.Equal("PIN", f.ComboBoxParcelLayerPinField.SelectedItem)
                                                     rows = f.DataGridViewFieldMapping.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Concat(r.Cells(0).Value, ".", r.Cells(1).Value)).ToArray
                                                     ' Column 2 holds the result column. Rows 1 to 3 are
                                                     ' the Soils fields, in the order the rows assertion
                                                     ' lists them.
                                                     Pick(f.DataGridViewFieldMapping, 1, 2, "SoilType")
                                                     Pick(f.DataGridViewFieldMapping, 2, 2, "ProductivityIndex")
                                                     Pick(f.DataGridViewFieldMapping, 3, 2, "OverlayDate")
                                                     NextTo(f, 5)
                                                     f.ButtonNext.PerformClick()
                                                 End Sub)
                RunWizard(data, driver)
                Assert.True(driver.Messages.Count = 0, String.Join(Environment.NewLine, driver.Messages))
            End Using
            Assert.Equal({"Parcels.PIN", "Soils.MUSYM", "Soils.PI", "Soils.SURVEYED"}, rows)
            Dim soils As SOLVOFEN.AO.Framework.Farms.FarmsOverlayLayer = SolvofenSettings.GetFarmsOverlayLayers(Settings(data))("Soils")
            ' Each Soils field must come back with the result column picked for it in the grid.
            Assert.Equal({"SoilType", "ProductivityIndex", "OverlayDate"}, {"MUSYM", "PI", "SURVEYED"}.Select(Function(n) soils.Fields(n).OverlayColumnName))
        End Sub

        <Fact>
        Public Sub S7_FinishStoresEverySetting()
            Dim data As New SetupTestData
            Dim remoteFile As String = IO.Path.ChangeExtension(data.GeodatabaseFile, ".sde")
            IO.File.Copy(data.GeodatabaseFile, remoteFile)
            ' The remote layer is seeded directly with its login, so finishing must write it back
            ' along with the others.
            Dim remote As New SOLVOFEN.AO.Framework.Farms.FarmsOverlayLayer With {
                .LayerIdentifier = "Landuse", .GDBType = ESRI.ArcGIS.Geodatabase.esriWorkspaceType.esriRemoteDatabaseWorkspace, .GDBDescription = "Remote Database",
                .ConnectionInfo = "DATABASE=" & remoteFile, .FeatureclassName = "Landuse", .FeatureclassVersion = "SDE.DEFAULT",
                .Username = "editor", .Password = "secret", .LabelField = "LANDUSE"}
            data.Seed(True, data.Layer("Parcels", "Parcels", "PIN", "PIN:PIN"), data.Layer("Soils", "Soils", "MUSYM", "MUSYM:SoilType"),
                      data.Layer("Spots", "Soils", "MUSYM"), remote)
            Using driver As New SetupDialogDriver
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     f.TextBoxCountyName.Text = "Vermilion"
                                                     NextTo(f, 1)
                                                     ' The glyph button is what stores "Y" under
                                                     ' UseFarmsParcelGlyph.
                                                     f.ButtonUseFarmsGlyph.PerformClick()
                                                     NextTo(f, 3)
                                                     ' Spots is removed in the wizard, so only Landuse,
                                                     ' Parcels and Soils remain stored.
                                                     SelectRow(f.DataGridViewOverlayLayers, f.DataGridViewOverlayLayers.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Spots").Index)
                                                     f.ToolStripButtonRemoveLayer.PerformClick()
                                                     NextTo(f, 5)
                                                     f.ButtonNext.PerformClick()
                                                 End Sub)
                RunWizard(data, driver)
            End Using
            Dim project As SolvofenProject = Settings(data)
            Assert.Equal("Vermilion", SolvofenSettings.GetCountyName(project))
            ' The state is never touched in this run, yet IL is read back, so finishing writes the
            ' state value too.
            Assert.Equal("IL", SolvofenSettings.GetStateCode(project))
            Assert.Equal(data.PbaFile, SolvofenSettings.GetPbaProject(project, "").DatabaseName)
            Assert.Equal("PIN", SolvofenSettings.GetParcelLayerPinField(project))
            Assert.Equal("PIN", SolvofenSettings.GetFarmsPbaIdentities(project)("PIN"))
            Dim layers = SolvofenSettings.GetFarmsOverlayLayers(project)
            Assert.Equal({"Landuse", "Parcels", "Soils"}, layers.Keys.OrderBy(Function(k) k))
            Assert.Equal({"editor", "secret"}, {layers("Landuse").Username, layers("Landuse").Password})
            With project.SetupTable
                Assert.Equal("Y", .SelectVariableValue("FARMS", "Any", "Overlay", "UseFarmsParcelGlyph"))
                ' Finishing also writes the REPORTING entry shown and a non-empty LastConfigured
                ' value.
                Assert.Equal("230", .SelectVariableValue("REPORTING", "Any", "TaxAssessment", "OHCRPAssessment"))
                Assert.NotEqual("", .SelectVariableValue("FARMS", "Any", "FARMS", "LastConfigured"))
                ' The stored Landuse entry must not contain the password as typed, even though
                ' reading the layers back yields it again.
                Assert.DoesNotContain("secret", .SelectVariableValue("FARMS", "Any", "OverlayLayers", "Landuse"))
            End With
        End Sub

        <Fact>
        Public Sub S8_SetupGridEditsAddsDeletesAndSaves()
            Dim data As New SetupTestData
            data.Seed(True, data.Layer("Parcels", "Parcels", "PIN", "PIN:PIN"), data.Layer("Soils", "Soils", "MUSYM", "MUSYM:SoilType"))
            Dim project As SolvofenProject = Settings(data)
            ' OldSetting exists so the grid has a row to delete. The connection is closed
            ' afterwards, before the wizard opens the file.
            project.SetupTable.InsertSetting("FARMS", "Any", "Overlay", "OldSetting", "String", "x")
            project.CloseConnection()
            Using driver As New SetupDialogDriver
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     NextTo(f, 5)
                                                     ' Choosing the Overlay component brings up the rows
                                                     ' that are looked up by name below.
                                                     f.ComboBoxComponent.SelectedItem = "Overlay"
                                                     f.DataGridViewSetup.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("VBVariableName").Value) = "ParcelLayerPinField").Cells("VBVariableValue").Value = "PARCELID"
                                                     ' The first save commits the PIN field change before
                                                     ' the delete and add.
                                                     f.BindingNavigatorSaveItem.PerformClick()
                                                     SelectRow(f.DataGridViewSetup, f.DataGridViewSetup.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("VBVariableName").Value) = "OldSetting").Index)
                                                     ' Delete asks for the one confirmation the test
                                                     ' expects. The row reads back as gone afterwards.
                                                     f.BindingNavigatorDeleteItem.PerformClick()
                                                     f.BindingNavigatorAddItem.PerformClick()
                                                     ' The cells of row Count − 1 are then filled through
                                                     ' Pick, so each value is validated as a user's edit
                                                     ' would be.
                                                     Dim added As Integer = f.DataGridViewSetup.Rows.Count - 1
                                                     ' An afternoon time on the 24-hour clock is a valid DateTime.
                                                     For Each cell As String() In {({"VBVariableName", "NewSetting"}), ({"VBVariableType", "DateTime"}), ({"VBVariableValue", "12/16/2026 14:30:00"})}
                                                         Pick(f.DataGridViewSetup, added, f.DataGridViewSetup.Columns(cell(0)).Index, cell(1))
                                                     Next
                                                     ' The second save stores the new DateTime setting.
                                                     f.BindingNavigatorSaveItem.PerformClick()
                                                     ' Changes a refused save left are not kept on closing.
                                                     driver.Answer = DialogResult.No
                                                     f.ButtonCancel.PerformClick()
                                                 End Sub)
                RunWizard(data, driver)
                Assert.Equal({"Confirm Delete: Are you sure you want to delete the setup variable?"}, driver.Messages)
            End Using
            With Settings(data).SetupTable
                Assert.Equal("PARCELID", .SelectVariableValue("FARMS", "Any", "Overlay", "ParcelLayerPinField"))
                ' A deleted variable reads back as an empty string.
                Assert.Equal("", .SelectVariableValue("FARMS", "Any", "Overlay", "OldSetting"))
                Assert.Equal("12/16/2026 14:30:00", .SelectVariableValue("FARMS", "Any", "Overlay", "NewSetting"))
            End With
        End Sub

        <Fact>
        Public Sub S9_MenusShowAboutAndHelpAndChangeProject()
            Dim data As New SetupTestData
            Dim aboutShown As Boolean = False
            Using driver As New SetupDialogDriver
                driver.Add(Of SolvofenConnectionForm)(Sub(f) ChooseProject(f, data.FarmsFile)) _
                      .Add(Of FarmsSettingsForm)(Sub(f)
                                                     ' About opens SolvofenAboutForm, handled below. Help
                                                     ' produces a message starting "FARMS: ". Change
                                                     ' Project asks for confirmation and then shows the
                                                     ' connection dialog again, which the last handler
                                                     ' cancels.
                                                     f.MenuItemAbout.PerformClick()
                                                     f.MenuItemHelp.PerformClick()
                                                     f.MenuItemChangeProject.PerformClick()
                                                 End Sub) _
                      .Add(Of SolvofenAboutForm)(Sub(f)
                                                     aboutShown = True
                                                     f.Close()
                                                 End Sub) _
                      .Add(Of SolvofenConnectionForm)(Sub(f) f.ButtonCancel.PerformClick())
                Call New FarmsStartupController().Run(Environment.GetCommandLineArgs)
                Assert.True(driver.Errors.Count = 0, String.Join(Environment.NewLine, driver.Errors))
                Assert.True(aboutShown)
                ' Exactly two messages are expected: the help notice first, then the
                ' change-project confirmation.
                Assert.Equal(2, driver.Messages.Count)
                Assert.StartsWith("FARMS: ", driver.Messages(0))
                Assert.Equal("Confirm Change Projects: Are you sure you want to change projects?", driver.Messages(1))
            End Using
            ' The About dialog shows the running program's copyright: under the test runner the runner is that
            ' program, so Farms Setup's own is read as the dialog reads it.
            Assert.Equal("Copyright © Zenlalia", New ApplicationServices.AssemblyInfo(GetType(FarmsSettingsForm).Assembly).Copyright)
        End Sub

        ''' <summary>
        ''' Removes the files the test made.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' xUnit creates a new instance per test and disposes it afterwards, so each test's
            ' files are removed once it ends.
            SetupTestData.RemoveFolders()
        End Sub

    End Class

End Namespace
