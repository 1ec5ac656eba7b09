' Declares the designer-managed controls of a Windows Forms settings dialog with tabs for county
' setup and identity mapping, and grids for field mapping, connections and identities. It also
' binds a native HTML Help entry point and releases the designer's component container when the
' form is disposed.
Imports System.Runtime.InteropServices
Imports System.Security
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports SOLVOFEN.AO.Framework.Farms
Imports SOLVOFEN.AO.Framework
Imports System.Runtime.InteropServices.ComTypes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FarmsSettingsForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods in the other part of this partial class attach through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents LabelParcelLayerPinField As System.Windows.Forms.Label
    Friend WithEvents ComboBoxParcelLayerPinField As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxFieldMapping As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridViewFieldMapping As System.Windows.Forms.DataGridView
    Friend WithEvents TabPageCountySetup As System.Windows.Forms.TabPage
    Friend WithEvents LabelState As System.Windows.Forms.Label
    Friend WithEvents ComboBoxState As System.Windows.Forms.ComboBox
    Friend WithEvents LabelCountyName As System.Windows.Forms.Label
    Friend WithEvents TextBoxCountyName As System.Windows.Forms.TextBox
    Friend WithEvents LabelCountySetupInfo As System.Windows.Forms.Label
    Friend WithEvents EsriLicenseControl As ESRI.ArcGIS.Controls.AxLicenseControl
    Friend WithEvents DataGridViewPbaConnection As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnProjectName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnConnectionInfo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnConnectionStatus As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents TabPagePbaIdentities As TabPage
    Friend WithEvents SplitContainerFarmPbaIdentities As SplitContainer
    Friend WithEvents DataGridViewPbaIdentities As DataGridView
    Friend WithEvents LabelFarmsPbaIdentities As Label
    Friend WithEvents ColumnLayerIdentifierType As DataGridViewTextBoxColumn
    Friend WithEvents ColumnLayerFields As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Combo box columns make each cell a pick from a list rather than free text, unlike the text
    ''' box columns beside them.
    ''' </summary>
    Friend WithEvents ColumnOverlayResultsColumns As DataGridViewComboBoxColumn
    Friend WithEvents ColumnFarmsIdentifier As DataGridViewTextBoxColumn
    Friend WithEvents ColumnPbaColumns As DataGridViewComboBoxColumn
    Friend WithEvents ButtonUseFarmsGlyph As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Ansi plus the HtmlHelpA alias marshal pszFile as an ANSI string, and the window handle and
    ''' data arguments are passed as 32-bit Integers.
    ''' </summary>
    Private Declare Ansi Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form release its handle and child controls even if
        ' disposing the container throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left alone, and components stays Nothing if no component needed it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
