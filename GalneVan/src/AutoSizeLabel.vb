' Draws a label whose single line of text grows one point at a time until it would fill the client
' area, less a small margin, or pass an optional maximum size. The property setters store a value
' and request a repaint. The border style instead rebuilds the window handle, because CreateParams
' turns the border and the horizontal alignment into native window style bits. Redraw measures and
' draws on the graphics it is given. Two shared helpers split a ContentAlignment into the
' horizontal and vertical StringAlignment used both for drawing and for the style bits.
Imports System.Drawing.Text
Imports System.ComponentModel

''' <summary>Custom label control that auto-sizes its font to fit any given text</summary>
Public Class AutoSizeLabel

    Inherits ControlBase


#Region " Constants "

    ''' <summary>
    ''' Margins subtracted from the client width and height in Redraw's fit test. A measured size at
    ''' or past ClientSize minus 2 counts as too big.
    ''' </summary>
    Private Const MARGIN_H As Single = 2
    Private Const MARGIN_V As Single = 2

#End Region


#Region " Declarations "

    Private m_caTextAlign As ContentAlignment = ContentAlignment.MiddleCenter
    Private m_intFontSizeMin As Integer? = 8
    ''' <summary>
    ''' Nothing means no upper limit. In Redraw the comparison against Nothing yields Nothing, which
    ''' If treats as False, so only the size test ends the search.
    ''' </summary>
    Private m_intFontSizeMax As Integer? = Nothing
    Private m_bsBorderStyle As BorderStyle = BorderStyle.None

#End Region


#Region " Properties "

    ''' <summary>Sets where text will appear in the control</summary>
    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <Category("Display")>
    <Description("Sets where text will appear in the control")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(GetType(ContentAlignment), "MiddleCenter")>
    Public Property TextAlign As ContentAlignment
        Get
            Return m_caTextAlign
        End Get
        Set(value As ContentAlignment)
            ' Only repaints, since Redraw reads the alignment on each pass.
            If Not m_caTextAlign.Equals(value) Then
                m_caTextAlign = value

                Invalidate()

            End If
        End Set
    End Property
    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <Category("Display")>
    <Description("Determines the minimum font size to use")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(8)>
    Public Property FontSizeMin As Integer?

        Get
            Return m_intFontSizeMin
        End Get
        Set(value As Integer?)

            ' Nullable Equals treats two Nothing values as equal, so clearing an already empty
            ' value does not repaint.
            If Not m_intFontSizeMin.Equals(value) Then

                m_intFontSizeMin = value

                Invalidate()

            End If

        End Set

    End Property

    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <Category("Display")>
    <Description("Determines the maximum font size to use")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(GetType(Integer?), Nothing)>
    Public Property FontSizeMax As Integer?

        Get
            Return m_intFontSizeMax
        End Get
        Set(value As Integer?)

            If Not m_intFontSizeMax.Equals(value) Then

                m_intFontSizeMax = value

                Invalidate()

            End If

        End Set

    End Property


    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <Category("Display")>
    <Description("Determines the border style to render around the label")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(GetType(BorderStyle), "None")>
    Public Property BorderStyle As BorderStyle

        Get
            Return m_bsBorderStyle
        End Get
        Set(value As BorderStyle)


            If Not m_bsBorderStyle.Equals(value) Then

                m_bsBorderStyle = value

                'Force the control to be recreated
                'in order to have the styles applied
                RecreateHandle()


            End If

        End Set

    End Property

#End Region


#Region " Overrides "

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams

            'Horizontal Alignment
            Select Case GetHorizontalAlignment(m_caTextAlign)

                ' Near alignment adds no bit; Center and Far each set a different low style bit.
                Case StringAlignment.Center
                    cp.Style = cp.Style Or &H1

                Case StringAlignment.Far
                    cp.Style = cp.Style Or &H2

            End Select

            Select Case m_bsBorderStyle

                ' WS_BORDER draws a single-line border, while Fixed3D sets the WS_EX_CLIENTEDGE
                ' extended style instead; None adds neither.
                Case BorderStyle.FixedSingle
                    cp.Style = cp.Style Or &H800000

                Case BorderStyle.Fixed3D
                    cp.ExStyle = cp.ExStyle Or &H200

            End Select

            Return cp

        End Get
    End Property

#End Region


