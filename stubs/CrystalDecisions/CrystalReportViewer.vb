' Stands in for Crystal Reports (CrystalDecisions.Windows.Forms), the report viewer control, which cannot be had here.
' It shows the report's formatted pages as text, one page after another.

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.Windows.Forms

    ''' <summary>
    ''' Shows a ReportDocument's rows with the viewer's parameter values.
    ''' </summary>
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _textBox As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9.0!)}
        Private _reportSource As Object = Nothing
        Private _parameterFieldInfo As ParameterFields = Nothing

        Public Sub New()
            Controls.Add(_textBox)
        End Sub

        Public Property ActiveViewIndex As Integer = -1
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""

        ''' <summary>
        ''' The report shown. Setting it (again) formats and shows the report.
        ''' </summary>
        Public Property ReportSource As Object
            Get
                Return _reportSource
            End Get
            Set(value As Object)
                _reportSource = value
                ShowReport()
            End Set
        End Property

        ''' <summary>
        ''' The parameter values shown at the top of each page; Nothing shows the report's own.
        ''' </summary>
        Public Property ParameterFieldInfo As ParameterFields
            Get
                Return _parameterFieldInfo
            End Get
            Set(value As ParameterFields)
                _parameterFieldInfo = value
                ShowReport()
            End Set
        End Property

        Private Sub ShowReport()
            Dim report As ReportDocument = TryCast(_reportSource, ReportDocument)
            If report Is Nothing Then
                _textBox.Text = ""
                Return
            End If
            Dim lines As New List(Of String)
            Dim pages As List(Of List(Of String)) = report.FormatPages(If(_parameterFieldInfo, report.ParameterFields))
            For p As Integer = 0 To pages.Count - 1
                lines.Add(String.Concat("--- Page ", p + 1, " of ", pages.Count, " ---"))
                lines.AddRange(pages(p))
            Next
            _textBox.Lines = lines.ToArray
        End Sub

    End Class

End Namespace
