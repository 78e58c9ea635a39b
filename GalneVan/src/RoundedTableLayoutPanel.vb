Imports System.Drawing.Drawing2D

''' <summary>
''' A TableLayoutPanel with rounded corners of the given Radius, outlined in its ForeColor with a
''' line BorderThickness wide.
''' </summary>
Public Class RoundedTableLayoutPanel
    Inherits TableLayoutPanel

    ''' <summary>
    ''' Half the arc diameter that CreatePath uses for each corner.
    ''' </summary>
    Private m_intRadius As Integer = 10
    ''' <summary>
    ''' A value of zero or less means OnPaint draws no outline.
    ''' </summary>
    Private m_sngBorderThickness As Single = 1.0!

    Public Property Radius As Integer
        Get
            Return m_intRadius
        End Get
        Set(value As Integer)
            m_intRadius = value
            ' The clipping shape depends on the radius, so it is rebuilt here.
            UpdateRegion()
        End Set
    End Property

    Public Property BorderThickness As Single
        Get
            Return m_sngBorderThickness
        End Get
        Set(value As Single)
            m_sngBorderThickness = value
            ' Only the painted outline depends on thickness, so the Region is left as it is.
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' The Region is fixed to the old size, so it has to be rebuilt whenever the size changes.
        UpdateRegion()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If m_sngBorderThickness <= 0 Then Return
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' The pen is centred on the path, so insetting by half the thickness keeps the stroke
        ' inside. With thickness 2 and width 100 the stroke reaches x = 99.
        Dim sngInset As Single = m_sngBorderThickness / 2
        Using pthBorder As GraphicsPath = CreatePath(New RectangleF(sngInset, sngInset, Width - m_sngBorderThickness - 1, Height - m_sngBorderThickness - 1))
            Using penBorder As New Pen(ForeColor, m_sngBorderThickness)
                e.Graphics.DrawPath(penBorder, pthBorder)
            End Using
        End Using
    End Sub

    Private Sub UpdateRegion()
        ' With no area there is nothing to shape, and the previous Region stays.
        If Width <= 0 OrElse Height <= 0 Then Return
        Using pthOutline As GraphicsPath = CreatePath(New RectangleF(0, 0, Width, Height))
            ' Parts of the control outside the rounded path are clipped away, so the parent shows
            ' at the corners.
            Region = New Region(pthOutline)
        End Using
        Invalidate()
    End Sub

    ''' <summary>The corner arcs shrink to fit a rectangle smaller than twice the radius.</summary>
    Private Function CreatePath(rRect As RectangleF) As GraphicsPath
        ' Example: Radius 10 on a 15 by 40 rectangle gives a diameter of Min(20, 15) = 15. Radius
        ' 0 gives 1.
        Dim sngDiameter As Single = Math.Max(1.0!, Math.Min(m_intRadius * 2, Math.Min(rRect.Width, rRect.Height)))
        Dim pthPath As New GraphicsPath()
        ' The corners are added clockwise from the top left, and GraphicsPath joins the arcs with
        ' straight edges.
        pthPath.AddArc(rRect.Left, rRect.Top, sngDiameter, sngDiameter, 180, 90)
        pthPath.AddArc(rRect.Right - sngDiameter, rRect.Top, sngDiameter, sngDiameter, 270, 90)
        pthPath.AddArc(rRect.Right - sngDiameter, rRect.Bottom - sngDiameter, sngDiameter, sngDiameter, 0, 90)
        pthPath.AddArc(rRect.Left, rRect.Bottom - sngDiameter, sngDiameter, sngDiameter, 90, 90)
        pthPath.CloseFigure()
        Return pthPath
    End Function

End Class
