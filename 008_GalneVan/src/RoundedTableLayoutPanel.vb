Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' A TableLayoutPanel drawn as a rounded rectangle of its BackColor (corner radius Radius) with a
''' darker border BorderThickness wide; outside the corners the parent shows through.
''' </summary>
Public Class RoundedTableLayoutPanel
    Inherits TableLayoutPanel

    Private m_intRadius As Integer = 10
    Private m_sngBorderThickness As Single = 1.0!

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    <DefaultValue(10)>
    Public Property Radius As Integer
        Get
            Return m_intRadius
        End Get
        Set(value As Integer)
            m_intRadius = value
            Invalidate()
        End Set
    End Property

    <DefaultValue(1.0!)>
    Public Property BorderThickness As Single
        Get
            Return m_sngBorderThickness
        End Get
        Set(value As Single)
            m_sngBorderThickness = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        Dim cParent As Color = If(Parent?.BackColor, SystemColors.Control)
        e.Graphics.Clear(cParent)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim sngInset As Single = m_sngBorderThickness / 2
        Dim rectBounds As New RectangleF(sngInset, sngInset, Width - m_sngBorderThickness - 1, Height - m_sngBorderThickness - 1)
        Dim sngDiameter As Single = Math.Max(1, Math.Min(m_intRadius * 2, Math.Min(rectBounds.Width, rectBounds.Height)))
        Using gpPath As New GraphicsPath
            gpPath.AddArc(rectBounds.Left, rectBounds.Top, sngDiameter, sngDiameter, 180, 90)
            gpPath.AddArc(rectBounds.Right - sngDiameter, rectBounds.Top, sngDiameter, sngDiameter, 270, 90)
            gpPath.AddArc(rectBounds.Right - sngDiameter, rectBounds.Bottom - sngDiameter, sngDiameter, sngDiameter, 0, 90)
            gpPath.AddArc(rectBounds.Left, rectBounds.Bottom - sngDiameter, sngDiameter, sngDiameter, 90, 90)
            gpPath.CloseFigure()
            Using brFill As New SolidBrush(BackColor)
                e.Graphics.FillPath(brFill, gpPath)
            End Using
            If m_sngBorderThickness > 0 Then
                Using penBorder As New Pen(ControlPaint.Dark(BackColor), m_sngBorderThickness)
                    e.Graphics.DrawPath(penBorder, gpPath)
                End Using
            End If
        End Using
    End Sub
End Class
