' A push button that paints itself entirely. It keeps a 24-bit back buffer the size of the client
' area and tracks a pressed flag from the left mouse button. On paint, it renders a bordered,
' filled, centred-text image into the buffer and then copies it to the screen. The appearance and
' Enabled setters, mouse presses and resizes set the redraw flag and invalidate. The drawing is
' done by the shared RenderButton, which chooses colours from the state and can be called by other
' code with any Graphics and rectangle.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text

''' <summary>
''' A simple rendering, button
''' </summary>
<DefaultEvent("Click")>
Public Class SimpleButton
    Inherits Control

    ''' <summary>
    ''' Button states
    ''' </summary>
    Public Enum ButtonStateEnum

        Normal

        Pressed

        Disabled

    End Enum

#Region "Member Variables"

    Private m_cBorderColor As Color = Color.Black

    Private m_intBorderWidth As Integer = 1

    ''' <summary>
    ''' True between a left-button press and the release on this control; OnPaint uses it to choose
    ''' the Pressed state.
    ''' </summary>
    Private m_blnPressed As Boolean

    ''' <summary>
    ''' Off-screen 24-bit RGB image, with no alpha channel, sized to the client area. RenderButton
    ''' draws into it and OnPaint copies it to the screen.
    ''' </summary>
    Private m_bBackBuffer As Bitmap

    ''' <summary>
    ''' While True, OnPaint renders the button into the buffer again before copying it.
    ''' </summary>
    Private m_blnNeedRedraw As Boolean

#End Region

#Region "Properties"

    ''' <inheritdoc/>
    <DefaultValue(True)>
    <Category("Behavior")>
    <Description("Indicated whether the control is enabled.")>
    Public Overloads Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            If MyClass.Enabled.Equals(value) = False Then
                MyBase.Enabled = value
                m_blnNeedRedraw = True
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The color of the control border
    ''' </summary>
    <DefaultValue(GetType(Color), "Black")>
    <Category("Appearance")>
    <Description("The border color of the component.")>
    Public Property BorderColor As Color
        Get
            Return m_cBorderColor
        End Get
        Set(value As Color)
            If m_cBorderColor.Equals(value) = False Then
                m_cBorderColor = value
                m_blnNeedRedraw = True
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The width of the border, in pixels
    ''' </summary>
    <DefaultValue(1)>
    <Category("Appearance")>
    <Description("The border width of the component.")>
    Public Property BorderWidth As Integer
        Get
            Return m_intBorderWidth
        End Get
        Set(value As Integer)
            ' A width of zero draws no border lines and gives the fill and text the whole
            ' rectangle; RenderButton shows how the width insets the fill.
            If m_intBorderWidth.Equals(value) = False Then
                m_intBorderWidth = value
                m_blnNeedRedraw = True
                Invalidate()
            End If
        End Set
    End Property

    ''' <inheritdoc/>
    <DefaultValue(GetType(Color), "Control")>
    <Category("Appearance")>
    <Description("The background color of the component.")>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            If MyClass.BackColor.Equals(value) = False Then
                MyBase.BackColor = value
                m_blnNeedRedraw = True
                Invalidate()
            End If
        End Set
    End Property

    ''' <inheritdoc/>
    <DefaultValue(GetType(Color), "ControlText")>
    <Category("Appearance")>
    <Description("The foreground color of the component.")>
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            If MyClass.ForeColor.Equals(value) = False Then
                MyBase.ForeColor = value
                m_blnNeedRedraw = True
                Invalidate()
            End If
        End Set
    End Property

    ''' <inheritdoc/>
    <DefaultValue("")>
    <Category("Appearance")>
    <Description("The text associated with the control.")>
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            If MyClass.Text.Equals(value) = False Then
                MyBase.Text = value
                m_blnNeedRedraw = True
                Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        'Std setup for drawing lib tools, singlebuffer provides more control over when the background is erased
        MyClass.DoubleBuffered = False
        MyClass.ResizeRedraw = True

        ' With UserPaint and AllPaintingInWmPaint, all drawing happens in OnPaint. The empty
        ' OnPaintBackground means the buffer copy is the only thing that paints the client area.
        MyClass.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

        ' A Bitmap needs a positive width and height, so otherwise allocation waits for OnResize
        ' or OnPaint.
        If MyClass.ClientSize.Width > 0 AndAlso MyClass.ClientSize.Height > 0 Then
            m_bBackBuffer = New Bitmap(MyClass.ClientSize.Width, MyClass.ClientSize.Height, PixelFormat.Format24bppRgb)
            m_blnNeedRedraw = True
        End If
    End Sub

    ''' <summary>
    ''' The back buffer is released only on explicit disposal, and the field is cleared so a later
    ''' paint would create a fresh one.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso m_bBackBuffer IsNot Nothing Then
            m_bBackBuffer.Dispose()
            m_bBackBuffer = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Events"

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' Example: going from 75x23 to 90x23 replaces the buffer with a 90x23 one and flags a
        ' redraw. A zero width or height keeps the old buffer. An unchanged size keeps the buffer
        ' and its drawn contents.
        If m_bBackBuffer IsNot Nothing Then
            If MyClass.ClientSize.Width > 0 AndAlso MyClass.ClientSize.Height > 0 Then
                If MyClass.ClientSize.Width <> m_bBackBuffer.Width OrElse MyClass.ClientSize.Height <> m_bBackBuffer.Height Then
                    m_bBackBuffer.Dispose()
                    m_bBackBuffer = New Bitmap(MyClass.ClientSize.Width, MyClass.ClientSize.Height, PixelFormat.Format24bppRgb)
                    m_blnNeedRedraw = True
                End If
            End If
        ElseIf MyClass.ClientSize.Width > 0 AndAlso MyClass.ClientSize.Height > 0 Then
            m_bBackBuffer = New Bitmap(MyClass.ClientSize.Width, MyClass.ClientSize.Height, PixelFormat.Format24bppRgb)
            m_blnNeedRedraw = True
        End If
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' The bitwise And of the button flags is non-zero, and so True, only when the left button
        ' is part of the event; right and middle clicks leave the pressed look unchanged.
        If e.Button And Windows.Forms.MouseButtons.Left Then
            m_blnPressed = True
            m_blnNeedRedraw = True
            Invalidate()
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        If e.Button And Windows.Forms.MouseButtons.Left Then
            m_blnPressed = False
            m_blnNeedRedraw = True
            Invalidate()
        End If
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnPaintBackground(e As System.Windows.Forms.PaintEventArgs)
        'We just ignore the background
        'By itself ignoring the background will cause transparent text, therefore we also set the style
        'So all the background rendering happens in the onpaint via a double buffer
    End Sub

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        If m_bBackBuffer Is Nothing Then
            m_bBackBuffer = New Bitmap(MyClass.ClientSize.Width, MyClass.ClientSize.Height, PixelFormat.Format24bppRgb)
            m_blnNeedRedraw = True
        End If
        If m_bBackBuffer IsNot Nothing Then
            'Do we need to redraw the scene?
            If m_blnNeedRedraw = True Then
                Using gGraphic As Graphics = Graphics.FromImage(m_bBackBuffer)
                    'Draw me here
                    If MyClass.Enabled = True Then
                        If m_blnPressed = True Then
                            RenderButton(gGraphic, Text, Font, ClientRectangle, ForeColor, BackColor, m_cBorderColor, m_intBorderWidth, ButtonStateEnum.Pressed)
                        Else
                            RenderButton(gGraphic, Text, Font, ClientRectangle, ForeColor, BackColor, m_cBorderColor, m_intBorderWidth, ButtonStateEnum.Normal)
                        End If
                    Else
                        RenderButton(gGraphic, Text, Font, ClientRectangle, ForeColor, BackColor, m_cBorderColor, m_intBorderWidth, ButtonStateEnum.Disabled)
                    End If
                    ' Flush pushes any pending drawing into the bitmap before the Graphics is
                    ' disposed and the buffer is copied.
                    gGraphic.Flush()
                End Using
            End If
            'Draw the final buffer to the screen
            e.Graphics.DrawImageUnscaled(m_bBackBuffer, 0, 0)
        End If
    End Sub

