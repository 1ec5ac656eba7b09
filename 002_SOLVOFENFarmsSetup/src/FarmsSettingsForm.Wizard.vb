' Drives a multi-tab settings wizard: ShowDialog prepares the data, Button_Click moves between
' tabs and checks each step, and StoreAllSettings saves the choices to the project's setup table
' when the user finishes. ShowDialog opens the FarmsProject connection and setup table, creates or
' alters the overlay results table as needed, fills the controls from stored settings, and then
' shows the form modally. Button_Click calls IsTabPageValidated before each forward step, and on
' Finish it calls StoreAllSettings. FormClosing closes the connection that ShowDialog opened. The
' methods share form state: FarmsProject, PbaProject, FarmsIdentities, FarmsLayers, OverlayTable
' and SelectedTabIndex.
Imports System.IO
Imports System.Xml.Serialization
Imports SOLVOFEN
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net
Imports SOLVOFEN.AO
Imports SOLVOFEN.AO.Framework
Imports SOLVOFEN.AO.Framework.Farms
Imports ESRI.ArcGIS.Geodatabase

Partial Public Class FarmsSettingsForm
    Inherits System.Windows.Forms.Form

#Region "Friend Methods"

    ''' <summary>
    ''' Loads the current settings and shows the form as a modal dialog.
    ''' </summary>
    ''' <param name="owner">The owner window.</param>
    ''' <returns>True if the settings were updated.</returns>
    Friend Shadows Function ShowDialog(owner As IWin32Window) As Boolean
        ' The form is never shown when no project is set, so the result stays False; otherwise the
        ' result is IsUpdated, read after the modal run ends.
        Dim blnReturn As Boolean = False
        If FarmsProject Is Nothing Then Return blnReturn

        ' This connection stays open while the dialog runs and is closed in FormClosing. The early
        ' returns below close it themselves.
        FarmsProject.OpenConnection("")
        Dim strError As String = ""
        ' The setup table must open before any setting is read. On failure the connection opened
        ' above is closed here, because FormClosing never runs for a form that was not shown.
        If Not FarmsProject.OpenSetupTable(strError, True) Then
            MessageBox.Show(strError, FarmsProject.ProjectName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            FarmsProject.CloseConnection()
            Return blnReturn
        End If

        ' Load the state codes.
        ComboBoxState.Items.Clear()
        ' Binding the state list replaces any items, and "IL" is the default selection until a
        ' stored state code is found further down.
        ComboBoxState.DataSource = SolvofenUnitedStates.StateCodes
        ComboBoxState.SelectedItem = "IL"

        ' Make sure the overlay results table exists and has a valid schema.
        FarmsDataset = FarmsProject.NonSystemTables(FarmsProject.DefaultSchema, False, False, "")
        Dim strOverlayTableName As String = FarmsOverlayTable.TableName
        ' The name is qualified only when a default schema exists, so schema "GIS" gives "GIS."
        ' followed by the table name, which matches the table keys in the dataset.
        If Not FarmsProject.DefaultSchema.Equals("") Then strOverlayTableName = String.Concat(FarmsProject.DefaultSchema, ".", strOverlayTableName)
        Dim overlayDataTable As DataTable = Nothing
        Dim farmsOverlay As FarmsOverlayTable = Nothing
        Dim ddlStatements As List(Of String) = Nothing
        Dim strDdlError As String = ""
        ' A missing table yields create statements, and an existing table with an invalid schema
        ' yields alter statements. A valid existing table leaves ddlStatements as Nothing, so no
        ' DDL runs.
        If Not FarmsDataset.Tables.Contains(strOverlayTableName) Then
            overlayDataTable = New DataTable(strOverlayTableName)
            farmsOverlay = New FarmsOverlayTable(FarmsProject.DBConnection, overlayDataTable, FarmsProject.DefaultSchema)
            ddlStatements = farmsOverlay.GetCreateTable
        Else
            overlayDataTable = FarmsDataset.Tables(strOverlayTableName)
            farmsOverlay = New FarmsOverlayTable(FarmsProject.DBConnection, overlayDataTable, FarmsProject.DefaultSchema)
            If Not farmsOverlay.SchemaIsValid Then ddlStatements = farmsOverlay.GetAlterTable
        End If
        ' PerformDDL runs only when there are statements. If it fails, the dialog is aborted and
        ' the connection is closed before returning.
        If ddlStatements IsNot Nothing AndAlso ddlStatements.Count > 0 AndAlso Not FarmsProject.PerformDDL(ddlStatements, strDdlError) Then
            MessageBox.Show(strDdlError)
            FarmsProject.CloseConnection()
            Return blnReturn
        End If
        ' After any DDL the dataset is read again, so the overlay wrapper is built on the table's
        ' new columns instead of the stale ones.
        If ddlStatements IsNot Nothing AndAlso ddlStatements.Count > 0 Then
            ' Reload the tables since the schema has changed.
            FarmsDataset = FarmsProject.NonSystemTables(FarmsProject.DefaultSchema, False, False, "")
            overlayDataTable = FarmsDataset.Tables(strOverlayTableName)
            farmsOverlay = New FarmsOverlayTable(FarmsProject.DBConnection, overlayDataTable, FarmsProject.DefaultSchema)
        End If
        OverlayTable = farmsOverlay

        ' Store the columns of the overlay results table.
        ColumnOverlayResultsColumns.Items.Clear()
        ' These column names become the choices in the field mapping grid that the overlay results
        ' tab validates.
        For Each dataColumn As DataColumn In OverlayTable.Table.Columns
            ColumnOverlayResultsColumns.Items.Add(dataColumn.ColumnName)
        Next

        ' Load the county settings.
        TextBoxCountyName.Text = SolvofenSettings.GetCountyName(FarmsProject)
        Dim strStateCode As String = SolvofenSettings.GetStateCode(FarmsProject)
        ' A stored code that is not in the list is ignored, which keeps "IL" selected.
        If ComboBoxState.Items.Contains(strStateCode) Then ComboBoxState.SelectedItem = strStateCode

        ' Load the PBA connection.
        Dim storedPbaProject As SolvofenProject = SolvofenSettings.GetPbaProject(FarmsProject, strError)
        ' From here on the form works with the clone in PbaProject. The second grid column depends
        ' on the database type: Access shows the database name, SQL Server shows "database ON
        ' instance", and Oracle shows the instance. Any other type adds no row.
        If storedPbaProject IsNot Nothing Then
            PbaProject = storedPbaProject.Clone
            Select Case PbaProject.DatabaseType
                Case DatabaseTypes.Access
                    DataGridViewPbaConnection.Rows.Add(storedPbaProject.ProjectName, storedPbaProject.DatabaseName, My.Resources.PbaConnectionOK)
                Case DatabaseTypes.SQLServer
                    DataGridViewPbaConnection.Rows.Add(storedPbaProject.ProjectName, String.Concat(storedPbaProject.DatabaseName, " ON ", storedPbaProject.Instance), My.Resources.PbaConnectionOK)
                Case DatabaseTypes.Oracle
                    DataGridViewPbaConnection.Rows.Add(storedPbaProject.ProjectName, storedPbaProject.Instance, My.Resources.PbaConnectionOK)
            End Select
        Else
            ' When no connection is stored, the error text from GetPbaProject is shown only as
            ' information, and PbaProject is left unchanged.
            MessageBox.Show(strError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ButtonUseFarmsGlyph.Checked = GetUseFarmsParcelGlyph(FarmsProject)
        FarmsIdentities = SolvofenSettings.GetFarmsPbaIdentities(FarmsProject)
        FarmsLayers = SolvofenSettings.GetFarmsOverlayLayers(FarmsProject)
        ' AddRequiredOverlayLayers is called only after FarmsLayers has been loaded from the
        ' stored settings, so it works on that dictionary.
        AddRequiredOverlayLayers()
        ParcelPinField = FarmsProject.SetupTable.SelectVariableValue("FARMS", "Any", "Overlay", "ParcelLayerPinField")
        ' The form opens at the tab given by SelectedTabIndex, the same counter that Button_Click
        ' moves.
        TabControlMain.SelectTab(SelectedTabIndex)

        With ComboBoxComponent
            .Items.Clear()
            ' Items.Add returns the new item's index, so the first component, index 0, becomes the
            ' selection.
            .SelectedIndex = .Items.Add("AreaDistribution")
            .Items.Add("TaxAssessment")
            .Items.Add("Report")
            .Items.Add("Export")
            .Items.Add("All")
            .Items.Add("Universal")
            .Items.Add("Overlay")
        End With

        ' The DialogResult of the base call is not used; the result comes from IsUpdated.
        MyBase.ShowDialog(owner)
        blnReturn = IsUpdated
        Return blnReturn
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Stores all settings for the form on the Setup table.
    ''' </summary>
    Private Sub StoreAllSettings()
        ' This writer holds the serialized PBA project and is then disposed. The layer loop
        ' creates a fresh writer for each serialization.
        Dim strWriter As TextWriter = New StringWriter
        Dim strVariableValue As String = ""
        Dim strUserDomain As String = ""
        Dim strUserName As String = ""
        Dim serializer As XmlSerializer = Nothing

        ' Store the county name.
        FarmsProject.SetupTable.InsertSetting("FARMS", "Any", "FARMS", "CountyName", "String", TextBoxCountyName.Text)
        ' Store the county's state code.
        FarmsProject.SetupTable.InsertSetting("FARMS", "Any", "FARMS", "StateCode", "String", ComboBoxState.SelectedItem.ToString)
        ' Store the use FarmsParcelGlyph setting.
        strVariableValue = "N"
        ' The check box is stored as the text "Y" or "N".
        If ButtonUseFarmsGlyph.Checked Then strVariableValue = "Y"
        ' Store the FARMS overlay settings.
        FarmsProject.SetupTable.InsertSetting("FARMS", "Any", "Overlay", "UseFarmsParcelGlyph", "String", strVariableValue)
        ' Serialize the PBA project.
        serializer = New XmlSerializer(PbaProject.GetType)
        serializer.Serialize(strWriter, PbaProject)
        strVariableValue = strWriter.ToString
        ' Store the xml for the PBA project.
        FarmsProject.SetupTable.InsertSetting("FARMS", "Any", "FARMS", "PBAConnection", "String", strVariableValue)
        strWriter.Close() : strWriter.Dispose()
        strWriter = Nothing

        ' Get the default user's name for saving the layers
        ' that are to be used in the overlay process.
        strUserName = Environment.UserName
        strUserDomain = Environment.UserDomainName
        If Not strUserDomain.Equals("") Then strUserName = String.Concat(strUserDomain, "\", strUserName)

        Dim strEncryptedXml As String = ""
        Dim strLayerUsername As String = ""
        Dim strLayerPassword As String = ""

        Dim strLayerIdentifier As String
        ' Each removed layer is deleted under both the current user and "Any", so no copy of its
        ' settings remains.
        For Each strLayerIdentifier In RemovedLayerIdentifiers
            FarmsProject.SetupTable.DeleteSetting("FARMS", strUserName, "OverlayLayers", strLayerIdentifier)
            ' We won't check if an overlay layer has been set under username "Any".
            FarmsProject.SetupTable.DeleteSetting("FARMS", "Any", "OverlayLayers", strLayerIdentifier)
        Next
        For Each overlayLayer As FarmsOverlayLayer In FarmsLayers.Values
            ' Check for the delete existing OS layer toggle.
            FarmsProject.SetupTable.DeleteSetting("FARMS", strUserName, "OverlayLayers", "")
            ' Only remote database layers that do not use OS authentication get a per-user copy.
            ' That copy includes the credentials and is encrypted with the product code text as
            ' the key.
            If overlayLayer.GDBType = esriWorkspaceType.esriRemoteDatabaseWorkspace AndAlso
                Not overlayLayer.IsOSAuthentication Then
                strWriter = New StringWriter
                serializer = New XmlSerializer(overlayLayer.GetType)
                serializer.Serialize(strWriter, overlayLayer)
                strEncryptedXml = SolvofenEncryption.Encrypt(strWriter.ToString, SolvofenProductCode.FARMS.ToString)
                strWriter.Close()
                FarmsProject.SetupTable.InsertSetting("FARMS", strUserName, "OverlayLayers", overlayLayer.LayerIdentifier, "String", strEncryptedXml)
            End If

            ' Save the conntection information of the the layer for all users
            ' except for the name and password of the configured user.
            strLayerUsername = overlayLayer.Username : strLayerPassword = overlayLayer.Password
            overlayLayer.Username = "" : overlayLayer.Password = ""
            strWriter = New StringWriter
            serializer = New XmlSerializer(overlayLayer.GetType)
            serializer.Serialize(strWriter, overlayLayer)
            ' Unlike the per-user copy, the shared copy is stored as plain XML.
            FarmsProject.SetupTable.InsertSetting("FARMS", "Any", "OverlayLayers", overlayLayer.LayerIdentifier, "String", strWriter.ToString)
            strWriter.Close()
            overlayLayer.Username = strLayerUsername : overlayLayer.Password = strLayerPassword
        Next
        FarmsProject.SetupTable.InsertSetting("FARMS", "Any", "Overlay", "ParcelLayerPinField", "String", ParcelPinField)
        ' Save the PBA identities.
        FarmsProject.SetupTable.InsertSetting("FARMS", "Any", "FARMS", "PBAParcelTableColumns", "String", FarmsIdentities.Serialize)

        ' We don't want the value of the LanduseSub to have
        ' and atomatic valuation driver.  For reporting, we 
        ' will assume a percentage of the highest assessed value
        ' for the farm.
        strVariableValue = FarmsProject.SetupTable.SelectVariableValue("REPORTING", "Any", "TaxAssessment", "OHCRPAssessment")
        ' The default of 230 is written only when the existing value is blank, so a value that is
        ' already set is kept.
        If strVariableValue.Trim.Equals("") Then FarmsProject.SetupTable.InsertSetting("REPORTING", "Any", "TaxAssessment", "OHCRPAssessment", "Double", "230")

        ' The current value is read and written back under "Any" with type "String". An empty
        ' value is stored as empty.
        strVariableValue = FarmsProject.SetupTable.SelectVariableValue("REPORTING", "Any", "AreaDistribution", "LanduseSub")
        ' Grab the value for all users and store it as such.
        FarmsProject.SetupTable.InsertSetting("REPORTING", "Any", "AreaDistribution", "LanduseSub", "String", strVariableValue)
        ' Set the date for the time FARMS settings were 
        ' initially configured.
        FarmsProject.SetupTable.InsertSetting("FARMS", "Any", "FARMS", "LastConfigured", "String", Now.ToString)
    End Sub

    ''' <summary>
    ''' Validates the current tab page by making sure each control reports valid information. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsTabPageValidated() As Boolean
        ' The result starts as False, and every Exit Function returns that value; only reaching
        ' the end returns True. Only the branch for the selected tab runs.
        Dim blnReturn As Boolean = False
        If Me.TabControlMain.SelectedTab Is Me.TabPageCountySetup Then
            ' First ensure that the county has a name.
            If TextBoxCountyName.Text.Trim.Equals("") Then
                MessageBox.Show("You must specify a name for the county.", "Name Required", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
            ' Both -1 (no selection) and index 0 are treated as no state chosen.
            If ComboBoxState.SelectedIndex <= 0 Then
                MessageBox.Show("You must select a state.", "State Required", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
        ElseIf Me.TabControlMain.SelectedTab Is Me.TabPagePbaConnection Then
            ' Ensure that we have a pba project.
            If Me.DataGridViewPbaConnection.Rows.Count <> 1 Then
                MessageBox.Show(String.Concat("You must specify a ", SolvofenProductInformation.GetProductName(SolvofenProductCode.PBA), _
                                              " connection to continue."), "Connection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            Else
                For Each row As DataGridViewRow In Me.DataGridViewPbaConnection.Rows
                    ' A row passes only when its Tag is set and does not equal "INVALID", ignoring
                    ' case. ButtonAddPbaConnection_Click tags new rows "VALID".
                    If row.Tag Is Nothing OrElse Convert.ToString(row.Tag).Equals("INVALID", StringComparison.CurrentCultureIgnoreCase) Then
                        MessageBox.Show(String.Concat("The ", SolvofenProductInformation.GetProductName(SolvofenProductCode.PBA), " connection is invalid.",
                                                    Environment.NewLine, "Please check the connection to continue."),
                                        "Connection", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If
                Next
            End If
            Dim pbaError As String = ""
            ' Ensure that we have a valid parcel layer.
            PbaProject.OpenConnection("")
            If Not Me.PbaProject.OpenSetupTable(pbaError, False) Then
                MessageBox.Show(pbaError, "Connection", MessageBoxButtons.OK, MessageBoxIcon.Information) : PbaProject.CloseConnection() : Exit Function
            End If
            ' A null or empty result means the PBA setup table has no PARCELTABLE setting.
            Dim strParcelTableName As String = PbaProject.SetupTable.SelectVariableValue("ParcelBuilder", "Any", "", "PARCELTABLE")
            If String.IsNullOrEmpty(strParcelTableName) Then
                MessageBox.Show(String.Concat("Unable to locate ", SolvofenProductInformation.GetProductName(SolvofenProductCode.PBA), _
                                              "'s parcel table."),
                                "Missing", MessageBoxButtons.OK, MessageBoxIcon.Information) : PbaProject.CloseConnection() : Exit Function
            End If

            ' The parcel table is looked up by the name exactly as stored in the setting.
            Dim dsPbaProjectTables As DataSet = Me.PbaProject.NonSystemTables(Me.PbaProject.DefaultSchema, True, False, "")
            Dim tbParcelTable As DataTable = Nothing
            If dsPbaProjectTables.Tables.Contains(strParcelTableName) Then tbParcelTable = dsPbaProjectTables.Tables(strParcelTableName)
            If tbParcelTable Is Nothing Then
                MessageBox.Show(String.Concat("Unable to locate ", SolvofenProductInformation.GetProductName(SolvofenProductCode.PBA), _
                                              "'s parcel table."),
                                "Missing", MessageBoxButtons.OK, MessageBoxIcon.Information) : PbaProject.CloseConnection() : Exit Function
            End If
            ' Not going to perform a regression check for now.
            ' Store the columns for the PBA columns.
            ColumnPbaColumns.Items.Clear()
            ' The grid's NullValue is added as the first choice, so an identity can be left
            ' unmapped. That only fails the check below when the identity is required.
            ColumnPbaColumns.Items.Add(ColumnPbaColumns.DefaultCellStyle.NullValue)
            For Each dataColumn As DataColumn In tbParcelTable.Columns
                ColumnPbaColumns.Items.Add(dataColumn.ColumnName)
            Next
            PbaProject.CloseConnection()
        ElseIf Me.TabControlMain.SelectedTab Is Me.TabPagePbaIdentities Then
            ' Ending the edit commits the cell being typed into, so the loop reads its final
            ' value.
            If DataGridViewPbaIdentities.IsCurrentCellInEditMode Then DataGridViewPbaIdentities.EndEdit()
            Dim strFarmsColumn As String = ""
            Dim strPbaColumn As String = ""
            ' The identities are rebuilt on each pass: cleared, the standard ones added, and then
            ' each grid row overwrites or adds its entry. When a FARMS identifier appears twice,
            ' the last row wins.
            FarmsIdentities.Clear()
            FarmsIdentities.AddStandard()
            For Each gridRow As DataGridViewRow In DataGridViewPbaIdentities.Rows
                If Not gridRow.IsNewRow Then
                    strFarmsColumn = Convert.ToString(gridRow.Cells(ColumnFarmsIdentifier.Name).Value)
                    strPbaColumn = Convert.ToString(gridRow.Cells(ColumnPbaColumns.Name).Value)
                    If Me.FarmsIdentities.IsRequiredIdentity(strFarmsColumn) AndAlso String.IsNullOrEmpty(strPbaColumn) Then
                        MessageBox.Show(String.Concat("The identity, ", strFarmsColumn, ", requires a ", SolvofenProductInformation.GetProductName(SolvofenProductCode.PBA), _
                                                      " column to continue."), "Required", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function
                    End If
                    If FarmsIdentities.Keys.Contains(strFarmsColumn) Then
                        FarmsIdentities(strFarmsColumn) = strPbaColumn
                    Else
                        FarmsIdentities.Add(strFarmsColumn, strPbaColumn)
                    End If
                End If
            Next
        ElseIf Me.TabControlMain.SelectedTab Is Me.TabPageOverlayLayers Then
            ' The layers cannot be empty at this point.
            If Me.DataGridViewOverlayLayers.Rows.Count < 2 Then
                MessageBox.Show("You must specify at a minimum two layers for the overlay process.", "Layers", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            ElseIf Me.DataGridViewOverlayLayers.Rows.Count >= 2 Then
                ' If this page is valid.  Ensure that each layer has a data connection..
                For Each gridRow As DataGridViewRow In Me.DataGridViewOverlayLayers.Rows
                    ' This uses the same Tag rule as the PBA connection grid, compared in the
                    ' invariant culture.
                    If gridRow.Tag Is Nothing OrElse Convert.ToString(gridRow.Tag).Equals("INVALID", StringComparison.InvariantCultureIgnoreCase) Then
                        MessageBox.Show("One of the configured overlay layers has an invalid connection.  Please edit the connection to correct the issue.", _
                                        "Connection", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function
                    End If
                Next
                ' Make sure the layers have different names.
                Dim leftGridRow As DataGridViewRow = Nothing, leftFeatureclassName As Object = Nothing
                Dim rightGridRow As DataGridViewRow = Nothing, rightFeatureclassName As Object = Nothing
                ' Each row is compared with every later row using a case-sensitive comparison, and
                ' empty or null names count as "". For example, "Soils" and "soils" pass, two
                ' "Soils" rows fail, and so do two unnamed rows.
                For i As Integer = 0 To Me.DataGridViewOverlayLayers.RowCount - 1
                    leftGridRow = Me.DataGridViewOverlayLayers.Rows(i)
                    If Not leftGridRow.IsNewRow Then
                        leftFeatureclassName = leftGridRow.Cells(ColumnFeatureclassName.Name).Value
                        If leftFeatureclassName Is Nothing OrElse IsDBNull(leftFeatureclassName) Then leftFeatureclassName = ""
                        For j As Integer = i + 1 To Me.DataGridViewOverlayLayers.RowCount - 1
                            rightGridRow = Me.DataGridViewOverlayLayers.Rows(j)
                            If Not rightGridRow.IsNewRow Then
                                rightFeatureclassName = rightGridRow.Cells(ColumnFeatureclassName.Name).Value
                                If rightFeatureclassName Is Nothing OrElse IsDBNull(rightFeatureclassName) Then rightFeatureclassName = ""
                                If leftFeatureclassName.ToString.Equals(rightFeatureclassName.ToString) Then
                                    MessageBox.Show("Each configured overlay featureclass must have a unique featureclass name.", "Duplicate Featureclass Names",
                                                    MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function
                                End If
                            End If
                        Next
                    End If
                Next
                ' The label field is checked on the layer objects in FarmsLayers, not on the grid.
                For Each layer As FarmsOverlayLayer In FarmsLayers.Values
                    If String.IsNullOrEmpty(layer.LabelField) Then
                        ' We must have a label field.
                        MessageBox.Show(String.Concat("You must set the label field for the overlay layer, ", layer.LayerIdentifier, "."),
                                        "Label Field Required", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function
                    End If
                Next
            End If
        ElseIf Me.TabControlMain.SelectedTab Is Me.TabPageOverlayResults Then
            ' First ensure that we have a parcel layer pin field from the parcels overlay layer.
            If ComboBoxParcelLayerPinField.SelectedIndex < 0 Then
                ' SelectedIndex -1 means no pin field was chosen.
                MessageBox.Show("You must specify the parcel id field from the Parcels overlay layer.", "Parcels", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function
            End If
            ' Now ensure all of our columns have an overlay column.
            If Me.DataGridViewFieldMapping.IsCurrentCellInEditMode Then
                ' Moving the current cell away and back forces the edited cell to commit and
                ' validate; any exception while leaving the cell is ignored. A non-empty ErrorText
                ' on the row afterwards stops validation.
                Dim gridCurrentCell As DataGridViewCell = Me.DataGridViewFieldMapping.CurrentCell
                Try
                    Me.DataGridViewFieldMapping.CurrentCell = Nothing
                Catch ex As Exception
                End Try
                Me.DataGridViewFieldMapping.CurrentCell = gridCurrentCell

                If Me.DataGridViewFieldMapping.CurrentRow.ErrorText <> "" Then Exit Function
            End If
            Dim overlayLayer As FarmsOverlayLayer = Nothing
            Dim overlayLayerIdentifier As String = ""
            Dim overlayLayerColumn As String = ""
            Dim overlayField As FarmsOverlayField = Nothing
            Dim value As Object = ""

            ' Every mapping row must name a results column. The layer is looked up again only when
            ' a row's identifier differs from the previous row's, so consecutive rows for the same
            ' layer reuse it.
            For i As Integer = 0 To DataGridViewFieldMapping.RowCount - 1
                value = Me.DataGridViewFieldMapping.Rows(i).Cells(ColumnOverlayResultsColumns.Name).Value
                If value Is Nothing OrElse IsDBNull(value) Then
                    MessageBox.Show("All overlay fields must be mapped to the target overlay results table.", "Fields Mapped", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
                overlayLayerIdentifier = Convert.ToString(DataGridViewFieldMapping.Rows(i).Cells(ColumnLayerIdentifierType.Name).Value)
                overlayLayerColumn = Convert.ToString(DataGridViewFieldMapping.Rows(i).Cells(ColumnLayerFields.Name).Value)
                If overlayLayer Is Nothing OrElse Not overlayLayer.LayerIdentifier.Equals(overlayLayerIdentifier) Then
                    overlayLayer = Me.FarmsLayers.Item(overlayLayerIdentifier)
                End If
                overlayField = overlayLayer.Fields.Item(overlayLayerColumn)
                ' The chosen results column is recorded on the layer's field. StoreAllSettings
                ' later serializes that layer with this value.
                overlayField.OverlayColumnName = value.ToString
                overlayLayer.Fields.Item(overlayLayerColumn) = overlayField
            Next
        End If
        blnReturn = True
        Return blnReturn
    End Function

    ''' <summary>
    ''' An enabled save item means there are pending changes. Cancel keeps the form open. Yes runs
    ''' the save and keeps the form open if the save item is still enabled afterwards. No, or a
    ''' successful save, goes on to close the connection that ShowDialog opened.
    ''' </summary>
    Private Sub FarmsSettingsForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If FarmsProject Is Nothing Then Exit Sub
        If BindingNavigatorSaveItem.Enabled Then
            ' We have pending changes.
            Dim dr As DialogResult = MessageBox.Show("You have pending changes.  Do you want to save the changes?", "Confirm Save", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If dr = DialogResult.Cancel Then e.Cancel = True : Exit Sub
            If dr = DialogResult.Yes Then
                BindingNavigatorSaveItem.PerformClick()
                ' Check to see if the save was successful.
                If BindingNavigatorSaveItem.Enabled Then
                    ' Do not close.  We have invalid input.
                    e.Cancel = True : Exit Sub
                End If
            End If
        End If
        FarmsProject.CloseConnection()
    End Sub

    ''' <summary>
    ''' Cancels the changes made by the user.
    ''' </summary>
    ''' <param name="sender">The sender object.</param>
    ''' <param name="e">The event argument object.</param>
    ''' <remarks></remarks>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' Setting DialogResult closes the modal form, which raises FormClosing, where the
        ' connection is closed.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Performs navigation on the form.
    ''' </summary>
    ''' <param name="sender">The sender object.</param>
    ''' <param name="e">The event argument.</param>
    ''' <remarks></remarks>
    Private Sub Button_Click(sender As Object, e As EventArgs) Handles ButtonNext.Click, ButtonBack.Click
        ' Back and Next share this handler and are told apart by the button's Name.
        Dim button As ToolStripButton = DirectCast(sender, ToolStripButton)
        Me.Cursor = Cursors.WaitCursor
        Try
            Select Case button.Name
                Case ButtonBack.Name
                    ' Going back skips validation and always restores the Next label, because the
                    ' button may be showing Finish from the last tab.
                    Me.SelectedTabIndex -= 1
                    ' This is necessary since we are allowing the processing
                    '  form to be reentrant. Therefore we can go back on page1/2
                    '  to finish, etc.
                    ButtonNext.Text = "&Next"
                    ButtonNext.ToolTipText = "Go Next"
                    ButtonNext.Image = My.Resources.NavigateNext

                Case ButtonNext.Name
                    ' The "&Finish" text puts the button in finishing mode. With five tabs, for
                    ' example, moving to index 4 (TabCount - 1) switches it to Finish.
                    If Not button.Text.Equals("&Finish") Then
                        If Not Me.IsTabPageValidated Then Exit Sub

                        Me.SelectedTabIndex += 1
                        ' Check to see if we are ready to finish.
                        If Me.SelectedTabIndex = Me.TabControlMain.TabCount - 1 Then
                            button.Text = "&Finish"
                            button.ToolTipText = "&Finish"
                            button.Image = My.Resources.NavigateFinish
                        End If
                    Else
                        ' Settings are saved before DialogResult is set to OK, and setting it
                        ' closes the form.
                        StoreAllSettings()
                        ' Set the dialogresult.
                        Me.DialogResult = DialogResult.OK
                        Exit Sub
                    End If
            End Select
            ' This is reached only for Back or a validated Next. Back is disabled on the first
            ' tab.
            Me.TabControlMain.SelectTab(Me.SelectedTabIndex)
            ButtonBack.Enabled = Me.SelectedTabIndex > 0
        Catch ex As Exception
            ' Errors are logged instead of thrown, and the Finally block restores the cursor even
            ' after Exit Sub.
            SolvofenLog.LogError(ex, Nothing, True)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Allows the user to add a PBA connection.
    ''' </summary>
    ''' <param name="sender">The sender object.</param>
    ''' <param name="e">The event argument object.</param>
    ''' <remarks></remarks>
    Private Sub ButtonAddPbaConnection_Click(sender As Object, e As EventArgs) Handles ButtonAddPbaConnection.Click
        ' Only one connection is allowed, so the click is ignored when a row already exists.
        If Me.DataGridViewPbaConnection.RowCount > 0 Then Exit Sub

        Dim pbaForm As PBAConnectionForm = Nothing
        Dim rowIndex As Integer = -1
        Try
            pbaForm = New PBAConnectionForm
            ' A row is added and tagged "VALID" only when a project is returned and its type is
            ' one of the three handled. PbaProject is replaced by the return value either way,
            ' even when that value is Nothing.
            Dim newPbaProject As SolvofenProject = pbaForm.AddPbaProject(Me, Me.FarmsProject.ProjectName)
            If newPbaProject IsNot Nothing Then
                If newPbaProject.DatabaseType = DatabaseTypes.Access Then
                    rowIndex = Me.DataGridViewPbaConnection.Rows.Add(newPbaProject.ProjectName, newPbaProject.DatabaseName, My.Resources.PbaConnectionOK)
                ElseIf newPbaProject.DatabaseType = DatabaseTypes.SQLServer Then
                    rowIndex = Me.DataGridViewPbaConnection.Rows.Add(newPbaProject.ProjectName, newPbaProject.DatabaseName & " ON " & newPbaProject.Instance, My.Resources.PbaConnectionOK)
                ElseIf newPbaProject.DatabaseType = DatabaseTypes.Oracle Then
                    rowIndex = Me.DataGridViewPbaConnection.Rows.Add(newPbaProject.ProjectName, newPbaProject.Instance, My.Resources.PbaConnectionOK)
                End If
                If rowIndex <> -1 Then Me.DataGridViewPbaConnection.Rows(rowIndex).Tag = "VALID"
            End If
            ' Store a reference to the new project so we can release it.
            PbaProject = newPbaProject
        Catch ex As Exception
            SolvofenLog.LogError(ex, Nothing, True)
        Finally
            ' The connection form is closed and disposed whether or not an exception occurred.
            If pbaForm IsNot Nothing Then
                pbaForm.Close()
                pbaForm.Dispose()
            End If
            pbaForm = Nothing
        End Try
    End Sub

#End Region

End Class
