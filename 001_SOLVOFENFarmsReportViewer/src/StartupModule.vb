' Starts the report viewer: sets up the shared log if needed, then shows the projects.
Imports SOLVOFEN.Farms.Shared

Module StartupModule

    <STAThread()>
    Public Sub Main()

        Dim myReportViewer As FarmsReportViewer

        ' The log is created only when unset, so an existing one is kept.
        If SolvofenLog Is Nothing Then SolvofenLog = New solvofenSystem.Net.SolvofenLogging(SOLVOFEN.solvofenSystem.SolvofenProductCode.solvofenFarmsReportViewer)

        myReportViewer = New FarmsReportViewer

        myReportViewer.ShowProjects()

    End Sub
End Module
