Imports System.ComponentModel

''' <summary>Custom button control that auto-sizes its font to fit any given text</summary>
Public Class AutoFontButton

    Inherits Control


#Region " Declarations "
    ''' <summary>The default <see cref="P:GalneVan.AutoFontButton.FontSizeMax"/> value</summary>
    Private m_sngFontSizeMax As Single = 14

    ''' <summary>The default <see cref="P:GalneVan.AutoFontButton.FontSizeMin"/> value</summary>
    Private m_sngFontSizeMin As Single = 8

    ''' <summary>Whether the button uses (and draws) the system defined BackColor, or the user defined BackColor (custom drawing)</summary>
    Private m_blnUsevisualStyleBackColor As Boolean = True

    ''' <summary>Stores the visual style render used when styling is enabled</summary>
    <ThreadStatic> _
    Private m_vsrStyleRenderer As System.Windows.Forms.VisualStyles.VisualStyleRenderer

    ''' <summary>Whether or not the mouse button is down over the control</summary>
    Private m_blnIsMouseDown As Boolean
    ''' <summary>Whether or not the mouse is positioned over the control</summary>
    Private m_blnIsMouseOver As Boolean
#End Region


#Region " Properties "
    ''' <summary>Sets the maximum font size that is used on the button's text</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Browsable(True)> _
    <Category("Appearance")> _
    <DefaultValue(14.0F)> _
    <Description("The maximum font size to increase the button to.")> _
    Public Property FontSizeMax() As Single
        Get
            Return Me.m_sngFontSizeMax
        End Get
        Set(ByVal value As Single)

            'Only use the passed value if it differs from the set value
            If Not Object.Equals(Me.m_sngFontSizeMax, value) Then

                ' The value is stored as given and read at the next paint, where sizes are rounded
                ' to whole points.
                Me.m_sngFontSizeMax = value

                'Redraw the button to reflect the changes
                Me.Invalidate()


            End If

        End Set
    End Property

    ''' <summary>Sets the minimum font size that is used on the button's text</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Browsable(True)> _
    <Category("Appearance")> _
    <DefaultValue(8.0F)> _
    <Description("The minimum font size to decrease the button to.")> _
    Public Property FontSizeMin() As Single
        Get
            Return Me.m_sngFontSizeMin
        End Get
        Set(ByVal value As Single)

            'Only use the pased value if it differs from the set value
            If Not Object.Equals(Me.m_sngFontSizeMin, value) Then

                Me.m_sngFontSizeMin = value

                'Redraw the button to reflect the changes
                Me.Invalidate()

            End If

        End Set
    End Property

    ''' <summary>Sets the background color for the button</summary>
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)

            ' Setting BackColor always switches off UseVisualStyleBackColor, so to return to the
            ' system colour set UseVisualStyleBackColor to True after any BackColor assignment,
            ' not before it.
            MyBase.BackColor = value

            'Override default non-style mode
            Me.UseVisualStyleBackColor = False

            ' Still needed when the flag was already False, because the flag setter then does not
            ' invalidate.
            Me.Invalidate()

        End Set
    End Property

    ''' <summary>Determines whether or not the the system defined BackColor is used</summary>
    Public Property UseVisualStyleBackColor() As Boolean
        Get
            Return Me.m_blnUsevisualStyleBackColor
        End Get
        Set(ByVal value As Boolean)

            'Only use the passed value if it differs from the set value
            If Not Object.Equals(Me.m_blnUsevisualStyleBackColor, value) Then

                Me.m_blnUsevisualStyleBackColor = value

                'Inform the control to redraw
                Me.Invalidate()

            End If

        End Set
    End Property

#End Region


#Region " Constructor "

    ''' <summary>Creates a new instance of the <see cref="T:GalneVan.AutoFontButton">class</see>, setting the appropriate style flags</summary>
    Public Sub New()
        MyBase.New()

        ' Opaque skips background erasing since OnPaint covers the whole client area; ResizeRedraw
        ' repaints on every resize so the font size is recomputed for the new bounds;
        ' StandardClick lets the control raise Click itself.
        Me.SetStyle(ControlStyles.Opaque _
                    Or ControlStyles.ResizeRedraw _
                    Or ControlStyles.StandardClick _
                    Or ControlStyles.OptimizedDoubleBuffer _
                    Or ControlStyles.SupportsTransparentBackColor, True)

    End Sub

