' Stands in for Crystal Reports (CrystalDecisions.CrystalReports.Engine), the report engine, which cannot be had here.
' A report is defined by the data it is given: a data set whose tables are joined by a relation is grouped by the
' parent rows (group header and footer sections around the child rows of each group); other tables are plain detail rows.

Imports System.ComponentModel
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>
    ''' A report: its data, its definition (sections with their format flags) and its parameter values.
    ''' </summary>
    Public Class ReportDocument
        Inherits Component

        Private _dataSource As DataSet = Nothing
        Private ReadOnly _reportDefinition As New ReportDefinition
        Private ReadOnly _parameterFields As New ParameterFields

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return _reportDefinition
            End Get
        End Property

        Public ReadOnly Property ParameterFields As ParameterFields
            Get
                Return _parameterFields
            End Get
        End Property

        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return _dataSource IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Gives the report its data and lays out its sections from it.
        ''' </summary>
        Public Sub SetDataSource(dataSet As DataSet)
            _dataSource = dataSet
            With _reportDefinition.Sections
                .Clear()
                .Add(New Section("PageHeaderSection1"))
                If dataSet.Relations.Count > 0 Then .Add(New Section("GroupHeaderSection1"))
                .Add(New Section("DetailSection1"))
                If dataSet.Relations.Count > 0 Then .Add(New Section("GroupFooterSection1"))
            End With
        End Sub

        ''' <summary>
        ''' Sets a parameter to one discrete value, adding the parameter when the report has none of that name.
        ''' </summary>
        Public Sub SetParameterValue(name As String, value As Object)
            Dim field As ParameterField = Nothing
            For Each existing As ParameterField In _parameterFields
                If existing.Name = name Then field = existing
            Next
            If field Is Nothing Then
                field = New ParameterField With {.Name = name}
                _parameterFields.Add(field)
            End If
            field.CurrentValues.Clear()
            field.CurrentValues.Add(New ParameterDiscreteValue With {.Value = value})
        End Sub

        ''' <summary>
        ''' Unloads the report: its data and sections are released.
        ''' </summary>
        Public Sub Close()
            _dataSource = Nothing
            _reportDefinition.Sections.Clear()
        End Sub

        ''' <summary>
        ''' Formats the report into pages of text lines: the parameters head each page, then the groups
        ''' (header, detail rows, footer) or the plain rows. A group footer whose format asks for a new page
        ''' after it ends the page.
        ''' </summary>
        Friend Function FormatPages(parameterFields As ParameterFields) As List(Of List(Of String))
            Dim pages As New List(Of List(Of String))
            If _dataSource Is Nothing Then Return pages

            Dim page As List(Of String) = Nothing
            Dim startPage = Sub()
                                page = New List(Of String)
                                pages.Add(page)
                                For Each field As ParameterField In parameterFields
                                    Dim values As New List(Of String)
                                    For Each value As ParameterDiscreteValue In field.CurrentValues
                                        values.Add(Convert.ToString(value.Value))
                                    Next
                                    page.Add(String.Concat(field.Name, ": ", String.Join(", ", values)))
                                Next
                                page.Add("")
                            End Sub
            startPage()

            If _dataSource.Relations.Count > 0 Then
                Dim relation As DataRelation = _dataSource.Relations(0)
                Dim footer As Section = _reportDefinition.Sections("GroupFooterSection1")
                Dim parentRows As DataRowCollection = relation.ParentTable.Rows
                For i As Integer = 0 To parentRows.Count - 1
                    Dim parentRow As DataRow = parentRows(i)
                    ' Group header: the values the group is keyed on.
                    For Each column As DataColumn In relation.ParentColumns
                        page.Add(String.Concat(column.Caption, ": ", Convert.ToString(parentRow(column))))
                    Next
                    AddRows(page, relation.ChildTable, parentRow.GetChildRows(relation))
                    ' Group footer: the group's other values.
                    For Each column As DataColumn In relation.ParentTable.Columns
                        If Array.IndexOf(relation.ParentColumns, column) < 0 Then page.Add(String.Concat("    ", column.Caption, ": ", Convert.ToString(parentRow(column))))
                    Next
                    page.Add("")
                    If footer.SectionFormat.EnableNewPageAfter AndAlso i < parentRows.Count - 1 Then startPage()
                Next
            Else
                For Each table As DataTable In _dataSource.Tables
                    AddRows(page, table, table.Select())
                Next
            End If
            Return pages
        End Function

        ''' <summary>
        ''' Adds a heading line of column captions and one line per row, in columns as wide as their widest text.
        ''' </summary>
        Private Shared Sub AddRows(page As List(Of String), table As DataTable, rows As DataRow())
            Dim widths(table.Columns.Count - 1) As Integer
            For c As Integer = 0 To table.Columns.Count - 1
                widths(c) = table.Columns(c).Caption.Length
                For Each row As DataRow In rows
                    widths(c) = Math.Max(widths(c), Convert.ToString(row(c)).Length)
                Next
            Next
            Dim cells(table.Columns.Count - 1) As String
            For c As Integer = 0 To table.Columns.Count - 1
                cells(c) = table.Columns(c).Caption.PadRight(widths(c))
            Next
            page.Add(String.Concat("    ", String.Join("  ", cells)))
            For Each row As DataRow In rows
                For c As Integer = 0 To table.Columns.Count - 1
                    cells(c) = Convert.ToString(row(c)).PadRight(widths(c))
                Next
                page.Add(String.Concat("    ", String.Join("  ", cells)))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' The report's layout: its sections.
    ''' </summary>
    Public Class ReportDefinition

        Private ReadOnly _sections As New Sections

        Public ReadOnly Property Sections As Sections
            Get
                Return _sections
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The report's sections, found by name (Nothing for a name the report does not have).
    ''' </summary>
    Public Class Sections
        Inherits System.Collections.ObjectModel.Collection(Of Section)

        Default Public Overloads ReadOnly Property Item(name As String) As Section
            Get
                For Each section As Section In Me
                    If section.Name = name Then Return section
                Next
                Return Nothing
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One section of the report with its format.
    ''' </summary>
    Public Class Section

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property SectionFormat As New SectionFormat

    End Class

    ''' <summary>
    ''' How a section is formatted.
    ''' </summary>
    Public Class SectionFormat

        Public Property EnableNewPageAfter As Boolean = False

    End Class

End Namespace
