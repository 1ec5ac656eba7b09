Imports System.Reflection

Namespace Setup

    ''' <summary>
    ''' Plays the user on the modal windows a test opens. A WinForms timer looks at the window on
    ''' top: a message box has its caption and text recorded and is answered; any other window gets
    ''' the next queued step if the step is written for it. A step is taken off the queue before it
    ''' runs, so a dialog it opens is driven by the following steps.
    ''' </summary>
    Friend Class SetupDialogDriver
        Implements IDisposable

        ''' <summary>
        ''' A timer does not tick while its own Tick runs, so each running step gets a timer of its
        ''' own for the dialogs it opens.
        ''' </summary>
        Private ReadOnly _timers As New Stack(Of Timer)
        Private ReadOnly _steps As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
        Private ReadOnly _deadline As DateTime = Now.AddSeconds(90)

        ''' <summary>Every message box shown, as "caption: text".</summary>
        Friend ReadOnly Property Messages As New List(Of String)

        ''' <summary>Failures inside steps, and windows closed when the time ran out.</summary>
        Friend ReadOnly Property Errors As New List(Of String)

        ''' <summary>The answer given to message boxes.</summary>
        Friend Property Answer As DialogResult = DialogResult.Yes

        Friend Sub New()
            StartTimer()
        End Sub

        Private Sub StartTimer()
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, AddressOf TimerTick
            _timers.Push(timer)
            timer.Start()
        End Sub

        Private Sub StopTimer()
            Dim timer As Timer = _timers.Pop
            timer.Stop()
            timer.Dispose()
        End Sub

        ''' <summary>
        ''' Queues a step for the next window of type T that comes on top.
        ''' </summary>
        Friend Function Add(Of T As Form)(stepAction As Action(Of T)) As SetupDialogDriver
            Return Add(Function(f) TypeOf f Is T, Sub(f) stepAction(DirectCast(f, T)))
        End Function

        ''' <summary>
        ''' Queues a step that types a file name in the next open-file dialog and clicks Open.
        ''' </summary>
        Friend Function AddFileChoice(file As String) As SetupDialogDriver
            ' The dialog fills its folder view after it shows; it is left a moment before the choice.
            Dim firstSeen As DateTime = DateTime.MaxValue
            Return Add(Function(f)
                           If f.GetType.Name <> "DialogForm" Then Return False
                           If firstSeen = DateTime.MaxValue Then firstSeen = Now
                           Return Now > firstSeen.AddMilliseconds(500)
                       End Function,
                       Sub(f)
                           ' The file's folder is opened first, so the dialog's remembered folder plays no part.
                           Dim box As ComboBox = f.Controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                           Dim openButton As Button = f.Controls.OfType(Of Button).First(Function(b) b.Text = "Open")
                           box.Text = IO.Path.GetDirectoryName(file)
                           openButton.PerformClick()
                           box.Text = IO.Path.GetFileName(file)
                           openButton.PerformClick()
                       End Sub)
        End Function

        ''' <summary>
        ''' Queues a step that picks an item in the next geodatabase list and clicks its OK button.
        ''' </summary>
        Friend Function AddListChoice(item As String) As SetupDialogDriver
            Return Add(Function(f) f.Name = "GxDialog",
                       Sub(f)
                           DirectCast(f.Controls.Find("ListBoxObjects", True)(0), ListBox).SelectedItem = item
                           DirectCast(f.Controls.Find("ButtonOK", True)(0), Button).PerformClick()
                       End Sub)
        End Function

        ''' <summary>
        ''' The last message shown, or "" when none was.
        ''' </summary>
        Friend ReadOnly Property LastMessage As String
            Get
                If Messages.Count = 0 Then Return ""
                Return Messages(Messages.Count - 1)
            End Get
        End Property

        Private Function Add(isFor As Func(Of Form, Boolean), stepAction As Action(Of Form)) As SetupDialogDriver
            _steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(isFor, stepAction))
            Return Me
        End Function

        Private Sub TimerTick(sender As Object, e As EventArgs)
            Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
            If top Is Nothing Then Exit Sub

            If top.GetType.Name = "MessageBoxForm" Then
                Dim text As Object = top.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(top)
                Messages.Add(String.Concat(top.Text, ": ", text))
                top.DialogResult = Answer
            ElseIf _steps.Count > 0 AndAlso _steps.Peek.Key(top) Then
                Dim stepAction As Action(Of Form) = _steps.Dequeue.Value
                StartTimer()
                Try
                    stepAction(top)
                Catch ex As Exception
                    Errors.Add(ex.ToString)
                    _steps.Clear()
                    If Not top.IsDisposed Then top.DialogResult = DialogResult.Cancel
                Finally
                    StopTimer()
                End Try
            ElseIf Now > _deadline Then
                Errors.Add(String.Concat("Time ran out on ", top.GetType.Name))
                _steps.Clear()
                ' "No" lets a window that asks to save refused changes close.
                Answer = DialogResult.No
                top.DialogResult = DialogResult.Cancel
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            While _timers.Count > 0
                StopTimer()
            End While
        End Sub

    End Class

End Namespace
