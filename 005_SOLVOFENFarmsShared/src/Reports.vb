Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

''' <summary>
''' The reports the viewer offers: their list, their documents and their parameters.
''' </summary>
Public Module Reports

    Public Const FinalCalculationReport As String = "Final Calculation"
    Public Const FinalCalculationIndividualReport As String = "Final Calculation Individual"
    Public Const DebasementReport As String = "Final Calculation With Debasements"

    ''' <summary>
    ''' Adds the reports the project offers to the combo box: the final calculation (all parcels of the range) and
    ''' the same one parcel at a time, and the debasement report when debasements are calculated. The product
    ''' transformation code names the county's report set; the standard set is the only one, for every code.
    ''' </summary>
    Public Sub SetupReportComboBox(comboBox As ComboBox, productTransformationCode As Integer, addSelectReport As Boolean, calculateDebasements As Boolean)

        If addSelectReport Then comboBox.Items.Add("<Select Report>")
        comboBox.Items.Add(FinalCalculationReport)
        comboBox.Items.Add(FinalCalculationIndividualReport)
        If calculateDebasements Then comboBox.Items.Add(DebasementReport)

    End Sub

    ''' <summary>
    ''' The report document for the description over the rows computed for the reports' range, with its
    ''' parameters (county and range) set; Nothing for a description that names no report.
    ''' </summary>
    Public Function GetReportDocument(description As String, reports As TaxAssessmentReportsClass) As ReportDocument

        Dim data As DataSet = Nothing
        Select Case description
            Case FinalCalculationReport, FinalCalculationIndividualReport
                data = reports.GetFinalCalculation(False)
            Case DebasementReport
                data = reports.GetFinalCalculation(True)
            Case Else
                Return Nothing
        End Select

        Dim document As New ReportDocument
        document.SetDataSource(data)
        ' The individual report puts each parcel on its own page.
        document.ReportDefinition.Sections("GroupFooterSection1").SectionFormat.EnableNewPageAfter = (description = FinalCalculationIndividualReport)

        document.SetParameterValue("County", Setup.CountyName)
        If reports.CreateReportByParcel Then
            document.SetParameterValue("From Parcel", reports.FromParcel)
            document.SetParameterValue("To Parcel", reports.ToParcel)
        Else
            document.SetParameterValue("From Date", reports.FromDate)
            document.SetParameterValue("To Date", reports.ToDate)
        End If
        Return document

    End Function

    ''' <summary>
    ''' Sets the viewer's parameter fields to the report's title and parameters (created when Nothing; their
    ''' earlier fields kept only when appendToExisting), and asks for the Toggle Parcel View button when the report
    ''' is grouped by parcel.
    ''' </summary>
    Public Sub SetReportParameters(description As String, document As ReportDocument, ByRef showByParcelButton As Boolean, ByRef parameterFields As ParameterFields, appendToExisting As Boolean)

        If parameterFields Is Nothing Then parameterFields = New ParameterFields
        If Not appendToExisting Then parameterFields.Clear()

        Dim title As New ParameterField With {.Name = "Report"}
        title.CurrentValues.Add(New ParameterDiscreteValue With {.Value = description})
        parameterFields.Add(title)
        For Each field As ParameterField In document.ParameterFields
            parameterFields.Add(field)
        Next

        showByParcelButton = document.ReportDefinition.Sections("GroupFooterSection1") IsNot Nothing

    End Sub

End Module
