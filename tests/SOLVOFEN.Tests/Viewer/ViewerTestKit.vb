Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports SOLVOFEN.Farms.ReportViewer
Imports SOLVOFEN.Farms.Shared
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net

Namespace Viewer

    ''' <summary>
    ''' A Farms project on a SQLite file with its setup values and Overlay rows, and the main form driven as a user
    ''' drives it; message boxes are closed by a timer that records their text.
    ''' </summary>
    Public Class ViewerTestKit
        Inherits TestKit

        ''' <summary>
        ''' Parcel 01-02-003-001: 10 acres of PI 120 cropland and 5 acres of PI 100 permanent pasture (2024-05-01);
        ''' parcel 01-02-003-002: 20 acres of PI 120 cropland (2024-05-02); parcel 01-02-003-003: 6 acres of PI 110
        ''' other farmland (2024-06-10).
        ''' </summary>
        Friend Function CreateProject(Optional parcelMask As String = "", Optional xMask As String = "xx-xx-xxx-xxx", Optional productTransformationCode As String = "1", Optional withSetupTable As Boolean = True) As SolvofenProject
            If FarmsShared.SolvofenLog Is Nothing Then FarmsShared.SolvofenLog = New SolvofenLogging(SolvofenProductCode.solvofenFarmsReportViewer)
            Dim project As SolvofenProject = OpenProject("Viewer Test", SolvofenProductCode.FARMS, withSetupTable,
                "CREATE TABLE Overlay (PIN VARCHAR(50), SoilType VARCHAR(50), ProductivityIndex FLOAT, Landuse VARCHAR(50), Acres FLOAT, OverlayDate DATETIME)",
                "INSERT INTO Overlay VALUES ('01-02-003-001', '86A', 120, 'Cropland', 10, '2024-05-01 10:00:00')",
                "INSERT INTO Overlay VALUES ('01-02-003-001', '152A', 100, 'Permanent Pasture', 5, '2024-05-01 10:00:00')",
                "INSERT INTO Overlay VALUES ('01-02-003-002', '86A', 120, 'Cropland', 20, '2024-05-02 09:15:00')",
                "INSERT INTO Overlay VALUES ('01-02-003-003', '171B', 110, 'Other Farmland', 6, '2024-06-10 14:00:00')")
            If withSetupTable Then
                With project.SetupTable
                    .InsertSetting("FARMS", "Any", "Universal", "ParcelMask", "String", parcelMask)
                    .InsertSetting("FARMS", "Any", "Universal", "XMask", "String", xMask)
                    .InsertSetting("FARMS", "Any", "FARMS", "CountyName", "String", "Champaign")
                    .InsertSetting("FARMS", "Any", "TaxAssessment", "CalcDebasements", "String", "True")
                    .InsertSetting("REPORTING", "Any", "Universal", "ProductTransformationCode", "String", productTransformationCode)
                End With
            End If
            project.CloseConnection()
            Return project
        End Function

        ''' <summary>
        ''' Shows the main form for the project as the program does; once shown, runs the user's steps and closes it
        ''' (unless the steps did). Returns the texts of the message boxes that came up.
        ''' </summary>
        Friend Function RunMainForm(project As SolvofenProject, Optional steps As Action(Of MainForm) = Nothing) As List(Of String)
            Dim messages As New List(Of String)
            Dim form As New MainForm(project)
            AddHandler form.Shown, Sub()
                                       If steps IsNot Nothing Then steps(form)
                                       If form.Visible Then form.Close()
                                   End Sub
            Using closer As New Timer With {.Interval = 100}
                AddHandler closer.Tick, Sub() CloseMessageBoxes(messages)
                closer.Start()
                form.ShowDialog(Nothing)
            End Using
            form.Dispose()
            Return messages
        End Function

        Private Sub CloseMessageBoxes(messages As List(Of String))
            For Each openForm As Form In Application.OpenForms.Cast(Of Form).ToArray
                Dim textField As FieldInfo = openForm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If textField IsNot Nothing AndAlso openForm.Visible Then
                    messages.Add(CStr(textField.GetValue(openForm)))
                    openForm.Close()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Types the From and To parcels when given, then picks the report in the combo box as a user does (the
        ''' selection is committed).
        ''' </summary>
        Friend Sub ChooseReport(form As MainForm, report As String, Optional fromParcel As String = Nothing, Optional toParcel As String = Nothing)
            If fromParcel IsNot Nothing Then
                form.TextBoxFromParcel.Text = fromParcel
                form.TextBoxToParcel.Text = toParcel
            End If
            form.ComboBoxReportSelection.SelectedItem = report
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.ComboBoxReportSelection, {EventArgs.Empty})
        End Sub

        Friend Function ReportViewer(form As MainForm) As CrystalReportViewer
            Return form.SplitContainerMain.Panel2.Controls.OfType(Of CrystalReportViewer).First
        End Function

        Friend Function ShownReport(form As MainForm) As ReportDocument
            Return CType(ReportViewer(form).ReportSource, ReportDocument)
        End Function

        ''' <summary>
        ''' The lines the viewer shows.
        ''' </summary>
        Friend Function ShownLines(form As MainForm) As String()
            Return ReportViewer(form).Controls.OfType(Of TextBox).First.Lines
        End Function

    End Class

End Namespace