#End Region

#Region "Overridable Functions"

    ''' <summary>
    ''' Over-ridable rendering, draws a solid fill rect control
    ''' </summary>
    Public Shared Sub RenderButton(gGraphics As Graphics, strText As String, fFont As Font, rRect As Rectangle, cForeColor As Color, cBackColor As Color, cBorderColor As Color, intBorderWidth As Integer, Optional bseState As ButtonStateEnum = ButtonStateEnum.Normal)
        'Calculate colors
        Dim cBorderColorTemp, cBackColorTemp, cFontColor As Color
        ' Pressed multiplies each channel by 1.25: (200,100,40) becomes (250,125,50), a 220
        ' channel clamps at 255, and black stays black. Disabled first reduces a colour to its
        ' grey luminance, then averages it with (64,64,64). White gives 255, then 159.5, which
        ' rounds to 160.
        Select Case bseState
            Case ButtonStateEnum.Normal
                cBorderColorTemp = cBorderColor
                cBackColorTemp = cBackColor
                cFontColor = cForeColor
            ' The helper functions build colours from red, green and blue only, so the Pressed and
            ' Disabled colours are fully opaque whatever alpha the inputs carry.
            Case ButtonStateEnum.Pressed
                cBorderColorTemp = ModulateColor(cBorderColor, 1.25)
                cBackColorTemp = ModulateColor(cBackColor, 1.25)
                cFontColor = ModulateColor(cForeColor, 1.25)
            Case ButtonStateEnum.Disabled
                Dim cDisableColor As Color = Color.FromArgb(64, 64, 64)
                cBorderColorTemp = TweenColor(AverageColor(cBorderColor), cDisableColor, 0.5)
                cBackColorTemp = TweenColor(AverageColor(cBackColor), cDisableColor, 0.5)
                cFontColor = TweenColor(AverageColor(cForeColor), cDisableColor, 0.5)
        End Select

        Using pPen As Pen = New Pen(cBorderColorTemp), bBackgroundBrush As New SolidBrush(cBackColorTemp), bFontBrush As New SolidBrush(cFontColor)
            ' Text is centred both ways. HotkeyPrefix.Hide stops an ampersand from showing and
            ' does not underline the character that follows it.
            Using sfFormat As StringFormat = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .HotkeyPrefix = HotkeyPrefix.Hide}
                ' Each pass draws a 1-pixel outline one pixel further inside; the -1 is needed
                ' because a rectangle drawn with a 1-pixel pen covers Width+1 pixels. Example:
                ' rRect (0,0,100,30) with width 2 draws (0,0,99,29), then (1,1,97,27).
                For intLine As Integer = 0 To intBorderWidth - 1
                    gGraphics.DrawRectangle(pPen, New Rectangle(rRect.X + intLine, rRect.Y + intLine, rRect.Width - (intLine * 2) - 1, rRect.Height - (intLine * 2) - 1))
                Next

                ' The fill and text area starts just inside the last border line. In the example
                ' above it is (2,2,96,26); with a border width of 0 it is the whole rectangle.
                Dim r As Rectangle = New Rectangle(rRect.X + intBorderWidth, rRect.Y + intBorderWidth, rRect.Width - (intBorderWidth * 2), rRect.Height - (intBorderWidth * 2))
                gGraphics.FillRectangle(bBackgroundBrush, r)
                'Text
                gGraphics.DrawString(strText, fFont, bFontBrush, r, sfFormat)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Converts a colour to grey using the luminance weights 0.3, 0.59 and 0.11 for red, green and
    ''' blue. Pure red (255,0,0) gives 76.5, which the Integer conversion rounds to the even value
    ''' 76. Clamping keeps the result within 0 to 255.
    ''' </summary>
    Private Shared Function AverageColor(cColor As Color) As Color
        Dim intValue As Integer = (cColor.R * 0.3) + (cColor.G * 0.59) + (cColor.B * 0.11)
        Return Color.FromArgb(Math.Min(Math.Max(intValue, 0), 255), Math.Min(Math.Max(intValue, 0), 255), Math.Min(Math.Max(intValue, 0), 255))
    End Function

    ''' <summary>
    ''' Scales each channel by sngAmount and clamps it to 0 to 255; amounts above 1 brighten and
    ''' amounts below 1 darken.
    ''' </summary>
    Private Shared Function ModulateColor(cColor As Color, sngAmount As Single) As Color
        Dim intR, intG, intB As Integer
        intR = cColor.R * sngAmount
        intG = cColor.G * sngAmount
        intB = cColor.B * sngAmount

        Return Color.FromArgb(Math.Min(Math.Max(intR, 0), 255), Math.Min(Math.Max(intG, 0), 255), Math.Min(Math.Max(intB, 0), 255))
    End Function

    ''' <summary>
    ''' Linear blend per channel: a ratio of 1 returns cColor1, 0 returns cColor2 and 0.5 gives the
    ''' midpoint, with the result clamped to 0 to 255.
    ''' </summary>
    Private Shared Function TweenColor(cColor1 As Color, cColor2 As Color, sngRatio As Single) As Color
        Dim intR, intG, intB As Integer
        intR = cColor1.R * sngRatio + cColor2.R * (1 - sngRatio)
        intG = cColor1.G * sngRatio + cColor2.G * (1 - sngRatio)
        intB = cColor1.B * sngRatio + cColor2.B * (1 - sngRatio)

        Return Color.FromArgb(Math.Min(Math.Max(intR, 0), 255), Math.Min(Math.Max(intG, 0), 255), Math.Min(Math.Max(intB, 0), 255))
    End Function

#End Region

End Class
