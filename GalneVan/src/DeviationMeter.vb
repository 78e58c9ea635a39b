' Draws a horizontal meter that maps a deviation in the range -0.5 to 0.5 across the control's
' width. The edges show gradients from the unacceptable colour to the acceptable colour, with a
' solid acceptable band around the centre, a centre line, and a needle when a deviation is set.
' Drawing goes into a back-buffer bitmap the size of the client area. Each property setter sets
' m_blnRedraw and calls Invalidate, and OnPaint recreates the buffer when it is missing, draws
' into it when flagged, then copies it to the screen. GetPos and GetWidth clamp deviation values
' and convert them to pixel columns.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

<Description("A control for displaying the margin by which two scales are balanced.")>
Public Class DeviationMeter
  Inherits Control

#Region "Constants"

  Private Const NEEDLE_TRI_WIDTH As Integer = 8
  Private Const NEEDLE_BODY_WIDTH As Integer = 2

#End Region

#Region "Public Properties"

  ''' <summary>
  ''' Nothing means no needle is drawn. Values beyond ±0.5 are pinned to the edges by GetPos.
  ''' </summary>
  Private m_decDeviation As Decimal?

  <Description("The level of deviation from a perfect weight match, in the range -0.5 <= 0 <= 0.5, where 0 is a perfect match.")>
  <DefaultValue(GetType(Decimal?), "")>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
  Public Property Deviation As Decimal?
    Get
      Return m_decDeviation
    End Get
    Set(value As Decimal?)
      ' Object.Equals compares the boxed nullable values, so assigning the same value, or Nothing
      ' over Nothing, does not trigger a repaint.
      If Not Object.Equals(m_decDeviation, value) Then
        m_decDeviation = value
        m_blnRedraw = True
        Invalidate()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Half-width of the solid acceptable band. The default 0.2 gives a band from -0.2 to 0.2, which
  ''' is 40% of the width.
  ''' </summary>
  Private m_decAcceptableDeviation As Decimal = 0.2D

  <Description("The deviation area on the graph to show as the green ""acceptable"" area.")>
  <DefaultValue(GetType(Decimal), "0.2")>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
  Public Property AcceptableDeviation As Decimal
    Get
      Return m_decAcceptableDeviation
    End Get
    Set(value As Decimal)
      If Not Object.Equals(m_decAcceptableDeviation, value) Then
        m_decAcceptableDeviation = value
        m_blnRedraw = True
        Invalidate()
      End If
    End Set
  End Property

  Private m_cUnacceptableColor As Color = Color.Red

  <DefaultValue(GetType(Color), "Red")>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
  Public Property UnacceptableColor As Color
    Get
      Return m_cUnacceptableColor
    End Get
    Set(value As Color)
      If Not Object.Equals(m_cUnacceptableColor, value) Then
        m_cUnacceptableColor = value
        m_blnRedraw = True
        Invalidate()
      End If
    End Set
  End Property

  Private m_cAcceptableColor As Color = Color.Green

  <DefaultValue(GetType(Color), "Green")>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
  Public Property AcceptableColor As Color
    Get
      Return m_cAcceptableColor
    End Get
    Set(value As Color)
      If Not Object.Equals(m_cAcceptableColor, value) Then
        m_cAcceptableColor = value
        m_blnRedraw = True
        Invalidate()
      End If
    End Set
  End Property

  Private m_cCenterColor As Color = Color.White

  <DefaultValue(GetType(Color), "White")>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
  Public Property CenterColor As Color
    Get
      Return m_cCenterColor
    End Get
    Set(value As Color)
      If Not Object.Equals(m_cCenterColor, value) Then
        m_cCenterColor = value
        m_blnRedraw = True
        Invalidate()
      End If
    End Set
  End Property

  Private m_cNeedleColor As Color = Color.Yellow

  <DefaultValue(GetType(Color), "Yellow")>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
  Public Property NeedleColor As Color
    Get
      Return m_cNeedleColor
    End Get
    Set(value As Color)
      If Not Object.Equals(m_cNeedleColor, value) Then
        m_cNeedleColor = value
        m_blnRedraw = True
        Invalidate()
      End If
    End Set
  End Property

#End Region

#Region "Constructors"

  Public Sub New()
    ' The buffer copied in OnPaint spans the whole client area. Together with Opaque and the empty
    ' OnPaintBackground, this means the background never needs erasing first.
    DoubleBuffered = True

    SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    SetStyle(ControlStyles.UserPaint, True)
    SetStyle(ControlStyles.SupportsTransparentBackColor, False)
    SetStyle(ControlStyles.Opaque, True)
    ' ResizeRedraw forces a repaint after a resize, and OnPaint then rebuilds the buffer that
    ' OnResize discarded.
    SetStyle(ControlStyles.ResizeRedraw, True)
    SetStyle(ControlStyles.Selectable, False)
  End Sub

#End Region

#Region "Methods"

  Protected Overrides Sub Dispose(disposing As Boolean)
    If disposing Then
      m_bBackBuffer?.Dispose()
      m_bBackBuffer = Nothing
    End If
    MyBase.Dispose(disposing)
  End Sub

  Protected Overrides Sub OnResize(e As EventArgs)
    MyBase.OnResize(e)
    ' The old buffer matches the previous client size, so it is dropped and OnPaint allocates one
    ' at the new size.
    m_bBackBuffer?.Dispose()
    m_bBackBuffer = Nothing
  End Sub

  Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
    ' Ignore the event to blank the background.
  End Sub

  Private m_blnRedraw As Boolean = True
  Private m_bBackBuffer As Bitmap

  ''' <summary>
  ''' A buffer that has just been created is blank, so the redraw flag is forced on before anything
  ''' is copied from it.
  ''' </summary>
  Protected Overrides Sub OnPaint(e As PaintEventArgs)
    If m_bBackBuffer Is Nothing Then
      m_blnRedraw = True
      m_bBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height, Imaging.PixelFormat.Format24bppRgb)
    End If

    If m_blnRedraw Then
      RedrawControl()
    End If

    e.Graphics.DrawImageUnscaled(m_bBackBuffer, 0, 0)
  End Sub

  Private Sub RedrawControl()
    Dim rct As Rectangle
    ' Width of each edge gradient. With a 101-pixel buffer and AcceptableDeviation 0.2, this is
    ' 0.3 × 100 = 30 pixels.
    Dim intWidth As Integer = GetWidth(0.5D - m_decAcceptableDeviation)
    Dim intPos As Integer? = Nothing
    If m_decDeviation.HasValue Then
      intPos = GetPos(m_decDeviation)
    End If

    Using g As Graphics = Graphics.FromImage(m_bBackBuffer)
      rct = New Rectangle(0, 0, intWidth, m_bBackBuffer.Height)
      ' When AcceptableDeviation is 0.5 or more the width is 0, and a LinearGradientBrush cannot
      ' be built on an empty rectangle.
      If intWidth > 0 Then
        Using b As New LinearGradientBrush(rct, m_cUnacceptableColor, m_cAcceptableColor, LinearGradientMode.Horizontal)
          g.FillRectangle(b, rct)
        End Using
      End If

      ' The right gradient is widened by 2 pixels, so its rectangle is never empty and needs no
      ' guard. In the 101-pixel example it starts at x = 69 and is 32 wide, reaching the last
      ' column.
      rct = New Rectangle(m_bBackBuffer.Width - 1 - intWidth - 1, 0, intWidth + 2, m_bBackBuffer.Height)
      Using b As New LinearGradientBrush(rct, m_cAcceptableColor, m_cUnacceptableColor, LinearGradientMode.Horizontal)
        g.FillRectangle(b, rct)
      End Using

      ' The band runs from GetPos(-a) to GetPos(a), which is columns 30 to 70 in the 101-pixel
      ' example and meets the two gradients.
      Using b As New SolidBrush(m_cAcceptableColor)
        g.FillRectangle(b, New Rectangle(GetPos(-m_decAcceptableDeviation), 0,
                                         GetPos(m_decAcceptableDeviation) - GetPos(-m_decAcceptableDeviation),
                                         m_bBackBuffer.Height))
      End Using

      Using p As New Pen(m_cCenterColor)
        ' The centre line is drawn after the band so it stays visible, at column 50 in the
        ' 101-pixel example.
        g.DrawLine(p, GetPos(0), 0, GetPos(0), m_bBackBuffer.Height)
      End Using

      If intPos.HasValue Then
        Using gp As New GraphicsPath
          ' The needle has 16-pixel-wide arrowheads at the top and bottom that taper over 6 pixels
          ' into a 4-pixel-wide shaft centred on intPos.
          gp.AddPolygon({New Point(-NEEDLE_TRI_WIDTH + intPos, 0),
                         New Point(NEEDLE_TRI_WIDTH + intPos, 0),
                         New Point(NEEDLE_BODY_WIDTH + intPos, 6),
                         New Point(NEEDLE_BODY_WIDTH + intPos, m_bBackBuffer.Height - 1 - 6),
                         New Point(NEEDLE_TRI_WIDTH + intPos, m_bBackBuffer.Height - 1),
                         New Point(-NEEDLE_TRI_WIDTH + intPos, m_bBackBuffer.Height - 1),
                         New Point(-NEEDLE_BODY_WIDTH + intPos, m_bBackBuffer.Height - 1 - 6),
                         New Point(-NEEDLE_BODY_WIDTH + intPos, 6)
                        })

          Using b As New SolidBrush(m_cNeedleColor)
            g.FillPath(b, gp)
          End Using

          ' A black outline keeps the needle distinct even when NeedleColor matches the band
          ' beneath it.
          Using p As New Pen(Color.Black)
            g.DrawPath(p, gp)
          End Using
        End Using
      End If
    End Using
  End Sub

  Private Function GetPos(decPos As Decimal) As Integer
    ' The value is clamped to ±0.5, shifted to 0..1, and scaled to the last pixel column, with the
    ' Double result rounded to Integer. With a 101-pixel buffer, a deviation of 0.1 gives 0.6 ×
    ' 100 = 60.
    Return (Math.Min(Math.Max(CDbl(decPos), -0.5), 0.5) + 0.5) * (m_bBackBuffer.Width - 1)
  End Function

  Private Function GetWidth(decPos As Decimal) As Integer
    ' The fraction is clamped to 0..1 before scaling, so a negative input gives 0 pixels. For
    ' example, 0.3 with a 101-pixel buffer gives 30.
    Return Math.Min(Math.Max(decPos, 0D), 1D) * (m_bBackBuffer.Width - 1)
  End Function

#End Region

End Class
