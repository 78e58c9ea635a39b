' Draws a button-like control and can play a vertical flip animation that swaps its content
' halfway through. The image, caption and border are composed in an off-screen bitmap and copied
' to the screen in one step. Each appearance property stores its value in a backing field and
' invalidates, so the next paint picks it up. Animate stages target values, restarts a shared
' Stopwatch and enables the timer. Each tick compares elapsed time with the offset and duration,
' applies the staged values at the half point, stops at the end and invalidates, while
' PaintControl reads the same Stopwatch to size the flip.
Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.StringTrimming

<DefaultEvent("Click")> _
Public Class AnimateButton

#Region "Properties"

    ''' <summary>
    ''' Backing field for Image; PaintControl stretches it over the flip rectangle, and the timer
    ''' tick replaces it directly with the staged image, bypassing the setter.
    ''' </summary>
    Private m_imgPropImage As Image

    <Browsable(True), _
    Category("Data"), _
    Description("Image to display on the button"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(CType(Nothing, Object)), _
    EditorBrowsableAttribute(EditorBrowsableState.Always)> _
    Public Overloads Property Image() As Image
        Get
            Return m_imgPropImage
        End Get
        Set(ByVal Value As Image)
            ' Set new property value
            m_imgPropImage = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Backing field for the caption, laid out into a GraphicsPath on each paint; the tick also
    ''' overwrites it at the animation's half point.
    ''' </summary>
    Private m_strPropText As String = ""

    <Browsable(True), _
    Category("Data"), _
    Description("Text to display on the button"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(""), _
    EditorBrowsable(EditorBrowsableState.Always)> _
    Public Overrides Property Text() As String
        Get
            Return m_strPropText
        End Get
        Set(ByVal Value As String)
            ' Set new property value
            m_strPropText = Value
            ' Repaint button
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Reads always return None and writes are discarded; the attributes keep it out of the
    ''' designer and editor, leaving BorderWidth and BorderColor to style the border.
    ''' </summary>
    <Browsable(False), _
     EditorBrowsable(EditorBrowsableState.Never), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property BorderStyle() As BorderStyle
        Get
            Return BorderStyle.None
        End Get
        Set(ByVal value As BorderStyle)
        End Set
    End Property

    ' Width of borders in pixels

    Private m_sngPropBorderWidth As Single = 1

    ''' <summary>
    ''' Zero or less turns the border off in PaintControl; otherwise the pen width is twice this
    ''' value minus one, e.g. 1 gives 1 and 3 gives 5.
    ''' </summary>
    <Browsable(True), _
    Category("Appearance"), _
    Description("Width, in pixels, of button borders."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(GetType(Single), "1"), _
    EditorBrowsable(EditorBrowsableState.Always)> _
    Public Property BorderWidth() As Single
        Get
            Return m_sngPropBorderWidth
        End Get
        Set(ByVal Value As Single)
            ' Set new property value
            m_sngPropBorderWidth = Value
            ' Repaint button
            Invalidate()
        End Set
    End Property

    ' Color for borders

    Dim m_cPropBorderColor As Color = System.Drawing.Color.Black

    ''' <summary>
    ''' The timer tick assigns this through the property at the flip's half point, which also
    ''' triggers a repaint.
    ''' </summary>
    <Browsable(True), _
    Category("Appearance"), _
    Description("Color to draw borders with."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(GetType(Color), "Black"), _
    EditorBrowsable(EditorBrowsableState.Always)> _
    Public Property BorderColor() As Color
        Get
            Return m_cPropBorderColor
        End Get
        Set(ByVal Value As Color)
            ' Set new property value
            m_cPropBorderColor = Value
            ' Repaint button 
            Me.Invalidate()
        End Set
    End Property

    ' Main text color
    Dim m_cPropForeColor As Color = System.Drawing.Color.Black
    <Browsable(True), _
    Category("Appearance"), _
    Description("Color to draw captions with."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(GetType(Color), "Black"), _
    EditorBrowsable(EditorBrowsableState.Always)> _
    Public Overrides Property ForeColor() As Color
        Get
            Return m_cPropForeColor
        End Get
        Set(ByVal Value As Color)
            ' Set new property value
            m_cPropForeColor = Value
            ' Repaint button 
            Me.Invalidate()
        End Set
    End Property

    ' Outline color
    Dim m_cPropForeColorOutline As Color = System.Drawing.Color.Transparent

    ''' <summary>
    ''' With the default Transparent the outline stroke is still drawn but shows nothing until a
    ''' color is set.
    ''' </summary>
    <Browsable(True), _
    Category("Appearance"), _
    Description("Color to draw caption outlines with."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(GetType(Color), "Transparent"), _
    EditorBrowsable(EditorBrowsableState.Always)> _
    Public Property ForeColorOutline() As Color
        Get
            Return m_cPropForeColorOutline
        End Get
        Set(ByVal Value As Color)
            ' Set new property value
            m_cPropForeColorOutline = Value
            ' Repaint button 
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Keeps its own flag alongside the base Visible: OnPaint skips drawing while the flag is
    ''' false, and the timer tick updates both when an animation changes visibility.
    ''' </summary>
    <Browsable(True), _
    Category("Appearance"), _
    Description("Determines whether or not the control is visible at runtime."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(True), _
    EditorBrowsable(EditorBrowsableState.Always)> _
    Public Overloads Property Visible() As Boolean
        Get
            Return m_blnPropVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Set new property value
            m_blnPropVisible = Value

            MyBase.Visible = Value

            Me.Invalidate()
        End Set
    End Property

    ' Outline width
    Dim m_sngPropForeOutlineWidth As Single = 1.5

    ''' <summary>
    ''' DrawButtonText strokes with twice this width and then fills the glyphs, so the fill hides
    ''' the inner half and roughly this width of outline shows outside.
    ''' </summary>
    <Browsable(True), _
    Category("Appearance"), _
    Description("Width of caption outlines."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(1.5F), _
    EditorBrowsable(EditorBrowsableState.Always)> _
    Public Property ForeOutlineWidth() As Single
        Get
            Return m_sngPropForeOutlineWidth
        End Get
        Set(ByVal Value As Single)
            ' Set new property value
            m_sngPropForeOutlineWidth = Value
            ' Repaint button 
            Me.Invalidate()
        End Set
    End Property

#End Region


#Region "Private Variables"
    ''' <summary>
    ''' Staged values from Animate, applied by the timer tick once half the animation time has
    ''' passed.
    ''' </summary>
    Private m_imgNewImage As Image
    Private m_blnNewVisible As Boolean
    Private m_strNewtext As String
    Private m_sNewSize As Size
    Private m_cNewBorderColor As Color
    ''' <summary>
    ''' Delay in milliseconds, measured on swTimer, before the flip starts moving.
    ''' </summary>
    Private m_intAnimateStart As Integer
    ''' <summary>
    ''' Flip duration in milliseconds; zero makes PaintControl draw full size and the next tick
    ''' apply the staged values and stop at once.
    ''' </summary>
    Private m_intAnimateTarget As Integer

    ''' <summary>
    ''' Shared clock: Animate restarts it, PaintControl and the tick both read it, and it is reset
    ''' when an animation finishes or hides the control.
    ''' </summary>
    Private swTimer As New Stopwatch

#End Region

#Region "Public Procedures"

    ''' <summary>
    ''' Only stores targets and starts timing; nothing changes on screen until the timer ticks.
    ''' Calling it mid-animation overwrites the staged values and restarts from full size.
    ''' </summary>
    Public Sub Animate(ByVal imgTargetImage As Image, _
                       ByVal blnTargetVisiblity As Boolean, _
                       ByVal strTargetText As String, _
                       ByVal sTargetSize As Size, _
                       ByVal cTargetBorderColor As Color, _
                       ByVal intAnimateTime As Integer, Optional ByVal intAnimationOffset As Integer = 0)

        m_imgNewImage = imgTargetImage
        m_blnNewVisible = blnTargetVisiblity
        m_strNewtext = strTargetText
        m_sNewSize = sTargetSize
        m_cNewBorderColor = cTargetBorderColor

        m_intAnimateStart = intAnimationOffset
        m_intAnimateTarget = intAnimateTime

        timAnimation.Enabled = True

        swTimer.Reset()
        swTimer.Start()

    End Sub

#End Region

#Region "Protected Procedures"

    Private m_blnPropVisible As Boolean = True

    ''' <summary>
    ''' Nothing is drawn while the private visibility flag is false, e.g. after an animation hid the
    ''' control.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If m_blnPropVisible Then
            PaintControl(e.Graphics)
        End If
    End Sub 'OnPaint

    ''' <summary>
    ''' Left empty because PaintControl fills the whole area with BackColor in its buffer; a base
    ''' erase would paint the area twice and can flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Do not paint background
    End Sub


    Private Sub PaintControl(ByVal gCanvas As Graphics)
        gCanvas.PageUnit = GraphicsUnit.Pixel

        ' The frame is composed in a bitmap the size of the control and drawn once at the end, so
        ' a half-drawn frame is never shown.
        Using bBuffer = New Bitmap(Me.Width, Me.Height, gCanvas)
            Using gGraphic = Graphics.FromImage(bBuffer)

                Using bBack As New SolidBrush(Me.BackColor)
                    gGraphic.FillRectangle(bBack, New Rectangle(New Point(0, 0), New Size(Me.Width, Me.Height)))
                End Using

                ' New code to calculate the flip
                gGraphic.TextRenderingHint = TextRenderingHint.AntiAlias
                gGraphic.SmoothingMode = SmoothingMode.AntiAlias

                Dim sngSplit As Single
                Dim sngFlipSize As Single
                Dim rDrawRect As Rectangle
                ' With a positive duration the drawing height follows the clock; otherwise the
                ' full control rectangle is used.
                If (Me.m_intAnimateTarget > 0) Then
                    ' Calculate the transition
                    sngSplit = Math.Max(Math.Min((swTimer.ElapsedMilliseconds - m_intAnimateStart) / m_intAnimateTarget, 1.0), 0)


                    ' [FLIP IT ]
                    sngFlipSize = Math.Abs(CSng(0.5 - Math.Cos(sngSplit * Math.PI) / 2.0) - 0.5) * 2
                    ' The flip factor reduces to |cos(split*pi)|: 1 at the start, 0 at the
                    ' midpoint, 1 at the end; split 0.25 gives about 0.71. The rectangle keeps
                    ' full width and is centred vertically: Height 40 and factor 0.5 give top 10,
                    ' height 20.
                    rDrawRect = New Rectangle(New Point(0, CInt((0.5 - sngFlipSize / 2) * Height)), New Size(Width, CInt(Height * sngFlipSize)))


                Else
                    sngSplit = 0
                    sngFlipSize = 1
                    rDrawRect = New Rectangle(New Point(0, 0), New Size(Width, Height))
                End If

                ' Draw image on button
                If Not Me.Image Is Nothing Then
                    ' The image is stretched into the flipped rectangle, so it squashes vertically
                    ' as the flip proceeds.
                    gGraphic.DrawImage(m_imgPropImage, rDrawRect)
                End If

                ' Set up variables
                rDrawRect.Width -= 1
                ' Shrinking by one pixel keeps DrawRectangle's right and bottom edges inside the
                ' bitmap, since it covers width+1 by height+1 pixels; the text layout uses the
                ' same rectangle.
                rDrawRect.Height -= 1

                DrawButtonText(gGraphic, rDrawRect, sngFlipSize)

                ' Draw borders around button
                If m_sngPropBorderWidth > 0 Then
                    ' The pen is centred on the rectangle edge, so part of each stroke falls
                    ' outside the bitmap; doubling the width makes up for that lost outer part.
                    Using pDraw As New System.Drawing.Pen(m_cPropBorderColor, m_sngPropBorderWidth * 2 - 1)
                        gGraphic.DrawRectangle(pDraw, rDrawRect)
                    End Using
                End If

                gCanvas.DrawImageUnscaled(bBuffer, New Point(0, 0))
            End Using
        End Using



    End Sub

    ''' <summary>
    ''' Builds the caption as a path so it can be both outlined and filled, centred in rRect with
    ''' character trimming.
    ''' </summary>
    Private Sub DrawButtonText(ByVal gCanvas As Graphics, ByVal rRect As Rectangle, ByVal sngFlipSize As Single)
        ' Draw caption
        Using gPath As New GraphicsPath()
            Using bBrush As New SolidBrush(Me.m_cPropForeColor)
                Using pPen As New Pen(m_cPropForeColorOutline, m_sngPropForeOutlineWidth * 2)
                    Using sfFormat As New StringFormat()
                        ' Scales y by the flip factor about the control's centre line: y =
                        ' Height/2 stays put, and with Height 40 and factor 0.5 a point at y 10
                        ' moves to 0.5*10 + 10 = 15.
                        Using mMatrix As New Matrix(1, 0, 0, sngFlipSize, 0, (1 - sngFlipSize) * Height / 2)
                            sfFormat.Alignment = StringAlignment.Center
                            sfFormat.Trimming = Character
                            sfFormat.LineAlignment = StringAlignment.Center
                            gPath.AddString(m_strPropText, Me.Font.FontFamily, Me.Font.Style, Me.Font.Size, rRect, sfFormat)
                            gPath.Transform(mMatrix)
                            ' Stroked before the fill so the fill covers the inner half of the
                            ' outline.
                            gCanvas.DrawPath(pPen, gPath)
                            gCanvas.FillPath(bBrush, gPath)
                        End Using
                    End Using
                End Using
            End Using
        End Using

    End Sub

    Private Sub timAnimation_Tick(sender As Object, e As System.EventArgs) Handles timAnimation.Tick

        Dim lCurrentTime As Long = swTimer.ElapsedMilliseconds

        ' With offset 0 and duration 400 this holds from 200 ms, when the flip height is near
        ' zero, so the swap is hidden; it repeats on each later tick until the end branch stops
        ' the timer.
        If lCurrentTime >= m_intAnimateStart + Me.m_intAnimateTarget / 2 Then
            m_imgPropImage = m_imgNewImage
            m_strPropText = m_strNewtext

            m_blnPropVisible = m_blnNewVisible
            Me.Size = m_sNewSize
            Me.BorderColor = m_cNewBorderColor
            MyBase.Visible = m_blnNewVisible

            ' Hiding ends the animation here: the second half never plays and the clock is reset.
            If Not m_blnNewVisible Then
                timAnimation.Enabled = False
                swTimer.Stop()
                swTimer.Reset()
            End If
        End If

        ' Comes after the half-point block so that when both hold on one tick, the staged image is
        ' copied before its staging field is cleared.
        If lCurrentTime >= m_intAnimateStart + Me.m_intAnimateTarget Then
            m_imgNewImage = Nothing
            timAnimation.Enabled = False
            swTimer.Stop()
            swTimer.Reset()
        End If

        ' Repaints each tick so the flip follows the clock; once the clock is reset elapsed reads
        ' 0, which draws full size.
        Me.Invalidate()
    End Sub

#End Region

End Class
