Imports System.Runtime.InteropServices

''' <summary>
''' The Win32 window calls that the forms use.
''' </summary>
Public NotInheritable Class Win32

    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <DllImport("user32.dll", EntryPoint:="GetWindowRect", SetLastError:=True)>
    Private Shared Function NativeGetWindowRect(ByVal hWnd As IntPtr, ByRef rRect As RECT) As Boolean
    End Function

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The window's rectangle in screen coordinates, frame and title bar included. Where user32 is
    ''' not there (Mono off Windows), the window's own bounds stand for it.
    ''' </summary>
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr) As Rectangle
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Dim rRect As RECT
            If NativeGetWindowRect(hWnd, rRect) Then
                Return Rectangle.FromLTRB(rRect.Left, rRect.Top, rRect.Right, rRect.Bottom)
            End If
        End If
        Dim ctlWindow As Control = Control.FromHandle(hWnd)
        Return If(ctlWindow Is Nothing, Rectangle.Empty, ctlWindow.Bounds)
    End Function

End Class
