<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OverlayLayerSetupForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OverlayLayerSetupForm))
        Me.ComboBoxLayerIdentifier = New System.Windows.Forms.ComboBox()
        Me.LabelLayerIdentifier = New System.Windows.Forms.Label()
        Me.GroupBoxConnection = New System.Windows.Forms.GroupBox()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.ComboBoxVersion = New System.Windows.Forms.ComboBox()
        Me.LabelFeatureclassName = New System.Windows.Forms.Label()
        Me.TextBoxFeatureclassName = New System.Windows.Forms.TextBox()
        Me.LabelPassword = New System.Windows.Forms.Label()
        Me.LabelUsername = New System.Windows.Forms.Label()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.TextBoxUsername = New System.Windows.Forms.TextBox()
        Me.TextBoxGeodatabase = New System.Windows.Forms.TextBox()
        Me.LabelGeodatabaseType = New System.Windows.Forms.Label()
        Me.LabelSelectFeatureclass = New System.Windows.Forms.Label()
        Me.ButtonGeodatabase = New System.Windows.Forms.Button()
        Me.TextBoxType = New System.Windows.Forms.TextBox()
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TabPageFeatureclass = New System.Windows.Forms.TabPage()
        Me.TabPageFields = New System.Windows.Forms.TabPage()
        Me.LabelLabelField = New System.Windows.Forms.Label()
        Me.ComboBoxLabelField = New System.Windows.Forms.ComboBox()
        Me.GroupBoxFields = New System.Windows.Forms.GroupBox()
        Me.ListViewFields = New System.Windows.Forms.ListView()
        Me.ColumnFieldName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnFieldAlias = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolStripContainerMain = New System.Windows.Forms.ToolStripContainer()
        Me.ToolStripNavigate = New System.Windows.Forms.ToolStrip()
        Me.ButtonCancel = New System.Windows.Forms.ToolStripButton()
        Me.ButtonNext = New System.Windows.Forms.ToolStripButton()
        Me.ButtonBack = New System.Windows.Forms.ToolStripButton()
        Me.GroupBoxConnection.SuspendLayout()
        Me.TabControlMain.SuspendLayout()
        Me.TabPageFeatureclass.SuspendLayout()
        Me.TabPageFields.SuspendLayout()
        Me.GroupBoxFields.SuspendLayout()
        Me.ToolStripContainerMain.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainerMain.ContentPanel.SuspendLayout()
        Me.ToolStripContainerMain.SuspendLayout()
        Me.ToolStripNavigate.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBoxLayerIdentifier
        '
        Me.ComboBoxLayerIdentifier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxLayerIdentifier.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxLayerIdentifier.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxLayerIdentifier.FormattingEnabled = True
        Me.ComboBoxLayerIdentifier.Items.AddRange(New Object() {"Drainage Districts", "Flood", "Landcover", "Landuse", "Modifier", "Parcels", "Soils", "Spots", "CRP"})
        Me.ComboBoxLayerIdentifier.Location = New System.Drawing.Point(118, 6)
        Me.ComboBoxLayerIdentifier.Name = "ComboBoxLayerIdentifier"
        Me.ComboBoxLayerIdentifier.Size = New System.Drawing.Size(329, 21)
        Me.ComboBoxLayerIdentifier.TabIndex = 1
        '
        'LabelLayerIdentifier
        '
        Me.LabelLayerIdentifier.AutoSize = True
        Me.LabelLayerIdentifier.Location = New System.Drawing.Point(6, 9)
        Me.LabelLayerIdentifier.Name = "LabelLayerIdentifier"
        Me.LabelLayerIdentifier.Size = New System.Drawing.Size(79, 13)
        Me.LabelLayerIdentifier.TabIndex = 0
        Me.LabelLayerIdentifier.Text = "Layer Identifier:"
        '
        'GroupBoxConnection
        '
        Me.GroupBoxConnection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxConnection.Controls.Add(Me.LabelVersion)
        Me.GroupBoxConnection.Controls.Add(Me.ComboBoxVersion)
        Me.GroupBoxConnection.Controls.Add(Me.LabelFeatureclassName)
        Me.GroupBoxConnection.Controls.Add(Me.TextBoxFeatureclassName)
        Me.GroupBoxConnection.Controls.Add(Me.LabelPassword)
        Me.GroupBoxConnection.Controls.Add(Me.LabelUsername)
        Me.GroupBoxConnection.Controls.Add(Me.TextBoxPassword)
        Me.GroupBoxConnection.Controls.Add(Me.TextBoxUsername)
        Me.GroupBoxConnection.Controls.Add(Me.TextBoxGeodatabase)
        Me.GroupBoxConnection.Controls.Add(Me.LabelGeodatabaseType)
        Me.GroupBoxConnection.Controls.Add(Me.LabelSelectFeatureclass)
        Me.GroupBoxConnection.Controls.Add(Me.ButtonGeodatabase)
        Me.GroupBoxConnection.Controls.Add(Me.TextBoxType)
        Me.GroupBoxConnection.Location = New System.Drawing.Point(6, 33)
        Me.GroupBoxConnection.Name = "GroupBoxConnection"
        Me.GroupBoxConnection.Size = New System.Drawing.Size(441, 312)
        Me.GroupBoxConnection.TabIndex = 2
        Me.GroupBoxConnection.TabStop = False
        Me.GroupBoxConnection.Text = "Featureclass Connection Setup:"
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Enabled = False
        Me.LabelVersion.Location = New System.Drawing.Point(12, 276)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(108, 13)
        Me.LabelVersion.TabIndex = 11
        Me.LabelVersion.Text = "Featureclass Version:"
        Me.LabelVersion.Visible = False
        '
        'ComboBoxVersion
        '
        Me.ComboBoxVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxVersion.Enabled = False
        Me.ComboBoxVersion.FormattingEnabled = True
        Me.ComboBoxVersion.Location = New System.Drawing.Point(126, 273)
        Me.ComboBoxVersion.Name = "ComboBoxVersion"
        Me.ComboBoxVersion.Size = New System.Drawing.Size(309, 21)
        Me.ComboBoxVersion.TabIndex = 12
        Me.ComboBoxVersion.Visible = False
        '
        'LabelFeatureclassName
        '
        Me.LabelFeatureclassName.AutoSize = True
        Me.LabelFeatureclassName.Location = New System.Drawing.Point(12, 250)
        Me.LabelFeatureclassName.Name = "LabelFeatureclassName"
        Me.LabelFeatureclassName.Size = New System.Drawing.Size(101, 13)
        Me.LabelFeatureclassName.TabIndex = 9
        Me.LabelFeatureclassName.Text = "Featureclass Name:"
        '
        'TextBoxFeatureclassName
        '
        Me.TextBoxFeatureclassName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFeatureclassName.HideSelection = False
        Me.TextBoxFeatureclassName.Location = New System.Drawing.Point(126, 247)
        Me.TextBoxFeatureclassName.Name = "TextBoxFeatureclassName"
        Me.TextBoxFeatureclassName.ReadOnly = True
        Me.TextBoxFeatureclassName.Size = New System.Drawing.Size(309, 20)
        Me.TextBoxFeatureclassName.TabIndex = 10
        '
        'LabelPassword
        '
        Me.LabelPassword.AutoSize = True
        Me.LabelPassword.Enabled = False
        Me.LabelPassword.Location = New System.Drawing.Point(57, 208)
        Me.LabelPassword.Name = "LabelPassword"
        Me.LabelPassword.Size = New System.Drawing.Size(56, 13)
        Me.LabelPassword.TabIndex = 7
        Me.LabelPassword.Text = "Password:"
        Me.LabelPassword.Visible = False
        '
        'LabelUsername
        '
        Me.LabelUsername.AutoSize = True
        Me.LabelUsername.Enabled = False
        Me.LabelUsername.Location = New System.Drawing.Point(55, 182)
        Me.LabelUsername.Name = "LabelUsername"
        Me.LabelUsername.Size = New System.Drawing.Size(58, 13)
        Me.LabelUsername.TabIndex = 5
        Me.LabelUsername.Text = "Username:"
        Me.LabelUsername.Visible = False
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPassword.Enabled = False
        Me.TextBoxPassword.Location = New System.Drawing.Point(126, 205)
        Me.TextBoxPassword.MaxLength = 32
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.TextBoxPassword.Size = New System.Drawing.Size(137, 20)
        Me.TextBoxPassword.TabIndex = 8
        Me.TextBoxPassword.UseSystemPasswordChar = True
        Me.TextBoxPassword.Visible = False
        '
        'TextBoxUsername
        '
        Me.TextBoxUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxUsername.Enabled = False
        Me.TextBoxUsername.Location = New System.Drawing.Point(126, 179)
        Me.TextBoxUsername.MaxLength = 32
        Me.TextBoxUsername.Name = "TextBoxUsername"
        Me.TextBoxUsername.Size = New System.Drawing.Size(137, 20)
        Me.TextBoxUsername.TabIndex = 6
        Me.TextBoxUsername.Visible = False
        '
        'TextBoxGeodatabase
        '
        Me.TextBoxGeodatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxGeodatabase.HideSelection = False
        Me.TextBoxGeodatabase.Location = New System.Drawing.Point(126, 75)
        Me.TextBoxGeodatabase.Multiline = True
        Me.TextBoxGeodatabase.Name = "TextBoxGeodatabase"
        Me.TextBoxGeodatabase.ReadOnly = True
        Me.TextBoxGeodatabase.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxGeodatabase.Size = New System.Drawing.Size(309, 98)
        Me.TextBoxGeodatabase.TabIndex = 4
        '
        'LabelGeodatabaseType
        '
        Me.LabelGeodatabaseType.AutoSize = True
        Me.LabelGeodatabaseType.Location = New System.Drawing.Point(12, 52)
        Me.LabelGeodatabaseType.Name = "LabelGeodatabaseType"
        Me.LabelGeodatabaseType.Size = New System.Drawing.Size(101, 13)
        Me.LabelGeodatabaseType.TabIndex = 2
        Me.LabelGeodatabaseType.Text = "Geodatabase Type:"
        '
        'LabelSelectFeatureclass
        '
        Me.LabelSelectFeatureclass.AutoSize = True
        Me.LabelSelectFeatureclass.Location = New System.Drawing.Point(10, 25)
        Me.LabelSelectFeatureclass.Name = "LabelSelectFeatureclass"
        Me.LabelSelectFeatureclass.Size = New System.Drawing.Size(103, 13)
        Me.LabelSelectFeatureclass.TabIndex = 0
        Me.LabelSelectFeatureclass.Text = "Select Featureclass:"
        '
        'ButtonGeodatabase
        '
        Me.ButtonGeodatabase.Image = My.Resources.Resources.GDBConnection
        Me.ButtonGeodatabase.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ButtonGeodatabase.Location = New System.Drawing.Point(126, 19)
        Me.ButtonGeodatabase.Name = "ButtonGeodatabase"
        Me.ButtonGeodatabase.Size = New System.Drawing.Size(24, 24)
        Me.ButtonGeodatabase.TabIndex = 1
        Me.ButtonGeodatabase.UseVisualStyleBackColor = True
        '
        'TextBoxType
        '
        Me.TextBoxType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxType.HideSelection = False
        Me.TextBoxType.Location = New System.Drawing.Point(126, 49)
        Me.TextBoxType.Name = "TextBoxType"
        Me.TextBoxType.ReadOnly = True
        Me.TextBoxType.Size = New System.Drawing.Size(309, 20)
        Me.TextBoxType.TabIndex = 3
        '
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.TabPageFeatureclass)
        Me.TabControlMain.Controls.Add(Me.TabPageFields)
        Me.TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlMain.Location = New System.Drawing.Point(0, 0)
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        Me.TabControlMain.Size = New System.Drawing.Size(461, 377)
        Me.TabControlMain.TabIndex = 0
        '
        'TabPageFeatureclass
        '
        Me.TabPageFeatureclass.Controls.Add(Me.GroupBoxConnection)
        Me.TabPageFeatureclass.Controls.Add(Me.LabelLayerIdentifier)
        Me.TabPageFeatureclass.Controls.Add(Me.ComboBoxLayerIdentifier)
        Me.TabPageFeatureclass.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFeatureclass.Name = "TabPageFeatureclass"
        Me.TabPageFeatureclass.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageFeatureclass.Size = New System.Drawing.Size(453, 351)
        Me.TabPageFeatureclass.TabIndex = 0
        Me.TabPageFeatureclass.Text = "Featureclass Setup"
        Me.TabPageFeatureclass.UseVisualStyleBackColor = True
        '
        'TabPageFields
        '
        Me.TabPageFields.Controls.Add(Me.LabelLabelField)
        Me.TabPageFields.Controls.Add(Me.ComboBoxLabelField)
        Me.TabPageFields.Controls.Add(Me.GroupBoxFields)
        Me.TabPageFields.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFields.Name = "TabPageFields"
        Me.TabPageFields.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageFields.Size = New System.Drawing.Size(453, 351)
        Me.TabPageFields.TabIndex = 1
        Me.TabPageFields.Text = "Select Overlay Fields"
        Me.TabPageFields.UseVisualStyleBackColor = True
        '
        'LabelLabelField
        '
        Me.LabelLabelField.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelLabelField.AutoSize = True
        Me.LabelLabelField.Location = New System.Drawing.Point(11, 300)
        Me.LabelLabelField.Name = "LabelLabelField"
        Me.LabelLabelField.Size = New System.Drawing.Size(129, 13)
        Me.LabelLabelField.TabIndex = 2
        Me.LabelLabelField.Text = "Overlay Layer Label Field:"
        '
        'ComboBoxLabelField
        '
        Me.ComboBoxLabelField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxLabelField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLabelField.FormattingEnabled = True
        Me.ComboBoxLabelField.Location = New System.Drawing.Point(146, 297)
        Me.ComboBoxLabelField.Name = "ComboBoxLabelField"
        Me.ComboBoxLabelField.Size = New System.Drawing.Size(299, 21)
        Me.ComboBoxLabelField.TabIndex = 1
        '
        'GroupBoxFields
        '
        Me.GroupBoxFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxFields.Controls.Add(Me.ListViewFields)
        Me.GroupBoxFields.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxFields.Name = "GroupBoxFields"
        Me.GroupBoxFields.Size = New System.Drawing.Size(447, 288)
        Me.GroupBoxFields.TabIndex = 0
        Me.GroupBoxFields.TabStop = False
        Me.GroupBoxFields.Text = "Check the fields you want included in the overlay process:"
        '
        'ListViewFields
        '
        Me.ListViewFields.CheckBoxes = True
        Me.ListViewFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnFieldName, Me.ColumnFieldAlias})
        Me.ListViewFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewFields.FullRowSelect = True
        Me.ListViewFields.GridLines = True
        Me.ListViewFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewFields.HideSelection = False
        Me.ListViewFields.LabelWrap = False
        Me.ListViewFields.Location = New System.Drawing.Point(3, 16)
        Me.ListViewFields.Name = "ListViewFields"
        Me.ListViewFields.Size = New System.Drawing.Size(441, 269)
        Me.ListViewFields.TabIndex = 0
        Me.ListViewFields.UseCompatibleStateImageBehavior = False
        Me.ListViewFields.View = System.Windows.Forms.View.Details
        '
        'ColumnFieldName
        '
        Me.ColumnFieldName.Text = "Field Name"
        Me.ColumnFieldName.Width = 190
        '
        'ColumnFieldAlias
        '
        Me.ColumnFieldAlias.Text = "Field Alias"
        Me.ColumnFieldAlias.Width = 252
        '
        'ToolStripContainerMain
        '
        '
        'ToolStripContainerMain.BottomToolStripPanel
        '
        Me.ToolStripContainerMain.BottomToolStripPanel.Controls.Add(Me.ToolStripNavigate)
        '
        'ToolStripContainerMain.ContentPanel
        '
        Me.ToolStripContainerMain.ContentPanel.Controls.Add(Me.TabControlMain)
        Me.ToolStripContainerMain.ContentPanel.Size = New System.Drawing.Size(461, 377)
        Me.ToolStripContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainerMain.LeftToolStripPanelVisible = False
        Me.ToolStripContainerMain.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainerMain.Name = "ToolStripContainerMain"
        Me.ToolStripContainerMain.RightToolStripPanelVisible = False
        Me.ToolStripContainerMain.Size = New System.Drawing.Size(461, 402)
        Me.ToolStripContainerMain.TabIndex = 7
        Me.ToolStripContainerMain.Text = "ToolStripContainer1"
        Me.ToolStripContainerMain.TopToolStripPanelVisible = False
        '
        'ToolStripNavigate
        '
        Me.ToolStripNavigate.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripNavigate.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripNavigate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ButtonCancel, Me.ButtonNext, Me.ButtonBack})
        Me.ToolStripNavigate.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripNavigate.Name = "ToolStripNavigate"
        Me.ToolStripNavigate.Size = New System.Drawing.Size(461, 25)
        Me.ToolStripNavigate.Stretch = True
        Me.ToolStripNavigate.TabIndex = 0
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ButtonCancel.Image = CType(resources.GetObject("ButtonCancel.Image"), System.Drawing.Image)
        Me.ButtonCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(47, 22)
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.ToolTipText = "Cancel FARMS Configuration"
        '
        'ButtonNext
        '
        Me.ButtonNext.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonNext.Image = My.Resources.Resources.NavigateNext
        Me.ButtonNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(51, 22)
        Me.ButtonNext.Text = "&Next"
        Me.ButtonNext.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ButtonBack
        '
        Me.ButtonBack.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonBack.Enabled = False
        Me.ButtonBack.Image = My.Resources.Resources.NavigateBack
        Me.ButtonBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonBack.Name = "ButtonBack"
        Me.ButtonBack.Size = New System.Drawing.Size(52, 22)
        Me.ButtonBack.Text = "Back"
        Me.ButtonBack.ToolTipText = "Go Back"
        '
        'OverlayLayerSetupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 402)
        Me.Controls.Add(Me.ToolStripContainerMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OverlayLayerSetupForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Overlay Layer Setup"
        Me.GroupBoxConnection.ResumeLayout(False)
        Me.GroupBoxConnection.PerformLayout()
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPageFeatureclass.ResumeLayout(False)
        Me.TabPageFeatureclass.PerformLayout()
        Me.TabPageFields.ResumeLayout(False)
        Me.TabPageFields.PerformLayout()
        Me.GroupBoxFields.ResumeLayout(False)
        Me.ToolStripContainerMain.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainerMain.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainerMain.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainerMain.ResumeLayout(False)
        Me.ToolStripContainerMain.PerformLayout()
        Me.ToolStripNavigate.ResumeLayout(False)
        Me.ToolStripNavigate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ComboBoxLayerIdentifier As System.Windows.Forms.ComboBox
    Friend WithEvents LabelLayerIdentifier As System.Windows.Forms.Label
    Friend WithEvents GroupBoxConnection As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonGeodatabase As System.Windows.Forms.Button
    Friend WithEvents TextBoxType As System.Windows.Forms.TextBox
    Protected WithEvents LabelPassword As System.Windows.Forms.Label
    Protected WithEvents LabelUsername As System.Windows.Forms.Label
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxUsername As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxGeodatabase As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeodatabaseType As System.Windows.Forms.Label
    Friend WithEvents LabelSelectFeatureclass As System.Windows.Forms.Label
    Friend WithEvents LabelFeatureclassName As System.Windows.Forms.Label
    Friend WithEvents TextBoxFeatureclassName As System.Windows.Forms.TextBox
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents ComboBoxVersion As System.Windows.Forms.ComboBox
    Friend WithEvents TabControlMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPageFeatureclass As System.Windows.Forms.TabPage
    Friend WithEvents TabPageFields As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripContainerMain As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStripNavigate As System.Windows.Forms.ToolStrip
    Friend WithEvents ButtonCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBoxFields As System.Windows.Forms.GroupBox
    Friend WithEvents ListViewFields As System.Windows.Forms.ListView
    Friend WithEvents ColumnFieldName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnFieldAlias As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelLabelField As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLabelField As System.Windows.Forms.ComboBox
End Class
