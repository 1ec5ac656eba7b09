Namespace Net

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SolvofenConnectionForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelProjectName = New System.Windows.Forms.Label()
        Me.TextBoxProjectName = New System.Windows.Forms.TextBox()
        Me.LabelDatabaseType = New System.Windows.Forms.Label()
        Me.ComboBoxDatabaseType = New System.Windows.Forms.ComboBox()
        Me.LabelDatabaseName = New System.Windows.Forms.Label()
        Me.TextBoxDatabaseName = New System.Windows.Forms.TextBox()
        Me.LabelInstance = New System.Windows.Forms.Label()
        Me.TextBoxInstance = New System.Windows.Forms.TextBox()
        Me.LabelAuthentication = New System.Windows.Forms.Label()
        Me.ComboBoxAuthentication = New System.Windows.Forms.ComboBox()
        Me.LabelUserName = New System.Windows.Forms.Label()
        Me.TextBoxUserName = New System.Windows.Forms.TextBox()
        Me.LabelPassword = New System.Windows.Forms.Label()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.ButtonBrowse = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelProjectName
        '
        Me.LabelProjectName.AutoSize = True
        Me.LabelProjectName.Location = New System.Drawing.Point(12, 18)
        Me.LabelProjectName.Name = "LabelProjectName"
        Me.LabelProjectName.TabIndex = 0
        Me.LabelProjectName.Text = "Project name:"
        '
        'TextBoxProjectName
        '
        Me.TextBoxProjectName.Location = New System.Drawing.Point(120, 15)
        Me.TextBoxProjectName.Name = "TextBoxProjectName"
        Me.TextBoxProjectName.Size = New System.Drawing.Size(270, 21)
        Me.TextBoxProjectName.TabIndex = 1
        '
        'LabelDatabaseType
        '
        Me.LabelDatabaseType.AutoSize = True
        Me.LabelDatabaseType.Location = New System.Drawing.Point(12, 45)
        Me.LabelDatabaseType.Name = "LabelDatabaseType"
        Me.LabelDatabaseType.TabIndex = 2
        Me.LabelDatabaseType.Text = "Database type:"
        '
        'ComboBoxDatabaseType
        '
        Me.ComboBoxDatabaseType.Location = New System.Drawing.Point(120, 42)
        Me.ComboBoxDatabaseType.Name = "ComboBoxDatabaseType"
        Me.ComboBoxDatabaseType.Size = New System.Drawing.Size(270, 21)
        Me.ComboBoxDatabaseType.TabIndex = 3
        Me.ComboBoxDatabaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'LabelDatabaseName
        '
        Me.LabelDatabaseName.AutoSize = True
        Me.LabelDatabaseName.Location = New System.Drawing.Point(12, 72)
        Me.LabelDatabaseName.Name = "LabelDatabaseName"
        Me.LabelDatabaseName.TabIndex = 4
        Me.LabelDatabaseName.Text = "Database file:"
        '
        'TextBoxDatabaseName
        '
        Me.TextBoxDatabaseName.Location = New System.Drawing.Point(120, 69)
        Me.TextBoxDatabaseName.Name = "TextBoxDatabaseName"
        Me.TextBoxDatabaseName.Size = New System.Drawing.Size(232, 21)
        Me.TextBoxDatabaseName.TabIndex = 5
        '
        'LabelInstance
        '
        Me.LabelInstance.AutoSize = True
        Me.LabelInstance.Location = New System.Drawing.Point(12, 99)
        Me.LabelInstance.Name = "LabelInstance"
        Me.LabelInstance.TabIndex = 6
        Me.LabelInstance.Text = "Server:"
        '
        'TextBoxInstance
        '
        Me.TextBoxInstance.Location = New System.Drawing.Point(120, 96)
        Me.TextBoxInstance.Name = "TextBoxInstance"
        Me.TextBoxInstance.Size = New System.Drawing.Size(270, 21)
        Me.TextBoxInstance.TabIndex = 7
        '
        'LabelAuthentication
        '
        Me.LabelAuthentication.AutoSize = True
        Me.LabelAuthentication.Location = New System.Drawing.Point(12, 126)
        Me.LabelAuthentication.Name = "LabelAuthentication"
        Me.LabelAuthentication.TabIndex = 8
        Me.LabelAuthentication.Text = "Authentication:"
        '
        'ComboBoxAuthentication
        '
        Me.ComboBoxAuthentication.Location = New System.Drawing.Point(120, 123)
        Me.ComboBoxAuthentication.Name = "ComboBoxAuthentication"
        Me.ComboBoxAuthentication.Size = New System.Drawing.Size(270, 21)
        Me.ComboBoxAuthentication.TabIndex = 9
        Me.ComboBoxAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'LabelUserName
        '
        Me.LabelUserName.AutoSize = True
        Me.LabelUserName.Location = New System.Drawing.Point(12, 153)
        Me.LabelUserName.Name = "LabelUserName"
        Me.LabelUserName.TabIndex = 10
        Me.LabelUserName.Text = "User name:"
        '
        'TextBoxUserName
        '
        Me.TextBoxUserName.Location = New System.Drawing.Point(120, 150)
        Me.TextBoxUserName.Name = "TextBoxUserName"
        Me.TextBoxUserName.Size = New System.Drawing.Size(270, 21)
        Me.TextBoxUserName.TabIndex = 11
        '
        'LabelPassword
        '
        Me.LabelPassword.AutoSize = True
        Me.LabelPassword.Location = New System.Drawing.Point(12, 180)
        Me.LabelPassword.Name = "LabelPassword"
        Me.LabelPassword.TabIndex = 12
        Me.LabelPassword.Text = "Password:"
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Location = New System.Drawing.Point(120, 177)
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.Size = New System.Drawing.Size(270, 21)
        Me.TextBoxPassword.TabIndex = 13
        Me.TextBoxPassword.UseSystemPasswordChar = True
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.Location = New System.Drawing.Point(358, 68)
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Size = New System.Drawing.Size(32, 23)
        Me.ButtonBrowse.TabIndex = 5
        Me.ButtonBrowse.Text = "..."
        Me.ButtonBrowse.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(234, 214)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 14
        Me.ButtonOK.Text = "&OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(315, 214)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 15
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'SolvofenConnectionForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(402, 249)
        Me.Controls.Add(Me.LabelProjectName)
        Me.Controls.Add(Me.TextBoxProjectName)
        Me.Controls.Add(Me.LabelDatabaseType)
        Me.Controls.Add(Me.ComboBoxDatabaseType)
        Me.Controls.Add(Me.LabelDatabaseName)
        Me.Controls.Add(Me.TextBoxDatabaseName)
        Me.Controls.Add(Me.LabelInstance)
        Me.Controls.Add(Me.TextBoxInstance)
        Me.Controls.Add(Me.LabelAuthentication)
        Me.Controls.Add(Me.ComboBoxAuthentication)
        Me.Controls.Add(Me.LabelUserName)
        Me.Controls.Add(Me.TextBoxUserName)
        Me.Controls.Add(Me.LabelPassword)
        Me.Controls.Add(Me.TextBoxPassword)
        Me.Controls.Add(Me.ButtonBrowse)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SolvofenConnectionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelProjectName As System.Windows.Forms.Label
    Protected WithEvents TextBoxProjectName As System.Windows.Forms.TextBox
    Friend WithEvents LabelDatabaseType As System.Windows.Forms.Label
    Protected WithEvents ComboBoxDatabaseType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelDatabaseName As System.Windows.Forms.Label
    Friend WithEvents TextBoxDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents LabelInstance As System.Windows.Forms.Label
    Friend WithEvents TextBoxInstance As System.Windows.Forms.TextBox
    Friend WithEvents LabelAuthentication As System.Windows.Forms.Label
    Protected WithEvents ComboBoxAuthentication As System.Windows.Forms.ComboBox
    Friend WithEvents LabelUserName As System.Windows.Forms.Label
    Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
    Friend WithEvents LabelPassword As System.Windows.Forms.Label
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class

End Namespace
