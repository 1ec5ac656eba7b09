Namespace Net

    ''' <summary>
    ''' The dialog that edits a project's connection: project name, database type, the database file
    ''' (Access) or server and database, authentication and login.
    ''' </summary>
    Public Class SolvofenConnectionForm

#Region "Global Variables"

        Private _projectType As SolvofenProductCode

#End Region

        Public Sub New(productCode As SolvofenProductCode)
            InitializeComponent()
            _projectType = productCode
            Me.Text = String.Concat(SolvofenProductInformation.GetProductName(productCode), " Project Connection")
            ' Index 0 logs in as the operating system user; index 1 with the user name and password.
            ComboBoxAuthentication.Items.AddRange(New Object() {"Operating System Authentication", "Database Authentication"})
            ComboBoxAuthentication.SelectedIndex = 0
        End Sub

#Region "Public Properties"

        ''' <summary>
        ''' The product whose projects the dialog edits.
        ''' </summary>
        Public ReadOnly Property ProjectType As SolvofenProductCode
            Get
                Return _projectType
            End Get
        End Property

#End Region

#Region "Protected Properties"

        ''' <summary>
        ''' The project the dialog works on; OK copies the dialog's values onto a clone of it.
        ''' </summary>
        Protected Property FormProject As SolvofenProject = Nothing

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Shows the project in the dialog. Returns the edited copy on OK and Nothing on Cancel.
        ''' </summary>
        Public Function EditProject(owner As IWin32Window, project As SolvofenProject) As SolvofenProject
            FormProject = project.Clone

            TextBoxProjectName.Text = project.ProjectName
            ComboBoxDatabaseType.DataSource = project.SupportedDatabaseTypeNames
            ' The names are listed in the order of the DatabaseTypes values, which start at 1.
            If project.DatabaseType > 0 Then ComboBoxDatabaseType.SelectedIndex = CInt(project.DatabaseType) - 1
            TextBoxDatabaseName.Text = project.DatabaseName
            TextBoxInstance.Text = project.Instance
            ComboBoxAuthentication.SelectedIndex = If(project.IsOSAuthentication, 0, 1)
            TextBoxUserName.Text = project.UserName
            TextBoxPassword.Text = project.Password

            If ShowDialog(owner) <> DialogResult.OK Then Return Nothing

            Dim result As SolvofenProject = FormProject.Clone
            SetProjectProperties(result)
            Return result
        End Function

#End Region

#Region "Protected Methods"

        ''' <summary>
        ''' Copies the dialog's values onto the project.
        ''' </summary>
        Protected Sub SetProjectProperties(project As SolvofenProject)
            With project
                .ProjectName = TextBoxProjectName.Text.Trim
                If ComboBoxDatabaseType.SelectedIndex >= 0 Then .DatabaseType = CType(ComboBoxDatabaseType.SelectedIndex + 1, DatabaseTypes)
                .DatabaseName = TextBoxDatabaseName.Text.Trim
                .Instance = TextBoxInstance.Text.Trim
                .IsOSAuthentication = (ComboBoxAuthentication.SelectedIndex = 0)
                .UserName = TextBoxUserName.Text.Trim
                .Password = TextBoxPassword.Text
            End With
        End Sub

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Enables the boxes the chosen database type and authentication need.
        ''' </summary>
        Private Sub EnableControls(sender As Object, e As EventArgs) Handles ComboBoxDatabaseType.SelectedIndexChanged, ComboBoxAuthentication.SelectedIndexChanged
            Dim databaseType As DatabaseTypes = CType(ComboBoxDatabaseType.SelectedIndex + 1, DatabaseTypes)
            Dim isAccess As Boolean = (databaseType = DatabaseTypes.Access)

            LabelDatabaseName.Text = If(isAccess, "Database file:", "Database:")
            TextBoxDatabaseName.Enabled = (databaseType <> DatabaseTypes.Oracle)
            ButtonBrowse.Enabled = isAccess
            TextBoxInstance.Enabled = Not isAccess
            ComboBoxAuthentication.Enabled = Not isAccess
            TextBoxUserName.Enabled = Not isAccess AndAlso ComboBoxAuthentication.SelectedIndex = 1
            TextBoxPassword.Enabled = TextBoxUserName.Enabled
        End Sub

        Private Sub ButtonBrowse_Click(sender As Object, e As EventArgs) Handles ButtonBrowse.Click
            Using dialog As New OpenFileDialog
                dialog.Title = "Select the project database"
                dialog.Filter = "Access databases (*.mdb;*.accdb)|*.mdb;*.accdb|All files (*.*)|*.*"
                dialog.CheckFileExists = True
                dialog.FileName = TextBoxDatabaseName.Text
                If dialog.ShowDialog(Me) = DialogResult.OK Then TextBoxDatabaseName.Text = dialog.FileName
            End Using
        End Sub

#End Region

    End Class

End Namespace
