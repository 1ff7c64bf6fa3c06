' Wraps a raw window handle as an IWin32Window, so a plain handle value can be passed wherever
' Windows Forms expects that interface.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Wrappers
<ComVisible(False)> _
Friend Class CWindowWrapper
    Implements IWin32Window

    Private _hWnd As IntPtr

    Public Sub New(ByVal handle As IntPtr)
        _hWnd = handle
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Handle = _hWnd
        End Get
    End Property
End Class
End Namespace
