''' <summary>
''' Wraps a raw window handle so it can be passed anywhere Windows Forms expects an IWin32Window
''' owner.
''' </summary>
Public Class Win32WindowWrapper
    Implements System.Windows.Forms.IWin32Window

    Sub New(ByVal handle As IntPtr)
        _hwnd = handle
    End Sub

    ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    Private _hwnd As IntPtr

End Class
