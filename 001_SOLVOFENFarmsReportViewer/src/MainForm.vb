' Shows a modal window where the user picks a tax assessment report and a parcel or date range,
' then displays it in a Crystal Reports viewer. The caller builds the form with a project and must
' call this Friend ShowDialog, which opens the connection and setup table, sets up the parcel
' masks and fills the report list before showing. Choosing a report checks the range, fills a
' TaxAssessmentReportsClass, and gets the document and its parameters from Reports for the viewer.
' The viewer's current ReportSource is what selection, the parcel view toggle and closing share,
' and selection and closing close and dispose it.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports SOLVOFEN.Farms.Shared

Public Class MainForm

    ''' <summary>
    ''' Set only by the constructor; ShowDialog refuses to show the form while it is Nothing.
    ''' </summary>
    Private FarmsProject As solvofenSystem.Net.SolvofenProject = Nothing
    Dim _reportIsDone As Boolean = False

    Public Sub New(project As solvofenSystem.Net.SolvofenProject)

        InitializeComponent()

        FarmsProject = project
    End Sub

    ''' <summary>
    ''' Prepares the form from the setup table and shows it modally. It returns False before showing
    ''' if the project is Nothing, the setup table fails to open, both masks are empty or the
    ''' product code is not numeric, and True once it has been shown.
    ''' </summary>
    Friend Function ShowDialog(owner As IWin32Window) As Boolean

        If FarmsProject Is Nothing Then Return False

        Dim _message As String = ""
        ' The result of OpenConnection is not checked, and its message is cleared before
        ' OpenSetupTable reuses the variable.
        FarmsProject.OpenConnection(_message)
        _message = ""
        If Not FarmsProject.OpenSetupTable(_message, False) Then Return False
        ' Must run before the Setup properties below are read, since they come from this table.
        Setup.ReadSetupTable(FarmsProject)

        Dim _parcelMask As String = Setup.ParcelMask
        ' ParcelMask wins unless it is empty or only whitespace, in which case XMask is used
        ' instead.
        If String.IsNullOrEmpty(_parcelMask) OrElse String.IsNullOrEmpty(_parcelMask.Trim) Then
            _parcelMask = Setup.XMask

            If String.IsNullOrEmpty(_parcelMask) OrElse String.IsNullOrEmpty(_parcelMask.Trim) Then

                MessageBox.Show("Both the ParcelMask and XMask values in the Setup table are empty.", "Main Form", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            ' With the XMask fallback, the parcel Text keeps prompt characters and literals, which
            ' changes the FromParcel and ToParcel strings later passed to the report.
            TextBoxFromParcel.TextMaskFormat = MaskFormat.IncludePromptAndLiterals
            TextBoxToParcel.TextMaskFormat = MaskFormat.IncludePromptAndLiterals
        Else
            TextBoxFromParcel.TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
            TextBoxToParcel.TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
        End If
        ' Each lowercase "x" becomes a required-digit "0", so "xxx-xx" becomes "000-00" and needs
        ' five digits around a literal hyphen; the replace is case-sensitive, so an uppercase "X"
        ' stays as it is.
        _parcelMask = Replace(_parcelMask, "x", "0")
        TextBoxFromParcel.Mask = _parcelMask
        TextBoxToParcel.Mask = _parcelMask

        Dim _productTransformationCodeStr As String = FarmsProject.SetupTable.SelectVariableValue("REPORTING", "Any", "Universal", "ProductTransformationCode")
        ' A missing value becomes "-1", which parses, so only a non-numeric value stops the form
        ' here.
        If String.IsNullOrEmpty(_productTransformationCodeStr) Then _productTransformationCodeStr = "-1"
        Dim _productTransformationCode As Integer = -1
        If Not Integer.TryParse(_productTransformationCodeStr, _productTransformationCode) Then
            MessageBox.Show("Unable to obtain the product transformation code.  Please verify using the Farms Settings application.", "Farms Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
            FarmsProject.CloseConnection()
            Return False
        End If

        Dim _calcDebasements As String = FarmsProject.SetupTable.SelectVariableValue("FARMS", "Any", "TaxAssessment", "CalcDebasements")

        Dim _calculateDebasement As Boolean = False
        ' Only "True", in any letter case, turns on debasement reports; any other text leaves them
        ' off.
        If _calcDebasements.Equals("True", StringComparison.CurrentCultureIgnoreCase) Then
            _calculateDebasement = True
        End If

        ComboBoxReportSelection.Items.Clear()
        ' The placeholder sits at index 0, which the selection handler treats as no report chosen.
        ComboBoxReportSelection.SelectedIndex = ComboBoxReportSelection.Items.Add("<Select Report>")

        Reports.SetupReportComboBox(ComboBoxReportSelection, _productTransformationCode, False, _calculateDebasement)

        ' The dialog result is ignored, so True means only that the form was shown.
        MyBase.ShowDialog(owner)
        Return True

    End Function

    ''' <summary>
    ''' Closes and disposes the report shown last, then the viewer itself; the second Collect picks
    ''' up objects whose finalizers ran during WaitForPendingFinalizers.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Dim _currentReport As ReportDocument = CType(CrystalReportViewerMain.ReportSource, ReportDocument)

        If _currentReport IsNot Nothing Then
            _currentReport.Close()
            _currentReport.Dispose()
        End If
        _currentReport = Nothing

        CrystalReportViewerMain.ReportSource = Nothing
        CrystalReportViewerMain.Dispose()
        CrystalReportViewerMain = Nothing

        'Force the Garbage Collector to clean up
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        System.GC.Collect()

    End Sub

    ''' <summary>
    ''' Flips the page break after GroupFooterSection1, switching between one parcel per page and
    ''' continuous output, and assigns the same document again so the viewer uses the new section
    ''' format.
    ''' </summary>
    Private Sub ButtonToggleParcelView_Click(sender As Object, e As EventArgs) Handles ButtonToggleParcelView.Click

        If CrystalReportViewerMain.ReportSource Is Nothing Then Return

        Dim _currentReport As ReportDocument = Nothing

        _currentReport = CType(CrystalReportViewerMain.ReportSource, ReportDocument)

        If _currentReport.ReportDefinition.Sections("GroupFooterSection1").SectionFormat.EnableNewPageAfter Then
            _currentReport.ReportDefinition.Sections("GroupFooterSection1").SectionFormat.EnableNewPageAfter = False
        Else
            _currentReport.ReportDefinition.Sections("GroupFooterSection1").SectionFormat.EnableNewPageAfter = True
        End If

        CrystalReportViewerMain.ReportSource = _currentReport


    End Sub

    ''' <summary>
    ''' Any change to From moves To onto the same day, so choosing a new start resets the range to a
    ''' single day.
    ''' </summary>
    Private Sub DateTimePickerFrom_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePickerFrom.ValueChanged
        Me.DateTimePickerTo.Value = Me.DateTimePickerFrom.Value
    End Sub

    ''' <summary>
    ''' Clamps To so it never falls before From.
    ''' </summary>
    Private Sub DateTimePickerTo_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePickerTo.ValueChanged
        If Me.DateTimePickerTo.Value < Me.DateTimePickerFrom.Value Then Me.DateTimePickerTo.Value = Me.DateTimePickerFrom.Value
    End Sub

    Private Sub MenuItemExit_Click(sender As Object, e As EventArgs) Handles MenuItemExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Both control groups follow RadioButtonByDate alone, so the parcel fields are enabled exactly
    ''' when the date fields are disabled.
    ''' </summary>
    Private Sub RadioButtonByDate_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonByDate.CheckedChanged
        Me.LabelFromParcel.Enabled = Not Me.RadioButtonByDate.Checked
        Me.LabelToParcel.Enabled = Not Me.RadioButtonByDate.Checked
        Me.TextBoxFromParcel.Enabled = Not Me.RadioButtonByDate.Checked
        Me.TextBoxToParcel.Enabled = Not Me.RadioButtonByDate.Checked

        Me.LabelFromDate.Enabled = Me.RadioButtonByDate.Checked
        Me.LabelToDate.Enabled = Me.RadioButtonByDate.Checked
        Me.DateTimePickerFrom.Enabled = Me.RadioButtonByDate.Checked
        Me.DateTimePickerTo.Enabled = Me.RadioButtonByDate.Checked
    End Sub

    Private Sub ComboBoxReportSelection_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBoxReportSelection.SelectionChangeCommitted
        ' The previous document is closed and disposed first, so even a selection that later fails
        ' validation leaves the viewer empty.
        Dim _currentReport As ReportDocument = CType(CrystalReportViewerMain.ReportSource, ReportDocument)

        If _currentReport IsNot Nothing Then
            _currentReport.Close()
            _currentReport.Dispose()
        End If

        _currentReport = Nothing

        If CrystalReportViewerMain.ParameterFieldInfo IsNot Nothing Then CrystalReportViewerMain.ParameterFieldInfo.Clear()
        CrystalReportViewerMain.ParameterFieldInfo = Nothing

        CrystalReportViewerMain.ReportSource = Nothing

        ' This local hides the form's own combo box field and refers to the control that raised
        ' the event.
        Dim ComboBoxReportSelection As ComboBox = CType(sender, ComboBox)

        ' Index 0 is the "<Select Report>" placeholder, so choosing it only clears the viewer.
        If ComboBoxReportSelection.SelectedIndex > 0 Then
            'check if by parcel it selected.
            ' if report by parcel true check propers parcels.
            If RadioButtonByParcel.Checked Then
                ' MaskCompleted is True only when every required mask position has been filled.
                If Not TextBoxFromParcel.MaskCompleted Then
                    Dim _message As String = "You must enter a valid 'From Parcel' number before selecting a report."
                    MessageBox.Show(_message, solvofenSystem.Net.SolvofenProductInformation.GetProductName(solvofenSystem.SolvofenProductCode.Common_Farms_Report_Viewer), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so
                    ' this reset does not call the handler again.
                    ComboBoxReportSelection.SelectedIndex = 0
                    Return
                End If
                If Not TextBoxToParcel.MaskCompleted Then
                    Dim _message As String = "You must enter a valid 'To Parcel' number before selecting a report."
                    MessageBox.Show(_message, solvofenSystem.Net.SolvofenProductInformation.GetProductName(solvofenSystem.SolvofenProductCode.Common_Farms_Report_Viewer), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ComboBoxReportSelection.SelectedIndex = 0
                    Return
                End If
            ElseIf RadioButtonByDate.Checked Then
                Dim _fromDateTime As DateTime = Me.DateTimePickerFrom.Value
                If Me.DateTimePickerTo.Value < _fromDateTime Then
                    Dim _message As String = "The 'To Date' must be greater than or equal to the 'From Date' before selecting a report."
                    MessageBox.Show(_message, solvofenSystem.Net.SolvofenProductInformation.GetProductName(solvofenSystem.SolvofenProductCode.Common_Farms_Report_Viewer), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ComboBoxReportSelection.SelectedIndex = 0
                    Return
                End If
            Else
                ' Reached when neither range option is checked.
                Dim _message As String = "Please select Report By option before proceeding."
                MessageBox.Show(_message, solvofenSystem.Net.SolvofenProductInformation.GetProductName(solvofenSystem.SolvofenProductCode.Common_Farms_Report_Viewer), MessageBoxButtons.OK, MessageBoxIcon.Information)
                ComboBoxReportSelection.SelectedIndex = 0
                Return
            End If

            ' The displayed text is the key that both GetReportDocument and SetReportParameters
            ' use to pick the report.
            Dim _calculationDescription As String = ComboBoxReportSelection.SelectedItem.ToString()

            Me.Cursor = Cursors.AppStarting
            Try
                Dim _reports As New TaxAssessmentReportsClass(FarmsProject)
                _reports.CreateReportByParcel = Me.RadioButtonByParcel.Checked
                If RadioButtonByParcel.Checked Then
                    _reports.FromParcel = Me.TextBoxFromParcel.Text
                    _reports.ToParcel = Me.TextBoxToParcel.Text
                Else
                    ' Widens the range to whole days: From 3 May 14:20 and To 5 May 09:00 become 3
                    ' May 00:00:00 through 5 May 23:59:59.
                    Dim fromDateTime As New DateTime(Me.DateTimePickerFrom.Value.Year, Me.DateTimePickerFrom.Value.Month, Me.DateTimePickerFrom.Value.Day, 0, 0, 0)
                    Dim toDateTime As New DateTime(Me.DateTimePickerTo.Value.Year, Me.DateTimePickerTo.Value.Month, Me.DateTimePickerTo.Value.Day, 23, 59, 59)
                    _reports.FromDate = fromDateTime
                    _reports.ToDate = toDateTime
                End If

                Dim _reportDocument As ReportDocument = Reports.GetReportDocument(_calculationDescription, _reports)

                ' "Final Calculation Individual" is let through even when no document comes back,
                ' so a Nothing source can reach the viewer and SetReportParameters.
                If _reportDocument Is Nothing And _calculationDescription <> "Final Calculation Individual" Then
                    Dim _message As String = "We are unable to determine the requested report."
                    MessageBox.Show(_message, "Report", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Leaving here still runs Finally, so the cursor is restored.
                    Return
                End If

                ' Its value after SetReportParameters decides whether the parcel view toggle
                ' button is shown.
                Dim _showByParcelButton As Boolean = False
                CrystalReportViewerMain.ReportSource = _reportDocument

                ' Read after ReportSource is assigned, handed to SetReportParameters, and written
                ' back only when it is not Nothing.
                Dim _ParameterFieldInfo As ParameterFields = CrystalReportViewerMain.ParameterFieldInfo

                Reports.SetReportParameters(_calculationDescription, _reportDocument, _showByParcelButton, _ParameterFieldInfo, False)
                If _ParameterFieldInfo IsNot Nothing Then

                    CrystalReportViewerMain.ParameterFieldInfo = _ParameterFieldInfo
                End If

                ''After all Set to the main report.
                ButtonToggleParcelView.Visible = _showByParcelButton


            Catch ex As Exception
                ' The exception is logged and not rethrown, so the form stays open with whatever
                ' the viewer was given before the failure.
                FarmsShared.SolvofenLog.LogError(ex, Nothing, True)
            Finally
                ' Runs on every path out of the Try, including the early Return and any caught
                ' exception.
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

End Class
