' Connects a tool to the application's snapping environment so mouse points can be moved to snap
' locations with on-screen feedback. Initialize looks up the snapping extension. If the extension
' is not found, it floats the snapping toolbar and looks again. On success it keeps the point
' snapper and creates a feedback object. GetSnapLocation and Refresh do nothing until that has
' happened, and Uninitialize shuts down the feedback and clears all three fields, returning the
' object to that inert state.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Controls

Public NotInheritable Class SolvofenSnapping
    Private _snappingEnv As ISnappingEnvironment = Nothing
    Private _pointSnapper As IPointSnapper = Nothing
    Private _snappingFeedback As ISnappingFeedback = Nothing

    Public Sub GetSnapLocation(ByRef curPoint As IPoint)
        ' Leaves the point unchanged when Initialize failed or has not run.
        If _pointSnapper Is Nothing OrElse _snappingFeedback Is Nothing Then Return

        Dim snapResult As ISnappingResult
        snapResult = _pointSnapper.Snap(curPoint)
        ' Feedback is updated with the result even when no snap was found; 0 is passed as the
        ' device context.
        _snappingFeedback.Update(snapResult, 0)

        If Not snapResult Is Nothing Then
            ' Replaces the caller's point through ByRef, so the caller continues with the snapped
            ' location.
            curPoint = snapResult.Location
        End If
    End Sub

    Public Sub GetSnapLocation(ByRef curPoint As IPoint, hDC As Integer)
        If _pointSnapper Is Nothing OrElse _snappingFeedback Is Nothing Then Return

        Dim snapResult As ISnappingResult
        snapResult = _pointSnapper.Snap(curPoint)
        ' Same as the other overload, except the feedback is drawn to the given device context.
        _snappingFeedback.Update(snapResult, hDC)

        If Not snapResult Is Nothing Then
            curPoint = snapResult.Location
        End If
    End Sub

    Public Sub Initialize(ByVal application As IApplication)
        If Not application Is Nothing Then
            _snappingEnv = TryCast(application.FindExtensionByName("ESRI Snapping"), ISnappingEnvironment)
            If _snappingEnv Is Nothing Then
                Dim uid As New UIDClass()
                uid.Value = "esriArcMapUI.SnappingToolBar"

                'add snap toolbar
                Dim commandBar As ICommandBar = CType(application.Document.CommandBars.Find(uid, False, False), ICommandBar)
                ' Floats the toolbar only when it is hidden; the second lookup below is made after
                ' this step.
                If commandBar.IsVisible = False Then commandBar.Dock(esriDockFlags.esriDockFloat, Nothing)

                'try again
                _snappingEnv = TryCast(application.FindExtensionByName("ESRI Snapping"), ISnappingEnvironment)
            End If

            If _snappingEnv Is Nothing Then
                Exit Sub
            End If

            _pointSnapper = _snappingEnv.PointSnapper
            _snappingFeedback = New SnappingFeedback
            _snappingFeedback.Initialize(application, _snappingEnv, True)
        End If
    End Sub

    Public Sub Refresh(ByVal hDC As Integer)
        If _snappingFeedback Is Nothing Then
            Exit Sub
        End If

        ' Updating with Nothing clears the current snap result before the feedback is redrawn to
        ' hDC.
        _snappingFeedback.Update(Nothing, hDC)
        _snappingFeedback.Refresh(hDC)
    End Sub

    Public Sub Uninitialize()
        If _snappingFeedback IsNot Nothing Then
            _snappingFeedback.UnInitialize()
        End If

        _snappingEnv = Nothing
        _pointSnapper = Nothing
        _snappingFeedback = Nothing
    End Sub

End Class
