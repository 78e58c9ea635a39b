' Stand-in for DirectShowLib, the .NET wrapper of DirectShow (Windows media playback through COM),
' which can't be had here. A FilterGraph accepts a file that exists and runs through the states that
' the caller asks for, but decodes nothing: it shows no video (it answers as an audio-only clip) and
' raises no graph events. Only the members that GalneVan's VideoControl calls are here.
Imports System.Runtime.InteropServices

Namespace DirectShowLib

    Public Enum OABool
        [False] = 0
        [True] = -1
    End Enum

    Public Enum EventCode
        Complete = 1
    End Enum

    <Flags>
    Public Enum WindowStyle
        ClipChildren = &H2000000
        ClipSiblings = &H4000000
        Child = &H40000000
    End Enum

    <Flags>
    Public Enum AMSeekingSeekingFlags
        NoPositioning = 0
        AbsolutePositioning = 1
    End Enum

    Public Class DsLong
        Public ReadOnly Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
    End Class

    Public NotInheritable Class DsError
        Private Sub New()
        End Sub

        ''' <summary>Throws the exception of a failed HRESULT (one below zero); does nothing otherwise.</summary>
        Public Shared Sub ThrowExceptionForHR(hr As Integer)
            If hr < 0 Then Marshal.ThrowExceptionForHR(hr)
        End Sub
    End Class

    Public Interface IGraphBuilder
        Function RenderFile(file As String, playList As String) As Integer
    End Interface

    Public Interface IMediaControl
        Function Run() As Integer
        Function Pause() As Integer
        Function [Stop]() As Integer
    End Interface

    Public Interface IMediaEventEx
        Function SetNotifyWindow(hwnd As IntPtr, msg As Integer, instanceData As IntPtr) As Integer
        Function GetEvent(ByRef code As EventCode, ByRef param1 As IntPtr, ByRef param2 As IntPtr, timeout As Integer) As Integer
        Function FreeEventParams(code As EventCode, param1 As IntPtr, param2 As IntPtr) As Integer
    End Interface

    Public Interface IVideoWindow
        Function get_Visible(ByRef visible As OABool) As Integer
        Function put_Visible(visible As OABool) As Integer
        Function put_Owner(owner As IntPtr) As Integer
        Function put_WindowStyle(style As WindowStyle) As Integer
        Function SetWindowPosition(left As Integer, top As Integer, width As Integer, height As Integer) As Integer
        Function NotifyOwnerMessage(hwnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As Integer
    End Interface

    Public Interface IBasicAudio
        Function put_Volume(volume As Integer) As Integer
    End Interface

    Public Interface IBasicVideo
        Function GetVideoSize(ByRef width As Integer, ByRef height As Integer) As Integer
    End Interface

    Public Interface IMediaSeeking
        Function SetPositions(current As DsLong, currentFlags As AMSeekingSeekingFlags, [stop] As DsLong, stopFlags As AMSeekingSeekingFlags) As Integer
    End Interface

    ''' <summary>A filter graph that plays nothing: see the file's header.</summary>
    Public Class FilterGraph
        Implements IGraphBuilder, IMediaControl, IMediaEventEx, IVideoWindow, IBasicAudio, IBasicVideo, IMediaSeeking

        Private Const S_OK As Integer = 0
        Private Const E_ABORT As Integer = &H80004004
        Private Const E_NOINTERFACE As Integer = &H80004002
        Private Const VFW_E_NOT_CONNECTED As Integer = &H80040209
        Private Const VFW_E_NOT_FOUND As Integer = &H80040215
        Private Const HR_FILE_NOT_FOUND As Integer = &H80070002

        Private m_strFile As String

        ''' <summary>The state that the last Run, Pause or Stop left: "Running", "Paused" or "Stopped".</summary>
        Public ReadOnly Property State As String = "Stopped"
        Public ReadOnly Property Volume As Integer

        Public Function RenderFile(file As String, playList As String) As Integer Implements IGraphBuilder.RenderFile
            If Not IO.File.Exists(file) Then Return HR_FILE_NOT_FOUND
            m_strFile = file
            Return S_OK
        End Function

        Public Function Run() As Integer Implements IMediaControl.Run
            Return SetState("Running")
        End Function

        Public Function Pause() As Integer Implements IMediaControl.Pause
            Return SetState("Paused")
        End Function

        Public Function [Stop]() As Integer Implements IMediaControl.Stop
            Return SetState("Stopped")
        End Function

        Private Function SetState(strState As String) As Integer
            If m_strFile Is Nothing Then Return VFW_E_NOT_CONNECTED
            _State = strState
            Return S_OK
        End Function

        Public Function SetNotifyWindow(hwnd As IntPtr, msg As Integer, instanceData As IntPtr) As Integer Implements IMediaEventEx.SetNotifyWindow
            Return S_OK
        End Function

        Public Function GetEvent(ByRef code As EventCode, ByRef param1 As IntPtr, ByRef param2 As IntPtr, timeout As Integer) As Integer Implements IMediaEventEx.GetEvent
            ' Nothing is decoded, so no event is ever queued.
            Return E_ABORT
        End Function

        Public Function FreeEventParams(code As EventCode, param1 As IntPtr, param2 As IntPtr) As Integer Implements IMediaEventEx.FreeEventParams
            Return S_OK
        End Function

        Public Function get_Visible(ByRef visible As OABool) As Integer Implements IVideoWindow.get_Visible
            ' No video stream is decoded, so the clip answers as audio-only.
            Return E_NOINTERFACE
        End Function

        ''' <summary>
        ''' Answers S_OK as if a video window existed, though get_Visible answers as if the clip had
        ''' no video; in DirectShow, a graph with no video renderer fails the IVideoWindow calls
        ''' with E_NOINTERFACE.
        ''' </summary>
        Public Function put_Visible(visible As OABool) As Integer Implements IVideoWindow.put_Visible
            Return S_OK
        End Function

        Public Function put_Owner(owner As IntPtr) As Integer Implements IVideoWindow.put_Owner
            Return S_OK
        End Function

        Public Function put_WindowStyle(style As WindowStyle) As Integer Implements IVideoWindow.put_WindowStyle
            Return S_OK
        End Function

        Public Function SetWindowPosition(left As Integer, top As Integer, width As Integer, height As Integer) As Integer Implements IVideoWindow.SetWindowPosition
            Return S_OK
        End Function

        Public Function NotifyOwnerMessage(hwnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As Integer Implements IVideoWindow.NotifyOwnerMessage
            Return S_OK
        End Function

        ''' <summary>
        ''' Stores any value as given, with no range check; DirectShow's put_Volume accepts only
        ''' -10000 to 0 and rejects other values with E_INVALIDARG.
        ''' </summary>
        Public Function put_Volume(volume As Integer) As Integer Implements IBasicAudio.put_Volume
            _Volume = volume
            Return S_OK
        End Function

        ''' <summary>
        ''' Always fails, so no size is ever reported; a real graph that renders a video stream
        ''' gives the native width and height here.
        ''' </summary>
        Public Function GetVideoSize(ByRef width As Integer, ByRef height As Integer) As Integer Implements IBasicVideo.GetVideoSize
            Return VFW_E_NOT_FOUND
        End Function

        ''' <summary>
        ''' Ignores both positions and all flags, so nothing moves; a real graph seeks to the given
        ''' position.
        ''' </summary>
        Public Function SetPositions(current As DsLong, currentFlags As AMSeekingSeekingFlags, [stop] As DsLong, stopFlags As AMSeekingSeekingFlags) As Integer Implements IMediaSeeking.SetPositions
            Return S_OK
        End Function
    End Class
End Namespace
