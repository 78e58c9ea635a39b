' Draws a themed push-button that shows an operator name in its upper area and, stacked from the
' bottom edge, up to three small lines: sale state, running total and terminal name. Each property
' setter calls Invalidate only when the stored value actually changes. Painting goes through
' PaintControl, which draws everything into an offscreen bitmap and copies it to the screen in one
' step. The focus and mouse handlers record pointer and button state in fields, and GetButtonState
' turns those fields into the visual-style state used by the next paint.
Imports System.ComponentModel

''' <summary>
''' Makes Click the event the forms designer wires up when the control is double-clicked.
''' </summary>
<DefaultEvent("Click")>
Public Class ucHotCashierButton

    ''' <summary>
    ''' Used both to shrink the drawing rectangle and to inset each small text line; with a width of
    ''' 120, text lines run from x=5 and are 110 wide.
    ''' </summary>
    Private Const INTERNAL_PADDING As Integer = 5

    Private m_strPropOperatorName As String = ""
    Private m_intPropOperatorCode As Integer = 0
    ''' <summary>
    ''' Nothing means no terminal is assigned, which hides both the terminal line and the
    ''' Serving/Tendering line.
    ''' </summary>
    Private m_strPropTerminal As String = Nothing
    ''' <summary>
    ''' Nothing hides the running-total line, while its slot still takes up vertical space.
    ''' </summary>
    Private m_decPropSaleTotal As Nullable(Of Decimal) = Nothing
    Private m_blnPropInTender As Boolean
    Private m_fPropFontSmall As New Font("Microsoft Sans Serif", 8.25!)

    ''' <summary>
    ''' Updated by the mouse handlers and read only by GetButtonState to choose the pressed, hot or
    ''' normal look.
    ''' </summary>
    Private m_blnMouseDown As Boolean
    Private m_intMouseX As Integer
    Private m_intMouseY As Integer
    Private m_blnMouseInside As Boolean

    ''' <summary>
    ''' Hidden from the property grid and IntelliSense, and not used for painting.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Public Property EntryID As Integer

    Public Property OperatorName() As String
        Get
            Return m_strPropOperatorName
        End Get
        Set(ByVal strValue As String)
            If m_strPropOperatorName <> strValue Then
                m_strPropOperatorName = strValue
                Invalidate()
            End If
        End Set
    End Property

    Public Property OperatorCode() As Integer
        Get
            Return m_intPropOperatorCode
        End Get
        Set(ByVal intValue As Integer)
            If m_intPropOperatorCode <> intValue Then
                m_intPropOperatorCode = intValue
                Invalidate()
            End If
        End Set
    End Property

    Public Property Terminal() As String
        Get
            Return m_strPropTerminal
        End Get
        Set(ByVal strValue As String)
            ' In VB, comparing Nothing with "" using <> counts them as equal, so the explicit null
            ' checks make a change from Nothing to "" or back still repaint.
            If (m_strPropTerminal Is Nothing AndAlso strValue IsNot Nothing) OrElse (m_strPropTerminal IsNot Nothing AndAlso strValue Is Nothing) OrElse (strValue IsNot Nothing AndAlso m_strPropTerminal <> strValue) Then
                m_strPropTerminal = strValue
                Invalidate()
            End If
        End Set
    End Property

    Public Property SaleTotal() As Nullable(Of Decimal)
        Get
            Return m_decPropSaleTotal
        End Get
        Set(ByVal decValue As Nullable(Of Decimal))
            ' Nullable Equals counts two Nothing values as equal and a value against Nothing as
            ' different, so clearing the total still repaints.
            If Not m_decPropSaleTotal.Equals(decValue) Then
                m_decPropSaleTotal = decValue
                Invalidate()
            End If
        End Set
    End Property

    Public Property InTender() As Boolean
        Get
            Return m_blnPropInTender
        End Get
        Set(ByVal blnValue As Boolean)
            If Not m_blnPropInTender.Equals(blnValue) Then
                m_blnPropInTender = blnValue
                Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("Appearance")>
    <Description("Font to use when displaying sale information on the button.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(GetType(Font), "Microsoft Sans Serif, 8.25pt")>
    Public Property FontSmall() As Font
        Get
            Return m_fPropFontSmall
        End Get
        Set(ByVal fValue As Font)
            ' Font.Equals compares the font's attributes, so assigning a new but identical Font
            ' does not trigger a repaint.
            If Not m_fPropFontSmall.Equals(fValue) Then
                m_fPropFontSmall = fValue
                Invalidate()
            End If
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Visible = True Then
            PaintControl(e.Graphics)
        End If
    End Sub

    ''' <summary>
    ''' Left empty because PaintControl fills the background itself inside the bitmap; a separate
    ''' erase here would cause visible flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'Do nothing
    End Sub

    Private Sub PaintControl(ByVal gCanvas As Graphics)
        Dim rRect As Rectangle
        Dim sngCurrLine As Single

        gCanvas.PageUnit = GraphicsUnit.Pixel

        ' The working rectangle we draw to. It starts off as the client rectangle.
        rRect = New Rectangle(New Point(ClientRectangle.Left, ClientRectangle.Top), New Size(ClientRectangle.Width, ClientRectangle.Height))
        ' The whole control is composed in this bitmap and copied to the screen once, further
        ' down, so partial drawing is never shown.
        Using bmpDoubleBuffer As New Bitmap(Width, Height, gCanvas)
            Using gDoubleBuffer As Graphics = Graphics.FromImage(bmpDoubleBuffer)
                Using bBackBrush As New SolidBrush(BackColor), bFrontBrush As New SolidBrush(ForeColor)
                    'Erase the background
                    gDoubleBuffer.FillRectangle(bBackBrush, New Rectangle(New Point(0, 0), New Size(Width, Height)))
                    gDoubleBuffer.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    gDoubleBuffer.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                    ' Focused and the state from GetButtonState set the themed look, which is why
                    ' the focus and mouse handlers call Invalidate.
                    ButtonRenderer.DrawButton(gDoubleBuffer, rRect, Focused, GetButtonState())

                    ' Adjust the working rectangle to take into account the edges of the button and the padding
                    rRect.Inflate(-INTERNAL_PADDING, -INTERNAL_PADDING)
                    ' Text slots are stacked upward from the bottom, and each slot subtracts one
                    ' small-font height whether or not its text is drawn, so the positions never
                    ' shift. With a height of 80, padding of 5 and a font height of 13: state
                    ' 62–75, total 49–62, terminal 36–49, leaving sngCurrLine at 36.
                    sngCurrLine = rRect.Bottom

                    'Draw sale state (serving or tendering)
                    If m_strPropTerminal IsNot Nothing Then
                        If m_blnPropInTender Then
                            DrawText(gDoubleBuffer, bFrontBrush, m_fPropFontSmall, "Tendering", sngCurrLine, ClientRectangle.Left + INTERNAL_PADDING, ClientRectangle.Width - (INTERNAL_PADDING * 2))
                        Else
                            DrawText(gDoubleBuffer, bFrontBrush, m_fPropFontSmall, "Serving", sngCurrLine, ClientRectangle.Left + INTERNAL_PADDING, ClientRectangle.Width - (INTERNAL_PADDING * 2))
                        End If
                    End If
                    sngCurrLine -= m_fPropFontSmall.Height

                    'Draw running total
                    If m_decPropSaleTotal IsNot Nothing Then
                        ' CDec unwraps the nullable value, and "C" formats it using the current
                        ' culture's currency format.
                        DrawText(gDoubleBuffer, bFrontBrush, m_fPropFontSmall, CDec(m_decPropSaleTotal).ToString("C"), sngCurrLine, ClientRectangle.Left + INTERNAL_PADDING, ClientRectangle.Width - (INTERNAL_PADDING * 2))
                    End If
                    sngCurrLine -= m_fPropFontSmall.Height

                    'Draw terminal name (aka `workstation`)
                    If m_strPropTerminal IsNot Nothing Then
                        DrawText(gDoubleBuffer, bFrontBrush, m_fPropFontSmall, m_strPropTerminal, sngCurrLine, ClientRectangle.Left + INTERNAL_PADDING, ClientRectangle.Width - (INTERNAL_PADDING * 2))
                    End If
                    sngCurrLine -= m_fPropFontSmall.Height

                    'Draw operator name in the remaining space
                    If Not String.IsNullOrWhiteSpace(m_strPropOperatorName) Then
                        ' The name gets the space between the padded top and the highest small
                        ' line; in the example above, that is 36 − 5 = 31 pixels tall. It uses the
                        ' control's Font rather than FontSmall, and because NoWrap is not set, it
                        ' can wrap onto several lines.
                        rRect = New Rectangle(rRect.Left, rRect.Top, rRect.Width, CInt(sngCurrLine - rRect.Top))
                        Using sfValue As New StringFormat
                            sfValue.Alignment = StringAlignment.Center
                            sfValue.Trimming = StringTrimming.Character
                            sfValue.LineAlignment = StringAlignment.Near

                            gDoubleBuffer.DrawString(m_strPropOperatorName, Font, bFrontBrush, rRect, sfValue)
                        End Using
                    End If
                End Using
                gDoubleBuffer.Flush()
            End Using
            gCanvas.DrawImageUnscaled(bmpDoubleBuffer, New Point(0, 0))
        End Using
    End Sub

    Private Sub DrawText(ByVal gCanvas As Graphics, ByVal bBrush As Brush, ByVal fFont As Font, ByVal strText As String, ByVal sngBottom As Single, ByVal sngLeft As Single, ByVal sngWidth As Single)
        Dim rLine As RectangleF

        ' Builds a one-line box whose bottom edge is sngBottom. NoWrap keeps the text on that
        ' single line, and Character trimming cuts off text that is too wide.
        rLine = New RectangleF(sngLeft, sngBottom - fFont.Height, sngWidth, fFont.Height)

        Using sfLine As New StringFormat(StringFormatFlags.NoWrap)
            With sfLine
                .Alignment = StringAlignment.Center
                .Trimming = StringTrimming.Character
            End With

            gCanvas.DrawString(strText, fFont, bBrush, rLine, sfLine)
        End Using
    End Sub

    ''' <summary>
    ''' Repaints so the focus cue drawn by DrawButton follows focus changes.
    ''' </summary>
    Private Sub ucHotCashierButton_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        Invalidate()
    End Sub

    Private Sub ucHotCashierButton_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        Invalidate()
    End Sub

    Private Sub ucHotCashierButton_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Only the left button arms the pressed look; other buttons still cause a repaint but
        ' leave the state unchanged.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            m_blnMouseDown = True
            m_intMouseX = e.X
            m_intMouseY = e.Y
        End If

        Invalidate()
    End Sub

    Private Sub ucHotCashierButton_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        m_blnMouseInside = True

        Invalidate()
    End Sub

    Private Sub ucHotCashierButton_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        m_blnMouseInside = False

        Invalidate()
    End Sub

    ''' <summary>
    ''' The position is recorded even when no button is down, so GetButtonState's hit test always
    ''' uses the latest point during a drag.
    ''' </summary>
    Private Sub ucHotCashierButton_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        m_intMouseX = e.X
        m_intMouseY = e.Y

        ' If not in a mouse down we don't need to invalidate as its not pushed anyway.
        If m_blnMouseDown Then Invalidate()
    End Sub

    Private Sub ucHotCashierButton_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            m_blnMouseDown = False
            m_intMouseX = e.X
            m_intMouseY = e.Y
        End If

        Invalidate()
    End Sub

    ''' <summary>
    ''' Checks are made in priority order: disabled, then a held button, then hover, then normal.
    ''' For example, with the left button held and the pointer dragged to (-3, 10), the point lies
    ''' outside ClientRectangle, so the button shows as Hot instead of Pressed.
    ''' </summary>
    Private Function GetButtonState() As VisualStyles.PushButtonState

        If Not Enabled Then
            Return VisualStyles.PushButtonState.Disabled
        ElseIf m_blnMouseDown Then
            ' If the mouse is still within the bounds, then treat this as pushed
            ' otherwise we'll just treat this as hot as if this is pressed and the
            ' mouse dragged off then it won't be pressed anymore
            If ClientRectangle.Contains(m_intMouseX, m_intMouseY) Then
                Return VisualStyles.PushButtonState.Pressed
            Else
                Return VisualStyles.PushButtonState.Hot
            End If
        ElseIf m_blnMouseInside Then
            ' Otherwise check to see if the mouse is currently inside the control
            ' If so treat as hot
            Return VisualStyles.PushButtonState.Hot
        Else
            ' Otherwise back to the normal state
            Return VisualStyles.PushButtonState.Normal
        End If
    End Function

End Class
