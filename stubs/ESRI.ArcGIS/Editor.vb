' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.Editor (ArcMap's editor extension
' and its events). No ArcGIS is to be had here.

Namespace ESRI.ArcGIS.Editor

#Region "Enums"

    ''' <summary>The editor's state.</summary>
    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
        esriStateEditingUnfocused = 2
    End Enum

#End Region

#Region "Interfaces"

    ''' <summary>The editor.</summary>
    Public Interface IEditor3
        ReadOnly Property EditState As esriEditState
        ReadOnly Property EditWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        ReadOnly Property Map As ESRI.ArcGIS.Carto.IMap
        ReadOnly Property SelectionCount As Integer
        ReadOnly Property EditSelection As ESRI.ArcGIS.Geodatabase.IEnumFeature
        Sub StartOperation()
        Sub StopOperation(menuText As String)
        Sub AbortOperation()
        Property CurrentTemplate As ESRI.ArcGIS.Carto.IEditTemplate
    End Interface

#End Region

#Region "Events"

    Public Delegate Sub IEditEvents_OnStartEditingEventHandler()
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(save As Boolean)
    Public Delegate Sub IEditEvents_OnSelectionChangedEventHandler()
    Public Delegate Sub IEditEvents2_OnSaveEditsEventHandler()
    Public Delegate Sub IEditEvents5_OnCurrentTemplateChangedEventHandler(editTemplate As ESRI.ArcGIS.Carto.IEditTemplate)

    ''' <summary>Editor events.</summary>
    Public Interface IEditEvents_Event
        ''' <summary>
        ''' Only three editor events are declared in this stub, whereas the ArcObjects
        ''' IEditEvents_Event also raises others, such as OnCreateFeature, OnChangeFeature and
        ''' OnDeleteFeature.
        ''' </summary>
        Event OnStartEditing As IEditEvents_OnStartEditingEventHandler
        Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
        Event OnSelectionChanged As IEditEvents_OnSelectionChangedEventHandler
    End Interface

    ''' <summary>More editor events.</summary>
    Public Interface IEditEvents2_Event
        Event OnSaveEdits As IEditEvents2_OnSaveEditsEventHandler
    End Interface

    ''' <summary>Editor template events.</summary>
    Public Interface IEditEvents5_Event
        Event OnCurrentTemplateChanged As IEditEvents5_OnCurrentTemplateChangedEventHandler
    End Interface

#End Region

End Namespace
