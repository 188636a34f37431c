''' <summary>
''' Wraps a raw window handle so it can be passed wherever Windows Forms expects an IWin32Window.
''' </summary>
Public Class IntPtrToIWin32Converter
    Implements System.Windows.Forms.IWin32Window

    Private _Hwnd As IntPtr

    Public Sub New(ByVal Handle As IntPtr)
        _Hwnd = Handle
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _Hwnd
        End Get
    End Property
End Class
