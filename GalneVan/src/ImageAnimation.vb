' Plays a multi-frame image, such as an animated GIF, decoded from a byte array. OpenImage copies
' every frame into its own 32bpp ARGB bitmap and collects one delay per frame. It then passes the
' delays to a private AnimationScheduler, whose threading timer raises FrameElapsed with each next
' index. The control stores that index and invalidates, and OnPaint draws the frame centred over
' the back colour. Frames with no usable delay get TimeSpan.MaxValue, which halts animation on
' that frame; CloseImage and Dispose stop the scheduler before disposing the frames.
Imports System.ComponentModel
Imports System.Drawing.Imaging

Public Class ImageAnimation

    Inherits Control

    ''' <summary>
    ''' Owns the timing: it holds one delay per frame, arms the timer for the current frame's delay
    ''' and raises FrameElapsed with the next index each time the timer fires. A single mutex guards
    ''' the list, the index and the timer across SetFrameTimes, Clear, the callback and Dispose.
    ''' </summary>
    Private Class AnimationScheduler

        Implements IDisposable

        Private ReadOnly m_lstFrameTimes As New List(Of TimeSpan)
        ''' <summary>
        ''' Index of the frame now showing; the callback advances it before arming the timer for
        ''' that frame's delay.
        ''' </summary>
        Private m_intCurrentFrame As Integer

        Private m_swAnimationTimer As New Stopwatch
        Private m_mMutex As New Threading.Mutex(False)
        Private m_tTimer As New Threading.Timer(AddressOf Me.FrameTimerCallback,
                                                Nothing, Threading.Timeout.Infinite,
                                                       Threading.Timeout.Infinite)

        Private m_blnDisposed As Boolean

        Public Event FrameElapsed(ByVal intFrameNumber As Integer)

        Public Sub New()

        End Sub

        Public Sub SetFrameTimes(ByVal ieFrameTimes As IEnumerable(Of TimeSpan))

            If Not Me.m_mMutex.WaitOne Then

                Return

            End If

            Try

                Me.m_lstFrameTimes.Clear()
                Me.m_lstFrameTimes.AddRange(ieFrameTimes)
                Me.m_intCurrentFrame = 0

                ' Delays too large for the timer, such as TimeSpan.MaxValue, take the Else branch,
                ' so frame 0 stays on screen.
                If Me.m_lstFrameTimes.Count > 0 AndAlso Me.m_lstFrameTimes.Item(0).TotalMilliseconds < UInt32.MaxValue - 1 Then

                    ' Fires after frame 0's delay. The callback then re-arms the timer one-shot
                    ' with the next frame's delay, replacing this period.
                    Me.m_tTimer.Change(Me.m_lstFrameTimes.Item(0), Me.m_lstFrameTimes.Item(0))

                Else

                    Me.m_tTimer.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)

                End If

            Catch

            Finally

                Me.m_mMutex.ReleaseMutex()

            End Try

        End Sub

        Public Sub Clear()

            If Not Me.m_mMutex.WaitOne Then

                Return

            End If

            Try

                Me.m_lstFrameTimes.Clear()
                Me.m_intCurrentFrame = 0
                Me.m_tTimer.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)

            Catch

            Finally

                Me.m_mMutex.ReleaseMutex()

            End Try

        End Sub

        Private Sub FrameTimerCallback(ByVal state As Object)

            ' Dispose can release the mutex while a callback is already queued.
            Dim mMutex As Threading.Mutex = Me.m_mMutex

            Try

                ' After Dispose the field may be Nothing or the mutex disposed; WaitOne then
                ' throws and the Catch returns without doing any work.
                If mMutex Is Nothing OrElse Not mMutex.WaitOne Then

                    Return

                End If

            Catch

                Return

            End Try

            Try

                If Me.m_lstFrameTimes.Count <= 0 Then

                    Return

                End If

                Me.m_intCurrentFrame += 1

                If Me.m_intCurrentFrame >= Me.m_lstFrameTimes.Count Then

                    Me.m_intCurrentFrame = 0

                End If

                ' Delays beyond the Int32 range, such as TimeSpan.MaxValue, stop the timer so the
                ' frame stays; otherwise a one-shot timer is armed, e.g. 100 ms gives Change(100,
                ' Infinite).
                If Me.m_lstFrameTimes.Item(Me.m_intCurrentFrame).TotalMilliseconds - 1 > Int32.MaxValue Then

                    Me.m_tTimer.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)

                Else

                    Me.m_tTimer.Change(CInt(Me.m_lstFrameTimes.Item(Me.m_intCurrentFrame).TotalMilliseconds), Threading.Timeout.Infinite)

                End If

                ' Raised on the timer's thread while the mutex is held, so Clear or SetFrameTimes
                ' called from another thread waits until the handlers return.
                RaiseEvent FrameElapsed(Me.m_intCurrentFrame)

            Catch

            Finally

                Me.m_mMutex.ReleaseMutex()

            End Try

        End Sub

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)

            If Me.m_blnDisposed Then

                Return

            End If

            ' Taking the mutex first keeps the timer and the mutex from being disposed while a
            ' callback holds it.
            If disposing AndAlso
                  Me.m_mMutex.WaitOne Then

                Me.m_tTimer?.Dispose()
                Me.m_tTimer = Nothing

                Me.m_mMutex?.Dispose()
                Me.m_mMutex = Nothing

                Me.m_swAnimationTimer?.Stop()
                Me.m_swAnimationTimer = Nothing

            End If

            Me.m_blnDisposed = True

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose

            Me.Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

    End Class

    ''' <summary>
    ''' 32bpp ARGB copies owned by this control; they are disposed whenever an image is opened or closed.
    ''' </summary>
    Private ReadOnly m_lstFrames As New List(Of Bitmap)

    Private WithEvents m_asSchedule As AnimationScheduler
    Private m_intCurrentFrame As Integer

    Public Sub New()

        ' Background erasing is skipped (OnPaintBackground is empty) and built-in double buffering
        ' is off, because OnPaint clears and composes its own buffer; ResizeRedraw repaints so the
        ' frame is re-centred.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, False)

        Me.m_asSchedule = New AnimationScheduler

    End Sub

    Private Sub m_asSchedule_FrameElapsed(ByVal intFrameNumber As Integer) Handles m_asSchedule.FrameElapsed

        Me.m_intCurrentFrame = intFrameNumber
        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        Using bmBuffer As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

            Using grBuffer As Graphics = Graphics.FromImage(bmBuffer)

                ' The Or sets alpha to 255, so a transparent BackColor still clears the buffer to
                ' an opaque colour.
                grBuffer.Clear(Color.FromArgb(Me.BackColor.ToArgb Or &HFF000000))

                If Me.m_intCurrentFrame < Me.m_lstFrames.Count Then

                    Dim bmCurrent As Bitmap = Me.m_lstFrames(Me.m_intCurrentFrame)

                    ' Centres the frame; a frame larger than the client gets a negative offset and
                    ' is cropped on both sides. CInt rounds halves to even: (201 - 120) / 2 = 40.5
                    ' gives 40.
                    Dim intLeft As Integer = CInt((bmBuffer.Width - bmCurrent.Width) / 2)
                    Dim intTop As Integer = CInt((bmBuffer.Height - bmCurrent.Height) / 2)

                    grBuffer.DrawImage(bmCurrent, intLeft, intTop, bmCurrent.Width, bmCurrent.Height)

                End If

                grBuffer.Flush()

            End Using

            Using grGraphics As Graphics = Me.CreateGraphics

                grGraphics.DrawImageUnscaled(bmBuffer, 0, 0)
                grGraphics.Flush()

            End Using

        End Using

    End Sub

    Public Sub OpenImage(ByVal abytImageData As Byte())

        Dim lstFrameTimes As New List(Of TimeSpan)

        Try

            ' Stops the scheduler first so no timer tick points at frames while they are disposed
            ' and replaced.
            Me.m_asSchedule.Clear()

            Dim bmBitmap As Bitmap

            For Each bmBitmap In Me.m_lstFrames

                bmBitmap.Dispose()

            Next bmBitmap

            Me.m_lstFrames.Clear()

            ' Frames are copied into separate bitmaps, so the decoded image and its stream can be
            ' closed once this block ends.
            Using msStream As New System.IO.MemoryStream(abytImageData)

                Using imgImage As Image = Bitmap.FromStream(msStream)

                    Dim imgData As New System.Drawing.Imaging.FrameDimension(imgImage.FrameDimensionsList(0))

                    Dim intFrameCount As Integer = imgImage.GetFrameCount(imgData)

                    Dim intFrameIndex As Integer

                    Dim piFrameTimings As PropertyItem

                    ' When property 20736 is present, its value is read as one Int32 per frame in
                    ' units of 10 ms; otherwise every frame gets TimeSpan.MaxValue.
                    If imgImage.PropertyIdList.Contains(20736) Then

                        piFrameTimings = imgImage.GetPropertyItem(20736)

                    Else

                        piFrameTimings = Nothing

                    End If

                    For intFrameIndex = 0 To intFrameCount - 1

                        imgImage.SelectActiveFrame(imgData, intFrameIndex)

                        Dim bmNewBitmap As Bitmap = New System.Drawing.Bitmap(imgImage.Width, imgImage.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                        Using grGraphics As Graphics = Graphics.FromImage(bmNewBitmap)

                            grGraphics.DrawImage(imgImage, 0, 0, imgImage.Width, imgImage.Height)

                            grGraphics.Flush()

                        End Using

                        Me.m_lstFrames.Add(bmNewBitmap)

                        If piFrameTimings IsNot Nothing Then

                            Dim intDelay As Integer

                            ' Example: a stored 5 becomes 50 ms. If the value holds fewer than
                            ' four bytes per frame, ToInt32 throws and the Catch below empties the
                            ' control.
                            intDelay = BitConverter.ToInt32(piFrameTimings.Value, intFrameIndex * 4)

                            If intDelay < 0 Then

                                lstFrameTimes.Add(TimeSpan.MaxValue)

                            Else

                                lstFrameTimes.Add(TimeSpan.FromMilliseconds(intDelay * 10))

                            End If

                        Else

                            lstFrameTimes.Add(TimeSpan.MaxValue)

                        End If

                    Next intFrameIndex

                End Using

            End Using

            ' A single frame never advances, so its delay is replaced with TimeSpan.MaxValue and
            ' no timer is armed.
            If lstFrameTimes.Count = 1 Then

                lstFrameTimes(0) = TimeSpan.MaxValue

            End If

            Me.m_intCurrentFrame = 0
            Me.Invalidate()

            ' Frame 0 is set and painted before the delays are handed over, so the first tick
            ' moves to frame 1.
            Me.m_asSchedule.SetFrameTimes(lstFrameTimes)

        Catch

            ' On any failure, such as unreadable data, the control is left with no frames and a
            ' stopped scheduler; errors during this cleanup are discarded.
            Try

                Me.m_asSchedule.Clear()

                Dim bmBitmap As Bitmap

                For Each bmBitmap In Me.m_lstFrames

                    bmBitmap.Dispose()

                Next bmBitmap

                Me.m_lstFrames.Clear()

            Catch

            End Try

        End Try

    End Sub

    Public Sub CloseImage()

        ' Stopped before the bitmaps are disposed; the old index is left as is, and OnPaint's
        ' bound check then draws only the background.
        Me.m_asSchedule.Clear()

        Dim bmBitmap As Bitmap

        For Each bmBitmap In Me.m_lstFrames

            bmBitmap.Dispose()

        Next bmBitmap

        Me.m_lstFrames.Clear()

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then

            Me.m_asSchedule?.Dispose()
            Me.m_asSchedule = Nothing

            Dim bmBitmap As Bitmap

            For Each bmBitmap In Me.m_lstFrames

                bmBitmap.Dispose()

            Next bmBitmap

            Me.m_lstFrames.Clear()

        End If

        MyBase.Dispose(disposing)

    End Sub

End Class
