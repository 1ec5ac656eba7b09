' An abstract ArcMap command that shows the about dialog for one product. The constructor derives
' the category, caption, message and tooltip from the product code's name, OnCreate keeps the hook
' as the IApplication, and OnClick opens a modal about form owned by that application's window.
Option Explicit On
Option Strict On

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports EsriDisplay = ESRI.ArcGIS.Display
Imports SOLVOFEN.solvofenSystem

''' <summary>
''' Abstract base class for About Zenlalia's products Commands.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class SolvofenBaseAboutCommand
    Inherits BaseCommand

#Region "Global Variables"
    Private _application As IApplication = Nothing
    Private _solvofenProductCode As SolvofenProductCode
#End Region

    Public Sub New(ByVal productCode As SolvofenProductCode)
        MyBase.New()
        _solvofenProductCode = productCode
        Dim productName As String = solvofenSystem.Net.SolvofenProductInformation.GetProductName(_solvofenProductCode)
        m_category = "Zenlalia's " & productName
        m_caption = "About " & productName & "..."
        m_message = "Launches the about dialog for Zenlalia's " & productName
        m_toolTip = "About " & productName
    End Sub

    Public Overrides Sub OnCreate(hook As Object)
        ' CType throws if the hook is not an IApplication. OnClick depends on this field being set
        ' first.
        _application = CType(hook, IApplication)
    End Sub

    Public Overrides Sub OnClick()

        ' Wrapping the application's window handle makes ArcMap's main window the owner of the
        ' modal dialog.
        Dim parentWindow As New solvofenSystem.Net.SolvofenParentWindow(_application.hWnd)
        Dim aboutForm As New SolvofenAboutForm(_solvofenProductCode)

        Try
            aboutForm.ShowDialog(parentWindow)
        Catch ex As Exception
            'do nothing
        Finally
            ' Runs whether ShowDialog returns or throws, so the form is always closed and
            ' disposed.
            aboutForm.Close()
            aboutForm.Dispose()
            aboutForm = Nothing
        End Try
    End Sub

End Class
