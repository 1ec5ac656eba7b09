' Shows a connection dialog to add or edit a project, built on the base connection form for this
' product code. Adding creates a blank project and lets the form edit a clone of it. The result is
' a copy taken from that clone only when the user confirms. Editing passes straight to the base
' form's EditProject.
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net
Imports SOLVOFEN.AO.Framework

Friend Class PBAConnectionForm

    Inherits SolvofenConnectionForm

    Friend Sub New()
        MyBase.New(SolvofenProductCode.SolvofenRSC)
        ' The caller supplies the project name, so the user cannot change it.
        MyBase.TextBoxProjectName.ReadOnly = True
    End Sub

    Friend Function AddPbaProject(owner As IWin32Window, projectName As String) As SolvofenProject

        Dim project = New SolvofenProject

        project.ProjectType = ProjectType
        ' The dialog works on a clone, so the new project stays untouched until OK.
        FormProject = project.Clone
        MyBase.TextBoxProjectName.Text = projectName
        MyBase.ComboBoxDatabaseType.DataSource = project.SupportedDatabaseTypeNames

        ' With no supported database types, the dialog is skipped and the blank project is
        ' returned.
        If MyBase.ComboBoxDatabaseType.Items.Count > 0 Then

            ' Preselects the second authentication entry.
            MyBase.ComboBoxAuthentication.SelectedIndex = 1

            If (ShowDialog(owner) = Windows.Forms.DialogResult.OK) Then
                project = FormProject.Clone
                SetProjectProperties(project)
            Else
                ' Cancelling returns Nothing.
                project = Nothing
            End If

        End If

        Return project

    End Function

    Friend Function EditPbaProject(owner As IWin32Window, project As SolvofenProject) As SolvofenProject
        Return MyBase.EditProject(owner, project)
    End Function

End Class
