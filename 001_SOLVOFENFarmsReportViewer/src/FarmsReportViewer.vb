Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

''' <summary>
''' Runs the Farms Report Viewer: the user picks the Farms project, and the main form shows its reports.
''' </summary>
Public Class FarmsReportViewer

    ''' <summary>
    ''' Shows the project choice (a FARMS project), then the main form for the chosen project. Cancel on the
    ''' project choice ends the program.
    ''' </summary>
    Public Sub ShowProjects()

        Dim project As New SolvofenProject
        project.ProjectType = SolvofenProductCode.FARMS

        Dim connectionForm As New SolvofenConnectionForm(SolvofenProductCode.FARMS)
        project = connectionForm.EditProject(Nothing, project)
        connectionForm.Dispose()
        If project Is Nothing Then Return

        Dim viewerForm As New MainForm(project)
        viewerForm.ShowDialog(Nothing)
        viewerForm.Dispose()

    End Sub

End Class
