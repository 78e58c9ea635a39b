Imports System.Runtime.InteropServices

''' <summary>
''' Calls into the Windows API that the forms need. Under Mono, where user32 is not there, the
''' window rectangle is the one that Windows Forms keeps for the top-level control of the handle.
''' </summary>
Public NotInheritable Class Win32

    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function GetWindowRect(hWnd As IntPtr, ByRef lpRect As RECT) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The bounds of the window in screen coordinates, borders and caption included.
    ''' </summary>
    Public Shared Function GetWindowRect(hWnd As IntPtr) As Rectangle
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            Dim cControl As Control = Control.FromHandle(hWnd)
            Return If(cControl Is Nothing, Rectangle.Empty, cControl.Bounds)
        End If

        Dim rRect As RECT
        If Not GetWindowRect(hWnd, rRect) Then Throw New ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
        Return Rectangle.FromLTRB(rRect.Left, rRect.Top, rRect.Right, rRect.Bottom)
    End Function

End Class