#End Region


#Region " Overrides "

    ''' <summary>Updates the CreateParams that will be used to create the handle for the control</summary>
    ''' <remarks>This is used to update the ClassName used in the native CreateWindow call, thus providing
    ''' a means to utilize BUTTON styles, but still keeping it hidden to provide the auto-sizing font
    ''' functionality</remarks>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get

            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams

            'Use the button class so the button will be styled
            cp.ClassName = "BUTTON"

            'This control draws itself so conditionally append the Owner Drawn Style
            If Me.GetStyle(ControlStyles.UserPaint) Then

                cp.Style = cp.Style Or &HB ' Owner Draw

            End If

            Return cp

        End Get

    End Property


    ''' <summary>Forces the control to be redrawn, with the appropriate states, when the mouse enters the control client area.</summary>
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)

        Me.m_blnIsMouseOver = True

        'Redraw the button
        MyBase.OnMouseEnter(e)
        Me.Invalidate()

    End Sub

    ''' <summary>Forces the control to be redrawn, with the appropriate states, when the mouse leaves the control client area.</summary>
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)

        Me.m_blnIsMouseOver = False
        MyBase.OnMouseLeave(e)
        Me.Invalidate()

    End Sub

    ''' <summary>Forces the control to be redrawn, with the appropriate states, when the mouse is pressed on the control.</summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        Me.m_blnIsMouseDown = True
        MyBase.OnMouseDown(e)
        Me.Invalidate()


    End Sub

    ''' <summary>Forces the control to be redrawn, with the appropriate states, when the mouse is released on the control.</summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

        Me.m_blnIsMouseDown = False
        MyBase.OnMouseUp(e)
        Me.Invalidate()

    End Sub


    Protected Overrides Sub OnGotFocus(e As EventArgs)

        MyBase.OnGotFocus(e)
        Me.Invalidate()

    End Sub


    Protected Overrides Sub OnLostFocus(e As EventArgs)

        MyBase.OnLostFocus(e)
        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)

        MyBase.OnFontChanged(e)

        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)

        MyBase.OnTextChanged(e)
        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        Dim psState As System.Windows.Forms.VisualStyles.PushButtonState = Me.GetButtonState()

        'This button needs to draw the background due to the 
        'visual style rendering bug in .NET, in the PUSHBUTTON states


        'If the drawing surface is partially transparent, draw the parent background
        If ButtonRenderer.IsBackgroundPartiallyTransparent(psState) Then

            ButtonRenderer.DrawParentBackground(e.Graphics, Me.ClientRectangle, Me)

        End If

        Dim rContentRect As Rectangle

        'Check the VisualStyle status
        'If visual styles as enabled, render the background, otherwise use the default
        If (Application.RenderWithVisualStyles) Then
            Me.InitializeVisualStyleRenderer(psState)

            Me.m_vsrStyleRenderer.DrawBackground(e.Graphics, Me.ClientRectangle)

            rContentRect = m_vsrStyleRenderer.GetBackgroundContentRectangle(e.Graphics, Me.ClientRectangle)

        Else

            e.Graphics.Clear(Me.BackColor)
            ControlPaint.DrawButton(e.Graphics, Me.ClientRectangle, Me.ConvertToButtonState(psState))

            ' Without a theme there is no content rectangle to ask for, so the classic bevel is
            ' skipped by a 4 pixel inset: a 100 x 40 client area gives 92 x 32 at (4, 4).
            rContentRect = Rectangle.Inflate(Me.ClientRectangle, -4, -4)

        End If

        Dim rPadding As Rectangle = rContentRect

        'If using a custom back color and not in visualMode, draw the background with
        'the defined color. Note: This needs to be called after drawing the parent background
        'to ensure the control isn't entirely transparent when BackColor's alpha channel has been set.
        If (Not Me.m_blnUsevisualStyleBackColor) Then

            Using fill As SolidBrush = New SolidBrush(Me.BackColor)
                ' Only the content area is filled, leaving the themed border around it intact.
                e.Graphics.FillRectangle(fill, rContentRect)
            End Using

        End If

        ' Measured against the same rectangle, with the same centring and trailing-space flags,
        ' that DrawButtonText uses; if one changes the other must follow or the chosen size will
        ' not match the drawn text.
        Dim sngBestFontSize As Single = GetFontSize(e.Graphics, Me.Font, Me.Text, rPadding, Me.m_sngFontSizeMin, Me.m_sngFontSizeMax)

        ' Paint handlers run after the background and before the text and focus rectangle, so the
        ' text is drawn on top of anything they draw.
        MyBase.OnPaint(e)

        'Use manual drawing due to .NET Framework Bug #87761
        'https://connect.microsoft.com/VisualStudio/feedback/details/87761
        Using fScaled As New Font(Me.Font.FontFamily, sngBestFontSize, Me.Font.Style)
            ' Disabled buttons draw their text in the system grey instead of ForeColor.
            DrawButtonText(e.Graphics,
                           Me.Text,
                           fScaled,
                           If(Me.Enabled, Me.ForeColor, SystemColors.GrayText),
                           New RectangleF(rPadding.X, rPadding.Y, rPadding.Width, rPadding.Height))

        End Using

        If Me.Focused Then
            ' Drawn last so the dotted rectangle sits above the text.
            ControlPaint.DrawFocusRectangle(e.Graphics, rContentRect)
        End If

    End Sub

