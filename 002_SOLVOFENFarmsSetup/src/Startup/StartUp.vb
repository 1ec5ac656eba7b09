' Turns on visual styles and runs the startup controller with the command-line arguments.
Namespace Startup

Public Class StartUp

    Sub Start()

        Application.EnableVisualStyles()

        Dim startupController = New FarmsStartupController

        Try

            startupController.Run(Environment.GetCommandLineArgs())

        Catch ex As Exception
            ' Any failure is shown to the user with its stack trace, not rethrown.
            MessageBox.Show(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try

    End Sub

End Class

End Namespace
