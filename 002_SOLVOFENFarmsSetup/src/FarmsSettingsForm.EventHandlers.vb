' Event handlers for a settings form that edits one PBA project connection, the mapping of
' identities to GIS columns, a set of overlay layers, the mapping of overlay fields to result
' columns, and a table of setup variables. The grids only mirror shared form state (PbaProject,
' FarmsIdentities, FarmsLayers, ParcelPinField, OverlayTable). Edits made in dialogs or cells are
' written back into that state, and TabControlMain_Selected rebuilds a tab's grid from it each
' time the tab is shown. TabControlMain_Selecting refuses any tab that is not SelectedTabIndex, so
' a tab change only happens after that index has been set. Setup variables go to the database only
' when Save runs, which commits the bound DataTable through FarmsProject.SetupTable.Update.
Imports System.Security.Permissions
Imports System.Security.Policy
Imports System.Security.Principal
Imports SOLVOFEN
Imports SOLVOFEN.Farms
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net
Imports SOLVOFEN.AO.Framework.Farms

Partial Public Class FarmsSettingsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Edits the single PBA connection through PBAConnectionForm and needs exactly one selected
    ''' row. When the dialog returns a project, the connection cell text depends on the database
    ''' type. Access shows the database name. SQL Server shows name and instance, e.g. "Parcels ON
    ''' SRV1". Oracle shows the instance only. Any other type leaves the cell as it was.
    ''' </summary>
    Private Sub ButtonEditPbaConnection_Click(sender As Object, e As EventArgs) Handles ButtonEditPbaConnection.Click

        If (DataGridViewPbaConnection.SelectedRows.Count = 1) Then

            Dim selectedrow As DataGridViewRow = DataGridViewPbaConnection.SelectedRows(0)

            Dim pbaform As PBAConnectionForm = Nothing

            Try

                ' The dialog is created inside the Try so that the Finally block closes and
                ' disposes it even when EditPbaProject throws.
                pbaform = New Setup.PBAConnectionForm

                ' A Nothing result leaves PbaProject, the identities and the row untouched.
                Dim updatedproject As SolvofenProject = pbaform.EditPbaProject(Me, PbaProject)

                If Not IsNothing(updatedproject) Then

                    PbaProject = updatedproject.Clone

                    'Build the dictionary to hold the identity settings
                    FarmsIdentities.Clear()
                    ' Accepting an edit discards every earlier identity mapping; only what
                    ' AddStandard restores remains. The identities tab rebuilds its grid from this
                    ' dictionary when it is next selected.
                    FarmsIdentities.AddStandard()

                    With selectedrow

                        .Cells(ColumnProjectName.Name).Value = updatedproject.ProjectName

                        If (updatedproject.DatabaseType = DatabaseTypes.OleDbJetAccess95_2003) Then
                            .Cells(ColumnConnectionInfo.Name).Value = updatedproject.DatabaseName

                        ElseIf (updatedproject.DatabaseType = DatabaseTypes.MSSqlServer) Then
                            .Cells(ColumnConnectionInfo.Name).Value = updatedproject.DatabaseName & " ON " & updatedproject.Instance

                        ElseIf (updatedproject.DatabaseType = DatabaseTypes.OracleServer) Then
                            .Cells(ColumnConnectionInfo.Name).Value = updatedproject.Instance

                        End If

                        ' The status is set to OK without testing the connection; the real test
                        ' runs in TabControlMain_Selected when the connection tab is shown.
                        .Cells(ColumnConnectionStatus.Name).Value = My.Resources.PbaConnectionOK

                        ' Row Tags hold the strings "VALID" or "INVALID" as the row's validation
                        ' state; TabControlMain_Selected writes the same strings.
                        .Tag = "VALID"

                    End With

                End If

            Catch ex As Exception
                ' Failures are logged and not rethrown, so the form stays open.
                SolvofenLog.LogError(ex, Nothing, True)

            Finally

                If Not IsNothing(pbaform) Then
                    pbaform.Close()
                    pbaform.Dispose()
                End If

                pbaform = Nothing

            End Try

        End If

    End Sub
    Private Sub ComboBoxComponent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxComponent.SelectedIndexChanged

        ' The setup grid is rebound through SetupGridBinding whenever the component changes;
        ' BindingNavigatorAddItem_Click also reads this combo for a new row's ComponentTarget.
        SetupGridBinding()

    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted is raised only by user choices, so the programmatic SelectedIndex
    ''' set while the results tab is filled does not come back here.
    ''' </summary>
    Private Sub ComboBoxParcelLayerPinField_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBoxParcelLayerPinField.SelectionChangeCommitted

        ' Clearing first keeps ParcelPinField an empty string, never stale or Nothing, when no
        ' item is selected; TabControlMain_Selected calls Equals on it.
        ParcelPinField = ""

        If (Me.ComboBoxParcelLayerPinField.SelectedIndex >= 0) Then
            ParcelPinField = Convert.ToString(Me.ComboBoxParcelLayerPinField.SelectedItem)
        End If

    End Sub
    ''' <summary>
    ''' Double-clicking a row in either grid routes to the matching edit button, so both paths share
    ''' one edit routine.
    ''' </summary>
    Private Sub DataGridView_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles DataGridViewOverlayLayers.MouseDoubleClick, DataGridViewPbaConnection.MouseDoubleClick

        Dim thisgrid As DataGridView = CType(sender, DataGridView)

        ' The edit handlers work on a single row, so multi-row and empty selections are ignored
        ' here as well.
        If (thisgrid.SelectedRows.Count <> 1) Then Exit Sub

        Select Case thisgrid.Name

            Case DataGridViewPbaConnection.Name '--------------------------------------------------------------------------------------------------------------------------------

                ButtonEditPbaConnection.PerformClick()

            Case DataGridViewOverlayLayers.Name '--------------------------------------------------------------------------------------------------------------------------------

                ToolStripButtonEditLayer.PerformClick()

        End Select

    End Sub
    Private Sub DataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewOverlayLayers.SelectionChanged, DataGridViewPbaConnection.SelectionChanged

        Dim thisgrid As DataGridView = CType(sender, DataGridView)

        Select Case thisgrid.Name

            Case DataGridViewPbaConnection.Name '--------------------------------------------------------------------------------------------------------------------------------

                ' Add is possible only while the grid is empty, so there is at most one connection
                ' row, which TabControlMain_Selected addresses as Rows(0).
                ButtonAddPbaConnection.Enabled = (thisgrid.RowCount = 0)
                ButtonEditPbaConnection.Enabled = (thisgrid.SelectedRows.Count = 1)

            Case DataGridViewOverlayLayers.Name '--------------------------------------------------------------------------------------------------------------------------------

                ToolStripButtonEditLayer.Enabled = (thisgrid.SelectedRows.Count = 1)

                ' Counts the selected rows whose layer is neither a parcel layer nor a PBA project
                ' layer; the remove handler skips those two types by the same rule. Rows whose
                ' identifier is not in FarmsLayers are ignored.
                Dim removablelayercount As Integer = 0

                If (thisgrid.SelectedRows.Count > 0) Then

                    Dim thislayer As FarmsOverlayLayer = Nothing

                    For Each selectedrow As DataGridViewRow In thisgrid.SelectedRows
                        If Not FarmsLayers.TryGetValue(Convert.ToString(selectedrow.Cells(ColumnLayerIdentifier.Name).Value), thislayer) Then Continue For
                        If Not (thislayer.LayerType = FarmsLayerType.ParcelLayer OrElse thislayer.LayerType = FarmsLayerType.PbaProjectLayer) Then
                            removablelayercount += 1
                        End If
                    Next

                End If

                ' Example: selecting the parcel layer row plus one other layer gives a count of 1,
                ' so Remove is enabled, and only the other layer will actually be removed.
                ToolStripButtonRemoveLayer.Enabled = (removablelayercount > 0)

        End Select

    End Sub
    ''' <summary>
    ''' Checks that an overlay field chosen for a result column fits the target DataColumn by type
    ''' and length. A refusal sets e.Cancel, which keeps the cell in edit mode, and writes the
    ''' reason to the row's ErrorText. An accepted choice is stored on the layer's field object.
    ''' </summary>
    Private Sub DataGridViewFieldMapping_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DataGridViewFieldMapping.CellValidating

        If Not (DataGridViewFieldMapping.Columns(e.ColumnIndex) Is ColumnOverlayResultsColumns) Then Exit Sub

        ' An empty choice is accepted with no check and is not stored, so OverlayColumnName keeps
        ' its previous value.
        If (String.IsNullOrEmpty(Convert.ToString(e.FormattedValue))) Then Exit Sub

        ' Without an OverlayTable there is nothing to check against, so any value is accepted and
        ' nothing is stored.
        If IsNothing(OverlayTable) Then Exit Sub

        ' The column's NullValue placeholder text counts as "no mapping" and passes unchecked,
        ' like an empty value.
        Dim thisdefaultvalue As String = DataGridViewFieldMapping.Columns(e.ColumnIndex).DefaultCellStyle.NullValue.ToString

        If Not e.FormattedValue.ToString.Equals(thisdefaultvalue) Then

            Dim targetcolumnname As String = Convert.ToString(e.FormattedValue)
            Dim overlaytarget As DataColumn = OverlayTable.Table.Columns(targetcolumnname)

            Dim overlaylayeridentifiertype As String = Convert.ToString(DataGridViewFieldMapping.Rows(e.RowIndex).Cells(ColumnLayerIdentifierType.Name).Value)
            Dim overlayfieldname As String = Convert.ToString(DataGridViewFieldMapping.Rows(e.RowIndex).Cells(ColumnLayerFields.Name).Value)
            ' The row's hidden identifier and field-name cells key into FarmsLayers and then into
            ' that layer's Fields to find the source field.
            Dim overlaysource As FarmsOverlayField = FarmsLayers(overlaylayeridentifiertype).Fields(overlayfieldname)

            Dim targettypecode As TypeCode = Type.GetTypeCode(overlaytarget.DataType)

            ' Manage target length
            Select Case overlaysource.DataType

                ' Select Case takes the first matching case, so a source whose TypeCode equals the
                ' target's passes here with no further checks.
                Case targettypecode
                ' do nothing
                Case TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    If (targettypecode = TypeCode.DateTime) Then
                        MessageBox.Show("Unable to set the column because the data types do not match.", "Data Type Mismatch", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        DataGridViewFieldMapping.Rows(e.RowIndex).ErrorText = "data types do not match"
                        Exit Sub
                    End If

                ' A Char or String source needs a Char or String target whose MaxLength is at
                ' least the source Length. Example: a source Length of 40 against a MaxLength of
                ' 20 is refused.
                Case TypeCode.Char, TypeCode.String
                    If Not (targettypecode = TypeCode.Char OrElse targettypecode = TypeCode.String) Then
                        MessageBox.Show("Unable to set the column because the data types do not match.", "Data Type Mismatch", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        DataGridViewFieldMapping.Rows(e.RowIndex).ErrorText = "data types do not match"
                    Else
                        If (overlaytarget.MaxLength < overlaysource.Length) Then
                            MessageBox.Show("Unable to set the column because the target length cannot accept the source data.", "Length", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            e.Cancel = True
                            DataGridViewFieldMapping.Rows(e.RowIndex).ErrorText = "target length is too small to accept the source data"
                        End If
                    End If

                ' A DateTime source may go to a DateTime, Char or String column. A text column
                ' must allow at least 10 characters, so a MaxLength of 8 is refused and 10 is
                ' accepted. A non-text target fails the first test only, so just one message
                ' appears.
                Case TypeCode.DateTime
                    If Not (targettypecode = TypeCode.DateTime OrElse targettypecode = TypeCode.Char OrElse targettypecode = TypeCode.String) Then
                        MessageBox.Show("Unable to set the column because the data types do not match.", "Data Type Mismatch", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        DataGridViewFieldMapping.Rows(e.RowIndex).ErrorText = "data types do not match"
                    End If
                    If ((targettypecode = TypeCode.Char Or targettypecode = TypeCode.String) AndAlso overlaytarget.MaxLength < 10) Then
                        MessageBox.Show("Unable to set the column because the target length cannot accept the source data.", "Length", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        DataGridViewFieldMapping.Rows(e.RowIndex).ErrorText = "target length is too small to accept the source data"
                    End If

                ' Other source type codes, such as Boolean or Object, are accepted with no checks.
                Case Else

            End Select

            ' The mapping is stored on the layer's field object, looked up by this row's layer
            ' identifier and field name, not in the grid. A refused column is not stored.
            If e.Cancel Then Exit Sub
            overlaysource.OverlayColumnName = overlaytarget.ColumnName

        End If
    End Sub
    ''' <summary>
    ''' The identifier cell of a standard identity cannot even enter edit mode, so standard names
    ''' cannot be renamed. The mapped-column cell stays editable.
    ''' </summary>
    Private Sub DataGridViewPbaIdentities_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridViewPbaIdentities.CellBeginEdit
        If (e.ColumnIndex = ColumnFarmsIdentifier.Index) Then
            Dim thisidentity As String = Convert.ToString(DataGridViewPbaIdentities.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
            If FarmsIdentities.IsStandardIdentity(thisidentity) Then
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' In the identifier column a value is required and must be unique, compared
    ''' case-insensitively. In any other column the value must be unique, compared case-sensitively,
    ''' so one GIS column cannot back two identities. Both checks skip the new-row placeholder and
    ''' the row being edited.
    ''' </summary>
    Private Sub DataGridViewPbaIdentities_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DataGridViewPbaIdentities.CellValidating

        Dim enteredvalue As String = Convert.ToString(e.FormattedValue)

        If (e.ColumnIndex = ColumnFarmsIdentifier.Index) Then

            If (String.IsNullOrEmpty(enteredvalue)) Then
                MessageBox.Show(SolvofenProductInformation.GetProductName(SolvofenProductCode.FARMS) & " identity is required.", "Required", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            End If

            ' Example: with "Owner" already in another row, typing "owner" is refused. The loop
            ' does not stop at the first match, so each clashing row raises its own message.
            For Each otherrow As DataGridViewRow In DataGridViewPbaIdentities.Rows
                If Not otherrow.IsNewRow AndAlso (Not otherrow.Index = e.RowIndex) Then
                    If Convert.ToString(otherrow.Cells(e.ColumnIndex).Value).Equals(enteredvalue, StringComparison.CurrentCultureIgnoreCase) Then ' this is the other row
                        MessageBox.Show(SolvofenProductInformation.GetProductName(SolvofenProductCode.FARMS) & " identity already exists.", "Duplicate", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                    End If
                End If
            Next

        Else

            For Each otherrow As DataGridViewRow In DataGridViewPbaIdentities.Rows
                If Not otherrow.IsNewRow AndAlso (Not otherrow.Index = e.RowIndex) Then
                    If Convert.ToString(otherrow.Cells(e.ColumnIndex).Value).Equals(enteredvalue) Then ' this is the other row
                        MessageBox.Show("The " & SolvofenProductInformation.GetProductName(SolvofenProductCode.ESRI_GIS) & " column has already been mapped to a " & SolvofenProductInformation.GetProductName(SolvofenProductCode.FARMS) & " identity.", "Duplicate", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                    End If
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' Errors raised by the grid while formatting or committing a value are suppressed, so the
    ''' default error dialog never appears for this grid.
    ''' </summary>
    Private Sub DataGridViewPbaIdentities_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles DataGridViewPbaIdentities.DataError
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Standard identities cannot be deleted; cancelling the event keeps the row in place.
    ''' </summary>
    Private Sub DataGridViewPbaIdentities_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles DataGridViewPbaIdentities.UserDeletingRow

        Dim thisidentity As String = e.Row.Cells(ColumnFarmsIdentifier.Name).Value.ToString

        If Not String.IsNullOrEmpty(thisidentity) Then
            If FarmsIdentities.IsStandardIdentity(thisidentity) Then
                e.Cancel = True
                MessageBox.Show("Unable to delete this identity, because this is a standard identity.", "Standard", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

    ''' <summary>
    ''' EndEdit commits any pending cell edit into the bound DataTable before both validators run.
    ''' If either validator fails, Save stays enabled so the user can correct and retry. On success
    ''' the whole table is written, the grid is rebound and IsUpdated is set.
    ''' </summary>
    Private Sub BindingNavigatorSaveItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorSaveItem.Click

        Me.BindingSourceSetup.EndEdit()

        If Not (ValidateValues()) Then Exit Sub
        If Not ValidateValuesByDataType() Then Exit Sub

        ' Save stays disabled until the next add, delete or cell edit enables it again.
        Me.BindingNavigatorSaveItem.Enabled = False

        Dim updatesetuptable As DataTable = CType(Me.BindingSourceSetup.DataSource, DataTable)

        FarmsProject.SetupTable.Update(updatesetuptable)

        SetupGridBinding()

        IsUpdated = True

    End Sub
    ''' <summary>
    ''' Deleted rows are removed only from the binding source; the database is unchanged until Save.
    ''' </summary>
    Private Sub BindingNavigatorDeleteItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorDeleteItem.Click

        ' exit if no rows are selected
        If (DataGridViewSetup.SelectedRows.Count = 0) Then Exit Sub

        If (MessageBox.Show("Are you sure you want to delete the setup variable?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then

            Dim thisrow As DataGridViewRow
            For Each thisrow In DataGridViewSetup.SelectedRows
                BindingSourceSetup.RemoveAt(thisrow.Index)
            Next

            Me.BindingNavigatorSaveItem.Enabled = True

        End If
    End Sub
    ''' <summary>
    ''' Adds a setup row through the binding source and fills its defaults. If that fails, the
    ''' grid's last row is removed, taken as the row AddNew appended.
    ''' </summary>
    Private Sub BindingNavigatorAddItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorAddItem.Click

        Try
            Dim rowView As DataRowView = CType(Me.BindingSourceSetup.AddNew, DataRowView)

            ' Defaults: product "FARMS", machine "Any", and the component currently chosen in
            ' ComboBoxComponent. Name, type and value start empty for the user to fill in.
            rowView("SOLVOFENProduct") = "FARMS"
            rowView("MachineTarget") = "Any"
            rowView("ComponentTarget") = Convert.ToString(ComboBoxComponent.SelectedItem)
            rowView("VBVariableName") = ""
            rowView("VBVariableType") = ""
            rowView("VBVariableValue") = ""

            Me.BindingNavigatorSaveItem.Enabled = True

        Catch ex As ConstraintException
            ' A ConstraintException means the new values clash with a constraint on the bound
            ' table; the user is told and the row is dropped.
            MessageBox.Show("Duplicate values are not allowed.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            With Me.DataGridViewSetup
                .Rows.RemoveAt(.Rows.Count - 1)
            End With

        Catch ex As Exception
            SolvofenLog.LogError(ex, Nothing, True)
            With Me.DataGridViewSetup
                .Rows.RemoveAt(.Rows.Count - 1)
            End With

        End Try

    End Sub
    ''' <summary>
    ''' Any finished cell edit makes Save available.
    ''' </summary>
    Private Sub DataGridViewSetup_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewSetup.CellEndEdit
        Me.BindingNavigatorSaveItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Confirming sets DialogResult to Cancel, which ends a form shown with ShowDialog. Declining
    ''' leaves the form open.
    ''' </summary>
    Private Sub MenuItemChangeProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemChangeProject.Click

        If MessageBox.Show("Are you sure you want to change projects?", "Confirm Change Projects", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            DialogResult = DialogResult.Cancel
            Exit Sub
        End If

    End Sub
    Private Sub MenuItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemHelp.Click

        Try

            ' Help failures are logged rather than left unhandled.
            HtmlHelp(Me.Handle.ToInt32, "FARMS.chm", 0, 0)

        Catch ex As Exception
            SolvofenLog.LogError(ex, Nothing, True)
        End Try

    End Sub
    Private Sub MenuItemAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemAbout.Click

        ' The About form is shown modally, then closed and disposed here.
        Dim aboutform As New SOLVOFEN.solvofenSystem.SolvofenAboutForm(SolvofenProductCode.FARMS)
        aboutform.ShowDialog(Me)
        aboutform.Close()
        aboutform.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds the content of the tab that has just been shown from the form's shared state.
    ''' rowindex, statusicon and validationstatus are reused by the cases below.
    ''' </summary>
    Private Sub TabControlMain_Selected(sender As Object, e As TabControlEventArgs) Handles TabControlMain.Selected

        If TabControlMain.SelectedTab Is Nothing Then Exit Sub

        Dim rowindex As Integer = -1
        Dim statusicon As Bitmap = Nothing
        Dim validationstatus As String = ""

        Select Case TabControlMain.SelectedTab.Name

            Case TabPagePbaConnection.Name '--------------------------------------------------------------------------------------------------------------------------------

                Dim setuptablemessage As String = ""

                ' Without a PbaProject the connection row keeps whatever status it had.
                If Not (PbaProject Is Nothing) Then

                    Try

                        ' The status starts as OK and is downgraded if OpenSetupTable returns
                        ' False or any step throws.
                        statusicon = My.Resources.PbaConnectionOK
                        validationstatus = "VALID"

                        PbaProject.OpenConnection("")
                        ' Whatever OpenSetupTable leaves in setuptablemessage becomes the status
                        ' cell's tooltip.
                        If Not PbaProject.OpenSetupTable(setuptablemessage, False) Then
                            statusicon = My.Resources.PbaConnectionFailed
                            validationstatus = "INVALID"
                        End If

                    Catch
                        statusicon = My.Resources.PbaConnectionFailed
                        validationstatus = "INVALID"
                        ' Exit Sub inside Try still runs the Finally block, so the failure icon is
                        ' written and the connection is closed.
                        Exit Sub
                    Finally

                        If Me.DataGridViewPbaConnection.RowCount > 0 Then
                            ' Row 0 is the single connection row.
                            Me.DataGridViewPbaConnection.Rows(0).Cells(ColumnConnectionStatus.Name).Value = statusicon
                            Me.DataGridViewPbaConnection.Rows(0).Tag = validationstatus
                            Me.DataGridViewPbaConnection.Rows(0).Cells(ColumnConnectionStatus.Name).ToolTipText = setuptablemessage
                        End If

                        ' The connection is closed on every path, including when OpenConnection
                        ' threw.
                        PbaProject.CloseConnection()

                    End Try

                End If

            Case TabPagePbaIdentities.Name '--------------------------------------------------------------------------------------------------------------------------------

                ' The identities grid is refilled from FarmsIdentities in the dictionary's key
                ' order.
                DataGridViewPbaIdentities.Rows.Clear()

                Dim pbacolumnname As String = ""

                For Each farmsidentity As String In FarmsIdentities.Keys

                    pbacolumnname = FarmsIdentities.Item(farmsidentity)
                    ' An empty column name becomes Nothing, so the mapping cell holds no value
                    ' instead of an empty string.
                    If String.IsNullOrEmpty(pbacolumnname) Then
                        pbacolumnname = Nothing
                    End If

                    DataGridViewPbaIdentities.Rows.Add(farmsidentity, pbacolumnname)

                Next

            ' Each layer's feature class is opened to test it and then closed again. This runs for
            ' every layer each time the tab is selected, and a failure marks only that layer's row
            ' INVALID.
            Case TabPageOverlayLayers.Name '--------------------------------------------------------------------------------------------------------------------------------

                DataGridViewOverlayLayers.Rows.Clear()

                For Each Layer As FarmsOverlayLayer In FarmsLayers.Values

                    statusicon = My.Resources.GDBConnectionOK
                    validationstatus = "VALID"

                    Try

                        Layer.OpenFeatureClass(Me.Handle.ToInt32)

                        If Not Layer.IsConnectionOpen Then
                            statusicon = My.Resources.GDBConnectionFailed
                            validationstatus = "INVALID"
                        End If

                    Catch ex As Exception
                        statusicon = My.Resources.GDBConnectionFailed
                        validationstatus = "INVALID"
                        SolvofenLog.LogError(ex, Nothing, True)
                    Finally
                        Layer.CloseConnection()
                    End Try

                    rowindex = DataGridViewOverlayLayers.Rows.Add(Layer.LayerIdentifier, Layer.FeatureclassName, Layer.GDBDescription, Layer.AuthenticationType, statusicon)
                    DataGridViewOverlayLayers.Rows(rowindex).Tag = validationstatus

                Next

            ' Fills the PIN combo with the fields of parcel layers, and the mapping grid with
            ' every field marked IncludeInOverlay.
            Case TabPageOverlayResults.Name '--------------------------------------------------------------------------------------------------------------------------------

                ComboBoxParcelLayerPinField.Items.Clear()
                DataGridViewFieldMapping.Rows.Clear()

                For Each Layer As FarmsOverlayLayer In FarmsLayers.Values

                    ' pba pin selection
                    If (Layer.LayerType = FarmsLayerType.ParcelLayer) Then
                        For Each Field As FarmsOverlayField In Layer.Fields
                            With Me.ComboBoxParcelLayerPinField
                                If Me.ParcelPinField.Equals(Field.Name) Then
                                    ' Items.Add returns the new index, so the field equal to the
                                    ' stored ParcelPinField becomes the selected item.
                                    .SelectedIndex = .Items.Add(Field.Name)
                                Else
                                    .Items.Add(Field.Name)
                                End If
                            End With
                        Next
                    End If

                    ' Without a type this variable is an Object, so it can hold a column name or
                    ' DBNull.Value.
                    Dim targetcolumnname = Nothing

                    ' populate the grid only with specified layers for overlay and with include in overlay set to true
                    For Each Field As FarmsOverlayField In Layer.Fields
                        If Field.IncludeInOverlay Then
                            targetcolumnname = Field.OverlayColumnName
                            ' An unmapped field gets DBNull.Value, which the grid shows as the
                            ' column's NullValue placeholder, the same text CellValidating treats
                            ' as "no mapping".
                            If (targetcolumnname Is Nothing OrElse targetcolumnname.Equals("")) Then targetcolumnname = DBNull.Value
                            DataGridViewFieldMapping.Rows.Add(Layer.LayerIdentifier, Field.Name, targetcolumnname)
                        End If
                    Next

                Next

            Case TabPageSetupTableGrid.Name '--------------------------------------------------------------------------------------------------------------------------------------

                ' do nothing

        End Select

    End Sub
    ''' <summary>
    ''' Only the tab at SelectedTabIndex can be selected; user clicks on other tabs are refused, so
    ''' code must set SelectedTabIndex before changing tabs.
    ''' </summary>
    Private Sub TabControlMain_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControlMain.Selecting
        If Not e.TabPageIndex.Equals(SelectedTabIndex) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for adding, editing and removing overlay layers. The add and edit paths
    ''' create an OverlayLayerSetupForm, which is closed and disposed at the end; remove never
    ''' creates one.
    ''' </summary>
    Private Sub ToolStripButton_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAddLayer.Click, ToolStripButtonEditLayer.Click, ToolStripButtonRemoveLayer.Click

        Dim thisbutton As ToolStripButton = CType(sender, ToolStripButton)

        Dim layerform As OverlayLayerSetupForm = Nothing
        Dim layer As FarmsOverlayLayer = Nothing
        Dim row As DataGridViewRow = Nothing

        Select Case thisbutton.Name

            Case ToolStripButtonAddLayer.Name '---------------------------------------------------------------------------------------------------------------

                layerform = New OverlayLayerSetupForm

                layer = layerform.AddOverlayLayer(Me, FarmsLayers.Keys.ToList)

                If Not (layer Is Nothing) Then
                    FarmsLayers.Add(layer.LayerIdentifier, layer)
                    ' A new layer is shown as OK without a connection test; the real test runs
                    ' when the layers tab is next selected.
                    Dim rowindex = DataGridViewOverlayLayers.Rows.Add(layer.LayerIdentifier, layer.FeatureclassName, layer.GDBDescription, layer.AuthenticationType, My.Resources.GDBConnectionOK)
                    DataGridViewOverlayLayers.Rows(rowindex).Tag = "VALID"
                End If

            Case ToolStripButtonEditLayer.Name '--------------------------------------------------------------------------------------------------------------------

                ' Leaving here while layerform is still Nothing skips the disposal block, which is
                ' fine because nothing was created.
                If (DataGridViewOverlayLayers.SelectedRows.Count <> 1) Then Exit Sub

                Dim OldOverlayLayer As FarmsOverlayLayer = Nothing
                row = DataGridViewOverlayLayers.SelectedRows(0)

                OldOverlayLayer = FarmsLayers(Convert.ToString(row.Cells(ColumnLayerIdentifier.Name).Value))

                layerform = New OverlayLayerSetupForm

                layer = layerform.EditOverlayLayer(Me, OldOverlayLayer, FarmsLayers.Keys.ToList)

                If Not (layer Is Nothing) Then

                    ' Removing the entry under the row's old identifier before adding it under
                    ' layer.LayerIdentifier lets an edit rename a layer; the row's identifier cell
                    ' is then updated to match.
                    FarmsLayers.Remove(Convert.ToString(row.Cells(ColumnLayerIdentifier.Name).Value))

                    FarmsLayers.Add(layer.LayerIdentifier, layer)

                    With row

                        .Cells(ColumnLayerIdentifier.Name).Value = layer.LayerIdentifier
                        .Cells(ColumnFeatureclassName.Name).Value = layer.FeatureclassName
                        .Cells(ColumnGeodatabaseType.Name).Value = layer.GDBDescription
                        .Cells(ColumnAuthenticationType.Name).Value = layer.AuthenticationType
                        .Cells(ColumnGDBConnectionStatus.Name).Value = My.Resources.GDBConnectionOK
                        .Tag = "VALID"

                    End With

                End If

            Case ToolStripButtonRemoveLayer.Name '------------------------------------------------------------------------------------------------------------------

                ' Selected parcel layers and PBA project layers are skipped without a message;
                ' only the other selected layers are removed.
                If DataGridViewOverlayLayers.SelectedRows.Count < 1 Then Exit Sub

                If MessageBox.Show("Are you sure you want to remove the selected layers from the overlay process?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub

                Dim LayerIdentifier As String = ""

                For Each row In DataGridViewOverlayLayers.SelectedRows

                    LayerIdentifier = Convert.ToString(row.Cells(ColumnLayerIdentifier.Name).Value)
                    layer = FarmsLayers(LayerIdentifier)

                    If Not (layer.LayerType = FarmsLayerType.ParcelLayer OrElse layer.LayerType = FarmsLayerType.PbaProjectLayer) Then
                        FarmsLayers.Remove(LayerIdentifier)
                        DataGridViewOverlayLayers.Rows.Remove(row)
                        ' Removed identifiers are kept in RemovedLayerIdentifiers, since the layer is no
                        ' longer in FarmsLayers.
                        RemovedLayerIdentifiers.Add(LayerIdentifier)
                    End If

                Next

        End Select

        ' Only the add and edit paths create a dialog, so this block disposes at most one form.
        If Not (layerform Is Nothing) Then
            layerform.Close()
            layerform.Dispose()
        End If

        layerform = Nothing

    End Sub

End Class
