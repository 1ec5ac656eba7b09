' Holds the state and validation helpers of a farms settings form. The form keeps a project, a
' keyed collection of overlay layers, and a grid bound to the project's setup table. The
' constructor creates the log and the empty layer dictionary that AddRequiredOverlayLayers adds
' to. SetupGridBinding shows only the setup rows for the component picked in the combo box.
' ValidateValues then checks that each shown row has a name, type and value, and
' ValidateValuesByDataType checks that each value parses as its declared type.
Imports System.Globalization

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase

Imports SOLVOFEN
Imports SOLVOFEN.solvofenSystem
Imports SOLVOFEN.solvofenSystem.Net
Imports SOLVOFEN.AO.Framework
Imports SOLVOFEN.AO.Framework.Farms

Partial Public Class FarmsSettingsForm
    Inherits System.Windows.Forms.Form

    Private Property FarmsProject As SolvofenProject = Nothing
    Private Property PbaProject As SolvofenProject = Nothing

    Private Property FarmsLayers As Dictionary(Of String, FarmsOverlayLayer) = Nothing
    Private Property RemovedLayerIdentifiers As List(Of String) = New List(Of String)
    Private Property FarmsDataset As DataSet = Nothing
    Private Property OverlayTable As FarmsOverlayTable = Nothing
    Private Property FarmsIdentities As SolvofenFarmsPbaIdentities = Nothing

    Private Property SolvofenLog As SolvofenLogging = Nothing

    Private Property ParcelPinField As String = ""
    Private Property UseFarmsGlyph As Boolean = False

    Private Property IsUpdated As Boolean = False
    Private Property SelectedTabIndex As Integer = 0

    Public Sub New(project As SolvofenProject)
        InitializeComponent()
        Me.SolvofenLog = New SolvofenLogging(SolvofenProductCode.Farms)
        ' Created empty here so later code can add layers to it without a null check; keys are
        ' layer identifiers.
        Me.FarmsLayers = New Dictionary(Of String, FarmsOverlayLayer)
        Me.FarmsProject = project
    End Sub

    ''' <summary>
    ''' Makes sure the collection has at least one layer of each required kind. It searches by
    ''' LayerType, not by key, and adds a new layer keyed "Parcels" or "Soils" only when no layer of
    ''' that type exists.
    ''' </summary>
    Private Sub AddRequiredOverlayLayers()

        Dim parcelLayerFound As Boolean = False
        Dim soilLayerFound As Boolean = False
        Dim overlayLayer As FarmsOverlayLayer = Nothing

        ' Reuses the outer variable and stops at the first parcel layer found, so only whether a
        ' match exists matters, not which one.
        For Each overlayLayer In
                FarmsLayers.Values
            If (overlayLayer.LayerType = FarmsLayerType.ParcelLayer) Then
                parcelLayerFound = True
                Exit For
            End If
        Next

        If Not parcelLayerFound Then

            overlayLayer = New FarmsOverlayLayer()
            overlayLayer.LayerIdentifier = "Parcels"

            FarmsLayers.Add(overlayLayer.LayerIdentifier, overlayLayer)

        End If

        For Each overlayLayer In
                FarmsLayers.Values
            If (overlayLayer.LayerType = FarmsLayerType.SoilsLayer) Then
                soilLayerFound = True
                Exit For
            End If
        Next

        If Not soilLayerFound Then

            overlayLayer = New FarmsOverlayLayer()
            overlayLayer.LayerIdentifier = "Soils"

            FarmsLayers.Add(overlayLayer.LayerIdentifier, overlayLayer)

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the project is present, is a Farms project, has a setup table, and
    ''' its stored UseFarmsParcelGlyph value equals "Y" in any case. For example, "y" gives True,
    ''' while "Yes" or a missing project gives False.
    ''' </summary>
    Private Function GetUseFarmsParcelGlyph(ByVal project As SolvofenProject) As Boolean

        Dim useFarmsGlyph = False

        If Not project Is Nothing AndAlso
            (project.ProjectType = SolvofenProductCode.Farms) AndAlso
            Not project.SetupTable Is Nothing Then

            Dim storedUseFarmsParcelGlyph = project.SetupTable.SelectVariableValue("FARMS", "Any", "Overlay", "UseFarmsParcelGlyph")

            If storedUseFarmsParcelGlyph.Equals("Y", StringComparison.CurrentCultureIgnoreCase) Then
                useFarmsGlyph = True
            End If

        End If

        Return useFarmsGlyph

    End Function

    ''' <summary>
    ''' Does nothing when the combo box has no selection, because SelectedIndex is -1 in that case.
    ''' Binding errors are logged rather than rethrown, so the grid can be left unbound.
    ''' </summary>
    Private Sub SetupGridBinding()

        If Me.ComboBoxComponent.SelectedIndex >= 0 Then

            Dim componentTarget = Convert.ToString(Me.ComboBoxComponent.SelectedItem)

            Try

                If Not Me.DataGridViewSetup.AutoGenerateColumns Then Me.DataGridViewSetup.AutoGenerateColumns = True
                ' The filter keeps only the setup rows whose ComponentTarget equals the selected
                ' item's text, so the grid and the BindingSource count cover just that component.
                Me.BindingSourceSetup.Filter = "ComponentTarget = '" & componentTarget & "'"

                Me.BindingSourceSetup.DataSource = Me.FarmsProject.SetupTable.Table

                ' Runs after binding so that it also sizes the columns that AutoGenerateColumns
                ' has just created.
                For Each column As DataGridViewColumn In Me.DataGridViewSetup.Columns
                    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                Next

            Catch ex As Exception
                SolvofenLog.LogError(ex, Nothing, True)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Walks the filtered rows by index, so grid row i is read for each of the BindingSource's
    ''' Count entries. Convert.ToString turns Nothing into "", so a missing cell fails the check.
    ''' The first empty cell shows a message and returns False, because success is still False. With
    ''' no rows, the loop is skipped and the result is True.
    ''' </summary>
    Private Function ValidateValues() As Boolean

        Dim success = False

        Dim currentRow As DataGridViewRow = Nothing

        For rowIndex = 0 To Me.BindingSourceSetup.Count - 1

            currentRow = Me.DataGridViewSetup.Rows.Item(rowIndex)

            If Convert.ToString(currentRow.Cells("VBVariableName").Value) = "" Then
                MessageBox.Show("The column, VBVariableName, requires a value to save.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            ElseIf Convert.ToString(currentRow.Cells("VBVariableType").Value) = "" Then
                MessageBox.Show("The column, VBVariableType, requires a value to save.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            ElseIf Convert.ToString(currentRow.Cells("VBVariableValue").Value) = "" Then
                MessageBox.Show("The column, VBVariableValue, requires a value to save.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

        Next

        success = True

        Return success

    End Function

    ''' <summary>
    ''' Parses each grid row's value as its declared type and keeps only whether parsing throws; the
    ''' parsed results are discarded. Type names match in any case, so "int16" works like "INT16".
    ''' INTEGER and UINTEGER use the 32-bit parsers, and unknown types pass unchecked. For example,
    ''' type INT16 with value 40000 overflows and gives False. Apart from DATETIME, parsing uses the
    ''' current culture.
    ''' </summary>
    Private Function ValidateValuesByDataType() As Boolean

        Dim value As String = ""
        Dim dataType As String = ""

        Try

            For Each currentRow As DataGridViewRow In Me.DataGridViewSetup.Rows

                dataType = Convert.ToString(currentRow.Cells("VBVariableType").Value)
                value = Convert.ToString(currentRow.Cells("VBVariableValue").Value)

                Select Case dataType.ToUpper()
                    Case "BOOLEAN"
                        Boolean.Parse(value)
                    Case "BYTE"
                        Byte.Parse(value)
                    Case "CHAR"
                        Char.Parse(value)
                    Case "DATETIME"
                        ' A fixed en-US culture makes the slash separator and the digits the same
                        ' on every machine.
                        Dim culture = New CultureInfo("en-US", True)
                        ' The hour must be two digits on the 24-hour clock (00 to 23) with no
                        ' AM/PM designator, so an hour of 24 or more fails. Month and day may be
                        ' one or two digits, and the year must be four.
                        Dim format = New String() {"%M/%d/yyyy HH:mm:ss"}
                        DateTime.ParseExact(value, format, culture, DateTimeStyles.None)
                    Case "DECIMAL"
                        Decimal.Parse(value)
                    Case "DOUBLE"
                        Double.Parse(value)
                    Case "INT16"
                        Int16.Parse(value)
                    Case "INT32"
                        Int32.Parse(value)
                    Case "INT64"
                        Int64.Parse(value)
                    Case "INTEGER"
                        Int32.Parse(value)
                    Case "LONG"
                        Long.Parse(value)
                    Case "SINGLE"
                        Single.Parse(value)
                    Case "SHORT"
                        Short.Parse(value)
                    Case "UINT16"
                        [UInt16].Parse(value)
                    Case "UINT32"
                        [UInt32].Parse(value)
                    Case "UINT64"
                        UInt64.Parse(value)
                    Case "UINTEGER"
                        [UInt32].Parse(value)
                End Select
            Next
        Catch ex As Exception

            If value.Length > 50 Then
                value = value.Substring(0, 50) & "..."
            End If
            ' Only the first failing row is logged; the rows after it are not checked.
            SolvofenLog.LogError(ex, Nothing, True)
            Return False
        End Try

        Return True

    End Function

End Class
