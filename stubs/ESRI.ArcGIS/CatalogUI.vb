' Stands in for ArcGIS Desktop's ArcObjects (ESRI.ArcGIS.CatalogUI): the catalog application interface and the
' browse dialog. GxDialog lets the user choose a geodatabase file (an open-file dialog; a .sde file opens as a
' remote geodatabase, any other as a local one) and then one of its feature classes (a list form named
' "GxDialog" with the list "ListBoxObjects" and the buttons "ButtonOK" and "ButtonCancel"), among those the
' added filters accept.

Imports System.Collections.Generic
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.CatalogUI

    ''' <summary>An ArcCatalog-like application.</summary>
    Public Interface IGxApplication
    End Interface

    Public Class GxDialog
        Implements IGxObjectFilterCollection

        Private Shared _lastLocation As String = ""
        Private _filters As New List(Of GxFeatureClassFilter)

        Public Property AllowMultiSelect() As Boolean = False
        Public Property ButtonCaption() As String = "Open"
        Public Property RememberLocation() As Boolean = False
        Public Property Title() As String = ""

        ''' <summary>
        ''' Filters that are not GxFeatureClassFilter are dropped and defaultFilter is ignored,
        ''' whereas ArcObjects keeps every added filter and makes the default one the dialog's
        ''' starting choice.
        ''' </summary>
        Public Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean) Implements IGxObjectFilterCollection.AddFilter
            Dim featureClassFilter As GxFeatureClassFilter = TryCast(filter, GxFeatureClassFilter)
            If featureClassFilter IsNot Nothing Then _filters.Add(featureClassFilter)
        End Sub

        ''' <summary>False when the user cancels either step; otherwise the chosen datasets.</summary>
        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As IEnumGxObject) As Boolean
            selection = Nothing
            Dim owner As IWin32Window = Control.FromHandle(New IntPtr(parentWindow))
            Do
                Dim path As String = ChooseFile(owner)
                If path Is Nothing Then Return False

                Dim workspace As IWorkspace = Nothing
                Try
                    If IO.Path.GetExtension(path).Equals(".sde", StringComparison.OrdinalIgnoreCase) Then
                        workspace = New ESRI.ArcGIS.DataSourcesGDB.SdeWorkspaceFactoryClass().OpenFromFile(path, parentWindow)
                    Else
                        workspace = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactoryClass().OpenFromFile(path, parentWindow)
                    End If
                Catch ex As Exception
                    MessageBox.Show(owner, "The geodatabase cannot be opened." & Environment.NewLine & ex.Message, Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Continue Do
                End Try

                Dim items As List(Of GxDataset) = Candidates(workspace, path)
                Dim chosen As List(Of IGxObject) = ChooseItems(owner, items)
                If chosen Is Nothing Then Return False
                selection = New ESRI.ArcGIS.esriSystem.ListEnumerator(chosen)
                Return True
            Loop
        End Function

        Private Function ChooseFile(ByVal owner As IWin32Window) As String
            Using dialog As New OpenFileDialog
                dialog.Title = Title
                dialog.Filter = "Geodatabases (*.mdb;*.gdb;*.sde;*.sqlite;*.db)|*.mdb;*.gdb;*.sde;*.sqlite;*.db|All files (*.*)|*.*"
                dialog.CheckFileExists = True
                If RememberLocation AndAlso _lastLocation <> "" Then dialog.InitialDirectory = _lastLocation
                If dialog.ShowDialog(owner) <> DialogResult.OK Then Return Nothing
                If RememberLocation Then _lastLocation = IO.Path.GetDirectoryName(dialog.FileName)
                Return dialog.FileName
            End Using
        End Function

        ''' <summary>The feature classes and tables of the workspace (also inside feature datasets) that a filter accepts.</summary>
        Private Function Candidates(ByVal workspace As IWorkspace, ByVal path As String) As List(Of GxDataset)
            Dim result As New List(Of GxDataset)
            Dim names As New List(Of IDatasetName)
            Dim enumNames As IEnumDatasetName = workspace.DatasetNames(esriDatasetType.esriDTAny)
            Dim datasetName As IDatasetName = enumNames.Next
            Do Until datasetName Is Nothing
                If datasetName.Type = esriDatasetType.esriDTFeatureDataset Then
                    Dim subsets As IEnumDatasetName = datasetName.SubsetNames
                    Dim subsetName As IDatasetName = subsets.Next
                    Do Until subsetName Is Nothing
                        names.Add(subsetName)
                        subsetName = subsets.Next
                    Loop
                Else
                    names.Add(datasetName)
                End If
                datasetName = enumNames.Next
            Loop
            For Each name As IDatasetName In names
                If _filters.Count > 0 AndAlso Not _filters.Exists(Function(f) f.CanChoose(workspace.Type, name.Type)) Then Continue For
                Dim dataset As IDataset = CType(CType(workspace, IFeatureWorkspace).OpenTable(name.Name), IDataset)
                result.Add(New GxDataset(dataset, name.Type))
            Next
            Return result
        End Function

        Private Function ChooseItems(ByVal owner As IWin32Window, ByVal items As List(Of GxDataset)) As List(Of IGxObject)
            Using form As New Form, list As New ListBox, okButton As New Button, cancelButton As New Button
                form.Name = "GxDialog"
                form.Text = Title
                form.FormBorderStyle = FormBorderStyle.FixedDialog
                form.StartPosition = FormStartPosition.CenterParent
                form.ClientSize = New Size(360, 300)
                form.MinimizeBox = False
                form.MaximizeBox = False
                list.Name = "ListBoxObjects"
                list.SetBounds(10, 10, 340, 240)
                list.SelectionMode = If(AllowMultiSelect, SelectionMode.MultiExtended, SelectionMode.One)
                For Each item As GxDataset In items
                    list.Items.Add(item.Name)
                Next
                okButton.Name = "ButtonOK"
                okButton.Text = ButtonCaption
                okButton.DialogResult = DialogResult.OK
                okButton.SetBounds(194, 262, 75, 26)
                cancelButton.Name = "ButtonCancel"
                cancelButton.Text = "Cancel"
                cancelButton.DialogResult = DialogResult.Cancel
                cancelButton.SetBounds(275, 262, 75, 26)
                form.Controls.AddRange(New Control() {list, okButton, cancelButton})
                form.AcceptButton = okButton
                form.CancelButton = cancelButton
                If form.ShowDialog(owner) <> DialogResult.OK Then Return Nothing
                Dim chosen As New List(Of IGxObject)
                For Each index As Integer In list.SelectedIndices
                    chosen.Add(items(index))
                Next
                Return chosen
            End Using
        End Function
    End Class

End Namespace
