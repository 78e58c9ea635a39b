' Draws a spinning ring of fading bars as a Windows Forms control. A thread-pool timer fires every
' Interval milliseconds and marshals AdvanceStep onto the UI thread, which rotates the ring by one
' bar and invalidates. OnPaint then rebuilds a client-sized back buffer only when the size or the
' step has changed, and copies it to the screen. m_intAnimationStep is the state shared between
' the tick path and the paint path.
Imports System.ComponentModel
Imports System.Threading

Public Class LoadingAnimation
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Owned by this control and matched to the client size; it stays Nothing while the client area
    ''' has zero width or height.
    ''' </summary>
    Private m_bBackBuffer As Bitmap
    Private m_intAnimationStep As Integer

    Private m_intPropNumBars As Integer = 12
    <DefaultValue(12)> _
    Public Property NumBars() As Integer
        Get
            Return m_intPropNumBars
        End Get
        Set(ByVal Value As Integer)
            If m_intPropNumBars <> Value Then
                m_intPropNumBars = Value
                Invalidate()
            End If
        End Set
    End Property

    Private m_intPropInterval As Integer = 100
    <DefaultValue(100)> _
    Public Property Interval() As Integer
        Get
            Return m_intPropInterval
        End Get
        Set(ByVal Value As Integer)
            m_intPropInterval = Value
            ' Change resets both the due time and the period, so the new interval counts from this
            ' call.
            m_tTimer.Change(Value, Value)
        End Set
    End Property

    Private m_blnPropHighQuality As Boolean = True
    <DefaultValue(True)> _
    Public Property HighQuality() As Boolean
        Get
            Return m_blnPropHighQuality
        End Get
        Set(ByVal Value As Boolean)
            If m_blnPropHighQuality <> Value Then
                m_blnPropHighQuality = Value
                Invalidate()
            End If
        End Set
    End Property

    Private m_tTimer As System.Threading.Timer


    Public Sub New()
        ' Together with the empty OnPaintBackground, all drawing happens once in OnPaint from the
        ' buffer, so there is no separate erase pass to flicker.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        ' Ticks that arrive before the window handle exists are ignored by TimerExpire.
        m_tTimer = New System.Threading.Timer(New TimerCallback(AddressOf TimerExpire), Nothing, m_intPropInterval, m_intPropInterval)
    End Sub

    Private Sub TimerExpire(ByVal state As Object)
        ' The callback runs on a thread-pool thread, so the step advances on the UI thread.
        If IsHandleCreated AndAlso Not IsDisposed Then
            ' If the handle is destroyed between the check and BeginInvoke, the exception is
            ' swallowed and that tick is dropped.
            Try
                BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf AdvanceStep))
            Catch ex As InvalidOperationException
            End Try
        End If
    End Sub

    Private Sub AdvanceStep()
        ' Keeps the step in the range 0 to NumBars - 1.
        m_intAnimationStep = (m_intAnimationStep + 1) Mod m_intPropNumBars
        Invalidate()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' OnPaint covers the whole client area, so a base erase would only cause flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Do not call MyBase.
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        RedrawBackbuffer()

        If m_bBackBuffer IsNot Nothing Then
            e.Graphics.DrawImageUnscaled(m_bBackBuffer, 0, 0)
        Else
            ' This is reached when the client area is empty and no buffer exists.
            e.Graphics.Clear(BackColor)
        End If
    End Sub


    Private Sub RedrawBackbuffer()
        If m_intAnimationStep > m_intPropNumBars Then m_intAnimationStep = 0

        ' A Static local keeps the last drawn step between calls for this instance.
        Static LastAnimationStep As Integer
        Dim blnNeedRepaint As Boolean

        If m_bBackBuffer Is Nothing Then
            If ClientSize.Width > 0 AndAlso ClientSize.Height > 0 Then
                blnNeedRepaint = True
                m_bBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height, Imaging.PixelFormat.Format24bppRgb)
            End If
        Else
            If ClientSize.Width <> m_bBackBuffer.Width Or ClientSize.Height <> m_bBackBuffer.Height Then
                blnNeedRepaint = True
                m_bBackBuffer.Dispose()
                m_bBackBuffer = Nothing
                If ClientSize.Width > 0 AndAlso ClientSize.Height > 0 Then
                    m_bBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height, Imaging.PixelFormat.Format24bppRgb)
                End If
            ElseIf LastAnimationStep <> m_intAnimationStep Then
                ' If neither the size nor the step changed, the existing buffer is reused without
                ' redrawing.
                blnNeedRepaint = True
                LastAnimationStep = m_intAnimationStep
            End If
        End If

        If blnNeedRepaint Then
            Dim i As Integer
            Dim transform As New Drawing2D.Matrix
            Dim pen As Drawing2D.GraphicsPath

            ' This is one bar in unit space: a capsule 0.1 wide along the positive y axis, from
            ' about 0.3 to 0.85 out from the origin.
            pen = New Drawing2D.GraphicsPath
            pen.StartFigure()
            pen.AddArc(-0.05F, 0.75F, 0.1F, 0.1F, 0, 180)
            pen.AddLine(-0.05F, 0.3F, -0.05F, 0.7F)
            pen.AddArc(-0.05F, 0.3F, 0.1F, 0.1F, 180, 180)
            pen.AddLine(0.05F, 0.7F, 0.05F, 0.3F)
            pen.CloseFigure()

            If m_bBackBuffer IsNot Nothing Then
                Using g As Graphics = Graphics.FromImage(m_bBackBuffer)
                    g.Clear(Me.BackColor)

                    If m_blnPropHighQuality Then
                        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                    Else
                        g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    End If

                    For i = 0 To m_intPropNumBars - 1
                        ' Alpha is i/NumBars*255, so with 12 bars, bar 0 is transparent, bar 6 is
                        ' 127 and bar 11 is 233, which gives a fading tail.
                        Using brush As New SolidBrush(Color.FromArgb(CInt(Int(CSng(i) / m_intPropNumBars * 255)), ForeColor))
                            ' Each replacement first disposes the previous matrix, and the final
                            ' one is disposed after the loop.
                            transform.Dispose()
                            ' Maps the square from -1 to 1 onto the whole buffer, so the origin is
                            ' the buffer centre and the ring stretches to the control's aspect
                            ' ratio.
                            transform = New Drawing2D.Matrix(New RectangleF(-1, -1, 2, 2), _
                                New PointF() {New PointF(0, 0), New PointF(m_bBackBuffer.Width, 0), New PointF(0, m_bBackBuffer.Height)})
                            ' Rotate prepends by default, so the turn happens about the centre.
                            ' With 12 bars, bar 0 at step 3 is turned 0 + 90 = 90 degrees, and
                            ' each tick shifts the whole ring by 30 degrees.
                            transform.Rotate(CSng(i) / m_intPropNumBars * 360 + (CSng(m_intAnimationStep) / m_intPropNumBars * 360))

                            g.Transform = transform
                            g.FillPath(brush, pen)
                        End Using
                    Next i
                End Using
            End If
            transform.Dispose()
            pen.Dispose()
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposing the timer first stops further ticks from queuing work for a control that is
        ' being torn down.
        If m_tTimer IsNot Nothing Then
            m_tTimer.Dispose()
            m_tTimer = Nothing
        End If

        If m_bBackBuffer IsNot Nothing Then
            m_bBackBuffer.Dispose()
            m_bBackBuffer = Nothing
        End If

        MyBase.Dispose(disposing)
    End Sub

End Class
