Imports DirectShowLib

Public Class VideoControl
    Inherits Control

    Private Const WM_GRAPH_NOTIFY As Integer = &H40D

    ' graph builder interface.
    Private m_gbGraphBuilder As IGraphBuilder

    ' media control interface
    Private m_mcMediaControl As IMediaControl

    ' media event ex interface
    Private m_meeMediaEventEx As IMediaEventEx

    ' video window interface
    Private m_vwVideoWindow As IVideoWindow

    ' basic audio interface
    Private m_baBasicAudio As IBasicAudio

    ' basic video interface
    Private m_bcBasicVideo As IBasicVideo

    ' Media seek interface (used to clear/reset playback position)
    Private m_msMediaSeeking As IMediaSeeking

    ' Whether we have audio or video or both.
    Private m_blnIsAudioOnly As Boolean = False

    Private Enum PlayState
        Stopped
        Paused
        Running
        Init
    End Enum

    ' Current state of the player.
    Private m_psCurrentState As PlayState = PlayState.Stopped

    ''' <summary>
    ''' IBasicAudio volume is in hundredths of a decibel, from -10000 (silent) to 0 (full), so the
    ''' default is silent.
    ''' </summary>
    Private m_intPropVolume As Integer = -10000

    <ComponentModel.DefaultValue(-10000)>
    Public Property Volume() As Integer
        Get
            Return m_intPropVolume
        End Get
        Set(ByVal intValue As Integer)
            ' Restrict between -10000 and 0
            m_intPropVolume = Math.Max(Math.Min(intValue, 0), -10000)

            ' With no file open, the value is only stored, and Open applies it later.
            If m_gbGraphBuilder IsNot Nothing AndAlso m_baBasicAudio IsNot Nothing Then
                ' If we are playing update the volume
                m_baBasicAudio.put_Volume(m_intPropVolume)
            End If
        End Set
    End Property

    <ComponentModel.DefaultValue(True)>
    Public Property [Repeat] As Boolean = True

    Public Sub Open(ByVal strFileName As String)
        Dim intResult As Integer = 0

        ' A fresh control starts as Stopped, so the first Open also runs Close. That is harmless
        ' because every interface is still Nothing.
        If m_psCurrentState <> PlayState.Init OrElse m_gbGraphBuilder IsNot Nothing Then
            Close()
        End If

        ' Get the graphbuilder object
        m_gbGraphBuilder = New FilterGraph()

        intResult = m_gbGraphBuilder.RenderFile(strFileName, Nothing)
        DsError.ThrowExceptionForHR(intResult)

        ' Get the interfaces
        m_mcMediaControl = TryCast(m_gbGraphBuilder, IMediaControl)
        m_meeMediaEventEx = TryCast(m_gbGraphBuilder, IMediaEventEx)
        m_msMediaSeeking = TryCast(m_gbGraphBuilder, IMediaSeeking)

        '  Query for video interfaces, which may not be relevant for audio files
        m_vwVideoWindow = TryCast(m_gbGraphBuilder, IVideoWindow)
        m_bcBasicVideo = TryCast(m_gbGraphBuilder, IBasicVideo)

        ' Query for audio interfaces, which may not be relevant if we have no audio.
        m_baBasicAudio = TryCast(m_gbGraphBuilder, IBasicAudio)

        If m_vwVideoWindow Is Nothing OrElse m_baBasicAudio Is Nothing Then
            m_blnIsAudioOnly = True
        Else
            m_blnIsAudioOnly = False

            Dim oabVisible As OABool
            intResult = m_vwVideoWindow.get_Visible(oabVisible)
            If intResult < 0 Then
                ' If this is an audio-only clip, get_Visible() won't work.
                ' Also, if this video is encoded with an unsupported codec,
                ' we won't see any video, although the audio will work if
                ' it is of a supported format.
                If intResult = &H80004002 Then
                    m_blnIsAudioOnly = True
                Else
                    DsError.ThrowExceptionForHR(intResult)
                End If
            End If
        End If

        ' Graph events are posted to this control as WM_GRAPH_NOTIFY and drained in WndProc.
        ' Reading Handle here creates the window if it does not exist yet.
        intResult = m_meeMediaEventEx.SetNotifyWindow(Me.Handle, WM_GRAPH_NOTIFY, IntPtr.Zero)
        DsError.ThrowExceptionForHR(intResult)

        If Not m_blnIsAudioOnly Then
            ' Setup the video window
            intResult = m_vwVideoWindow.put_Owner(Me.Handle)
            DsError.ThrowExceptionForHR(intResult)

            intResult = m_vwVideoWindow.put_WindowStyle(WindowStyle.Child Or WindowStyle.ClipSiblings Or WindowStyle.ClipChildren)
            DsError.ThrowExceptionForHR(intResult)

            ' Make sure the video is in the correct position
            AdjustDisplayBounds(True)

            ' Make the window visible now
            intResult = m_vwVideoWindow.put_Visible(OABool.True)
            DsError.ThrowExceptionForHR(intResult)
        End If

        ' Applies a volume set before Open. The result is not checked.
        If m_baBasicAudio IsNot Nothing Then intResult = m_baBasicAudio.put_Volume(m_intPropVolume)

        ' Set the default state
        m_psCurrentState = PlayState.Stopped
    End Sub

    ''' <summary>
    ''' After Close the state is always Init and audio-only is set, even when a step inside the Try
    ''' fails, because those errors are swallowed.
    ''' </summary>
    Public Sub Close()
        If m_mcMediaControl IsNot Nothing Then
            ' Stop the graph (this has to be done before the other interfaces
            ' are set to nothing or we might get a crash on exit)
            m_mcMediaControl.Stop()
        End If

        Try
            ' This statement is a kludge to ignore the crash when run on Windows 9x
            ' and the VideoRenderer hasn't been initialized yet.
            SyncLock Me
                Try
                    If Not m_blnIsAudioOnly AndAlso m_vwVideoWindow IsNot Nothing Then
                        DsError.ThrowExceptionForHR(m_vwVideoWindow.put_Visible(OABool.False))
                        DsError.ThrowExceptionForHR(m_vwVideoWindow.put_Owner(IntPtr.Zero))
                    End If
                Finally
                If m_meeMediaEventEx IsNot Nothing Then
                    ' Detaching the notify window first means no graph event targets this control
                    ' once the interfaces are released.
                    DsError.ThrowExceptionForHR(m_meeMediaEventEx.SetNotifyWindow(IntPtr.Zero, 0, IntPtr.Zero))
                End If
                ' With this set to Nothing, a late WM_GRAPH_NOTIFY reaching HandleGraphEvent does
                ' nothing.
                m_meeMediaEventEx = Nothing
                m_msMediaSeeking = Nothing
                m_mcMediaControl = Nothing
                m_baBasicAudio = Nothing
                m_bcBasicVideo = Nothing
                m_vwVideoWindow = Nothing

                If m_gbGraphBuilder IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_gbGraphBuilder)
                    m_gbGraphBuilder = Nothing
                End If
                End Try
            End SyncLock
            GC.Collect()
        Catch
        End Try

        m_blnIsAudioOnly = True
        m_psCurrentState = PlayState.Init
    End Sub

    Public Sub PlayVideo()
        Dim intResult As Integer

        If m_mcMediaControl IsNot Nothing Then
            Select Case m_psCurrentState
                Case PlayState.Paused, PlayState.Stopped
                    intResult = m_mcMediaControl.Run()
                    ' A negative HRESULT leaves the state unchanged; S_FALSE, a pending
                    ' transition, still counts as Running.
                    If intResult >= 0 Then m_psCurrentState = PlayState.Running
            End Select
        End If
    End Sub

    Public Sub PauseVideo()
        Dim intResult As Integer

        If m_mcMediaControl IsNot Nothing AndAlso m_psCurrentState = PlayState.Running Then
            intResult = m_mcMediaControl.Pause()
            If intResult >= 0 Then m_psCurrentState = PlayState.Paused
        End If
    End Sub

    Public Sub StopVideo()
        If m_mcMediaControl IsNot Nothing AndAlso m_msMediaSeeking IsNot Nothing Then
            ' Stop and reset postion to beginning
            If m_psCurrentState = PlayState.Paused OrElse m_psCurrentState = PlayState.Running Then
                m_mcMediaControl.Stop()
                m_psCurrentState = PlayState.Stopped

                ' The graph is left paused at position zero while the state reads Stopped, so a
                ' later PlayVideo runs it from the start.
                m_mcMediaControl.Pause()
                m_msMediaSeeking.SetPositions(New DsLong(0), AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
            End If
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        If m_vwVideoWindow IsNot Nothing Then
            AdjustDisplayBounds()
        End If
    End Sub

    ''' <summary>
    ''' Fits the video to the control's width and centres it vertically. For example, a 640x360 clip
    ''' in an 800x600 control gives a ratio of 1.25, a height of 450 and a top of 75. Only the call
    ''' from Open passes blnThrow, so positioning failures during a resize are ignored.
    ''' </summary>
    Private Sub AdjustDisplayBounds(Optional ByVal blnThrow As Boolean = False)
        Dim intResult As Integer
        Dim intVideoWidth As Integer
        Dim intVideoHeight As Integer
        Dim sngAspectRatio As Single

        ' Read the initial video height
        intResult = m_bcBasicVideo.GetVideoSize(intVideoWidth, intVideoHeight)
        ' If the method fails or reports no width then do nothing.
        If intResult >= 0 AndAlso intVideoWidth > 0 Then
            'Determine the aspect ratio of the video and keep it even as the window size is changed.
            sngAspectRatio = Me.ClientSize.Width / intVideoWidth

            intResult = m_vwVideoWindow.SetWindowPosition(0, CInt((Me.ClientSize.Height - (intVideoHeight * sngAspectRatio)) / 2), Me.ClientSize.Width, CInt(intVideoHeight * sngAspectRatio))
            If blnThrow Then DsError.ThrowExceptionForHR(intResult)
        End If
    End Sub

    Private Sub HandleGraphEvent()
        Dim evCode As EventCode
        Dim intParam1 As IntPtr
        Dim intParam2 As IntPtr

        If m_meeMediaEventEx IsNot Nothing Then
            ' A zero timeout makes GetEvent return failure once the queue is empty, so this drains
            ' every pending event without blocking.
            Do While (m_meeMediaEventEx.GetEvent(evCode, intParam1, intParam2, 0) = 0)
                ' Free memory associated with callback, since we're not
                ' going to use it.
                m_meeMediaEventEx.FreeEventParams(evCode, intParam1, intParam2)

                ' Rewinding while still running makes playback loop. Without Repeat, the state
                ' stays Running after the clip ends.
                If evCode = EventCode.Complete AndAlso [Repeat] Then m_msMediaSeeking.SetPositions(New DsLong(0), AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
            Loop

        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_GRAPH_NOTIFY
                HandleGraphEvent()
        End Select

        ' DirectShow expects the owner to forward its window messages to the video window, which
        ' needs them to react to display changes.
        If m_vwVideoWindow IsNot Nothing Then m_vwVideoWindow.NotifyOwnerMessage(m.HWnd, m.Msg, m.WParam, m.LParam)

        MyBase.WndProc(m)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Close()
        MyBase.Dispose(disposing)
    End Sub

End Class
