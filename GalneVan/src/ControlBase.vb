' Abstract base for owner-drawn WinForms controls that render through a private back-buffer
' bitmap. The Enabled, BackColor, ForeColor and Text setters call ScheduleRedraw only when the
' value changes, which sets the redraw flag and invalidates. On paint, the buffer is created if
' absent. When the flag is set, the subclass's Redraw draws into the buffer, which is then copied
' to the screen at the origin. OnResize keeps the buffer matched to the client size, and Dispose
' releases it.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text

Public MustInherit Class ControlBase
    Inherits Control

#Region "Member Variables"

    ''' <summary>
    ''' Off-screen 32-bit ARGB image the size of the client area. Redraw draws into it and OnPaint
    ''' copies it to the screen. It stays Nothing until the client area first has a positive size or
    ''' the control is first painted.
    ''' </summary>
    Private m_bBackBuffer As Bitmap
    ''' <summary>
    ''' Set whenever the buffer is replaced or a drawn property changes; while it is True, OnPaint
    ''' calls Redraw into the buffer before copying it.
    ''' </summary>
    Private m_blnNeedRedraw As Boolean

#End Region

#Region "Properties"

    ''' <inheritdoc />
    <DefaultValue(True)>
    <Category("Behavior")>
    <Description("Indicates whether the control is enabled.")>
    Public Overloads Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            ' The current value is compared first, so assigning the same value neither reaches the
            ' base setter nor forces a repaint.
            If MyClass.Enabled.Equals(value) = False Then
                MyBase.Enabled = value
                ScheduleRedraw()
            End If
        End Set
    End Property

    ''' <inheritdoc />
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
                ScheduleRedraw()
            End If
        End Set
    End Property

    ''' <inheritdoc />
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
                ScheduleRedraw()
            End If
        End Set
    End Property

    ''' <inheritdoc />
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
                ScheduleRedraw()
            End If
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        'Std setup for drawing lib tools, singlebuffer provides more control over when the background is erased
        MyClass.DoubleBuffered = False
        MyClass.ResizeRedraw = True

        ' UserPaint plus AllPaintingInWmPaint routes all drawing through OnPaint. With the empty
        ' OnPaintBackground, nothing erases the client area before the buffer is copied over it.
        MyClass.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)

        ' A Bitmap cannot have a zero width or height, so the buffer is only allocated for a
        ' positive size; otherwise creation waits for OnResize or OnPaint.
        If MyClass.ClientSize.Width > 0 AndAlso MyClass.ClientSize.Height > 0 Then
            m_bBackBuffer = New Bitmap(MyClass.ClientSize.Width, MyClass.ClientSize.Height, PixelFormat.Format32bppArgb)
            m_blnNeedRedraw = True
        End If
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Subclasses call this after changing any state their Redraw depends on, so the next paint
    ''' re-renders the buffer instead of only copying its old contents.
    ''' </summary>
    Protected Sub ScheduleRedraw()
        m_blnNeedRedraw = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The bitmap is released only on explicit disposal. Clearing the field makes a later
        ' OnResize or OnPaint allocate a new bitmap rather than touch a disposed one.
        If disposing AndAlso m_bBackBuffer IsNot Nothing Then
            m_bBackBuffer.Dispose()
            m_bBackBuffer = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "OnEvent"

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' Example: growing from 100x50 to 120x50 disposes the old buffer and creates a 120x50 one
        ' with a redraw. A zero height keeps the existing buffer as it is. An unchanged size keeps
        ' both the buffer and its drawn contents.
        If m_bBackBuffer IsNot Nothing Then
            If MyClass.ClientSize.Width > 0 AndAlso MyClass.ClientSize.Height > 0 Then
                If MyClass.ClientSize.Width <> m_bBackBuffer.Width OrElse MyClass.ClientSize.Height <> m_bBackBuffer.Height Then
                    m_bBackBuffer.Dispose()
                    m_bBackBuffer = New Bitmap(MyClass.ClientSize.Width, MyClass.ClientSize.Height, PixelFormat.Format32bppArgb)
                    m_blnNeedRedraw = True
                End If
            End If
        ElseIf MyClass.ClientSize.Width > 0 AndAlso MyClass.ClientSize.Height > 0 Then
            m_bBackBuffer = New Bitmap(MyClass.ClientSize.Width, MyClass.ClientSize.Height, PixelFormat.Format32bppArgb)
            m_blnNeedRedraw = True
        End If
        ' The control is invalidated on every resize, whether or not the buffer changed.
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaintBackground(e As System.Windows.Forms.PaintEventArgs)
        'We just ignore the background
        'By itself ignoring the background will cause transparent text, therefore we also set the style
        'So all the background rendering happens in the onpaint via a double buffer
    End Sub

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        ' Lazy creation covers a control that is painted before any resize has given it a buffer.
        If m_bBackBuffer Is Nothing Then
            m_bBackBuffer = New Bitmap(MyClass.ClientSize.Width, MyClass.ClientSize.Height, PixelFormat.Format32bppArgb)
            m_blnNeedRedraw = True
        End If
        If m_bBackBuffer IsNot Nothing Then
            'Do we need to redraw the scene?
            If m_blnNeedRedraw = True Then
                Using gGraphic As Graphics = Graphics.FromImage(m_bBackBuffer)
                    'Draw me here
                    Redraw(gGraphic)
                End Using
            End If
            'Draw the final buffer to the screen
            e.Graphics.DrawImageUnscaled(m_bBackBuffer, 0, 0)
        End If
    End Sub

#End Region

#Region "Abstract Methods"

    ''' <summary>
    ''' Subclasses draw the full control image here onto the back-buffer Graphics. Pixels left
    ''' untouched keep their earlier contents, transparent black in a new buffer, because the
    ''' background is never erased separately.
    ''' </summary>
    Protected MustOverride Sub Redraw(gGraphics As Graphics)

#End Region

End Class
