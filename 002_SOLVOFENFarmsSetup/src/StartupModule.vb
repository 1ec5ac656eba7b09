' Entry point, marked STAThread for Windows Forms, that hands control to StartUp.Start.
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.Farms.Setup.Startup

Friend Module StartupModule

    <STAThread()>
    Public Sub Main()
        Dim mainStartUp = New Startup.StartUp
        mainStartUp.Start()
    End Sub

End Module
