' Drives a two-step wizard dialog that creates or edits a FarmsOverlayLayer. The first tab picks a
' polygon featureclass and its connection details (version, username, password), and the second
' tab chooses which fields join the overlay and which one labels it. Control change handlers write
' straight into the working OverlayLayer field, and ConnectionSetup swaps in a new working layer
' once it has filled the controls from it. The ButtonNext caption doubles as the wizard state:
' "&Next" on the featureclass tab and "&Finish" on the fields tab, and the tab Selecting handler
' refuses any switch that does not match it. AddOverlayLayer and EditOverlayLayer show the dialog
' modally and return a clone of the working layer only when the user finishes with OK.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry

Imports SOLVOFEN.AO.Framework.Farms

Public Class OverlayLayerSetupForm
    ''' <summary>
    ''' Identifiers of other layers; the Next step rejects an identifier found here, ignoring case.
    ''' </summary>
    Private UsedLayerIdentifiers As List(Of String) = Nothing
    ''' <summary>
    ''' Working layer written by the control handlers, replaced by ConnectionSetup and cloned when
    ''' the dialog ends with OK.
    ''' </summary>
    Private OverlayLayer As FarmsOverlayLayer = Nothing

    ''' <summary>
    ''' Fills the connection controls from the given layer, then makes it the working layer; for
    ''' non-remote workspaces the credential and version controls stay hidden.
    ''' </summary>
    Private Sub ConnectionSetup(ByVal layer As FarmsOverlayLayer)
        ' Disable and hide the database connection password stuff:
        Me.TextBoxPassword.Visible = False
        Me.TextBoxUsername.Visible = False

        Me.ComboBoxVersion.Visible = False

        Me.TextBoxGeodatabase.Text = ""

        If layer.GDBType = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
            If Not layer.IsOSAuthentication Then
                ' Database username/password may also need to be used for version queries, so do these operations
                ' after the username/password check here.
                Me.TextBoxUsername.Visible = True
                Me.TextBoxUsername.Text = layer.Username
                Me.TextBoxPassword.Visible = True
                Me.TextBoxPassword.Text = layer.Password
            End If

            ' Without an open connection the version can only be typed freely; with one, the user
            ' picks from the versions the workspace reports.
            If Not layer.IsConnectionOpen Then
                Me.ComboBoxVersion.Visible = True

                Me.ComboBoxVersion.DropDownStyle = ComboBoxStyle.DropDown
                Me.ComboBoxVersion.Items.Clear()
                Me.ComboBoxVersion.Text = layer.FeatureclassVersion
            Else
                Me.ComboBoxVersion.Visible = True

                Me.ComboBoxVersion.DropDownStyle = ComboBoxStyle.DropDownList
                Me.ComboBoxVersion.Items.Clear()
                Me.ComboBoxVersion.SelectedIndex = Me.ComboBoxVersion.Items.Add("<Select Version>")

                Dim arcVersions As IEnumVersionInfo = DirectCast(layer.Workspace, IVersionedWorkspace).Versions

                arcVersions.Reset()

                Dim arcVersion As IVersionInfo = arcVersions.Next

                While Not arcVersion Is Nothing
                    ' Only public versions and versions owned by the connected user are offered.
                    If arcVersion.Access = esriVersionAccess.esriVersionAccessPublic OrElse arcVersion.IsOwner Then
                        Me.ComboBoxVersion.Items.Add(arcVersion.VersionName)
                    End If

                    arcVersion = arcVersions.Next
                End While

                ' Matching ignores case, so a stored "sde.Default" selects a listed "SDE.DEFAULT";
                ' with no match, index 0 (the placeholder) remains selected.
                For I As Integer = 0 To Me.ComboBoxVersion.Items.Count - 1
                    If Me.ComboBoxVersion.Items.Item(I).ToString.Equals(layer.FeatureclassVersion, StringComparison.InvariantCultureIgnoreCase) Then
                        Me.ComboBoxVersion.SelectedIndex = I
                        Exit For
                    End If
                Next
                ' The handlers above wrote to the previous layer, so the placeholder clears this
                ' layer's version here.
                If Me.ComboBoxVersion.SelectedIndex = 0 Then layer.FeatureclassVersion = ""
            End If
        End If

        Me.TextBoxType.Text = layer.GDBDescription
        Me.TextBoxGeodatabase.Text = layer.ConnectionInfo
        Me.TextBoxFeatureclassName.Text = layer.FeatureclassName

        ' From here on the control handlers write into this layer.
        Me.OverlayLayer = layer
    End Sub

    Public Sub New()
        ' A blank layer serves as the working layer for AddOverlayLayer until a featureclass is
        ' picked.
        Me.OverlayLayer = New FarmsOverlayLayer

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ColumnFieldName.Width = Convert.ToInt32(Me.ListViewFields.Width * 0.45)
        Me.ColumnFieldAlias.Width = Convert.ToInt32(Me.ListViewFields.Width * 0.45)
    End Sub

    ''' <summary>
    ''' Shows the wizard for a new layer, treating a Nothing identifier list as empty; returns a
    ''' clone of the working layer on OK, otherwise Nothing.
    ''' </summary>
    Friend Function AddOverlayLayer(ByVal owner As System.Windows.Forms.IWin32Window, ByVal layerIdentifiers As List(Of String)) As FarmsOverlayLayer
        Dim result As FarmsOverlayLayer = Nothing

        If layerIdentifiers Is Nothing Then layerIdentifiers = New List(Of String)
        Me.UsedLayerIdentifiers = layerIdentifiers

        If Me.ShowDialog(owner) = Windows.Forms.DialogResult.OK Then
            result = Me.OverlayLayer.Clone
        End If

        Return result
    End Function

    ''' <summary>
    ''' Shows the wizard prefilled from a clone of the given layer, so the caller's layer stays
    ''' unchanged on Cancel; returns a fresh clone on OK, otherwise Nothing. Unlike AddOverlayLayer,
    ''' no Nothing substitution is made for the list.
    ''' </summary>
    Friend Function EditOverlayLayer(ByVal owner As System.Windows.Forms.IWin32Window, ByVal layer As FarmsOverlayLayer, ByVal layerIdentifiers As List(Of String)) As FarmsOverlayLayer
        Dim result As FarmsOverlayLayer = Nothing
        Dim layerClone As FarmsOverlayLayer

        ' Only remove this one layer (whose identifier is going to be modified
        ' in this process) from the "in use" identifier list so that the
        ' ComboBoxLayerIdentifier control does not include it in the dropdown
        ' also, since we are modifying an existing layer, we do not want to
        ' remove the identifier from this dropdown.

        For I As Integer = layerIdentifiers.Count - 1 To 0 Step -1
            ' Equals is case-sensitive here, and RemoveAt changes the caller's own list. E.g.
            ' {"Soils","Roads"} while editing "Soils" leaves {"Roads"}, so the unchanged
            ' identifier passes the duplicate check.
            If layerIdentifiers.Item(I).Equals(layer.LayerIdentifier) Then
                layerIdentifiers.RemoveAt(I)
                Exit For
            End If
        Next

        Me.UsedLayerIdentifiers = layerIdentifiers

        layerClone = layer.Clone

        ' State and drainage-district layers keep their identifier fixed.
        Me.ComboBoxLayerIdentifier.Enabled = Not (layerClone.LayerType = FarmsLayerType.StateLayer OrElse layerClone.LayerType = FarmsLayerType.DrainageDistrictsLayer)
        ' Setting Text fires the TextChanged handler, which writes into the blank working layer
        ' from the constructor; the clone already carries this identifier.
        Me.ComboBoxLayerIdentifier.Text = layerClone.LayerIdentifier

        ' The featureclass is opened before ConnectionSetup, which then reads IsConnectionOpen and
        ' Workspace from this layer.
        layerClone.OpenFeatureClass(Me.Handle.ToInt32)

        Me.ConnectionSetup(layerClone)

        If Me.ShowDialog(owner) = Windows.Forms.DialogResult.OK Then
            result = Me.OverlayLayer.Clone
        End If

        Return result
    End Function

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' One handler serves both toolbar buttons, told apart by name.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBack.Click, ButtonNext.Click
        Dim tsb As ToolStripButton = DirectCast(sender, ToolStripButton)
        Dim tsn As String = tsb.Name

        If tsn = Me.ButtonBack.Name Then
            ' The caption is reset before SelectTab because the Selecting handler only allows the
            ' featureclass tab while the caption reads "&Next".
            Me.ButtonNext.Text = "&Next"
            Me.ButtonNext.ToolTipText = "Go Next"
            Me.ButtonNext.Image = My.Resources.NavigateNext
            Me.TabControlMain.SelectTab(Me.TabPageFeatureclass.Name)
        ElseIf tsn = Me.ButtonNext.Name Then
            If tsb.Text.Equals("&Next") Then
                ' Checks run in order and stop at the first failure: identifier present,
                ' identifier unused (ignoring case), then for remote databases a version and,
                ' without OS authentication, a username and password.
                If OverlayLayer.LayerIdentifier.Equals("") Then
                    MessageBox.Show("You must specify a layer identifier.", "Required", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                ElseIf Me.UsedLayerIdentifiers.Contains(OverlayLayer.LayerIdentifier, StringComparer.InvariantCultureIgnoreCase) Then
                    MessageBox.Show("The layer identifier is already in use.", "Duplicate Identifier", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                ElseIf OverlayLayer.GDBType = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                    If OverlayLayer.FeatureclassVersion.Equals("") Then
                        MessageBox.Show("You must specify a version for the polygon featureclass.", "Required", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Exit Sub
                    ElseIf Not OverlayLayer.IsOSAuthentication Then
                        If OverlayLayer.Username.Equals("") Then
                            MessageBox.Show("A username is required to make a connection to the featureclass.", "Required", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Exit Sub
                        ElseIf OverlayLayer.Password.Equals("") Then
                            MessageBox.Show("A password is required to make a connection to the featureclass.", "Required", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Exit Sub
                        End If
                    End If
                End If

                ' Passing validation does not guarantee a connection; IsConnectionOpen decides
                ' whether the wizard advances.
                OverlayLayer.OpenConnection(Me.Handle.ToInt32)

                If Not OverlayLayer.IsConnectionOpen Then
                    MessageBox.Show("Unable to open the connection to the specified featureclass.", "Connection", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                Else
                    Me.ListViewFields.Items.Clear()

                    Me.ComboBoxLabelField.Items.Clear()
                    ' Index 0 is a placeholder, so the Finish step treats SelectedIndex 0 as no
                    ' label field chosen.
                    Me.ComboBoxLabelField.SelectedIndex = Me.ComboBoxLabelField.Items.Add("<Select Label Field>")

                    Dim lvi As ListViewItem = Nothing

                    For Each field As FarmsOverlayField In Me.OverlayLayer.Fields
                        lvi = New ListViewItem
                        lvi.Text = field.Name

                        With lvi
                            .SubItems.Add(field.AliasName)
                            .Checked = field.IncludeInOverlay
                        End With

                        Me.ListViewFields.Items.Add(lvi)

                        ' A stored label field that matches a field name exactly is preselected.
                        If Me.OverlayLayer.LabelField = field.Name Then
                            Me.ComboBoxLabelField.SelectedIndex = Me.ComboBoxLabelField.Items.Add(field.Name)
                        Else
                            Me.ComboBoxLabelField.Items.Add(field.Name)
                        End If
                    Next

                    ' The caption changes to "&Finish" before SelectTab so the Selecting handler
                    ' permits the fields tab.
                    tsb.Text = "&Finish"
                    tsb.ToolTipText = "&Finish"
                    tsb.Image = My.Resources.NavigateFinish
                    Me.TabControlMain.SelectTab(Me.TabPageFields)
                End If
            Else
                ' Finish step: IncludeInOverlay values are kept current by the ItemChecked
                ' handler.
                Dim checkedCount As Integer = 0

                For Each field As FarmsOverlayField In Me.OverlayLayer.Fields
                    If field.IncludeInOverlay Then checkedCount += 1
                Next

                If checkedCount = 0 Then
                    MessageBox.Show("You must specify at least one field to include in the overlay process.", "Required", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                Else
                    ' Adjust all of the field overlay column names, depending on whether
                    ' the field is to be included in the overlay process.

                    For Each field As FarmsOverlayField In Me.OverlayLayer.Fields
                        ' This clearing runs before the label field check, so it has already
                        ' happened when that check fails and the user stays on the page.
                        If Not field.IncludeInOverlay Then
                            ' If this field is not to be included in the overlay, reset its overlay column name
                            field.OverlayColumnName = ""
                        End If
                    Next

                    If ComboBoxLabelField.SelectedIndex <= 0 Then
                        MessageBox.Show("You must set the label field.", "Label Field Required", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Return
                    Else
                        Me.OverlayLayer.LabelField = Convert.ToString(ComboBoxLabelField.SelectedItem)
                    End If

                    ' Setting DialogResult closes the modal dialog and makes ShowDialog return OK.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If
            End If
        End If

        ' Back is usable only on the fields tab; after a failed check the tab, and so this state,
        ' is unchanged.
        ButtonBack.Enabled = (TabControlMain.SelectedTab Is TabPageFields)
    End Sub

    ''' <summary>
    ''' Reopens the catalog browser, limited to personal geodatabase and SDE featureclasses, until a
    ''' polygon featureclass with usable fields is chosen or the user cancels.
    ''' </summary>
    Private Sub ButtonGeodatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGeodatabase.Click

        Dim gxDlg As GxDialog = New GxDialog
        Dim gxFilterFCs As IGxObjectFilter = New GxFilterPGDBFeatureClassesClass
        Dim gxFilterSdeFCs As IGxObjectFilter = New GxFilterSDEFeatureClassesClass
        Dim gxFilters As IGxObjectFilterCollection = CType(gxDlg, IGxObjectFilterCollection)
        gxFilters.AddFilter(gxFilterFCs, False)
        gxFilters.AddFilter(gxFilterSdeFCs, False)

        Dim enumGxObjs As IEnumGxObject = Nothing

        With gxDlg
            .AllowMultiSelect = False
            .ButtonCaption = "Select"
            .RememberLocation = True
            .Title = "Select Overlay Featureclass"

            ' DoModalOpen returns False on cancel, which ends the loop without changing the
            ' working layer.
            Do While .DoModalOpen(Me.Handle.ToInt32, enumGxObjs)
                If Not (enumGxObjs Is Nothing) Then
                    enumGxObjs.Reset()

                    Dim gxObj As IGxObject = enumGxObjs.Next

                    ' Non-datasets, non-featureclass datasets, annotation classes and non-polygon
                    ' shapes all get the same message, and the browser opens again.
                    If Not (TypeOf gxObj Is IGxDataset) Then
                        MessageBox.Show("You must select a polygon featureclass.", "Polygon Featureclass", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        Dim gxDs As IGxDataset = CType(gxObj, IGxDataset)

                        If Not (gxDs.Type = esriDatasetType.esriDTFeatureClass) Then
                            MessageBox.Show("You must select a polygon featureclass.", "Polygon Featureclass", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            Dim pFC As IFeatureClass = CType(gxDs.Dataset, IFeatureClass)

                            If pFC.FeatureType = esriFeatureType.esriFTAnnotation Then
                                MessageBox.Show("You must select a polygon featureclass.", "Polygon Featureclass", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ElseIf pFC.ShapeType <> esriGeometryType.esriGeometryPolygon Then
                                MessageBox.Show("You must select a polygon featureclass.", "Polygon Featureclass", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                Dim fcOverlayLayer As FarmsOverlayLayer = New FarmsOverlayLayer(pFC)

                                ' The identifier already entered carries over to the layer built
                                ' from the new featureclass.
                                fcOverlayLayer.LayerIdentifier = Me.OverlayLayer.LayerIdentifier

                                If fcOverlayLayer.Fields.Count = 0 Then
                                    MessageBox.Show("The selected polygon featureclass does not contain any valid fields to be used in the overlay process.", "Polygon Featureclass", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    ' Only after the field check passes is the featureclass opened
                                    ' and the new layer handed to ConnectionSetup, which makes it
                                    ' the working layer.
                                    fcOverlayLayer.OpenFeatureClass(Me.Handle.ToInt32)

                                    Me.ConnectionSetup(fcOverlayLayer)

                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Else
                    Exit Do
                End If
            Loop
        End With
    End Sub

    Private Sub ComboBoxLayerIdentifier_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxLayerIdentifier.TextChanged
        ' Stored untrimmed, unlike the text box handlers.
        Me.OverlayLayer.LayerIdentifier = Me.ComboBoxLayerIdentifier.Text
    End Sub

    Private Sub ComboBoxVersion_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxVersion.TextChanged, ComboBoxVersion.SelectedIndexChanged
        ' Handles both events so typed and picked versions are stored alike; blank text or the
        ' placeholder leaves the version empty, which the Next step rejects for remote databases.
        Me.OverlayLayer.FeatureclassVersion = ""

        If Not Me.ComboBoxVersion.Text.Trim.Equals("") AndAlso Not Me.ComboBoxVersion.Text.Equals("<Select Version>") Then
            Me.OverlayLayer.FeatureclassVersion = Me.ComboBoxVersion.Text
        End If
    End Sub

    Private Sub ComboBoxVersion_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxVersion.VisibleChanged
        Dim cb As ComboBox = DirectCast(sender, ComboBox)

        ' The version label follows the combo box's visibility.
        cb.Enabled = cb.Visible
        Me.LabelVersion.Visible = cb.Visible
        Me.LabelVersion.Enabled = cb.Visible
    End Sub

    Private Sub ListViewFields_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListViewFields.ItemChecked
        ' Fields are looked up by the item text, which is the field name set when the list was
        ' filled.
        Dim farmsField As FarmsOverlayField = Me.OverlayLayer.Fields.Item(e.Item.Text)

        If Not farmsField Is Nothing Then
            farmsField.IncludeInOverlay = e.Item.Checked
            Me.OverlayLayer.Fields.Item(e.Item.Text) = farmsField
        End If
    End Sub

    Private Sub TabControlMain_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControlMain.Selecting
        ' Blocks tab clicks that bypass the Next/Finish flow: the featureclass tab is refused
        ' while the caption reads "&Finish", and the fields tab while it reads "&Next".
        If e.TabPage.Name.Equals(Me.TabPageFeatureclass.Name) Then
            If Me.ButtonNext.Text.Equals("&Finish") Then
                e.Cancel = True
            End If
        Else
            If Me.ButtonNext.Text.Equals("&Next") Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub TextBoxFeatureclassName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxFeatureclassName.TextChanged
        ' Values are stored trimmed, so whitespace-only entries count as empty in the Next step
        ' checks.
        Me.OverlayLayer.FeatureclassName = Me.TextBoxFeatureclassName.Text.Trim
    End Sub

    Private Sub TextBoxPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxPassword.TextChanged
        Me.OverlayLayer.Password = Me.TextBoxPassword.Text.Trim
    End Sub

    Private Sub TextBoxType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxType.TextChanged
        Me.OverlayLayer.GDBDescription = Me.TextBoxType.Text.Trim
    End Sub

    Private Sub TextBoxUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxUsername.TextChanged
        Me.OverlayLayer.Username = Me.TextBoxUsername.Text.Trim
    End Sub

    Private Sub TextBox_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxPassword.VisibleChanged, TextBoxUsername.VisibleChanged
        ' Label visibility and enablement follow whichever text box changed.
        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim tn As String = tb.Name

        If tn = Me.TextBoxUsername.Name Then
            Me.TextBoxUsername.Enabled = tb.Visible
            Me.LabelUsername.Enabled = tb.Visible
            Me.LabelUsername.Visible = tb.Visible
        ElseIf tn = Me.TextBoxPassword.Name Then
            Me.TextBoxPassword.Enabled = tb.Visible
            Me.LabelPassword.Enabled = tb.Visible
            Me.LabelPassword.Visible = tb.Visible
        End If

        ' Visible credential boxes mean database authentication and hidden ones mean OS
        ' authentication; either box changing sets the flag on the current working layer.
        OverlayLayer.IsOSAuthentication = Not tb.Visible
    End Sub

End Class
