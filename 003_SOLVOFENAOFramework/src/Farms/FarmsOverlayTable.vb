Imports System.Data.Common

Namespace Farms

  ''' <summary>
  ''' The Overlay results table: one row per parcel piece that the overlay of the parcel layer with
  ''' the other overlay layers produces, and that the reports read. Table is the table as the
  ''' project's database holds it (empty when it does not exist yet); the DDL it gives creates the
  ''' table or adds the columns it lacks.
  ''' </summary>
  Public Class FarmsOverlayTable

#Region "Overlay table names"
    Public Const TableName As String = "Overlay"
    ''' <summary>
    ''' The parcel number (text).
    ''' </summary>
    Public Const PinColumn As String = "PIN"
    ''' <summary>
    ''' The soil type of the piece (text).
    ''' </summary>
    Public Const SoilTypeColumn As String = "SoilType"
    ''' <summary>
    ''' The productivity index of the piece's soil (number).
    ''' </summary>
    Public Const ProductivityIndexColumn As String = "ProductivityIndex"
    ''' <summary>
    ''' The land use of the piece (text).
    ''' </summary>
    Public Const LanduseColumn As String = "Landuse"
    ''' <summary>
    ''' The area of the piece in acres (number).
    ''' </summary>
    Public Const AcresColumn As String = "Acres"
    ''' <summary>
    ''' The date and time the overlay wrote the piece.
    ''' </summary>
    Public Const OverlayDateColumn As String = "OverlayDate"
    ''' <summary>
    ''' The length of the text columns.
    ''' </summary>
    Public Const TextLength As Integer = 50
#End Region

    Private _connection As DbConnection = Nothing
    Private _schema As String = ""

    Public Sub New(ByVal connection As DbConnection, ByVal table As DataTable, ByVal schema As String)
      _connection = connection
      Me.Table = table
      If Not schema Is Nothing Then _schema = schema
    End Sub

#Region "Public Properties"
    Public Property Table As DataTable = Nothing

    ''' <summary>
    ''' True when every column of the Overlay results table is present in Table.
    ''' </summary>
    Public ReadOnly Property SchemaIsValid As Boolean
      Get
        Return MissingColumns.Count = 0
      End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The CREATE TABLE statement for the Overlay results table, as a list of one.
    ''' </summary>
    Public Function GetCreateTable() As List(Of String)
      Dim columns As New List(Of String)
      For Each columnName As String In ColumnNames
        columns.Add(String.Concat(columnName, " ", ColumnType(columnName)))
      Next
      Return New List(Of String) From {String.Concat("CREATE TABLE ", QualifiedTableName, " (", String.Join(", ", columns), ")")}
    End Function

    ''' <summary>
    ''' One ALTER TABLE statement for each column that Table lacks; an empty list when none is
    ''' missing.
    ''' </summary>
    Public Function GetAlterTable() As List(Of String)
      Dim statements As New List(Of String)
      Dim addKeyword As String = "ADD COLUMN "
      ' SQL Server and Oracle take ADD without COLUMN.
      If IsServerDatabase() Then addKeyword = "ADD "
      For Each columnName As String In MissingColumns
        statements.Add(String.Concat("ALTER TABLE ", QualifiedTableName, " ", addKeyword, columnName, " ", ColumnType(columnName)))
      Next
      Return statements
    End Function
#End Region

#Region "Private Methods"
    Private Shared ReadOnly Property ColumnNames As String()
      Get
        Return New String() {PinColumn, SoilTypeColumn, ProductivityIndexColumn, LanduseColumn, AcresColumn, OverlayDateColumn}
      End Get
    End Property

    Private ReadOnly Property QualifiedTableName As String
      Get
        If _schema.Equals("") Then Return TableName
        Return String.Concat(_schema, ".", TableName)
      End Get
    End Property

    Private Function MissingColumns() As List(Of String)
      Dim missing As New List(Of String)
      For Each columnName As String In ColumnNames
        If Table Is Nothing OrElse Not Table.Columns.Contains(columnName) Then missing.Add(columnName)
      Next
      Return missing
    End Function

    ''' <summary>
    ''' Types every database here takes: VARCHAR and FLOAT, and DATETIME (DATE on Oracle).
    ''' </summary>
    Private Function ColumnType(ByVal columnName As String) As String
      Select Case columnName
        Case ProductivityIndexColumn, AcresColumn
          Return "FLOAT"
        Case OverlayDateColumn
          If IsOracle() Then Return "DATE"
          Return "DATETIME"
        Case Else
          Return String.Concat("VARCHAR(", TextLength, ")")
      End Select
    End Function

    Private Function IsOracle() As Boolean
      Return Not _connection Is Nothing AndAlso _connection.GetType.Name.StartsWith("Oracle")
    End Function

    Private Function IsServerDatabase() As Boolean
      Return IsOracle() OrElse TypeOf _connection Is System.Data.SqlClient.SqlConnection
    End Function
#End Region

  End Class

End Namespace
