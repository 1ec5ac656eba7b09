Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

Namespace Startup

''' <summary>
''' Runs Farms Setup: the user picks the Farms project, and the settings wizard runs on it.
''' </summary>
Public Class FarmsStartupController

    ''' <summary>
    ''' Shows the project choice, then the wizard for the chosen project. Finish (OK) ends the
    ''' program; Change Project or Cancel close the wizard with Cancel and bring the project choice
    ''' back; Cancel on the project choice ends the program. The command line carries nothing
    ''' this program reads.
    ''' </summary>
    Public Sub Run(ByVal args As String())

        Dim project As SolvofenProject = New SolvofenProject
        Dim connectionForm As SolvofenConnectionForm = Nothing
        Dim settingsForm As FarmsSettingsForm = Nothing
        Dim result As DialogResult = DialogResult.None

        project.ProjectType = SolvofenProductCode.FARMS

        Do
            connectionForm = New SolvofenConnectionForm(SolvofenProductCode.FARMS)
            project = connectionForm.EditProject(Nothing, project)
            connectionForm.Dispose()
            If project Is Nothing Then Exit Do

            settingsForm = New FarmsSettingsForm(project)
            settingsForm.ShowDialog(Nothing)
            result = settingsForm.DialogResult
            settingsForm.Dispose()
        Loop Until result = DialogResult.OK

    End Sub

End Class

End Namespace
