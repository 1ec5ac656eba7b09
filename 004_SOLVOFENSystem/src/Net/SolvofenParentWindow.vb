Namespace Net

    ''' <summary>
    ''' Wraps a window handle of a host program, so dialogs can be shown over it.
    ''' </summary>
    Public Class SolvofenParentWindow
        Implements IWin32Window

        Private _handle As IntPtr

        Public Sub New(hWnd As Integer)
            _handle = New IntPtr(hWnd)
        End Sub

        Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
            Get
                Return _handle
            End Get
        End Property

    End Class

End Namespace
