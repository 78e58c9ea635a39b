' Shows a spinning busy indicator made of NumBars rounded bars arranged around the control's
' center, each bar more opaque than the previous one. Every frame is rendered into a 24-bit bitmap
' the size of the client area, and OnPaint only copies that bitmap to the screen. Each timer tick
' advances the animation step, re-renders the bitmap and invalidates, so the whole ring appears to
' rotate one bar position at a time. The resize handler creates, recreates or releases the bitmap
' to keep it matching the client size, and the Disposed handler releases it.
Option Strict On
Option Explicit On

Public Class LoadingAnimation
    ' Used to render back buffer
    Private m_bBackBuffer As Bitmap
    Private m_intAnimationStep As Integer
    Private m_intNumBars As Integer = 12
    <ComponentModel.DefaultValue(12)> _
    Public Property NumBars() As Integer
        Get
            Return Me.m_intNumBars
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change re-renders, since each render redraws every bar.
            If Me.m_intNumBars <> Value Then
                Me.m_intNumBars = Value
                Me.UpdateBackBuffer()
                Me.Invalidate()
            End If
        End Set
    End Property

    <ComponentModel.DefaultValue(100)> _
    Public Property Interval() As Integer
        Get
            Return Me.timAnimation.Interval
        End Get
        Set(ByVal value As Integer)
            ' Passes straight through to the animation timer, so the value is the time in
            ' milliseconds between bar steps.
            Me.timAnimation.Interval = value
        End Set
    End Property

    Private m_blnHighQuality As Boolean = True
    <ComponentModel.DefaultValue(True)> _
    Public Property HighQuality() As Boolean
        Get
            Return Me.m_blnHighQuality
        End Get
        Set(ByVal value As Boolean)
            If Me.m_blnHighQuality <> value Then
                Me.m_blnHighQuality = value
                Me.UpdateBackBuffer()
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        SetStyle(ControlStyles.OptimizedDoubleBuffer Or _
                 ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.UserPaint, True)

        Me.DoubleBuffered = True

        Me.InitializeComponent()

        ' A Bitmap cannot have a zero dimension, so no buffer exists until the client area has a
        ' positive size.
        If Me.ClientSize.Width > 0 Then
            If Me.ClientSize.Height > 0 Then
                Me.m_bBackBuffer = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format24bppRgb)
                Me.UpdateBackBuffer()
            End If
        End If
    End Sub

    Private Sub timAnimation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timAnimation.Tick
        ' Cycles 0 to NumBars - 1; with 12 bars, step 11 wraps to 0. NumBars must be positive
        ' here, as an integer Mod by zero throws.
        Me.m_intAnimationStep = (Me.m_intAnimationStep + 1) Mod Me.m_intNumBars

        ' Without a buffer the step still advances, so the animation resumes at the right phase
        ' once the control gets a size.
        If Me.m_bBackBuffer IsNot Nothing Then
            Me.UpdateBackBuffer()
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Handles three cases: first positive size creates the buffer, a changed size replaces it, and
    ''' a size collapsing to zero falls past Exit Sub to release it.
    ''' </summary>
    Private Sub QrCodeDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.ClientSize.Width > 0 Then
            If Me.ClientSize.Height > 0 Then
                If Me.m_bBackBuffer Is Nothing Then
                    Me.m_bBackBuffer = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format24bppRgb)
                    Me.UpdateBackBuffer()
                    Me.Invalidate()
                ElseIf (Me.ClientSize.Width <> Me.m_bBackBuffer.Width) Or _
                       (Me.ClientSize.Height <> Me.m_bBackBuffer.Height) Then
                    Me.m_bBackBuffer.Dispose()
                    Me.m_bBackBuffer = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Me.UpdateBackBuffer()
                    Me.Invalidate()
                End If
                Exit Sub
            End If
        End If

        If Me.m_bBackBuffer IsNot Nothing Then
            Me.m_bBackBuffer.Dispose()
        End If
        Me.m_bBackBuffer = Nothing
    End Sub

    Private Sub QrCodeDisplay_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Me.m_bBackBuffer IsNot Nothing Then
            Me.m_bBackBuffer.Dispose()
        End If
        Me.m_bBackBuffer = Nothing
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'The OnPaint event, where this control renders itself includes its own background, so
        ' this event handler is empty, to stop the base control from re-rendering the background before
        ' rendering itself.
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Me.m_bBackBuffer IsNot Nothing Then
            ' The buffer always matches the client size, so copying it unscaled covers the whole
            ' control, background included.
            e.Graphics.DrawImageUnscaled(Me.m_bBackBuffer, 0, 0)
        Else
            e.Graphics.Clear(Me.GetBackColor)
        End If
    End Sub

    Private Sub UpdateBackBuffer()
        Dim mTranform As System.Drawing.Drawing2D.Matrix = Nothing
        Dim gpSeg As Drawing2D.GraphicsPath
        Dim oDrawBrush As Brush
        Dim oBackBufferG As Graphics
        Dim i As Integer

        ' Catches a step left over from a larger NumBars; a step equal to NumBars is kept, and it
        ' adds a full 360 degrees, which looks the same as step 0.
        If Me.m_intAnimationStep > Me.m_intNumBars Then
            Me.m_intAnimationStep = 0
        End If

        ' One bar in unit space: a rounded strip 0.1 wide lying along the positive y-axis, roughly
        ' between 0.3 and 0.85 from the origin.
        gpSeg = New Drawing2D.GraphicsPath()
        gpSeg.StartFigure()
        gpSeg.AddArc(-0.05F, 0.75F, 0.1F, 0.1F, 0.0F, 180.0F)
        gpSeg.AddLine(-0.05F, 0.3F, -0.05F, 0.7F)
        gpSeg.AddArc(-0.05F, 0.3F, 0.1F, 0.1F, 180.0F, 180.0F)
        gpSeg.AddLine(0.05F, 0.7F, 0.05F, 0.3F)
        gpSeg.CloseFigure()

        If Me.m_bBackBuffer IsNot Nothing Then
            oBackBufferG = Graphics.FromImage(Me.m_bBackBuffer)
            Try
                ' The bitmap has no alpha channel, so it is cleared to the first opaque ancestor
                ' color rather than to a transparent BackColor.
                oBackBufferG.Clear(Me.GetBackColor)

                If Me.m_blnHighQuality Then
                    oBackBufferG.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                    oBackBufferG.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Else
                    oBackBufferG.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    oBackBufferG.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                End If

                For i = 0 To Me.m_intNumBars - 1
                    ' Alpha grows with the bar index; with 12 bars, bar 0 gets 0 and is invisible,
                    ' while bar 11 gets 233.
                    oDrawBrush = New SolidBrush(Color.FromArgb(CInt(Int(CSng(i) / Me.m_intNumBars * 255.0F)), Me.ForeColor))
                    Try
                        'Set up transform to Put sprite in correct place
                        mTranform = New Drawing2D.Matrix(New RectangleF(-1, -1, 2, 2), New PointF() {New PointF(0, 0), New PointF(Me.m_bBackBuffer.Width, 0), New PointF(0, Me.m_bBackBuffer.Height)})
                        ' The rotation applies in unit space about the center; with 12 bars, bar 3
                        ' at step 2 turns 90 + 60 = 150 degrees.
                        mTranform.Rotate(CSng(i) / Me.m_intNumBars * 360.0F + CSng(Me.m_intAnimationStep) / Me.m_intNumBars * 360.0F)
                        oBackBufferG.Transform = mTranform

                        oBackBufferG.FillPath(oDrawBrush, gpSeg)
                    Finally
                        oDrawBrush.Dispose()
                        If mTranform IsNot Nothing Then
                            mTranform.Dispose()
                            mTranform = Nothing
                        End If
                    End Try
                Next
            Finally
                oBackBufferG.Dispose()
            End Try
        End If
        gpSeg.Dispose()
    End Sub

    ''' <summary>
    ''' Walks up the parent chain while the color is fully transparent and falls back to the system
    ''' Control color when every ancestor is transparent as well.
    ''' </summary>
    Private Function GetBackColor() As Color
        Dim oColor As Color
        Dim ctlCurrent As Control = Me

        oColor = ctlCurrent.BackColor
        Do While (oColor.A = 0) AndAlso (ctlCurrent.Parent IsNot Nothing)
            ctlCurrent = ctlCurrent.Parent
            oColor = ctlCurrent.BackColor
        Loop

        If oColor.A = 0 Then
            oColor = Color.FromKnownColor(KnownColor.Control)
        End If

        Return oColor
    End Function

End Class