#Region " Constructor "

    Public Sub New()
        MyBase.New()

        ' With UserPaint, AllPaintingInWmPaint and Opaque, no background is erased before
        ' painting, so Redraw must clear the surface itself. ResizeRedraw repaints on every size
        ' change, which the font fit depends on.
        Me.SetStyle(ControlStyles.UserPaint _
                    Or ControlStyles.Opaque _
                    Or ControlStyles.ResizeRedraw _
                    Or ControlStyles.AllPaintingInWmPaint _
                    Or ControlStyles.OptimizedDoubleBuffer, True)

    End Sub

#End Region


#Region " Protected Methods "

    Protected Overrides Sub Redraw(gGraphics As Graphics)

        ' Read on every redraw, even for blank text; a FontSizeMin of Nothing starts the
        ' search from zero.
        Dim intFontSize As Integer = m_intFontSizeMin.GetValueOrDefault()

        'Only attempt to draw the text if a value exist in the text property
        If Not String.IsNullOrWhiteSpace(Me.Text) Then

            'Define the StringFormatting used by the control
            Using stringFormat As New StringFormat(StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)

                ' Last measured text size, compared against the client size minus the margins.
                Dim sizeText As SizeF

                stringFormat.Alignment = GetHorizontalAlignment(m_caTextAlign)
                stringFormat.LineAlignment = GetVerticalAlignment(m_caTextAlign)


                'assign font style and loop through the controls font size to find the best
                'possible size for the font, and fit it into the control's margins
                Dim efontStyle = Me.Font.Style
                Do

                    intFontSize += 1


                    ' The tested size is always one point above the counter, so with a minimum of
                    ' 8 the first pass measures 10 points.
                    Using testFont = New Drawing.Font(Me.Font.Name, intFontSize + 1, efontStyle)
                        ' Measuring from a point gives the unwrapped single-line extent, so a long
                        ' string shows up as too wide instead of wrapping into more height.
                        sizeText = gGraphics.MeasureString(Me.Text, testFont, New PointF(0, 0), stringFormat)
                    End Using

                    'Attempting to avoid unnecessary loop iterations
                    If sizeText.Width >= Me.ClientSize.Width - MARGIN_H _
                        OrElse sizeText.Height >= Me.ClientSize.Height - MARGIN_V _
                        OrElse intFontSize + 1 > m_intFontSizeMax Then

                        'reduce the font size to prevent overrun
                        intFontSize -= 1

                        ' Worked example with a minimum of 8: tests at 10 and 11 fit and 12
                        ' overflows, so the counter drops from 11 to 10 and the text is drawn at
                        ' 11, one point below the failing size. With a maximum of 12, the pass
                        ' testing 13 stops and draws at 12. If even the first test overflows, the
                        ' text is drawn at the minimum plus one.
                        Using finalFont = New Drawing.Font(Me.Font.Name, intFontSize + 1, efontStyle)

                            Using textBrush As New SolidBrush(Me.ForeColor)

                                ' The background is painted only here, once the size is chosen;
                                ' the measuring passes draw nothing.
                                gGraphics.Clear(BackColor)
                                ' Draws into the whole control bounds less one pixel, although
                                ' fitting used ClientSize. NoClip lets glyphs extend past this
                                ' rectangle.
                                gGraphics.DrawString(Me.Text, finalFont, textBrush, New RectangleF(0, 0, Me.Width - 1, Me.Height - 1), stringFormat)

                            End Using

                        End Using

                        Exit Do

                    End If

                Loop

            End Using

        Else

            ' Blank or whitespace-only text just fills the background.
            gGraphics.Clear(Me.BackColor)

        End If

    End Sub

#End Region


#Region " Private Methods "

    ''' <summary>
    ''' Picks the column of a ContentAlignment for StringFormat.Alignment and for the CreateParams
    ''' style bits.
    ''' </summary>
    Private Shared Function GetHorizontalAlignment(ByVal caTextAlign As ContentAlignment) As StringAlignment

        Select Case caTextAlign

            Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                Return StringAlignment.Near

            Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                Return StringAlignment.Center

            Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                Return StringAlignment.Far

            ' Undefined or combined flag values fall back to Center.
            Case Else
                Return StringAlignment.Center

        End Select

    End Function

    ''' <summary>
    ''' Picks the row of a ContentAlignment for StringFormat.LineAlignment; undefined values also
    ''' fall back to Center.
    ''' </summary>
    Private Shared Function GetVerticalAlignment(ByVal caTextAlign As ContentAlignment) As StringAlignment

        Select Case caTextAlign

            Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                Return StringAlignment.Near

            Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                Return StringAlignment.Center

            Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                Return StringAlignment.Far

            Case Else

                Return StringAlignment.Center


        End Select


    End Function

#End Region


End Class
