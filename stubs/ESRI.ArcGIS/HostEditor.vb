' Stands in for ArcGIS Desktop itself, the host program: ArcMap's editor extension ("ESRI Object
' Editor") editing a geodatabase workspace, raising the editor's events. No ArcGIS is to be had here.

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Editor

    ''' <summary>
    ''' The editor. StartEditing edits a workspace in the application's focus map; while editing,
    ''' a selection change of that map raises OnSelectionChanged. The edit selection is the selected
    ''' features of the map's layers whose class lies in the edit workspace.
    ''' </summary>
    Public Class EditorClass
        Inherits ESRI.ArcGIS.Framework.HostExtension
        Implements IEditor3, IEditEvents_Event, IEditEvents2_Event, IEditEvents5_Event

        Private _editState As esriEditState = esriEditState.esriStateNotEditing
        Private _editWorkspace As IWorkspace = Nothing
        Private _map As IMap = Nothing
        Private _currentTemplate As IEditTemplate = Nothing

        Public Event OnStartEditing As IEditEvents_OnStartEditingEventHandler Implements IEditEvents_Event.OnStartEditing
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler Implements IEditEvents_Event.OnStopEditing
        Public Event OnSelectionChanged As IEditEvents_OnSelectionChangedEventHandler Implements IEditEvents_Event.OnSelectionChanged
        Public Event OnSaveEdits As IEditEvents2_OnSaveEditsEventHandler Implements IEditEvents2_Event.OnSaveEdits
        Public Event OnCurrentTemplateChanged As IEditEvents5_OnCurrentTemplateChangedEventHandler Implements IEditEvents5_Event.OnCurrentTemplateChanged

        Public Sub New()
            MyBase.New("ESRI Object Editor")
        End Sub

#Region "Edit session"

        Public Sub StartEditing(workspace As IWorkspace)
            _map = DirectCast(Application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            _editWorkspace = workspace
            DirectCast(workspace, IWorkspaceEdit).StartEditing(True)
            ' The stub knows only two edit states: it never reports esriStateEditingUnfocused,
            ' which ArcMap's editor reports while the focus map is a data frame other than the one
            ' being edited.
            _editState = esriEditState.esriStateEditing
            AddHandler DirectCast(_map, IActiveViewEvents_Event).SelectionChanged, AddressOf MapSelectionChanged
            RaiseEvent OnStartEditing()
        End Sub

        Public Sub StopEditing(saveChanges As Boolean)
            DirectCast(_editWorkspace, IWorkspaceEdit).StopEditing(saveChanges)
            RemoveHandler DirectCast(_map, IActiveViewEvents_Event).SelectionChanged, AddressOf MapSelectionChanged
            _editState = esriEditState.esriStateNotEditing
            _editWorkspace = Nothing
            RaiseEvent OnStopEditing(saveChanges)
        End Sub

        ''' <summary>Saves the edits and goes on editing.</summary>
        Public Sub SaveEdits()
            Dim workspaceEdit As IWorkspaceEdit = DirectCast(_editWorkspace, IWorkspaceEdit)
            workspaceEdit.StopEditing(True)
            workspaceEdit.StartEditing(True)
            RaiseEvent OnSaveEdits()
        End Sub

        Private Sub MapSelectionChanged()
            RaiseEvent OnSelectionChanged()
        End Sub

        Public ReadOnly Property EditState As esriEditState Implements IEditor3.EditState
            Get
                Return _editState
            End Get
        End Property

        Public ReadOnly Property EditWorkspace As IWorkspace Implements IEditor3.EditWorkspace
            Get
                Return _editWorkspace
            End Get
        End Property

        Public ReadOnly Property Map As IMap Implements IEditor3.Map
            Get
                Return _map
            End Get
        End Property

        Public ReadOnly Property EditSelection As IEnumFeature Implements IEditor3.EditSelection
            Get
                Return NewEditSelection()
            End Get
        End Property

        Public ReadOnly Property SelectionCount As Integer Implements IEditor3.SelectionCount
            Get
                Return NewEditSelection().Count
            End Get
        End Property

        Private Function NewEditSelection() As ESRI.ArcGIS.esriSystem.ListEnumerator
            Dim layers As New List(Of ILayer)
            If _editState = esriEditState.esriStateEditing Then
                Dim enumLayer As IEnumLayer = _map.Layers(Nothing, True)
                Dim layer As ILayer = enumLayer.Next
                While layer IsNot Nothing
                    layers.Add(layer)
                    layer = enumLayer.Next
                End While
            End If
            Return MapClass.SelectedFeatures(layers, _editWorkspace)
        End Function

#End Region

#Region "Operations and templates"

        Public Sub StartOperation() Implements IEditor3.StartOperation
            DirectCast(_editWorkspace, IWorkspaceEdit).StartEditOperation()
        End Sub

        ''' <summary>
        ''' The menu text is ignored here; in ArcMap it names the operation on the Undo and Redo
        ''' commands.
        ''' </summary>
        Public Sub StopOperation(menuText As String) Implements IEditor3.StopOperation
            DirectCast(_editWorkspace, IWorkspaceEdit).StopEditOperation()
        End Sub

        Public Sub AbortOperation() Implements IEditor3.AbortOperation
            DirectCast(_editWorkspace, IWorkspaceEdit).AbortEditOperation()
        End Sub

        ''' <summary>Setting another template raises OnCurrentTemplateChanged.</summary>
        Public Property CurrentTemplate As IEditTemplate Implements IEditor3.CurrentTemplate
            Get
                Return _currentTemplate
            End Get
            Set(value As IEditTemplate)
                _currentTemplate = value
                RaiseEvent OnCurrentTemplateChanged(value)
            End Set
        End Property

#End Region

    End Class

End Namespace
