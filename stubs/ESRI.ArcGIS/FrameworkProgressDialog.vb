' Stands in for ArcGIS Desktop's ArcObjects library ESRI.ArcGIS.Framework: the progress dialog
' factory and its dialog, a small window showing title, description, step message and progress.
' No ArcGIS is to be had here.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    ''' <summary>Creates progress dialogs that report cancel requests to their tracker.</summary>
    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory

        ''' <summary>
        ''' hWnd is ignored, so the window gets no owner, whereas ArcObjects ties the dialog to the
        ''' given parent window.
        ''' </summary>
        Public Function Create(trackCancel As ITrackCancel, hWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Return New ProgressDialog(trackCancel)
        End Function
    End Class

    ''' <summary>
    ''' A modeless progress window. Its values are kept and shown; the Cancel button (when
    ''' CancelEnabled) cancels the tracker.
    ''' </summary>
    Public Class ProgressDialog
        Implements IStepProgressor, IProgressDialog2

        Private ReadOnly _trackCancel As ITrackCancel = Nothing
        Private ReadOnly _window As New Form
        Private ReadOnly _descriptionLabel As New Label
        Private ReadOnly _messageLabel As New Label
        Private ReadOnly _progressBar As New ProgressBar
        Private ReadOnly _cancelButton As New Button
        Private _minRange As Integer = 0
        Private _maxRange As Integer = 100
        Private _position As Integer = 0

        Friend Sub New(trackCancel As ITrackCancel)
            _trackCancel = trackCancel
            _window.FormBorderStyle = FormBorderStyle.FixedDialog
            _window.ShowInTaskbar = False
            _window.ClientSize = New Size(360, 130)
            _descriptionLabel.SetBounds(10, 10, 340, 20)
            _messageLabel.SetBounds(10, 35, 340, 20)
            _progressBar.SetBounds(10, 60, 340, 20)
            _cancelButton.SetBounds(275, 95, 75, 25)
            _cancelButton.Text = "Cancel"
            AddHandler _cancelButton.Click, Sub() If _trackCancel IsNot Nothing Then _trackCancel.Cancel()
            _window.Controls.AddRange(New Control() {_descriptionLabel, _messageLabel, _progressBar, _cancelButton})
        End Sub

#Region "IStepProgressor"

        Public Property MinRange As Integer Implements IStepProgressor.MinRange
            Get
                Return _minRange
            End Get
            Set(value As Integer)
                _minRange = value
                ShowProgress()
            End Set
        End Property

        Public Property MaxRange As Integer Implements IStepProgressor.MaxRange
            Get
                Return _maxRange
            End Get
            Set(value As Integer)
                _maxRange = value
                ShowProgress()
            End Set
        End Property

        Public Property Message As String Implements IStepProgressor.Message
            Get
                Return _messageLabel.Text
            End Get
            Set(value As String)
                _messageLabel.Text = value
            End Set
        End Property

        Public Property Position As Integer Implements IStepProgressor.Position
            Get
                Return _position
            End Get
            Set(value As Integer)
                _position = value
                ShowProgress()
            End Set
        End Property

        Public Property StepValue As Integer = 1 Implements IStepProgressor.StepValue

#End Region

#Region "IProgressDialog2"

        ''' <summary>
        ''' The animation is only stored and nothing animates, while the ArcObjects dialog plays the
        ''' chosen globe, spiral or download animation.
        ''' </summary>
        Public Property Animation As esriProgressAnimationTypes Implements IProgressDialog2.Animation

        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
            Get
                Return _cancelButton.Enabled
            End Get
            Set(value As Boolean)
                _cancelButton.Enabled = value
            End Set
        End Property

        Public Property Title As String Implements IProgressDialog2.Title
            Get
                Return _window.Text
            End Get
            Set(value As String)
                _window.Text = value
            End Set
        End Property

        Public Property Description As String Implements IProgressDialog2.Description
            Get
                Return _descriptionLabel.Text
            End Get
            Set(value As String)
                _descriptionLabel.Text = value
            End Set
        End Property

        Public Sub ShowDialog() Implements IProgressDialog2.ShowDialog
            _window.Show()
        End Sub

        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
            _window.Hide()
        End Sub

#End Region

        ''' <summary>The progress bar shows Position within MinRange..MaxRange.</summary>
        Private Sub ShowProgress()
            _progressBar.Minimum = Math.Min(_minRange, _maxRange)
            _progressBar.Maximum = Math.Max(_minRange, _maxRange)
            _progressBar.Value = Math.Max(_progressBar.Minimum, Math.Min(_progressBar.Maximum, _position))
        End Sub

    End Class

End Namespace
