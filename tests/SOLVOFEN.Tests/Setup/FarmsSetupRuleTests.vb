Imports SOLVOFEN.Farms.Setup
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net
Imports SOLVOFEN.AO.Framework.Farms

Namespace Setup

    ''' <summary>
    ''' The rules and refusals of Farms Setup's pages: each test plays a page that must refuse to go
    ''' on, and checks the message the user is shown.
    ''' </summary>
    Public Class FarmsSetupRuleTests
        Implements IDisposable

        ''' <summary>
        ''' Runs the wizard on the seeded project, plays the steps on it, cancels, and returns the
        ''' messages shown.
        ''' </summary>
        Private Shared Function Messages(data As SetupTestData, play As Action(Of FarmsSettingsForm), Optional answer As DialogResult = DialogResult.No) As List(Of String)
            ' The driver must exist before the wizard runs, because its timer drives each modal
            ' window. The step plays its actions and then clicks Cancel, so the wizard closes and
            ' RunWizard can return with the messages gathered in the order they were shown.
            Using driver As New SetupDialogDriver
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     play(f)
                                                     f.ButtonCancel.PerformClick()
                                                 End Sub)
                ' The driver answers every message box with whatever Answer holds at that moment.
                ' These tests pass No unless the caller asks otherwise, while the driver's own
                ' default is Yes.
                driver.Answer = answer
                FarmsSetupJobTests.RunWizard(data, driver)
                ' The messages are read before the Using block disposes the driver's timers. Each
                ' entry is the box caption and its text joined by ": ".
                Return driver.Messages
            End Using
        End Function

        Private Shared Function Seeded(ParamArray layers As String()()) As SetupTestData
            Dim data As New SetupTestData
            ' Each array holds the layer identifier, the feature class and the label field, then
            ' any included fields written as "field" or "field:overlay column". With no arrays,
            ' the county, the state and the PBA connection are still seeded, but Seed writes no
            ' layer settings and no parcel pin field.
            data.Seed(True, layers.Select(Function(l) data.Layer(l(0), l(1), l(2), l.Skip(3).ToArray)).ToArray)
            Return data
        End Function

        <Fact>
        Public Sub CountyNameAndStateAreRequired()
            ' The data is left unseeded, so the first page starts empty. The first Next is refused
            ' for the county name. The second Next is refused for the state, which shows that
            ' selecting index 0 of the state box still counts as no state chosen.
            Dim shown = Messages(New SetupTestData, Sub(f)
                                                        f.ButtonNext.PerformClick()
                                                        f.TextBoxCountyName.Text = "Champaign"
                                                        f.ComboBoxState.SelectedIndex = 0
                                                        f.ButtonNext.PerformClick()
                                                    End Sub)
            Assert.Equal({"Name Required: You must specify a name for the county.", "State Required: You must select a state."}, shown)
        End Sub

        <Fact>
        Public Sub OnePbaConnectionIsRequired()
            Dim data As New SetupTestData
            ' Seeding without the PBA setting lets the county page pass but leaves the connection
            ' unset. The one expected message therefore comes from the connection check.
            data.Seed(False)
            Dim shown = Messages(data, Sub(f) FarmsSetupJobTests.NextTo(f, 2))
            Assert.Equal({"Connection: You must specify a Parcel Builder connection to continue."}, shown)
        End Sub

        <Fact>
        Public Sub RequiredIdentityNeedsAColumn()
            Dim shown = Messages(Seeded(), Sub(f)
                                               FarmsSetupJobTests.NextTo(f, 2)
                                               ' Row 0 is the PIN identity, which is seeded as
                                               ' mapped to the PIN column. Clearing its column cell
                                               ' is what the Next click refuses.
                                               f.DataGridViewPbaIdentities.Rows(0).Cells(1).Value = Nothing
                                               f.ButtonNext.PerformClick()
                                           End Sub)
            Assert.Equal({"Required: The identity, PIN, requires a Parcel Builder column to continue."}, shown)
        End Sub

        <Fact>
        Public Sub IdentitiesRefuseDuplicatesAndKeepTheStandardOnes()
            ' The flag starts True, so the assert below also fails if the step never reaches
            ' BeginEdit.
            Dim renamable As Boolean = True
            Dim shown = Messages(Seeded(), Sub(f)
                                               FarmsSetupJobTests.NextTo(f, 2)
                                               Dim grid As DataGridView = f.DataGridViewPbaIdentities
                                               grid.CurrentCell = grid.Rows(0).Cells(0)
                                               ' BeginEdit on the name cell of a standard row is
                                               ' expected to return False, meaning its name cannot
                                               ' be edited.
                                               renamable = grid.BeginEdit(True)
                                               ' Mono's Delete key removes rows without raising UserDeletingRow; it is raised here
                                               ' as the Delete key raises it on .NET.
                                               GetType(DataGridView).GetMethod("OnUserDeletingRow", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New DataGridViewRowCancelEventArgs(grid.Rows(1))})
                                               ' Row 1 is given the PIN column, which row 0 already
                                               ' maps. This produces the second, column-duplicate
                                               ' message.
                                               FarmsSetupJobTests.Pick(grid, 1, 1, "PIN")
                                               grid.CancelEdit()
                                               ' NewRowIndex is the grid's blank add row. Naming it
                                               ' "acreage" is expected to repeat an identity
                                               ' already listed, which gives the third message.
                                               FarmsSetupJobTests.Pick(grid, grid.NewRowIndex, 0, "acreage")
                                           End Sub)
            Assert.False(renamable)
            ' The three messages follow the order of the actions: the delete attempt, the repeated
            ' column, then the repeated identity.
            Assert.Equal({"Standard: Unable to delete this identity, because this is a standard identity.",
                          "Duplicate: The " & SolvofenProductInformation.GetProductName(SolvofenProductCode.ESRI_GIS) & " column has already been mapped to a FARMS identity.",
                          "Duplicate: FARMS identity already exists."}, shown)
        End Sub

        <Fact>
        Public Sub OverlayLayersNeedTwoUniqueClassesWithLabelFields()
            ' The Soils layer here has an empty label field. In the second case, two layers both
            ' point at the Parcels feature class. Both checks are expected to run when the wizard
            ' is driven to page 4.
            Dim missingLabel = Messages(Seeded({"Parcels", "Parcels", "PIN"}, {"Soils", "Soils", ""}), Sub(f) FarmsSetupJobTests.NextTo(f, 4))
            Dim duplicate = Messages(Seeded({"Parcels", "Parcels", "PIN"}, {"Soils", "Parcels", "PIN"}), Sub(f) FarmsSetupJobTests.NextTo(f, 4))
            ' One of the two seeded layers is removed on page 3 and Next is clicked. Yes is the
            ' answer given to every box in this run. Only the last message is checked, because any
            ' box shown before the layer count check is recorded too.
            Dim tooFew = Messages(Seeded({"Parcels", "Parcels", "PIN"}, {"Soils", "Soils", "MUSYM"}),
                                  Sub(f)
                                      FarmsSetupJobTests.NextTo(f, 3)
                                      FarmsSetupJobTests.SelectRow(f.DataGridViewOverlayLayers, 1)
                                      f.ToolStripButtonRemoveLayer.PerformClick()
                                      f.ButtonNext.PerformClick()
                                  End Sub, DialogResult.Yes)
            Assert.Equal({"Label Field Required: You must set the label field for the overlay layer, Soils."}, missingLabel)
            Assert.Equal({"Duplicate Featureclass Names: Each configured overlay featureclass must have a unique featureclass name."}, duplicate)
            Assert.Equal("Layers: You must specify at a minimum two layers for the overlay process.", tooFew.Last)
        End Sub

        <Fact>
        Public Sub EditedRemoteLayerAsksForAVersionNoLongerListed()
            Dim data As New SetupTestData
            ' The copied geodatabase gets a versions table that lists only SDE.DEFAULT. The seeded
            ' remote layer asks for SDE.OLD, which is not in that list.
            Dim remoteFile As String = IO.Path.ChangeExtension(data.GeodatabaseFile, ".sde")
            IO.File.Copy(data.GeodatabaseFile, remoteFile)
            SetupTestData.Execute(remoteFile, "CREATE TABLE GDB_Versions (VersionName TEXT, Owner TEXT, Access TEXT)", "INSERT INTO GDB_Versions VALUES ('SDE.DEFAULT', 'sde', 'PUBLIC')")
            data.Seed(True, data.Layer("Parcels", "Parcels", "PIN", "PIN:PIN"), New FarmsOverlayLayer With {
                .LayerIdentifier = "Landuse", .GDBType = ESRI.ArcGIS.Geodatabase.esriWorkspaceType.esriRemoteDatabaseWorkspace, .GDBDescription = "Remote Database",
                .ConnectionInfo = "DATABASE=" & remoteFile, .FeatureclassName = "Landuse", .FeatureclassVersion = "SDE.OLD",
                .Username = "editor", .Password = "secret", .LabelField = "LANDUSE"})
            Using driver As New SetupDialogDriver
                ' Two steps are queued. The Edit click opens the layer form modally, inside the
                ' first step. The driver has already dequeued that step and started a fresh timer,
                ' so the second step drives the layer form. Once it closes, the first step goes on
                ' to Cancel.
                driver.Add(Of FarmsSettingsForm)(Sub(f)
                                                     FarmsSetupJobTests.NextTo(f, 3)
                                                     ' The Landuse row is found by its identifier cell
                                                     ' rather than by a fixed row index.
                                                     FarmsSetupJobTests.SelectRow(f.DataGridViewOverlayLayers, f.DataGridViewOverlayLayers.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Landuse").Index)
                                                     f.ToolStripButtonEditLayer.PerformClick()
                                                     f.ButtonCancel.PerformClick()
                                                 End Sub) _
                      .Add(Of OverlayLayerSetupForm)(Sub(f)
                                                         ' Next on the layer form is refused because the
                                                         ' stored version is not listed. Cancel then closes
                                                         ' the layer form.
                                                         f.ButtonNext.PerformClick()
                                                         f.ButtonCancel.PerformClick()
                                                     End Sub)
                FarmsSetupJobTests.RunWizard(data, driver)
                Assert.Equal({"Required: You must specify a version for the polygon featureclass."}, driver.Messages)
            End Using
        End Sub

        <Fact>
        Public Sub FieldMappingChecksTypesLengthsAndCompleteness()
            ' Parcels maps PIN to PIN. Soils includes PI and SURVEYED, and Landuse includes
            ' LANDUSE, all with no overlay column set.
            Dim layers As String()() = {New String() {"Parcels", "Parcels", "PIN", "PIN:PIN"}, New String() {"Soils", "Soils", "MUSYM", "PI", "SURVEYED"}, New String() {"Landuse", "Landuse", "LANDUSE", "LANDUSE"}}
            ' What the refused row shows when the page is shown again: the column it had before.
            Dim reshown As New List(Of Object)
            ' Each call seeds fresh data and creates a premade Overlay table. It then picks the
            ' given column for the given field's row and refused message is returned. The value
            ' the row shows afterwards is added to reshown.
            Dim mapping As Func(Of String, String, List(Of String)) =
                Function(field, column)
                    Dim data As SetupTestData = Seeded(layers)
                    ' An Overlay table made before, with a soil type column too short for a date.
                    SetupTestData.Execute(data.FarmsFile, "CREATE TABLE Overlay (PIN VARCHAR(50), SoilType VARCHAR(8), ProductivityIndex FLOAT, Landuse VARCHAR(50), Acres FLOAT, OverlayDate DATETIME)")
                    Return Messages(data, Sub(f)
                                              FarmsSetupJobTests.NextTo(f, 4)
                                              ' The row is found by the field name in cell 1. The
                                              ' overlay column is in cell 2.
                                              Dim row As Integer = f.DataGridViewFieldMapping.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = field).Index
                                              FarmsSetupJobTests.Pick(f.DataGridViewFieldMapping, row, 2, column)
                                              f.DataGridViewFieldMapping.CancelEdit()
                                              ' Back followed by Next shows the page again, so the
                                              ' recorded value is the one the page restores.
                                              f.ButtonBack.PerformClick()
                                              f.ButtonNext.PerformClick()
                                              reshown.Add(f.DataGridViewFieldMapping.Rows(row).Cells(2).Value)
                                          End Sub)
                End Function
            ' PIN, a VARCHAR(20), against DATETIME, and SURVEYED, a DATE, against FLOAT are both
            ' type mismatches. SURVEYED against the VARCHAR(8) SoilType is refused for length
            ' instead.
            Assert.Equal({"Data Type Mismatch: Unable to set the column because the data types do not match."}, mapping("PIN", "OverlayDate"))
            Assert.Equal({"Data Type Mismatch: Unable to set the column because the data types do not match."}, mapping("SURVEYED", "Acres"))
            Assert.Equal({"Length: Unable to set the column because the target length cannot accept the source data."}, mapping("SURVEYED", "SoilType"))
            ' Without the premade table and with SURVEYED, PI and LANDUSE unmapped, leaving page 5
            ' is refused because not every included field is mapped.
            Assert.Equal({"Fields Mapped: All overlay fields must be mapped to the target overlay results table."}, Messages(Seeded(layers), Sub(f) FarmsSetupJobTests.NextTo(f, 5)))
            ' There is one entry per mapping call, in call order. The PIN row keeps its seeded
            ' PIN. The SURVEYED rows had no column, so they show DBNull.
            Assert.Equal({"PIN", DBNull.Value, DBNull.Value}, reshown)
        End Sub

        <Fact>
        Public Sub SetupGridRefusesEmptyAndMistypedValues()
            Dim shown = Messages(Seeded({"Parcels", "Parcels", "PIN", "PIN:PIN"}, {"Soils", "Soils", "MUSYM", "MUSYM:SoilType"}),
                                 Sub(f)
                                     FarmsSetupJobTests.NextTo(f, 5)
                                     f.ComboBoxComponent.SelectedItem = "Overlay"
                                     Dim row As DataGridViewRow = f.DataGridViewSetup.Rows(0)
                                     row.Cells("VBVariableValue").Value = ""
                                     ' ToolStripItem.PerformClick does nothing on a disabled item,
                                     ' so the save button is enabled before it is clicked.
                                     f.BindingNavigatorSaveItem.Enabled = True
                                     f.BindingNavigatorSaveItem.PerformClick()
                                     ' The second save keeps a value but declares the row Int32
                                     ' with text that is not a number. Only the caption of the
                                     ' resulting message is checked.
                                     row.Cells("VBVariableType").Value = "Int32"
                                     row.Cells("VBVariableValue").Value = "many"
                                     f.BindingNavigatorSaveItem.PerformClick()
                                 End Sub)
            Assert.Equal("FARMS Settings: The column, VBVariableValue, requires a value to save.", shown(0))
            Assert.StartsWith("FARMS: ", shown(1))
        End Sub

        ''' <summary>
        ''' Removes the files the test made.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' This deletes every folder that SetupTestData has made since the last call. xUnit
            ' disposes the test class instance after each test.
            SetupTestData.RemoveFolders()
        End Sub

    End Class

End Namespace
