' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.SystemUI (commands and undoable
' operations). No ArcGIS is to be had here.

Namespace ESRI.ArcGIS.SystemUI

    ''' <summary>A command the application can run.</summary>
    Public Interface ICommand
        ReadOnly Property Enabled As Boolean
        Sub OnCreate(hook As Object)
        Sub OnClick()
    End Interface

    ''' <summary>An operation that can be undone and redone.</summary>
    Public Interface IOperation
        ReadOnly Property CanRedo As Boolean
        ReadOnly Property CanUndo As Boolean
        Sub [Do]()
        ReadOnly Property MenuString As String
        Sub Redo()
        Sub Undo()
    End Interface

End Namespace
