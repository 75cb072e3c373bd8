''' <summary>
''' Exposes PowerPoint's current active window as a Windows Forms owner handle, read afresh on every
''' Get, falling back to a zero handle when no window is active.
''' </summary>
Public Class ActivePowerPointWindow

    Implements System.Windows.Forms.IWin32Window

    Public Property Handle As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get

            If Globals.PresentationPro.Application.ActiveWindow IsNot Nothing Then
                Return New IntPtr(Globals.PresentationPro.Application.ActiveWindow.HWND)
            Else
                Return New IntPtr(0)

            End If

        End Get
        Private Set(value As IntPtr)
        End Set
    End Property

End Class
