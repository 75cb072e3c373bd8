Public Class Window

    Implements System.Windows.Forms.IWin32Window

    Public Property Handle As IntPtr Implements System.Windows.Forms.IWin32Window.Handle

    Sub New()
        'Not used but required for public form instance declaration
    End Sub

    ''' <summary>
    ''' Wraps a raw integer window handle so it can be passed wherever an IWin32Window owner is
    ''' expected.
    ''' </summary>
    Sub New(ByVal _intHandle As Integer)
        Handle = CType(_intHandle, IntPtr)
    End Sub


End Class
