' Gets a Windows shell icon for a path through SHGetFileInfo and returns it as a managed Icon.
' Because SHGFI_USEFILEATTRIBUTES is set and the attributes say normal file, the shell works from
' the name, so the file need not exist. The native icon handle is cloned into a managed copy, then
' destroyed.
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Imaging


Public Class FileIconHelper

    Private Const MAX_PATH As Integer = 260
    Private Const NAMESIZE As Integer = 80

    ''' <summary>
    ''' Layout mirrors the native SHFILEINFO, with fixed-size character buffers, so the marshaller
    ''' can fill it.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential)> _
    Private Structure SHFILEINFO
        Dim hIcon As IntPtr
        Dim iIcon As Int32
        Dim dwAttributes As UInt32
        <MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> _
        Dim szDisplayName As String
        <MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst:=NAMESIZE)> _
        Dim szTypeName As String
    End Structure

    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
                                            ByVal dwFileAttributes As Int32, _
                                            ByRef psfi As SHFILEINFO, _
                                            ByVal cbFileInfo As Int32, _
                                            ByVal uFlags As Int32) As IntPtr

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Public Shared Function GetFileIcon(ByVal strPath As String, Optional ByVal blnGetBigIcon As Boolean = False, Optional ByVal blnAddShortcut As Boolean = False) As Icon
        Dim icnReturn As Icon = Nothing

        ' Paths of 260 characters or more return Nothing, leaving room for the native terminating
        ' null.
        If strPath.Length > MAX_PATH - 1 Then Return Nothing

        Dim info As New SHFILEINFO()

        Dim flags As Integer = &H110 'SHGFI_ICON | SHGFI_USEFILEATTRIBUTES
        If blnGetBigIcon = False Then
            flags = flags Or &H1 'SHGFI_SMALLICON;
        End If
        If blnAddShortcut = True Then
            flags = flags Or &H8000I 'SHGFI_LINKOVERLAY
        End If

        'Get icon for the file
        Dim lngIcon As IntPtr = SHGetFileInfo(strPath, &H80, 'FILE_ATTRIBUTE_NORMAL
                                    info, Marshal.SizeOf(Of SHFILEINFO)(), flags)

        ' A zero return means the shell call failed, and Nothing is returned.
        If Not lngIcon.Equals(IntPtr.Zero) Then
            ' FromHandle does not take ownership, so the clone is made before DestroyIcon frees
            ' the native handle.
            icnReturn = DirectCast(System.Drawing.Icon.FromHandle(info.hIcon).Clone(), Icon)
            DestroyIcon(info.hIcon)
        End If

        Return icnReturn
    End Function

End Class
