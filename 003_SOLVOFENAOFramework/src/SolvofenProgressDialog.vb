' Wraps a progress dialog built by the platform's ProgressDialogFactory together with a cancel
' tracker. ShowDialog must be called first, because it creates the tracker, the step progressor
' and the dialog. Before that, StepMessage, ProgressDescription and Cancel do nothing and
' ContinueProcessing returns False. HideDialog closes the dialog, releases the COM objects and
' clears the fields, so the instance returns to its pre-ShowDialog state and can be shown again.
' Callers poll ContinueProcessing in their work loop to learn whether the user cancelled.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display

Public Class SolvofenProgressDialog
    ''' <summary>
    ''' Shared between the dialog and callers: the dialog marks it when the user cancels, and
    ''' ContinueProcessing reads it.
    ''' </summary>
    Private _cancelTracker As ITrackCancel = Nothing
    Private _progressDialogFact As IProgressDialogFactory = Nothing
    Private _stepProgressor As IStepProgressor = Nothing
    Private _progressDialog As IProgressDialog2 = Nothing
    ''' <summary>
    ''' Reflects only whether ShowDialog was called without a later HideDialog; the dialog itself is
    ''' not queried.
    ''' </summary>
    Private _isVisible As Boolean = False

    Public Sub Cancel()
        If _cancelTracker IsNot Nothing Then
            _cancelTracker.Cancel()
        End If
    End Sub

    Public ReadOnly Property ContinueProcessing() As Boolean
        Get
            ' Before ShowDialog or after HideDialog this reports False, so a polling loop sees the
            ' same signal as a cancel.
            If _cancelTracker Is Nothing Then Return False
            Return _cancelTracker.Continue
        End Get
    End Property

    Public ReadOnly Property IsVisible() As Boolean
        Get
            Return _isVisible
        End Get
    End Property

    Public WriteOnly Property StepMessage() As String
        Set(ByVal value As String)
            If _stepProgressor Is Nothing Then Return
            _stepProgressor.Message = value
        End Set
    End Property

    Public WriteOnly Property ProgressDescription() As String
        Set(ByVal value As String)
            If _progressDialog Is Nothing Then Return
            _progressDialog.Description = value
        End Set
    End Property

    ''' <summary>
    ''' Sets up and displays the dialog
    ''' </summary>
    Public Sub ShowDialog(ByVal dialogTitle As String, _
                          ByVal hWnd As Integer, _
                          ByVal maxRange As Integer, _
                          ByVal stepMessage As String, _
                          ByVal stepPosition As Integer, _
                          ByVal dialogAnimation As esriProgressAnimationTypes, _
                          Optional ByVal cancelEnabled As Boolean = True)
        _isVisible = True
        _cancelTracker = New CancelTracker
        With _cancelTracker
            ' Cancelling by click or key press follows cancelEnabled, matching the dialog's Cancel
            ' button set below.
            .CancelOnClick = cancelEnabled
            .CancelOnKeyPress = cancelEnabled
        End With

        _progressDialogFact = New ProgressDialogFactory
        ' The factory ties the tracker to the progressor, so a cancel in the dialog shows up in
        ' ContinueProcessing; hWnd is the parent window.
        _stepProgressor = _progressDialogFact.Create(_cancelTracker, hWnd)

        With _stepProgressor
            ' The range starts at 1 with a step of 1, so maxRange is the number of steps; e.g.
            ' maxRange 10 and stepPosition 1 starts the bar at its first step.
            .MinRange = 1
            .MaxRange = maxRange
            .Message = stepMessage
            .Position = stepPosition
            .StepValue = 1
        End With
        ' The progressor object also exposes the dialog interface, which gives access to title,
        ' animation and showing.
        _progressDialog = CType(_stepProgressor, IProgressDialog2)

        With _progressDialog
            .Animation = dialogAnimation
            .CancelEnabled = cancelEnabled
            .Title = dialogTitle
            .ShowDialog()
        End With
    End Sub
    Public Sub HideDialog()
        _isVisible = False
        If _progressDialog IsNot Nothing Then
            _progressDialog.HideDialog()
        End If
        If _progressDialog IsNot Nothing Then
            ' ReleaseComObject lets go of the COM objects immediately rather than waiting for
            ' garbage collection.
            Marshal.ReleaseComObject(_progressDialog)
        End If
        If _stepProgressor IsNot Nothing Then
            Marshal.ReleaseComObject(_stepProgressor)
        End If
        If _progressDialogFact IsNot Nothing Then
            Marshal.ReleaseComObject(_progressDialogFact)
        End If
        If _cancelTracker IsNot Nothing Then
            Marshal.ReleaseComObject(_cancelTracker)
        End If

        ' With the fields cleared, the setters and Cancel do nothing again and ContinueProcessing
        ' returns False.
        _progressDialog = Nothing
        _stepProgressor = Nothing
        _progressDialogFact = Nothing
        _cancelTracker = Nothing
    End Sub
End Class
