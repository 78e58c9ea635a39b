''' <summary>
''' Paints a button from a cached bitmap that is kept in step with the button's state. Hover,
''' left-button press, check state, Text, ForeColor and Font changes each call RedrawBackBuffer and
''' then Invalidate, so the bitmap is current before OnPaint copies it to the screen. The bitmap is
''' recreated at the client size on each resize and created on demand in OnPaint if it is missing. A
''' click checks this button and unchecks every other CustomOptionButton under the same parent, so
''' sibling buttons act as one radio group.
''' </summary>
Public Class CustomOptionButton
    Inherits System.Windows.Forms.Control
    Private m_blnHovered As Boolean = False
    Private m_blnPressed As Boolean = False
    Private m_blnChecked As Boolean = False

    ''' <summary>
    ''' Cached image of the whole client area; it stays Nothing until the first resize or paint, and
    ''' after a resize to zero width or height; Dispose releases it.
    ''' </summary>
    Private m_bBackBuffer As Bitmap

    Public Property Checked As Boolean
        Get
            Return m_blnChecked
        End Get
        Set(value As Boolean)
            ' The buffer is redrawn only on a real change, so UncheckOthers does no drawing for
            ' siblings that are already unchecked.
            If (Not Object.Equals(m_blnChecked, value)) Then
                m_blnChecked = value
                RedrawBackBuffer()
                Invalidate()
            End If
        End Set
    End Property

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' The background is not erased because the bitmap covers the whole client area, and
        ' built-in double buffering is turned off because the bitmap already serves that purpose.
        SetStyle(ControlStyles.Opaque, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, False)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.UserPaint, True)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If (disposing AndAlso m_bBackBuffer IsNot Nothing) Then
            m_bBackBuffer.Dispose()
            m_bBackBuffer = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Back Buffer will need to be redrawn
    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        m_blnHovered = True
        RedrawBackBuffer()
        Invalidate()
    End Sub

    'Back Buffer will need to be redrawn
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        m_blnHovered = False
        RedrawBackBuffer()
        Invalidate()
    End Sub

    'Back Buffer will need to be redrawn
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' This is a bitwise test, so only the left button changes the pressed look; the base
        ' handler still receives every button.
        If ((e.Button And MouseButtons.Left) <> 0) Then
            m_blnPressed = True
            RedrawBackBuffer()
            Invalidate()
        End If
    End Sub

    'Back Buffer will need to be redrawn
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        If ((e.Button And MouseButtons.Left) <> 0) Then
            m_blnPressed = False
            RedrawBackBuffer()
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnClick(e As EventArgs)
        ' The checked state is set before the siblings are unchecked and before the base class
        ' raises Click, so Click handlers see the final state; clicking a checked button keeps it
        ' checked rather than toggling it.
        Checked = True
        UncheckOthers()
        MyBase.OnClick(e)
    End Sub

    'Back Buffer will need to be redrawn
    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)

        'Resets the backbuffer
        If (m_bBackBuffer IsNot Nothing) Then
            m_bBackBuffer.Dispose()
            m_bBackBuffer = Nothing
        End If

        'Creates the back buffer at the new size and redraws it
        If (Me.ClientSize.Width > 0 AndAlso Me.ClientSize.Height > 0) Then
            m_bBackBuffer = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
            ' No Invalidate is called here because the ResizeRedraw style already repaints the
            ' control after a resize.
            RedrawBackBuffer()
        End If
    End Sub

    'Back Buffer will need to be redrawn
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        RedrawBackBuffer()
        Invalidate()
    End Sub

    'Back Buffer will need to be redrawn
    Protected Overrides Sub OnForeColorChanged(e As EventArgs)
        MyBase.OnForeColorChanged(e)
        RedrawBackBuffer()
        Invalidate()
    End Sub

    'Back Buffer will need to be redrawn
    Protected Overrides Sub OnFontChanged(e As EventArgs)
        MyBase.OnFontChanged(e)
        RedrawBackBuffer()
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If (m_bBackBuffer Is Nothing) Then
            ' The buffer is created here when painting happens before any resize has produced one.
            m_bBackBuffer = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
            RedrawBackBuffer()
        End If

        e.Graphics.DrawImageUnscaledAndClipped(m_bBackBuffer, Me.ClientRectangle)
    End Sub

    Private Sub RedrawBackBuffer()
        If (m_bBackBuffer Is Nothing) Then
            Exit Sub
        End If

        Dim rect As New Rectangle(New Point(0, 0), m_bBackBuffer.Size)

        Using g As Graphics = Graphics.FromImage(m_bBackBuffer)
            ' Each size check stops drawing once the remaining area is empty, so a very small
            ' control keeps only the layers drawn so far.
            If (rect.Width <= 0 OrElse rect.Height <= 0) Then
                Exit Sub
            End If

            'Draw Outer Border
            g.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
            ' Inflate shrinks the rectangle on every side; a 100x40 buffer gives a 98x38 fill area
            ' at (1,1), and the later Inflate(-2, -2) leaves a 94x34 text area at (3,3).
            rect.Inflate(-1, -1)

            If (rect.Width <= 0 OrElse rect.Height <= 0) Then
                Exit Sub
            End If

            'Draw Inside (Fill)
            Using brBackColour As New SolidBrush(GetBackColor)
                g.FillRectangle(brBackColour, rect)
            End Using
            rect.Inflate(-2, -2)

            If (rect.Width <= 0 OrElse rect.Height <= 0) Then
                Exit Sub
            End If

            'Draw ForeColour (Text)
            Using sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

                Using brTextColour As New SolidBrush(Me.ForeColor)
                    g.DrawString(Me.Text, Me.Font, brTextColour, rect, sf)
                End Using
            End Using
        End Using
    End Sub

    Private Function GetBackColor() As Color
        ' Pressed takes priority over checked, and checked over hovered, so a checked button shows
        ' the pressed colour while it is held down.
        If m_blnPressed Then
            Return System.Drawing.Color.FromKnownColor(KnownColor.ControlDark)
        ElseIf m_blnChecked Then
            Return System.Drawing.Color.LightGreen
        ElseIf m_blnHovered Then
            Return System.Drawing.Color.LightGray
        Else
            Return System.Drawing.Color.FromKnownColor(KnownColor.Control)
        End If
    End Function

    Private Sub UncheckOthers()
        Dim ctlParent As System.Windows.Forms.Control = Me.Parent

        If ctlParent IsNot Nothing Then
            For Each Control As System.Windows.Forms.Control In ctlParent.Controls
                ' Only direct siblings of this type are unchecked, and ReferenceEquals keeps the
                ' button from unchecking itself.
                If TypeOf Control Is CustomOptionButton AndAlso Not Object.ReferenceEquals(Control, Me) Then
                    CType(Control, CustomOptionButton).Checked = False
                End If
            Next
        End If
    End Sub

End Class
