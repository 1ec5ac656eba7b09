<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.LabelReportSelection = New System.Windows.Forms.Label()
        Me.DateTimePickerFrom = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerTo = New System.Windows.Forms.DateTimePicker()
        Me.LabelFromDate = New System.Windows.Forms.Label()
        Me.LabelToDate = New System.Windows.Forms.Label()
        Me.ComboBoxReportSelection = New System.Windows.Forms.ComboBox()
        Me.MenuItemExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.ButtonToggleParcelView = New System.Windows.Forms.Button()
        Me.SplitContainerMain = New System.Windows.Forms.SplitContainer()
        Me.RadioButtonByDate = New System.Windows.Forms.RadioButton()
        Me.TextBoxToParcel = New System.Windows.Forms.MaskedTextBox()
        Me.RadioButtonByParcel = New System.Windows.Forms.RadioButton()
        Me.LabelToParcel = New System.Windows.Forms.Label()
        Me.LabelFromParcel = New System.Windows.Forms.Label()
        Me.TextBoxFromParcel = New System.Windows.Forms.MaskedTextBox()
        Me.CrystalReportViewerMain = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.MenuStripMain.SuspendLayout()
        Me.SplitContainerMain.Panel1.SuspendLayout()
        Me.SplitContainerMain.Panel2.SuspendLayout()
        Me.SplitContainerMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelReportSelection
        '
        Me.LabelReportSelection.AutoSize = True
        Me.LabelReportSelection.Location = New System.Drawing.Point(9, 214)
        Me.LabelReportSelection.Name = "LabelReportSelection"
        Me.LabelReportSelection.Size = New System.Drawing.Size(89, 13)
        Me.LabelReportSelection.TabIndex = 2
        Me.LabelReportSelection.Text = "Report Selection:"
        '
        'DateTimePickerFrom
        '
        Me.DateTimePickerFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateTimePickerFrom.Enabled = False
        Me.DateTimePickerFrom.Location = New System.Drawing.Point(87, 140)
        Me.DateTimePickerFrom.Name = "DateTimePickerFrom"
        Me.DateTimePickerFrom.Size = New System.Drawing.Size(202, 20)
        Me.DateTimePickerFrom.TabIndex = 2
        '
        'DateTimePickerTo
        '
        Me.DateTimePickerTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateTimePickerTo.Enabled = False
        Me.DateTimePickerTo.Location = New System.Drawing.Point(87, 166)
        Me.DateTimePickerTo.Name = "DateTimePickerTo"
        Me.DateTimePickerTo.Size = New System.Drawing.Size(202, 20)
        Me.DateTimePickerTo.TabIndex = 4
        '
        'LabelFromDate
        '
        Me.LabelFromDate.Enabled = False
        Me.LabelFromDate.Location = New System.Drawing.Point(12, 143)
        Me.LabelFromDate.Name = "LabelFromDate"
        Me.LabelFromDate.Size = New System.Drawing.Size(69, 13)
        Me.LabelFromDate.TabIndex = 1
        Me.LabelFromDate.Text = "From Date :"
        Me.LabelFromDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelToDate
        '
        Me.LabelToDate.Enabled = False
        Me.LabelToDate.Location = New System.Drawing.Point(12, 169)
        Me.LabelToDate.Name = "LabelToDate"
        Me.LabelToDate.Size = New System.Drawing.Size(69, 13)
        Me.LabelToDate.TabIndex = 3
        Me.LabelToDate.Text = "To Date :"
        Me.LabelToDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxReportSelection
        '
        Me.ComboBoxReportSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxReportSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxReportSelection.FormattingEnabled = True
        Me.ComboBoxReportSelection.Location = New System.Drawing.Point(12, 233)
        Me.ComboBoxReportSelection.Name = "ComboBoxReportSelection"
        Me.ComboBoxReportSelection.Size = New System.Drawing.Size(277, 21)
        Me.ComboBoxReportSelection.TabIndex = 3
        '
        'MenuItemExit
        '
        Me.MenuItemExit.Name = "MenuItemExit"
        Me.MenuItemExit.Size = New System.Drawing.Size(92, 22)
        Me.MenuItemExit.Text = "Exit"
        '
        'MenuItemFile
        '
        Me.MenuItemFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemExit})
        Me.MenuItemFile.Name = "MenuItemFile"
        Me.MenuItemFile.Size = New System.Drawing.Size(37, 20)
        Me.MenuItemFile.Text = "File"
        Me.MenuItemFile.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemFile})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Size = New System.Drawing.Size(949, 24)
        Me.MenuStripMain.TabIndex = 0
        Me.MenuStripMain.Text = "MenuStrip1"
        '
        'ButtonToggleParcelView
        '
        Me.ButtonToggleParcelView.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonToggleParcelView.Location = New System.Drawing.Point(0, 472)
        Me.ButtonToggleParcelView.Name = "ButtonToggleParcelView"
        Me.ButtonToggleParcelView.Size = New System.Drawing.Size(640, 23)
        Me.ButtonToggleParcelView.TabIndex = 0
        Me.ButtonToggleParcelView.Text = "Toggle Parcel View"
        Me.ButtonToggleParcelView.UseVisualStyleBackColor = True
        Me.ButtonToggleParcelView.Visible = False
        '
        'SplitContainerMain
        '
        Me.SplitContainerMain.BackColor = System.Drawing.SystemColors.ControlDark
        Me.SplitContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerMain.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainerMain.Name = "SplitContainerMain"
        '
        'SplitContainerMain.Panel1
        '
        Me.SplitContainerMain.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerMain.Panel1.Controls.Add(Me.RadioButtonByDate)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.LabelReportSelection)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.DateTimePickerFrom)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.ComboBoxReportSelection)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.DateTimePickerTo)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.TextBoxToParcel)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.LabelFromDate)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.RadioButtonByParcel)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.LabelToDate)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.LabelToParcel)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.LabelFromParcel)
        Me.SplitContainerMain.Panel1.Controls.Add(Me.TextBoxFromParcel)
        Me.SplitContainerMain.Panel1MinSize = 305
        '
        'SplitContainerMain.Panel2
        '
        Me.SplitContainerMain.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerMain.Panel2.Controls.Add(Me.CrystalReportViewerMain)
        Me.SplitContainerMain.Panel2.Controls.Add(Me.ButtonToggleParcelView)
        Me.SplitContainerMain.Size = New System.Drawing.Size(949, 495)
        Me.SplitContainerMain.SplitterDistance = 305
        Me.SplitContainerMain.TabIndex = 10
        '
        'RadioButtonByDate
        '
        Me.RadioButtonByDate.AutoSize = True
        Me.RadioButtonByDate.Location = New System.Drawing.Point(12, 114)
        Me.RadioButtonByDate.Name = "RadioButtonByDate"
        Me.RadioButtonByDate.Size = New System.Drawing.Size(98, 17)
        Me.RadioButtonByDate.TabIndex = 2
        Me.RadioButtonByDate.Text = "Report By Date"
        Me.RadioButtonByDate.UseVisualStyleBackColor = True
        '
        'TextBoxToParcel
        '
        Me.TextBoxToParcel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxToParcel.Location = New System.Drawing.Point(87, 65)
        Me.TextBoxToParcel.Mask = "00-00-000-000"
        Me.TextBoxToParcel.Name = "TextBoxToParcel"
        Me.TextBoxToParcel.Size = New System.Drawing.Size(202, 20)
        Me.TextBoxToParcel.TabIndex = 2
        Me.TextBoxToParcel.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'RadioButtonByParcel
        '
        Me.RadioButtonByParcel.AutoSize = True
        Me.RadioButtonByParcel.Checked = True
        Me.RadioButtonByParcel.Location = New System.Drawing.Point(12, 13)
        Me.RadioButtonByParcel.Name = "RadioButtonByParcel"
        Me.RadioButtonByParcel.Size = New System.Drawing.Size(105, 17)
        Me.RadioButtonByParcel.TabIndex = 1
        Me.RadioButtonByParcel.TabStop = True
        Me.RadioButtonByParcel.Text = "Report By Parcel"
        Me.RadioButtonByParcel.UseVisualStyleBackColor = True
        '
        'LabelToParcel
        '
        Me.LabelToParcel.Location = New System.Drawing.Point(12, 68)
        Me.LabelToParcel.Name = "LabelToParcel"
        Me.LabelToParcel.Size = New System.Drawing.Size(69, 13)
        Me.LabelToParcel.TabIndex = 3
        Me.LabelToParcel.Text = "To Parcel :"
        Me.LabelToParcel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelFromParcel
        '
        Me.LabelFromParcel.Location = New System.Drawing.Point(12, 42)
        Me.LabelFromParcel.Name = "LabelFromParcel"
        Me.LabelFromParcel.Size = New System.Drawing.Size(69, 13)
        Me.LabelFromParcel.TabIndex = 1
        Me.LabelFromParcel.Text = "From Parcel :"
        Me.LabelFromParcel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxFromParcel
        '
        Me.TextBoxFromParcel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFromParcel.Location = New System.Drawing.Point(87, 39)
        Me.TextBoxFromParcel.Mask = "00-00-000-000"
        Me.TextBoxFromParcel.Name = "TextBoxFromParcel"
        Me.TextBoxFromParcel.Size = New System.Drawing.Size(202, 20)
        Me.TextBoxFromParcel.TabIndex = 1
        Me.TextBoxFromParcel.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'CrystalReportViewerMain
        '
        Me.CrystalReportViewerMain.ActiveViewIndex = -1
        Me.CrystalReportViewerMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CrystalReportViewerMain.Cursor = System.Windows.Forms.Cursors.Default
        Me.CrystalReportViewerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrystalReportViewerMain.Location = New System.Drawing.Point(0, 0)
        Me.CrystalReportViewerMain.Name = "CrystalReportViewerMain"
        Me.CrystalReportViewerMain.SelectionFormula = ""
        Me.CrystalReportViewerMain.Size = New System.Drawing.Size(640, 472)
        Me.CrystalReportViewerMain.TabIndex = 1
        Me.CrystalReportViewerMain.ViewTimeSelectionFormula = ""
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(949, 519)
        Me.Controls.Add(Me.SplitContainerMain)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MainForm"
        Me.Text = "Farms Report Viewer"
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.SplitContainerMain.Panel1.ResumeLayout(False)
        Me.SplitContainerMain.Panel1.PerformLayout()
        Me.SplitContainerMain.Panel2.ResumeLayout(False)
        Me.SplitContainerMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelReportSelection As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelFromDate As System.Windows.Forms.Label
    Friend WithEvents LabelToDate As System.Windows.Forms.Label
    Friend WithEvents ComboBoxReportSelection As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItemExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents ButtonToggleParcelView As System.Windows.Forms.Button
    Friend WithEvents SplitContainerMain As System.Windows.Forms.SplitContainer
    Private WithEvents CrystalReportViewerMain As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents RadioButtonByDate As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxToParcel As System.Windows.Forms.MaskedTextBox
    Friend WithEvents RadioButtonByParcel As System.Windows.Forms.RadioButton
    Friend WithEvents LabelToParcel As System.Windows.Forms.Label
    Friend WithEvents LabelFromParcel As System.Windows.Forms.Label
    Friend WithEvents TextBoxFromParcel As System.Windows.Forms.MaskedTextBox

End Class
