Imports System.ComponentModel
Partial Class FarmsSettingsForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FarmsSettingsForm))
        Me.DataGridViewSetup = New System.Windows.Forms.DataGridView()
        Me.BindingNavigatorSetup = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.LabelComponent = New System.Windows.Forms.ToolStripLabel()
        Me.ComboBoxComponent = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.GroupBoxPbaConnection = New System.Windows.Forms.GroupBox()
        Me.DataGridViewPbaConnection = New System.Windows.Forms.DataGridView()
        Me.ColumnProjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnConnectionInfo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnConnectionStatus = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ToolStripPbaConnection = New System.Windows.Forms.ToolStrip()
        Me.GroupBoxOverlayLayers = New System.Windows.Forms.GroupBox()
        Me.ToolStripContainerOverlayLayers = New System.Windows.Forms.ToolStripContainer()
        Me.DataGridViewOverlayLayers = New System.Windows.Forms.DataGridView()
        Me.ColumnLayerIdentifier = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnFeatureclassName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnGeodatabaseType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAuthenticationType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnGDBConnectionStatus = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ToolStripOverlayLayers = New System.Windows.Forms.ToolStrip()
        Me.PanelSetupTableGrid = New System.Windows.Forms.Panel()
        Me.ToolStripContainerSetupGrid = New System.Windows.Forms.ToolStripContainer()
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TabPageCountySetup = New System.Windows.Forms.TabPage()
        Me.EsriLicenseControl = New ESRI.ArcGIS.Controls.AxLicenseControl()
        Me.LabelState = New System.Windows.Forms.Label()
        Me.ComboBoxState = New System.Windows.Forms.ComboBox()
        Me.LabelCountyName = New System.Windows.Forms.Label()
        Me.TextBoxCountyName = New System.Windows.Forms.TextBox()
        Me.LabelCountySetupInfo = New System.Windows.Forms.Label()
        Me.TabPagePbaConnection = New System.Windows.Forms.TabPage()
        Me.TabPagePbaIdentities = New System.Windows.Forms.TabPage()
        Me.SplitContainerFarmPbaIdentities = New System.Windows.Forms.SplitContainer()
        Me.LabelFarmsPbaIdentities = New System.Windows.Forms.Label()
        Me.DataGridViewPbaIdentities = New System.Windows.Forms.DataGridView()
        Me.ColumnFarmsIdentifier = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnPbaColumns = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.TabPageOverlayLayers = New System.Windows.Forms.TabPage()
        Me.TabPageOverlayResults = New System.Windows.Forms.TabPage()
        Me.GroupBoxOverlayFields = New System.Windows.Forms.GroupBox()
        Me.GroupBoxFieldMapping = New System.Windows.Forms.GroupBox()
        Me.DataGridViewFieldMapping = New System.Windows.Forms.DataGridView()
        Me.ColumnLayerIdentifierType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLayerFields = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOverlayResultsColumns = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.GroupBoxParcelLayer = New System.Windows.Forms.GroupBox()
        Me.LabelParcelLayerPinField = New System.Windows.Forms.Label()
        Me.ComboBoxParcelLayerPinField = New System.Windows.Forms.ComboBox()
        Me.TabPageSetupTableGrid = New System.Windows.Forms.TabPage()
        Me.ToolStripContainerMain = New System.Windows.Forms.ToolStripContainer()
        Me.ToolStripNavigate = New System.Windows.Forms.ToolStrip()
        Me.ButtonCancel = New System.Windows.Forms.ToolStripButton()
        Me.ButtonNext = New System.Windows.Forms.ToolStripButton()
        Me.ButtonBack = New System.Windows.Forms.ToolStripButton()
        Me.ButtonAddPbaConnection = New System.Windows.Forms.ToolStripButton()
        Me.ButtonEditPbaConnection = New System.Windows.Forms.ToolStripButton()
        Me.ButtonUseFarmsGlyph = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonAddLayer = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonEditLayer = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRemoveLayer = New System.Windows.Forms.ToolStripButton()
        Me.BindingSourceSetup = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorAddItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorDeleteItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSaveItem = New System.Windows.Forms.ToolStripButton()
        Me.MenuItemHelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemChangeProject = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.DataGridViewSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingNavigatorSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BindingNavigatorSetup.SuspendLayout()
        Me.MenuStripMain.SuspendLayout()
        Me.GroupBoxPbaConnection.SuspendLayout()
        CType(Me.DataGridViewPbaConnection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripPbaConnection.SuspendLayout()
        Me.GroupBoxOverlayLayers.SuspendLayout()
        Me.ToolStripContainerOverlayLayers.ContentPanel.SuspendLayout()
        Me.ToolStripContainerOverlayLayers.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainerOverlayLayers.SuspendLayout()
        CType(Me.DataGridViewOverlayLayers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripOverlayLayers.SuspendLayout()
        Me.PanelSetupTableGrid.SuspendLayout()
        Me.ToolStripContainerSetupGrid.ContentPanel.SuspendLayout()
        Me.ToolStripContainerSetupGrid.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainerSetupGrid.SuspendLayout()
        Me.TabControlMain.SuspendLayout()
        Me.TabPageCountySetup.SuspendLayout()
        CType(Me.EsriLicenseControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPagePbaConnection.SuspendLayout()
        Me.TabPagePbaIdentities.SuspendLayout()
        CType(Me.SplitContainerFarmPbaIdentities, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerFarmPbaIdentities.Panel1.SuspendLayout()
        Me.SplitContainerFarmPbaIdentities.Panel2.SuspendLayout()
        Me.SplitContainerFarmPbaIdentities.SuspendLayout()
        CType(Me.DataGridViewPbaIdentities, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageOverlayLayers.SuspendLayout()
        Me.TabPageOverlayResults.SuspendLayout()
        Me.GroupBoxOverlayFields.SuspendLayout()
        Me.GroupBoxFieldMapping.SuspendLayout()
        CType(Me.DataGridViewFieldMapping, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxParcelLayer.SuspendLayout()
        Me.TabPageSetupTableGrid.SuspendLayout()
        Me.ToolStripContainerMain.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainerMain.ContentPanel.SuspendLayout()
        Me.ToolStripContainerMain.SuspendLayout()
        Me.ToolStripNavigate.SuspendLayout()
        CType(Me.BindingSourceSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewSetup
        '
        Me.DataGridViewSetup.AllowUserToAddRows = False
        Me.DataGridViewSetup.AllowUserToDeleteRows = False
        Me.DataGridViewSetup.AllowUserToOrderColumns = True
        Me.DataGridViewSetup.AutoGenerateColumns = False
        Me.DataGridViewSetup.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.DataGridViewSetup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridViewSetup.ColumnHeadersHeight = 25
        Me.DataGridViewSetup.DataSource = Me.BindingSourceSetup
        Me.DataGridViewSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewSetup.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewSetup.Name = "DataGridViewSetup"
        Me.DataGridViewSetup.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewSetup.RowHeadersWidth = 25
        Me.DataGridViewSetup.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewSetup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewSetup.Size = New System.Drawing.Size(737, 321)
        Me.DataGridViewSetup.TabIndex = 0
        '
        'BindingNavigatorSetup
        '
        Me.BindingNavigatorSetup.AddNewItem = Nothing
        Me.BindingNavigatorSetup.BindingSource = Me.BindingSourceSetup
        Me.BindingNavigatorSetup.CountItem = Me.BindingNavigatorCountItem
        Me.BindingNavigatorSetup.DeleteItem = Nothing
        Me.BindingNavigatorSetup.Dock = System.Windows.Forms.DockStyle.None
        Me.BindingNavigatorSetup.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BindingNavigatorSetup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LabelComponent, Me.ComboBoxComponent, Me.ToolStripSeparator2, Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.BindingNavigatorAddItem, Me.BindingNavigatorDeleteItem, Me.BindingNavigatorSaveItem})
        Me.BindingNavigatorSetup.Location = New System.Drawing.Point(0, 0)
        Me.BindingNavigatorSetup.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.BindingNavigatorSetup.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.BindingNavigatorSetup.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.BindingNavigatorSetup.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.BindingNavigatorSetup.Name = "BindingNavigatorSetup"
        Me.BindingNavigatorSetup.PositionItem = Me.BindingNavigatorPositionItem
        Me.BindingNavigatorSetup.Size = New System.Drawing.Size(737, 25)
        Me.BindingNavigatorSetup.Stretch = True
        Me.BindingNavigatorSetup.TabIndex = 0
        Me.BindingNavigatorSetup.Text = "Binding Navigator Main"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(35, 22)
        Me.BindingNavigatorCountItem.Text = "of {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total Count"
        '
        'LabelComponent
        '
        Me.LabelComponent.Name = "LabelComponent"
        Me.LabelComponent.Size = New System.Drawing.Size(119, 22)
        Me.LabelComponent.Text = "Filter By Component:"
        Me.LabelComponent.ToolTipText = "Filter By Component"
        '
        'ComboBoxComponent
        '
        Me.ComboBoxComponent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxComponent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBoxComponent.Name = "ComboBoxComponent"
        Me.ComboBoxComponent.Size = New System.Drawing.Size(121, 25)
        Me.ComboBoxComponent.ToolTipText = "Filter By Component"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.AcceptsReturn = True
        Me.BindingNavigatorPositionItem.AccessibleName = "Position"
        Me.BindingNavigatorPositionItem.AutoSize = False
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(50, 21)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.ToolTipText = "Current Position"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemHelpMenu, Me.MenuItemChangeProject})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Size = New System.Drawing.Size(745, 24)
        Me.MenuStripMain.TabIndex = 0
        Me.MenuStripMain.Text = "MenuStrip1"
        '
        'GroupBoxPbaConnection
        '
        Me.GroupBoxPbaConnection.Controls.Add(Me.DataGridViewPbaConnection)
        Me.GroupBoxPbaConnection.Controls.Add(Me.ToolStripPbaConnection)
        Me.GroupBoxPbaConnection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxPbaConnection.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxPbaConnection.Name = "GroupBoxPbaConnection"
        Me.GroupBoxPbaConnection.Size = New System.Drawing.Size(731, 340)
        Me.GroupBoxPbaConnection.TabIndex = 0
        Me.GroupBoxPbaConnection.TabStop = False
        Me.GroupBoxPbaConnection.Text = "Parcel Administrator Database Connection:"
        '
        'DataGridViewPbaConnection
        '
        Me.DataGridViewPbaConnection.AllowUserToAddRows = False
        Me.DataGridViewPbaConnection.AllowUserToDeleteRows = False
        Me.DataGridViewPbaConnection.AllowUserToResizeRows = False
        Me.DataGridViewPbaConnection.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.DataGridViewPbaConnection.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewPbaConnection.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewPbaConnection.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewPbaConnection.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPbaConnection.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnProjectName, Me.ColumnConnectionInfo, Me.ColumnConnectionStatus})
        Me.DataGridViewPbaConnection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewPbaConnection.Location = New System.Drawing.Point(3, 55)
        Me.DataGridViewPbaConnection.MultiSelect = False
        Me.DataGridViewPbaConnection.Name = "DataGridViewPbaConnection"
        Me.DataGridViewPbaConnection.RowHeadersVisible = False
        Me.DataGridViewPbaConnection.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewPbaConnection.Size = New System.Drawing.Size(725, 282)
        Me.DataGridViewPbaConnection.TabIndex = 1
        '
        'ColumnProjectName
        '
        Me.ColumnProjectName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.NullValue = "<Null>"
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnProjectName.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColumnProjectName.HeaderText = "Project Name"
        Me.ColumnProjectName.Name = "ColumnProjectName"
        Me.ColumnProjectName.ReadOnly = True
        Me.ColumnProjectName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ColumnProjectName.Width = 96
        '
        'ColumnConnectionInfo
        '
        Me.ColumnConnectionInfo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.NullValue = "<Null>"
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnConnectionInfo.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColumnConnectionInfo.HeaderText = "Connection Information"
        Me.ColumnConnectionInfo.Name = "ColumnConnectionInfo"
        Me.ColumnConnectionInfo.ReadOnly = True
        Me.ColumnConnectionInfo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnConnectionStatus
        '
        Me.ColumnConnectionStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle4.NullValue = CType(resources.GetObject("DataGridViewCellStyle4.NullValue"), Object)
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnConnectionStatus.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColumnConnectionStatus.HeaderText = "Connection Status"
        Me.ColumnConnectionStatus.Name = "ColumnConnectionStatus"
        Me.ColumnConnectionStatus.ReadOnly = True
        '
        'ToolStripPbaConnection
        '
        Me.ToolStripPbaConnection.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPbaConnection.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStripPbaConnection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ButtonAddPbaConnection, Me.ButtonEditPbaConnection, Me.ButtonUseFarmsGlyph})
        Me.ToolStripPbaConnection.Location = New System.Drawing.Point(3, 16)
        Me.ToolStripPbaConnection.Name = "ToolStripPbaConnection"
        Me.ToolStripPbaConnection.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripPbaConnection.Size = New System.Drawing.Size(725, 39)
        Me.ToolStripPbaConnection.TabIndex = 0
        Me.ToolStripPbaConnection.Text = "ToolStrip1"
        '
        'GroupBoxOverlayLayers
        '
        Me.GroupBoxOverlayLayers.Controls.Add(Me.ToolStripContainerOverlayLayers)
        Me.GroupBoxOverlayLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxOverlayLayers.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxOverlayLayers.Name = "GroupBoxOverlayLayers"
        Me.GroupBoxOverlayLayers.Size = New System.Drawing.Size(731, 340)
        Me.GroupBoxOverlayLayers.TabIndex = 0
        Me.GroupBoxOverlayLayers.TabStop = False
        Me.GroupBoxOverlayLayers.Text = "FARMS Overlay Layers:"
        '
        'ToolStripContainerOverlayLayers
        '
        Me.ToolStripContainerOverlayLayers.BottomToolStripPanelVisible = False
        '
        'ToolStripContainerOverlayLayers.ContentPanel
        '
        Me.ToolStripContainerOverlayLayers.ContentPanel.Controls.Add(Me.DataGridViewOverlayLayers)
        Me.ToolStripContainerOverlayLayers.ContentPanel.Size = New System.Drawing.Size(725, 282)
        Me.ToolStripContainerOverlayLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainerOverlayLayers.LeftToolStripPanelVisible = False
        Me.ToolStripContainerOverlayLayers.Location = New System.Drawing.Point(3, 16)
        Me.ToolStripContainerOverlayLayers.Name = "ToolStripContainerOverlayLayers"
        Me.ToolStripContainerOverlayLayers.RightToolStripPanelVisible = False
        Me.ToolStripContainerOverlayLayers.Size = New System.Drawing.Size(725, 321)
        Me.ToolStripContainerOverlayLayers.TabIndex = 2
        Me.ToolStripContainerOverlayLayers.Text = "ToolStripContainer1"
        '
        'ToolStripContainerOverlayLayers.TopToolStripPanel
        '
        Me.ToolStripContainerOverlayLayers.TopToolStripPanel.Controls.Add(Me.ToolStripOverlayLayers)
        '
        'DataGridViewOverlayLayers
        '
        Me.DataGridViewOverlayLayers.AllowUserToAddRows = False
        Me.DataGridViewOverlayLayers.AllowUserToDeleteRows = False
        Me.DataGridViewOverlayLayers.AllowUserToResizeRows = False
        Me.DataGridViewOverlayLayers.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.DataGridViewOverlayLayers.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewOverlayLayers.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewOverlayLayers.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewOverlayLayers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewOverlayLayers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnLayerIdentifier, Me.ColumnFeatureclassName, Me.ColumnGeodatabaseType, Me.ColumnAuthenticationType, Me.ColumnGDBConnectionStatus})
        Me.DataGridViewOverlayLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewOverlayLayers.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewOverlayLayers.Name = "DataGridViewOverlayLayers"
        Me.DataGridViewOverlayLayers.RowHeadersVisible = False
        Me.DataGridViewOverlayLayers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewOverlayLayers.Size = New System.Drawing.Size(725, 282)
        Me.DataGridViewOverlayLayers.TabIndex = 0
        '
        'ColumnLayerIdentifier
        '
        Me.ColumnLayerIdentifier.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.NullValue = "<Null>"
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnLayerIdentifier.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColumnLayerIdentifier.HeaderText = "Layer Identifier"
        Me.ColumnLayerIdentifier.Name = "ColumnLayerIdentifier"
        Me.ColumnLayerIdentifier.ReadOnly = True
        Me.ColumnLayerIdentifier.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnFeatureclassName
        '
        Me.ColumnFeatureclassName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.NullValue = "<Null>"
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnFeatureclassName.DefaultCellStyle = DataGridViewCellStyle7
        Me.ColumnFeatureclassName.HeaderText = "Featureclass Name"
        Me.ColumnFeatureclassName.Name = "ColumnFeatureclassName"
        Me.ColumnFeatureclassName.ReadOnly = True
        Me.ColumnFeatureclassName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnFeatureclassName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnGeodatabaseType
        '
        Me.ColumnGeodatabaseType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.NullValue = "<Null>"
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnGeodatabaseType.DefaultCellStyle = DataGridViewCellStyle8
        Me.ColumnGeodatabaseType.HeaderText = "Geodatabase Type"
        Me.ColumnGeodatabaseType.Name = "ColumnGeodatabaseType"
        Me.ColumnGeodatabaseType.ReadOnly = True
        Me.ColumnGeodatabaseType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnAuthenticationType
        '
        Me.ColumnAuthenticationType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnAuthenticationType.DefaultCellStyle = DataGridViewCellStyle9
        Me.ColumnAuthenticationType.HeaderText = "Authentication Type"
        Me.ColumnAuthenticationType.Name = "ColumnAuthenticationType"
        Me.ColumnAuthenticationType.ReadOnly = True
        Me.ColumnAuthenticationType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnAuthenticationType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnGDBConnectionStatus
        '
        Me.ColumnGDBConnectionStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ColumnGDBConnectionStatus.HeaderText = "Connection Status"
        Me.ColumnGDBConnectionStatus.Name = "ColumnGDBConnectionStatus"
        Me.ColumnGDBConnectionStatus.ReadOnly = True
        '
        'ToolStripOverlayLayers
        '
        Me.ToolStripOverlayLayers.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripOverlayLayers.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripOverlayLayers.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStripOverlayLayers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAddLayer, Me.ToolStripButtonEditLayer, Me.ToolStripButtonRemoveLayer})
        Me.ToolStripOverlayLayers.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripOverlayLayers.Name = "ToolStripOverlayLayers"
        Me.ToolStripOverlayLayers.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripOverlayLayers.Size = New System.Drawing.Size(725, 39)
        Me.ToolStripOverlayLayers.Stretch = True
        Me.ToolStripOverlayLayers.TabIndex = 0
        Me.ToolStripOverlayLayers.Text = "Overlay Layers Toolbar"
        '
        'PanelSetupTableGrid
        '
        Me.PanelSetupTableGrid.Controls.Add(Me.ToolStripContainerSetupGrid)
        Me.PanelSetupTableGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSetupTableGrid.Location = New System.Drawing.Point(0, 0)
        Me.PanelSetupTableGrid.Name = "PanelSetupTableGrid"
        Me.PanelSetupTableGrid.Size = New System.Drawing.Size(737, 346)
        Me.PanelSetupTableGrid.TabIndex = 16
        '
        'ToolStripContainerSetupGrid
        '
        Me.ToolStripContainerSetupGrid.BottomToolStripPanelVisible = False
        '
        'ToolStripContainerSetupGrid.ContentPanel
        '
        Me.ToolStripContainerSetupGrid.ContentPanel.Controls.Add(Me.DataGridViewSetup)
        Me.ToolStripContainerSetupGrid.ContentPanel.Size = New System.Drawing.Size(737, 321)
        Me.ToolStripContainerSetupGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainerSetupGrid.LeftToolStripPanelVisible = False
        Me.ToolStripContainerSetupGrid.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainerSetupGrid.Name = "ToolStripContainerSetupGrid"
        Me.ToolStripContainerSetupGrid.RightToolStripPanelVisible = False
        Me.ToolStripContainerSetupGrid.Size = New System.Drawing.Size(737, 346)
        Me.ToolStripContainerSetupGrid.TabIndex = 11
        Me.ToolStripContainerSetupGrid.Text = "ToolStripContainer1"
        '
        'ToolStripContainerSetupGrid.TopToolStripPanel
        '
        Me.ToolStripContainerSetupGrid.TopToolStripPanel.Controls.Add(Me.BindingNavigatorSetup)
        '
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.TabPageCountySetup)
        Me.TabControlMain.Controls.Add(Me.TabPagePbaConnection)
        Me.TabControlMain.Controls.Add(Me.TabPagePbaIdentities)
        Me.TabControlMain.Controls.Add(Me.TabPageOverlayLayers)
        Me.TabControlMain.Controls.Add(Me.TabPageOverlayResults)
        Me.TabControlMain.Controls.Add(Me.TabPageSetupTableGrid)
        Me.TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlMain.Location = New System.Drawing.Point(0, 0)
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        Me.TabControlMain.Size = New System.Drawing.Size(745, 372)
        Me.TabControlMain.TabIndex = 0
        '
        'TabPageCountySetup
        '
        Me.TabPageCountySetup.Controls.Add(Me.EsriLicenseControl)
        Me.TabPageCountySetup.Controls.Add(Me.LabelState)
        Me.TabPageCountySetup.Controls.Add(Me.ComboBoxState)
        Me.TabPageCountySetup.Controls.Add(Me.LabelCountyName)
        Me.TabPageCountySetup.Controls.Add(Me.TextBoxCountyName)
        Me.TabPageCountySetup.Controls.Add(Me.LabelCountySetupInfo)
        Me.TabPageCountySetup.Location = New System.Drawing.Point(4, 22)
        Me.TabPageCountySetup.Name = "TabPageCountySetup"
        Me.TabPageCountySetup.Size = New System.Drawing.Size(737, 346)
        Me.TabPageCountySetup.TabIndex = 4
        Me.TabPageCountySetup.Text = "County Setup"
        Me.TabPageCountySetup.UseVisualStyleBackColor = True
        '
        'EsriLicenseControl
        '
        Me.EsriLicenseControl.Enabled = True
        Me.EsriLicenseControl.Location = New System.Drawing.Point(659, 4)
        Me.EsriLicenseControl.Name = "EsriLicenseControl"
        Me.EsriLicenseControl.OcxState = CType(resources.GetObject("EsriLicenseControl.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EsriLicenseControl.Size = New System.Drawing.Size(32, 32)
        Me.EsriLicenseControl.TabIndex = 5
        '
        'LabelState
        '
        Me.LabelState.AutoSize = True
        Me.LabelState.Location = New System.Drawing.Point(31, 106)
        Me.LabelState.Name = "LabelState"
        Me.LabelState.Size = New System.Drawing.Size(35, 13)
        Me.LabelState.TabIndex = 3
        Me.LabelState.Text = "State:"
        '
        'ComboBoxState
        '
        Me.ComboBoxState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxState.FormattingEnabled = True
        Me.ComboBoxState.Location = New System.Drawing.Point(163, 103)
        Me.ComboBoxState.Name = "ComboBoxState"
        Me.ComboBoxState.Size = New System.Drawing.Size(104, 21)
        Me.ComboBoxState.TabIndex = 4
        '
        'LabelCountyName
        '
        Me.LabelCountyName.AutoSize = True
        Me.LabelCountyName.Location = New System.Drawing.Point(31, 58)
        Me.LabelCountyName.Name = "LabelCountyName"
        Me.LabelCountyName.Size = New System.Drawing.Size(74, 13)
        Me.LabelCountyName.TabIndex = 1
        Me.LabelCountyName.Text = "County Name:"
        '
        'TextBoxCountyName
        '
        Me.TextBoxCountyName.Location = New System.Drawing.Point(163, 55)
        Me.TextBoxCountyName.Name = "TextBoxCountyName"
        Me.TextBoxCountyName.Size = New System.Drawing.Size(241, 20)
        Me.TextBoxCountyName.TabIndex = 2
        '
        'LabelCountySetupInfo
        '
        Me.LabelCountySetupInfo.AutoSize = True
        Me.LabelCountySetupInfo.Location = New System.Drawing.Point(28, 22)
        Me.LabelCountySetupInfo.Name = "LabelCountySetupInfo"
        Me.LabelCountySetupInfo.Size = New System.Drawing.Size(414, 13)
        Me.LabelCountySetupInfo.TabIndex = 0
        Me.LabelCountySetupInfo.Text = "Please enter the full county name, select the state, and select the overlay resul" &
    "ts table:"
        '
        'TabPagePbaConnection
        '
        Me.TabPagePbaConnection.Controls.Add(Me.GroupBoxPbaConnection)
        Me.TabPagePbaConnection.Location = New System.Drawing.Point(4, 22)
        Me.TabPagePbaConnection.Name = "TabPagePbaConnection"
        Me.TabPagePbaConnection.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePbaConnection.Size = New System.Drawing.Size(737, 346)
        Me.TabPagePbaConnection.TabIndex = 0
        Me.TabPagePbaConnection.Text = "Parcel Admin Connection"
        Me.TabPagePbaConnection.ToolTipText = "PB Administrator Connection Tab"
        Me.TabPagePbaConnection.UseVisualStyleBackColor = True
        '
        'TabPagePbaIdentities
        '
        Me.TabPagePbaIdentities.Controls.Add(Me.SplitContainerFarmPbaIdentities)
        Me.TabPagePbaIdentities.Location = New System.Drawing.Point(4, 22)
        Me.TabPagePbaIdentities.Name = "TabPagePbaIdentities"
        Me.TabPagePbaIdentities.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePbaIdentities.Size = New System.Drawing.Size(737, 346)
        Me.TabPagePbaIdentities.TabIndex = 5
        Me.TabPagePbaIdentities.Text = "Farms/Parcel Admin Identities"
        Me.TabPagePbaIdentities.UseVisualStyleBackColor = True
        '
        'SplitContainerFarmPbaIdentities
        '
        Me.SplitContainerFarmPbaIdentities.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerFarmPbaIdentities.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerFarmPbaIdentities.IsSplitterFixed = True
        Me.SplitContainerFarmPbaIdentities.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainerFarmPbaIdentities.Name = "SplitContainerFarmPbaIdentities"
        Me.SplitContainerFarmPbaIdentities.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerFarmPbaIdentities.Panel1
        '
        Me.SplitContainerFarmPbaIdentities.Panel1.Controls.Add(Me.LabelFarmsPbaIdentities)
        '
        'SplitContainerFarmPbaIdentities.Panel2
        '
        Me.SplitContainerFarmPbaIdentities.Panel2.Controls.Add(Me.DataGridViewPbaIdentities)
        Me.SplitContainerFarmPbaIdentities.Size = New System.Drawing.Size(731, 340)
        Me.SplitContainerFarmPbaIdentities.SplitterDistance = 40
        Me.SplitContainerFarmPbaIdentities.TabIndex = 0
        '
        'LabelFarmsPbaIdentities
        '
        Me.LabelFarmsPbaIdentities.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelFarmsPbaIdentities.Location = New System.Drawing.Point(0, 0)
        Me.LabelFarmsPbaIdentities.Name = "LabelFarmsPbaIdentities"
        Me.LabelFarmsPbaIdentities.Size = New System.Drawing.Size(731, 40)
        Me.LabelFarmsPbaIdentities.TabIndex = 0
        Me.LabelFarmsPbaIdentities.Text = "Map the columns from Parcel Administrator's Parcel Table to the required FARMS i" &
    "dentities.  These mapped columns will be joined to the overlay results table and" &
    " used by FARMS reporting."
        Me.LabelFarmsPbaIdentities.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataGridViewPbaIdentities
        '
        Me.DataGridViewPbaIdentities.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridViewPbaIdentities.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewPbaIdentities.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewPbaIdentities.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPbaIdentities.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnFarmsIdentifier, Me.ColumnPbaColumns})
        Me.DataGridViewPbaIdentities.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewPbaIdentities.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewPbaIdentities.Name = "DataGridViewPbaIdentities"
        Me.DataGridViewPbaIdentities.RowHeadersWidth = 25
        Me.DataGridViewPbaIdentities.Size = New System.Drawing.Size(731, 296)
        Me.DataGridViewPbaIdentities.TabIndex = 0
        '
        'ColumnFarmsIdentifier
        '
        Me.ColumnFarmsIdentifier.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.NullValue = "<Null>"
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnFarmsIdentifier.DefaultCellStyle = DataGridViewCellStyle11
        Me.ColumnFarmsIdentifier.HeaderText = "Farms Identifier"
        Me.ColumnFarmsIdentifier.Name = "ColumnFarmsIdentifier"
        '
        'ColumnPbaColumns
        '
        Me.ColumnPbaColumns.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.NullValue = "<None>"
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnPbaColumns.DefaultCellStyle = DataGridViewCellStyle12
        Me.ColumnPbaColumns.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ColumnPbaColumns.DisplayStyleForCurrentCellOnly = True
        Me.ColumnPbaColumns.HeaderText = "Parcel Administrator Columns"
        Me.ColumnPbaColumns.Name = "ColumnPbaColumns"
        '
        'TabPageOverlayLayers
        '
        Me.TabPageOverlayLayers.Controls.Add(Me.GroupBoxOverlayLayers)
        Me.TabPageOverlayLayers.Location = New System.Drawing.Point(4, 22)
        Me.TabPageOverlayLayers.Name = "TabPageOverlayLayers"
        Me.TabPageOverlayLayers.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageOverlayLayers.Size = New System.Drawing.Size(737, 346)
        Me.TabPageOverlayLayers.TabIndex = 1
        Me.TabPageOverlayLayers.Text = "Overlay Layers Setup"
        Me.TabPageOverlayLayers.ToolTipText = "Overlay Layers Setup Tab"
        Me.TabPageOverlayLayers.UseVisualStyleBackColor = True
        '
        'TabPageOverlayResults
        '
        Me.TabPageOverlayResults.Controls.Add(Me.GroupBoxOverlayFields)
        Me.TabPageOverlayResults.Location = New System.Drawing.Point(4, 22)
        Me.TabPageOverlayResults.Name = "TabPageOverlayResults"
        Me.TabPageOverlayResults.Size = New System.Drawing.Size(737, 346)
        Me.TabPageOverlayResults.TabIndex = 3
        Me.TabPageOverlayResults.Text = "Overlay Results Setup"
        Me.TabPageOverlayResults.UseVisualStyleBackColor = True
        '
        'GroupBoxOverlayFields
        '
        Me.GroupBoxOverlayFields.Controls.Add(Me.GroupBoxFieldMapping)
        Me.GroupBoxOverlayFields.Controls.Add(Me.GroupBoxParcelLayer)
        Me.GroupBoxOverlayFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxOverlayFields.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxOverlayFields.Name = "GroupBoxOverlayFields"
        Me.GroupBoxOverlayFields.Size = New System.Drawing.Size(737, 346)
        Me.GroupBoxOverlayFields.TabIndex = 0
        Me.GroupBoxOverlayFields.TabStop = False
        Me.GroupBoxOverlayFields.Text = "Overlay Fields Setup:"
        '
        'GroupBoxFieldMapping
        '
        Me.GroupBoxFieldMapping.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxFieldMapping.Controls.Add(Me.DataGridViewFieldMapping)
        Me.GroupBoxFieldMapping.Location = New System.Drawing.Point(8, 75)
        Me.GroupBoxFieldMapping.Name = "GroupBoxFieldMapping"
        Me.GroupBoxFieldMapping.Size = New System.Drawing.Size(723, 265)
        Me.GroupBoxFieldMapping.TabIndex = 1
        Me.GroupBoxFieldMapping.TabStop = False
        Me.GroupBoxFieldMapping.Text = "Map the overlay layer fields to their corresponding column in the overlay results" &
    " table:"
        '
        'DataGridViewFieldMapping
        '
        Me.DataGridViewFieldMapping.AllowUserToAddRows = False
        Me.DataGridViewFieldMapping.AllowUserToDeleteRows = False
        Me.DataGridViewFieldMapping.AllowUserToResizeRows = False
        Me.DataGridViewFieldMapping.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        Me.DataGridViewFieldMapping.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewFieldMapping.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.DataGridViewFieldMapping.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewFieldMapping.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnLayerIdentifierType, Me.ColumnLayerFields, Me.ColumnOverlayResultsColumns})
        Me.DataGridViewFieldMapping.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewFieldMapping.Location = New System.Drawing.Point(3, 16)
        Me.DataGridViewFieldMapping.Name = "DataGridViewFieldMapping"
        Me.DataGridViewFieldMapping.RowHeadersWidth = 25
        Me.DataGridViewFieldMapping.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridViewFieldMapping.Size = New System.Drawing.Size(717, 246)
        Me.DataGridViewFieldMapping.TabIndex = 0
        '
        'ColumnLayerIdentifierType
        '
        Me.ColumnLayerIdentifierType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ColumnLayerIdentifierType.HeaderText = "Layer Identifier"
        Me.ColumnLayerIdentifierType.Name = "ColumnLayerIdentifierType"
        Me.ColumnLayerIdentifierType.ReadOnly = True
        Me.ColumnLayerIdentifierType.Width = 101
        '
        'ColumnLayerFields
        '
        Me.ColumnLayerFields.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.NullValue = "<Null>"
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnLayerFields.DefaultCellStyle = DataGridViewCellStyle14
        Me.ColumnLayerFields.HeaderText = "Field Name"
        Me.ColumnLayerFields.Name = "ColumnLayerFields"
        Me.ColumnLayerFields.ReadOnly = True
        Me.ColumnLayerFields.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnLayerFields.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnOverlayResultsColumns
        '
        Me.ColumnOverlayResultsColumns.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.NullValue = "<Null>"
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnOverlayResultsColumns.DefaultCellStyle = DataGridViewCellStyle15
        Me.ColumnOverlayResultsColumns.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ColumnOverlayResultsColumns.DisplayStyleForCurrentCellOnly = True
        Me.ColumnOverlayResultsColumns.HeaderText = "Overlay Results Columns"
        Me.ColumnOverlayResultsColumns.Name = "ColumnOverlayResultsColumns"
        '
        'GroupBoxParcelLayer
        '
        Me.GroupBoxParcelLayer.Controls.Add(Me.LabelParcelLayerPinField)
        Me.GroupBoxParcelLayer.Controls.Add(Me.ComboBoxParcelLayerPinField)
        Me.GroupBoxParcelLayer.Location = New System.Drawing.Point(8, 19)
        Me.GroupBoxParcelLayer.Name = "GroupBoxParcelLayer"
        Me.GroupBoxParcelLayer.Size = New System.Drawing.Size(394, 50)
        Me.GroupBoxParcelLayer.TabIndex = 0
        Me.GroupBoxParcelLayer.TabStop = False
        Me.GroupBoxParcelLayer.Text = "Select Parcel Layer's Parcel ID Field:"
        '
        'LabelParcelLayerPinField
        '
        Me.LabelParcelLayerPinField.AutoSize = True
        Me.LabelParcelLayerPinField.Location = New System.Drawing.Point(20, 22)
        Me.LabelParcelLayerPinField.Name = "LabelParcelLayerPinField"
        Me.LabelParcelLayerPinField.Size = New System.Drawing.Size(79, 13)
        Me.LabelParcelLayerPinField.TabIndex = 0
        Me.LabelParcelLayerPinField.Text = "Parcel ID Field:"
        '
        'ComboBoxParcelLayerPinField
        '
        Me.ComboBoxParcelLayerPinField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxParcelLayerPinField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxParcelLayerPinField.FormattingEnabled = True
        Me.ComboBoxParcelLayerPinField.Location = New System.Drawing.Point(110, 19)
        Me.ComboBoxParcelLayerPinField.Name = "ComboBoxParcelLayerPinField"
        Me.ComboBoxParcelLayerPinField.Size = New System.Drawing.Size(278, 21)
        Me.ComboBoxParcelLayerPinField.TabIndex = 1
        '
        'TabPageSetupTableGrid
        '
        Me.TabPageSetupTableGrid.Controls.Add(Me.PanelSetupTableGrid)
        Me.TabPageSetupTableGrid.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSetupTableGrid.Name = "TabPageSetupTableGrid"
        Me.TabPageSetupTableGrid.Size = New System.Drawing.Size(737, 346)
        Me.TabPageSetupTableGrid.TabIndex = 2
        Me.TabPageSetupTableGrid.Text = "Setup Table Grid"
        Me.TabPageSetupTableGrid.ToolTipText = "Setup Table Grid Tab"
        Me.TabPageSetupTableGrid.UseVisualStyleBackColor = True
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
        Me.ToolStripContainerMain.ContentPanel.Size = New System.Drawing.Size(745, 372)
        Me.ToolStripContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainerMain.LeftToolStripPanelVisible = False
        Me.ToolStripContainerMain.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripContainerMain.Name = "ToolStripContainerMain"
        Me.ToolStripContainerMain.RightToolStripPanelVisible = False
        Me.ToolStripContainerMain.Size = New System.Drawing.Size(745, 397)
        Me.ToolStripContainerMain.TabIndex = 15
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
        Me.ToolStripNavigate.Size = New System.Drawing.Size(745, 25)
        Me.ToolStripNavigate.Stretch = True
        Me.ToolStripNavigate.TabIndex = 0
        Me.ToolStripNavigate.TabStop = True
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
        Me.ButtonBack.Text = "&Back"
        Me.ButtonBack.ToolTipText = "Go Back"
        '
        'ButtonAddPbaConnection
        '
        Me.ButtonAddPbaConnection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonAddPbaConnection.Image = My.Resources.Resources.PbaConnectionAdd
        Me.ButtonAddPbaConnection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonAddPbaConnection.Name = "ButtonAddPbaConnection"
        Me.ButtonAddPbaConnection.Size = New System.Drawing.Size(36, 36)
        Me.ButtonAddPbaConnection.Text = "Add PBA Connection..."
        Me.ButtonAddPbaConnection.ToolTipText = "Add PB Administrator Connection"
        '
        'ButtonEditPbaConnection
        '
        Me.ButtonEditPbaConnection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonEditPbaConnection.Enabled = False
        Me.ButtonEditPbaConnection.Image = My.Resources.Resources.PbaConnectionEdit
        Me.ButtonEditPbaConnection.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonEditPbaConnection.Name = "ButtonEditPbaConnection"
        Me.ButtonEditPbaConnection.Size = New System.Drawing.Size(36, 36)
        Me.ButtonEditPbaConnection.Text = "Edit PBA Connection..."
        Me.ButtonEditPbaConnection.ToolTipText = "Edit PB Administrator Connection"
        '
        'ButtonUseFarmsGlyph
        '
        Me.ButtonUseFarmsGlyph.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonUseFarmsGlyph.CheckOnClick = True
        Me.ButtonUseFarmsGlyph.Image = My.Resources.Resources.FarmsParcelGlyph32
        Me.ButtonUseFarmsGlyph.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonUseFarmsGlyph.Name = "ButtonUseFarmsGlyph"
        Me.ButtonUseFarmsGlyph.Size = New System.Drawing.Size(172, 36)
        Me.ButtonUseFarmsGlyph.Text = "Use FARMS Parcel Glyph"
        '
        'ToolStripButtonAddLayer
        '
        Me.ToolStripButtonAddLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAddLayer.Image = My.Resources.Resources.OverlayLayerAdd
        Me.ToolStripButtonAddLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAddLayer.Name = "ToolStripButtonAddLayer"
        Me.ToolStripButtonAddLayer.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButtonAddLayer.Text = "Add Layer..."
        Me.ToolStripButtonAddLayer.ToolTipText = "Add Overlay Layer"
        '
        'ToolStripButtonEditLayer
        '
        Me.ToolStripButtonEditLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonEditLayer.Enabled = False
        Me.ToolStripButtonEditLayer.Image = My.Resources.Resources.OverlayLayerEdit
        Me.ToolStripButtonEditLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonEditLayer.Name = "ToolStripButtonEditLayer"
        Me.ToolStripButtonEditLayer.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButtonEditLayer.Text = "Edit Layer..."
        Me.ToolStripButtonEditLayer.ToolTipText = "Edit Overlay Layer"
        '
        'ToolStripButtonRemoveLayer
        '
        Me.ToolStripButtonRemoveLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRemoveLayer.Enabled = False
        Me.ToolStripButtonRemoveLayer.Image = My.Resources.Resources.OverlayLayerRemove
        Me.ToolStripButtonRemoveLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRemoveLayer.Name = "ToolStripButtonRemoveLayer"
        Me.ToolStripButtonRemoveLayer.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButtonRemoveLayer.Text = "Remove Layer"
        Me.ToolStripButtonRemoveLayer.ToolTipText = "Remove Overlay Layer"
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveFirstItem.Text = "Move first"
        Me.BindingNavigatorMoveFirstItem.ToolTipText = "Move First"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMovePreviousItem.Text = "Move previous"
        Me.BindingNavigatorMovePreviousItem.ToolTipText = "Move Previous"
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveNextItem.Text = "Move next"
        Me.BindingNavigatorMoveNextItem.ToolTipText = "Move Next"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveLastItem.Text = "Move last"
        Me.BindingNavigatorMoveLastItem.ToolTipText = "Move Last"
        '
        'BindingNavigatorAddItem
        '
        Me.BindingNavigatorAddItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorAddItem.Image = CType(resources.GetObject("BindingNavigatorAddItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorAddItem.Name = "BindingNavigatorAddItem"
        Me.BindingNavigatorAddItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorAddItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorAddItem.Text = "Add new"
        Me.BindingNavigatorAddItem.ToolTipText = "Add New"
        '
        'BindingNavigatorDeleteItem
        '
        Me.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorDeleteItem.Image = CType(resources.GetObject("BindingNavigatorDeleteItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem"
        Me.BindingNavigatorDeleteItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorDeleteItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorDeleteItem.Text = "Delete"
        '
        'BindingNavigatorSaveItem
        '
        Me.BindingNavigatorSaveItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorSaveItem.Enabled = False
        Me.BindingNavigatorSaveItem.Image = CType(resources.GetObject("BindingNavigatorSaveItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorSaveItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BindingNavigatorSaveItem.Name = "BindingNavigatorSaveItem"
        Me.BindingNavigatorSaveItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorSaveItem.Text = "&Save"
        '
        'MenuItemHelpMenu
        '
        Me.MenuItemHelpMenu.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.MenuItemHelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemHelp, Me.ToolStripSeparator1, Me.MenuItemAbout})
        Me.MenuItemHelpMenu.Image = My.Resources.Resources.Help
        Me.MenuItemHelpMenu.Name = "MenuItemHelpMenu"
        Me.MenuItemHelpMenu.Size = New System.Drawing.Size(60, 20)
        Me.MenuItemHelpMenu.Text = "Help"
        '
        'MenuItemHelp
        '
        Me.MenuItemHelp.Image = My.Resources.Resources.Help
        Me.MenuItemHelp.Name = "MenuItemHelp"
        Me.MenuItemHelp.Size = New System.Drawing.Size(148, 22)
        Me.MenuItemHelp.Text = "FARMS Help"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(145, 6)
        '
        'MenuItemAbout
        '
        Me.MenuItemAbout.Image = My.Resources.Resources.About
        Me.MenuItemAbout.Name = "MenuItemAbout"
        Me.MenuItemAbout.Size = New System.Drawing.Size(148, 22)
        Me.MenuItemAbout.Text = "About FARMS"
        '
        'MenuItemChangeProject
        '
        Me.MenuItemChangeProject.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MenuItemChangeProject.Image = My.Resources.Resources.ChangeProject
        Me.MenuItemChangeProject.Name = "MenuItemChangeProject"
        Me.MenuItemChangeProject.Size = New System.Drawing.Size(28, 20)
        Me.MenuItemChangeProject.Text = "Change Project"
        Me.MenuItemChangeProject.ToolTipText = "Change Project"
        '
        'FarmsSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(745, 421)
        Me.Controls.Add(Me.ToolStripContainerMain)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "FarmsSettingsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FARMS Settings"
        CType(Me.DataGridViewSetup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingNavigatorSetup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BindingNavigatorSetup.ResumeLayout(False)
        Me.BindingNavigatorSetup.PerformLayout()
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.GroupBoxPbaConnection.ResumeLayout(False)
        Me.GroupBoxPbaConnection.PerformLayout()
        CType(Me.DataGridViewPbaConnection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripPbaConnection.ResumeLayout(False)
        Me.ToolStripPbaConnection.PerformLayout()
        Me.GroupBoxOverlayLayers.ResumeLayout(False)
        Me.ToolStripContainerOverlayLayers.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainerOverlayLayers.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainerOverlayLayers.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainerOverlayLayers.ResumeLayout(False)
        Me.ToolStripContainerOverlayLayers.PerformLayout()
        CType(Me.DataGridViewOverlayLayers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripOverlayLayers.ResumeLayout(False)
        Me.ToolStripOverlayLayers.PerformLayout()
        Me.PanelSetupTableGrid.ResumeLayout(False)
        Me.ToolStripContainerSetupGrid.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainerSetupGrid.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainerSetupGrid.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainerSetupGrid.ResumeLayout(False)
        Me.ToolStripContainerSetupGrid.PerformLayout()
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPageCountySetup.ResumeLayout(False)
        Me.TabPageCountySetup.PerformLayout()
        CType(Me.EsriLicenseControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPagePbaConnection.ResumeLayout(False)
        Me.TabPagePbaIdentities.ResumeLayout(False)
        Me.SplitContainerFarmPbaIdentities.Panel1.ResumeLayout(False)
        Me.SplitContainerFarmPbaIdentities.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerFarmPbaIdentities, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerFarmPbaIdentities.ResumeLayout(False)
        CType(Me.DataGridViewPbaIdentities, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageOverlayLayers.ResumeLayout(False)
        Me.TabPageOverlayResults.ResumeLayout(False)
        Me.GroupBoxOverlayFields.ResumeLayout(False)
        Me.GroupBoxFieldMapping.ResumeLayout(False)
        CType(Me.DataGridViewFieldMapping, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxParcelLayer.ResumeLayout(False)
        Me.GroupBoxParcelLayer.PerformLayout()
        Me.TabPageSetupTableGrid.ResumeLayout(False)
        Me.ToolStripContainerMain.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainerMain.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainerMain.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainerMain.ResumeLayout(False)
        Me.ToolStripContainerMain.PerformLayout()
        Me.ToolStripNavigate.ResumeLayout(False)
        Me.ToolStripNavigate.PerformLayout()
        CType(Me.BindingSourceSetup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