#End Region


#Region " Methods "

    Private Sub InitializeVisualStyleRenderer(ByVal intState As Integer)

        ' The renderer is created once and afterwards only re-pointed at the new state with
        ' SetParameters, saving an allocation on every paint. The PushButtonState value is passed
        ' straight through as the theme state number.
        If (Me.m_vsrStyleRenderer Is Nothing) Then
            Me.m_vsrStyleRenderer = New System.Windows.Forms.VisualStyles.VisualStyleRenderer(System.Windows.Forms.VisualStyles.VisualStyleElement.Button.PushButton.Normal.ClassName, System.Windows.Forms.VisualStyles.VisualStyleElement.Button.PushButton.Normal.Part, intState)
        Else
            Me.m_vsrStyleRenderer.SetParameters(System.Windows.Forms.VisualStyles.VisualStyleElement.Button.PushButton.Normal.ClassName, System.Windows.Forms.VisualStyles.VisualStyleElement.Button.PushButton.Normal.Part, intState)

        End If

    End Sub

    ''' <summary>Converts a <see cref="T:System.Windows.Forms.VisualStyles.PushButtonState">PushButtonState</see>
    ''' to a <see cref="T:System.Windows.Forms.ButtonState">ButtonState</see></summary>
    ''' <param name="pbsState">The <see cref="T:System.Windows.Forms.VisualStyles.PushButtonState">PushButtonState</see> to convert.</param>
    ''' <returns>A <see cref="T:System.Windows.Forms.ButtonState">ButtonState</see> value representing the
    ''' converted state from the original <paramref name="pbsState">PushButtonState</paramref>.</returns>
    Private Function ConvertToButtonState(ByVal pbsState As System.Windows.Forms.VisualStyles.PushButtonState) As System.Windows.Forms.ButtonState

        '.NET does not provide a method to convert the PushButtonState to ButtonState. The states
        'are very similar allowing for a conversion that is similiar to Control.SelectButtonState(). However,
        'a method to handle this conversion is not provided by .NET

        'When PushButtonState.Normal and PushButtonState.Hot is passed to DrawButton using ButtonState.Normal causes
        'the button to highlight on mouse hover.

        Select Case pbsState

            Case System.Windows.Forms.VisualStyles.PushButtonState.Pressed
                Return ButtonState.Pushed
            Case System.Windows.Forms.VisualStyles.PushButtonState.Disabled
                Return ButtonState.Inactive
            ' Default, like Hot, falls through to Normal, as ButtonState has no matching value.
            Case Else
                Return ButtonState.Normal

        End Select

    End Function

    ''' <summary>Gets the <see cref="T:System.Windows.Forms.VisualStyles.PushButtonState">PushButtonState</see>
    ''' that should be displayed for the control</summary>
    ''' <returns>The PushButtonState that should be displayed.</returns>
    Private Function GetButtonState() As System.Windows.Forms.VisualStyles.PushButtonState

        'Check the state(s)
        If Not Me.Enabled Then

            ' Disabled outranks pressed, and pressed outranks hover. Pressed lasts until
            ' OnMouseUp, so it stays while the button is held even after the pointer leaves, and
            ' any mouse button sets it.
            Return System.Windows.Forms.VisualStyles.PushButtonState.Disabled

        ElseIf m_blnIsMouseDown Then

            Return System.Windows.Forms.VisualStyles.PushButtonState.Pressed

        ElseIf m_blnIsMouseOver Then

            Return System.Windows.Forms.VisualStyles.PushButtonState.Hot

        Else

            Return System.Windows.Forms.VisualStyles.PushButtonState.Normal

        End If

    End Function

    ''' <summary>Gets the best font size for the button</summary>
    ''' <param name="gGraphics">The <see cref="T:System.Drawing.Graphics">Graphics</see> context used to draw the button.</param>
    ''' <param name="fBaseFont">The base <see cref="T:System.Drawing.Font">Font</see> used by the button.</param>
    ''' <param name="strText">The text within button</param>
    ''' <param name="rRect">The bounding position of the button.</param>
    ''' <param name="sngMinFont">The minimum font size</param>
    ''' <param name="sngMaxFont">The maximum font size.</param>
    ''' <returns>The font size</returns>
    Private Shared Function GetFontSize(ByVal gGraphics As Graphics, ByVal fBaseFont As Drawing.Font, ByVal strText As String, ByVal rRect As Rectangle, ByVal sngMinFont As Single, ByVal sngMaxFont As Single) As Single

        ' Sizes are tried in whole points, counting down from the maximum. CInt rounds to the
        ' nearest integer with ties to even, so a maximum of 12.5 starts at 12 and 13.5 starts at
        ' 14.
        Dim intFont As Integer = CInt(sngMaxFont)

        If Not String.IsNullOrWhiteSpace(strText) Then

            'Define the StringFormatting used by the button
            Using stringFormat As New StringFormat(StringFormatFlags.MeasureTrailingSpaces)
                stringFormat.Alignment = StringAlignment.Center
                stringFormat.LineAlignment = StringAlignment.Center

                Dim sizeTest As SizeF

                Do

                    ' Only the family name and style are carried over from the base font; each
                    ' trial font is disposed before the next size is tried.
                    Using testFont = New Drawing.Font(fBaseFont.Name, intFont, fBaseFont.Style)

                        ' Passing the width as the layout limit lets the text wrap onto several
                        ' lines, so the height check is what usually rejects a size.
                        sizeTest = gGraphics.MeasureString(strText, testFont, rRect.Width, stringFormat)

                    End Using

                    ' Stops at the first size whose wrapped text fits both dimensions, or at the
                    ' minimum even if the text still overflows there. The floor of 1 keeps the
                    ' next Font from being built with size 0, which throws. Example: minimum 8 and
                    ' maximum 14 tries 14, 13 down to 8, and returns 8 if none fit. A minimum at
                    ' or above the starting size ends the search on the first pass.
                    If intFont = 1 OrElse intFont <= sngMinFont OrElse (sizeTest.Width <= rRect.Width AndAlso sizeTest.Height <= rRect.Height) Then
                        Exit Do
                    End If

                    intFont -= 1

                Loop
                Return intFont

            End Using


        Else

            ' Blank or whitespace text skips measuring and returns the maximum unrounded.
            Return sngMaxFont

        End If


    End Function

    ''' <summary>Draws the text that should appear at the center of the button</summary>
    ''' <param name="gGraphics">The <see cref="T:System.Drawing.Graphics">Graphics</see> context to draw text to.</param>
    ''' <param name="strText">The text to draw.</param>
    ''' <param name="fFont">The <see cref="T:System.Drawing.Font">Font</see> used to draw the text.</param>
    ''' <param name="cForeColor">The <see cref="T:System.Drawing.Color">Color</see> for the text</param>
    ''' <param name="rRect">The bounding rectangle to draw the text within.</param>
    Private Shared Sub DrawButtonText(ByVal gGraphics As Graphics, ByVal strText As String, ByVal fFont As Font, ByVal cForeColor As Color, ByVal rRect As RectangleF)

        Using textBrush As New SolidBrush(cForeColor)

            'Define the StringFormatting used by the button
            Using stringFormat As New StringFormat(StringFormatFlags.MeasureTrailingSpaces)

                stringFormat.Alignment = StringAlignment.Center
                stringFormat.LineAlignment = StringAlignment.Center

                ' The hint stays set on this Graphics for the rest of the paint.
                gGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                gGraphics.DrawString(strText, fFont, textBrush, rRect, stringFormat)

            End Using

        End Using

    End Sub

#End Region


End Class
