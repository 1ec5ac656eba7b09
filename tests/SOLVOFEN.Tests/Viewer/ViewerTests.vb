Imports SOLVOFEN.Farms.ReportViewer
Imports SOLVOFEN.Farms.Shared
Imports SOLVOFEN.solvofenSystem.Net

Namespace Viewer

    ''' <summary>
    ''' The Farms Report Viewer's jobs (V1-V5) through MainForm as the program builds it, then their rules.
    ''' </summary>
    Public Class ViewerTests
        Inherits ViewerTestKit

#Region "Jobs"

        <Fact> Public Sub V1_OpenReadsMasksAndListsReports()
            ' This goes through the program's own entry path: the connection form picks the
            ' project file, then MainForm opens, and both are driven by the registered steps.
            Dim project As SolvofenProject = CreateProject()
            Dim items As String() = Nothing
            Dim mask As String = Nothing
            Using driver As New Setup.SetupDialogDriver
                ' ChooseProject fills the connection form with this test's database file so the
                ' viewer opens it.
                driver.Add(Of SolvofenConnectionForm)(Sub(f) Setup.FarmsSetupJobTests.ChooseProject(f, project.DatabaseName)) _
                      .Add(Of MainForm)(Sub(form)
                                            items = form.ComboBoxReportSelection.Items.Cast(Of String).ToArray
                                            mask = form.TextBoxToParcel.Mask
                                            form.Close()
                                        End Sub)
                Call New FarmsReportViewer().ShowProjects()
                ' Any driver error or message box text fails the test and is printed with the
                ' assertion.
                Assert.True(driver.Errors.Count = 0 AndAlso driver.Messages.Count = 0, String.Join(Environment.NewLine, driver.Errors.Concat(driver.Messages)))
            End Using
            ' The list starts with a placeholder item; this project has CalcDebasements set to
            ' True, and the debasement report is listed.
            Assert.Equal({"<Select Report>", "Final Calculation", "Final Calculation Individual", "Final Calculation With Debasements"}, items)
            ' ParcelMask is empty, so the mask comes from XMask xx-xx-xxx-xxx, with each x shown
            ' as the digit place 0.
            Assert.Equal("00-00-000-000", mask)
        End Sub

        <Fact> Public Sub V2_ReportByParcelRangeShowsTheRangesParcels()
            Dim lines As String() = Nothing
            Dim toggleVisible As Boolean = False
            RunMainForm(CreateProject(), Sub(form)
                                             ' Parcels are typed as bare digits, and the mask adds
                                             ' the dashes, as the From Parcel line shows.
                                             ChooseReport(form, "Final Calculation", "0102003001", "0102003002")
                                             lines = ShownLines(form)
                                             toggleVisible = form.ButtonToggleParcelView.Visible
                                         End Sub)
            Assert.Contains("County: Champaign", lines)
            Assert.Contains("From Parcel: 01-02-003-001", lines)
            Assert.Contains("PIN: 01-02-003-002", lines)
            Assert.DoesNotContain("PIN: 01-02-003-003", lines)
            ' Parcel 001's weighted PI is (10 × 120 + 5 × 100) / 15 acres = 1700 / 15 = 113.33.
            Assert.Contains("    Weighted PI: 113.33", lines)
            ' The toggle button is visible once a report by parcel range is shown.
            Assert.True(toggleVisible)
        End Sub

        <Fact> Public Sub V3_ReportByDateRangeShowsTheRangesOverlays()
            Dim lines As String() = Nothing
            RunMainForm(CreateProject(), Sub(form)
                                             form.RadioButtonByDate.Checked = True
                                             ' From is 15:00 on May 2, yet parcel 002, overlaid at
                                             ' 09:15 that day, is included, so the From bound is
                                             ' compared by date only; parcel 001 from May 1 is
                                             ' out.
                                             form.DateTimePickerFrom.Value = New DateTime(2024, 5, 2, 15, 0, 0)
                                             form.DateTimePickerTo.Value = New DateTime(2024, 6, 10)
                                             ChooseReport(form, "Final Calculation")
                                             lines = ShownLines(form)
                                         End Sub)
            Assert.DoesNotContain("PIN: 01-02-003-001", lines)
            Assert.Contains("PIN: 01-02-003-002", lines)
            Assert.Contains("PIN: 01-02-003-003", lines)
        End Sub

        <Fact> Public Sub V4_ToggleParcelViewFlipsNewPageAfterTheParcel()
            Dim flags As New List(Of Boolean)
            Dim firstLine As String = Nothing
            RunMainForm(CreateProject(), Sub(form)
                                             ChooseReport(form, "Final Calculation", "0102003001", "0102003003")
                                             ' GroupFooterSection1 is the per-parcel group footer,
                                             ' and each toggle click flips its new-page flag.
                                             Dim footer = ShownReport(form).ReportDefinition.Sections("GroupFooterSection1").SectionFormat
                                             flags.Add(footer.EnableNewPageAfter)
                                             form.ButtonToggleParcelView.PerformClick()
                                             flags.Add(footer.EnableNewPageAfter)
                                             firstLine = ShownLines(form)(0)
                                             form.ButtonToggleParcelView.PerformClick()
                                             flags.Add(footer.EnableNewPageAfter)
                                         End Sub)
            Assert.Equal({False, True, False}, flags)
            ' With a page break after each parcel, the three parcels of the range fill three
            ' pages.
            Assert.Equal("--- Page 1 of 3 ---", firstLine)
        End Sub

        <Fact> Public Sub V5_ExitClosesTheFormAndDisposesTheReport()
            Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
            Dim viewer As CrystalDecisions.Windows.Forms.CrystalReportViewer = Nothing
            Dim disposed As Boolean = False
            Dim stillVisible As Boolean = True
            RunMainForm(CreateProject(), Sub(form)
                                             ' From and To are the same parcel, so the range holds
                                             ' one parcel.
                                             ChooseReport(form, "Final Calculation Individual", "0102003001", "0102003001")
                                             report = ShownReport(form)
                                             viewer = ReportViewer(form)
                                             AddHandler report.Disposed, Sub() disposed = True
                                             ' Exit must close the form and release both the
                                             ' report document and the viewer control.
                                             form.MenuItemExit.PerformClick()
                                             stillVisible = form.Visible
                                         End Sub)
            Assert.False(stillVisible)
            Assert.True(disposed)
            Assert.False(report.IsLoaded)
            Assert.True(viewer.IsDisposed)
        End Sub

#End Region

#Region "Rules"

        <Fact> Public Sub ParcelMaskIsUsedBeforeXMask()
            Dim masks As String() = Nothing
            ' A ParcelMask set in setup is used instead of XMask for both parcel boxes.
            RunMainForm(CreateProject("000-000"), Sub(form) masks = {form.TextBoxFromParcel.Mask, form.TextBoxToParcel.Mask})
            Assert.Equal({"000-000", "000-000"}, masks)
        End Sub

        <Theory>
        <InlineData(" ", "", "1", "Both the ParcelMask and XMask values in the Setup table are empty.")>
        <InlineData("", "xx-xx", "abc", "Unable to obtain the product transformation code.  Please verify using the Farms Settings application.")>
        Public Sub OpenIsRefused(parcelMask As String, xMask As String, productCode As String, message As String)
            Dim shown As Boolean = False
            ' A ParcelMask of one space counts as empty, so with XMask empty the open is refused;
            ' a product transformation code that can't be read also refuses it.
            Dim messages As List(Of String) = RunMainForm(CreateProject(parcelMask, xMask, productCode), Sub(form) shown = True)
            Assert.Equal({message}, messages)
            ' The Shown handler never ran, so the main form was never shown.
            Assert.False(shown)
        End Sub

        <Fact> Public Sub OpenWithoutSetupTableIsRefusedQuietly()
            Dim shown As Boolean = False
            ' Without a setup table, the open fails with no message box at all.
            Dim messages As List(Of String) = RunMainForm(CreateProject("", "", "", False), Sub(form) shown = True)
            Assert.Empty(messages)
            Assert.False(shown)
        End Sub

        <Theory>
        <InlineData("01020", "0102003002", "You must enter a valid 'From Parcel' number before selecting a report.")>
        <InlineData("0102003001", "", "You must enter a valid 'To Parcel' number before selecting a report.")>
        Public Sub IncompleteParcelIsRefused(fromParcel As String, toParcel As String, message As String)
            ' These start values only change if the steps ran.
            Dim selectedIndex As Integer = -1
            Dim report As Object = "not read"
            Dim messages As List(Of String) = RunMainForm(CreateProject(), Sub(form)
                                                                               ChooseReport(form, "Final Calculation", fromParcel, toParcel)
                                                                               selectedIndex = form.ComboBoxReportSelection.SelectedIndex
                                                                               report = ShownReport(form)
                                                                           End Sub)
            Assert.Equal({message}, messages)
            ' After the refusal, the combo box goes back to index 0, the <Select Report>
            ' placeholder, and no report is loaded.
            Assert.Equal(0, selectedIndex)
            Assert.Null(report)
        End Sub

        <Fact> Public Sub ParcelRangeRowsHoldPiecesAndParcelTotalsWithDebasedIndexes()
            Dim project As SolvofenProject = CreateProject()
            Assert.True(project.OpenConnection(""))
            ' This calls the report class directly with hyphenated parcel numbers, bypassing the
            ' form.
            Dim reports As New TaxAssessmentReportsClass(project) With {.FromParcel = "01-02-003-001", .ToParcel = "01-02-003-003"}
            Dim data As DataSet = reports.GetFinalCalculation(True)
            ' There is one Pieces row per Overlay row, four in all.
            Assert.Equal(4, data.Tables("Pieces").Rows.Count)
            ' Parcel rows hold PIN, acres, weighted PI and debased PI; 91.11 = (10 × 120 + 5 × 100
            ' / 3) / 15, so the pasture counts at a third.
            Assert.Equal({"01-02-003-001", 15.0, 113.33, 91.11}, data.Tables("Parcels").Rows(0).ItemArray)
            ' A parcel of cropland only keeps its PI when debased.
            Assert.Equal({"01-02-003-002", 20.0, 120.0, 120.0}, data.Tables("Parcels").Rows(1).ItemArray)
            ' Other farmland at 1/6: 110 / 6 = 18.33, shown with the factor rounded to 4 places.
            Assert.Equal({"01-02-003-003", 6.0, 110.0, 18.33}, data.Tables("Parcels").Rows(2).ItemArray)
            ' Pieces row 3 is parcel 003's only piece.
            Assert.Equal({0.1667, 18.33}, {data.Tables("Pieces").Rows(3)("LandUseFactor"), data.Tables("Pieces").Rows(3)("DebasedPI")})
        End Sub

#End Region

    End Class

End Namespace
