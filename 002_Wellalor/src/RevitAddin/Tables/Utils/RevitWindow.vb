' Exposes the current process's main window handle as an IWin32Window, so it can be passed where
' an owner window is expected.
Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class RevitWindow
        Implements IWin32Window
        Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
            Get
                Dim thisProcess As Process = Process.GetCurrentProcess()
                Return thisProcess.MainWindowHandle
            End Get
        End Property
    End Class
End Namespace
