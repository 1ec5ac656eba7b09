Imports System.Data.Common

''' <summary>
''' Computes the tax assessment reports' rows from the project's Overlay results: for each parcel its pieces
''' (soil type, productivity index, land use, acres) and the parcel's totals, for a parcel range or a date range.
''' </summary>
Public Class TaxAssessmentReportsClass

#Region "Overlay results table"

    ' The Overlay results table the overlay fills (see FarmsOverlayTable in the framework) and its columns.
    Private Const OverlayTableName As String = "Overlay"
    Private Const PinColumn As String = "PIN"
    Private Const SoilTypeColumn As String = "SoilType"
    Private Const ProductivityIndexColumn As String = "ProductivityIndex"
    Private Const LandUseColumn As String = "Landuse"
    Private Const AcresColumn As String = "Acres"
    Private Const OverlayDateColumn As String = "OverlayDate"

#End Region

#Region "Properties"

    Private ReadOnly _project As solvofenSystem.Net.SolvofenProject = Nothing

    ''' <summary>
    ''' True: the report covers the parcels FromParcel through ToParcel; False: the overlays of FromDate through ToDate.
    ''' </summary>
    Public Property CreateReportByParcel As Boolean = True
    Public Property FromParcel As String = ""
    Public Property ToParcel As String = ""
    Public Property FromDate As DateTime = DateTime.Today
    Public Property ToDate As DateTime = DateTime.Today

#End Region

    Public Sub New(project As solvofenSystem.Net.SolvofenProject)
        _project = project
    End Sub

    ''' <summary>
    ''' Reads the range's Overlay rows and computes the final calculation: a "Pieces" table (one row per parcel
    ''' piece) and a "Parcels" table (per parcel its acres and acre-weighted productivity index), related by PIN.
    ''' With debasements each piece's productivity index is also debased by its land use (permanent pasture 1/3,
    ''' other farmland 1/6, wasteland nothing, other land uses in full) and each parcel gets its weighted debased index.
    ''' </summary>
    Public Function GetFinalCalculation(withDebasements As Boolean) As DataSet

        Dim dataSet As New DataSet("FinalCalculation")
        Dim pieces As DataTable = dataSet.Tables.Add("Pieces")
        Dim parcels As DataTable = dataSet.Tables.Add("Parcels")

        pieces.Columns.Add(PinColumn, GetType(String)).Caption = "PIN"
        pieces.Columns.Add(SoilTypeColumn, GetType(String)).Caption = "Soil Type"
        pieces.Columns.Add(ProductivityIndexColumn, GetType(Double)).Caption = "PI"
        pieces.Columns.Add(LandUseColumn, GetType(String)).Caption = "Land Use"
        pieces.Columns.Add(AcresColumn, GetType(Double)).Caption = "Acres"
        pieces.Columns.Add(OverlayDateColumn, GetType(DateTime)).Caption = "Overlay Date"
        parcels.Columns.Add(PinColumn, GetType(String)).Caption = "PIN"
        parcels.Columns.Add(AcresColumn, GetType(Double)).Caption = "Total Acres"
        parcels.Columns.Add("WeightedPI", GetType(Double)).Caption = "Weighted PI"
        parcels.PrimaryKey = {parcels.Columns(PinColumn)}
        If withDebasements Then
            pieces.Columns.Add("LandUseFactor", GetType(Double)).Caption = "Land Use Factor"
            pieces.Columns.Add("DebasedPI", GetType(Double)).Caption = "Debased PI"
            parcels.Columns.Add("DebasedPI", GetType(Double)).Caption = "Weighted Debased PI"
        End If

        Dim tableName As String = OverlayTableName
        If Not String.IsNullOrEmpty(_project.DefaultSchema) Then tableName = String.Concat(_project.DefaultSchema, ".", OverlayTableName)

        Using command As DbCommand = _project.DBConnection.CreateCommand
            Dim whereClause As String = Nothing
            If CreateReportByParcel Then
                whereClause = String.Concat(PinColumn, " >= ", _project.AddParameter(command, "FromValue", FromParcel), " AND ", PinColumn, " <= ", _project.AddParameter(command, "ToValue", ToParcel))
            Else
                whereClause = String.Concat(OverlayDateColumn, " >= ", _project.AddParameter(command, "FromValue", FromDate), " AND ", OverlayDateColumn, " <= ", _project.AddParameter(command, "ToValue", ToDate))
            End If
            command.CommandText = String.Concat("SELECT ", String.Join(", ", {PinColumn, SoilTypeColumn, ProductivityIndexColumn, LandUseColumn, AcresColumn, OverlayDateColumn}),
                                               " FROM ", tableName, " WHERE ", whereClause, " ORDER BY ", PinColumn, ", ", SoilTypeColumn)
            Using reader As DbDataReader = command.ExecuteReader
                While reader.Read
                    Dim piece As DataRow = pieces.NewRow
                    For i As Integer = 0 To reader.FieldCount - 1
                        piece(i) = reader.GetValue(i)
                    Next
                    pieces.Rows.Add(piece)
                End While
            End Using
        End Using

        ' Per parcel: total acres and the acre-weighted productivity index (and debased index).
        For Each piece As DataRow In pieces.Rows
            Dim acres As Double = CDbl(piece(AcresColumn))
            Dim parcel As DataRow = parcels.Rows.Find(piece(PinColumn))
            If parcel Is Nothing Then
                parcel = parcels.Rows.Add(piece(PinColumn), 0.0, 0.0)
                If withDebasements Then parcel("DebasedPI") = 0.0
            End If
            parcel(AcresColumn) = CDbl(parcel(AcresColumn)) + acres
            parcel("WeightedPI") = CDbl(parcel("WeightedPI")) + acres * CDbl(piece(ProductivityIndexColumn))
            If withDebasements Then
                Dim factor As Double = LandUseFactor(Convert.ToString(piece(LandUseColumn)))
                piece("LandUseFactor") = Math.Round(factor, 4)
                piece("DebasedPI") = Math.Round(CDbl(piece(ProductivityIndexColumn)) * factor, 2)
                parcel("DebasedPI") = CDbl(parcel("DebasedPI")) + acres * CDbl(piece("DebasedPI"))
            End If
        Next
        For Each parcel As DataRow In parcels.Rows
            Dim acres As Double = CDbl(parcel(AcresColumn))
            parcel(AcresColumn) = Math.Round(acres, 2)
            parcel("WeightedPI") = If(acres = 0, 0.0, Math.Round(CDbl(parcel("WeightedPI")) / acres, 2))
            If withDebasements Then parcel("DebasedPI") = If(acres = 0, 0.0, Math.Round(CDbl(parcel("DebasedPI")) / acres, 2))
        Next

        dataSet.Relations.Add("ParcelPieces", parcels.Columns(PinColumn), pieces.Columns(PinColumn))
        Return dataSet

    End Function

    ''' <summary>
    ''' The share of the cropland productivity index a land use is assessed at.
    ''' </summary>
    Private Shared Function LandUseFactor(landUse As String) As Double
        Select Case landUse.Trim.ToUpperInvariant
            Case "PERMANENT PASTURE", "PASTURE"
                Return 1 / 3
            Case "OTHER FARMLAND"
                Return 1 / 6
            Case "WASTELAND"
                Return 0
            Case Else
                Return 1
        End Select
    End Function

End Class
