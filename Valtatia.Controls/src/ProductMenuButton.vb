' Draws a button that shows an outlined caption over a stretched image, and lets such buttons drag
' a payload onto one another. Most appearance properties keep their value in a private field and
' call Invalidate. OnPaint then runs PaintControl, which builds the button in a bitmap and calls
' DrawButtonText for the caption. UpdateProperties sets most of those fields in one call. A drag
' arms on a left press in OnMouseDown, starts in OnMouseMove once DragThreshold is passed, raising
' DragStart and wrapping its data in DropData, and disarms in OnMouseUp; another button's drag
' handlers accept only that wrapper and raise DataDropped.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

' 008's product menu (frmPopupProductMenu) creates it as GalneVan.ProductMenuButton.
Namespace Global.GalneVan
''' <summary>
''' A designer double-click on the control creates a Click handler.
''' </summary>
<DefaultEvent("Click")> _
Public Class ProductMenuButton

    Inherits Control

    ''' <summary>
    ''' Wraps a drag payload together with the button it came from, so drop targets can refuse a
    ''' drop onto the source. Because the class is private, only this class can create instances
    ''' that pass the GetDataPresent(GetType(DropData)) tests.
    ''' </summary>
    Private Class DropData

        Public ReadOnly Property DragSource() As ProductMenuButton
            Get
                Return Me._DragSource
            End Get
        End Property
        Private _DragSource As ProductMenuButton

        Public ReadOnly Property Data() As Object
            Get
                Return Me._Data
            End Get
        End Property
        Private _Data As Object

        Public Sub New(ByVal pmbDragSource As ProductMenuButton, ByVal objData As Object)
            Me._DragSource = pmbDragSource
            Me._Data = objData

        End Sub

    End Class

    ''' <summary>
    ''' Raised on the source once the pointer passes DragThreshold; a handler can set Cancel to stop
    ''' the drag or set Data to choose what is carried to the target.
    ''' </summary>
    Public Event DragStart(ByVal sender As Object, ByVal e As DragStartEventArgs)
    ''' <summary>
    ''' Raised on the target button with the Data that the source's DragStart handler supplied; the
    ''' source button itself isn't passed on.
    ''' </summary>
    Public Event DataDropped(ByVal sender As Object, ByVal e As DataDroppedEventArgs)

#Region "Features"

    ''' <summary>
    ''' Forwards to the inherited Size; the DefaultValue only tells the designer when to skip
    ''' serializing the value and doesn't size anything by itself.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("The size of the product button, in pixels.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(Size), "128, 128")> _
    Public Overloads Property Size() As Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As Size)
            MyBase.Size = value
        End Set
    End Property

    ''' <summary>
    ''' PaintControl stretches the image over the whole client area beneath the caption; with
    ''' Nothing, no image is drawn.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Data")> _
    <Description("Image to display on the button.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(Image), Nothing)> _
    Public Property Image() As Image
        Get
            Return m_imgPropImage
        End Get
        Set(ByVal value As Image)
            m_imgPropImage = value
            Invalidate()
        End Set
    End Property
    Private m_imgPropImage As Image

    ''' <summary>
    ''' Kept in its own field rather than in the inherited Text, and drawn by DrawButtonText as a
    ''' filled path.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Data")> _
    <Description("Text to display on the button.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue("")> _
    Public Overrides Property Text() As String
        Get
            Return m_strPropText
        End Get
        Set(ByVal value As String)
            m_strPropText = value
            Invalidate()
        End Set
    End Property
    Private m_strPropText As String = ""

    ''' <summary>
    ''' Always reads None and ignores writes, and is hidden from the designer and from
    ''' serialization; the border that is drawn comes from BorderWidth and BorderColor instead.
    ''' </summary>
    <Browsable(False)> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property BorderStyle() As BorderStyle
        Get
            Return BorderStyle.None
        End Get
        Set(ByVal value As BorderStyle)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' PaintControl strokes the border with a pen 2 × BorderWidth − 1 wide, centred on the client
    ''' edges, so roughly its outer half is clipped: a width of 3 gives a 5-pixel pen of which about
    ''' 2.5 pixels show. A width of zero or less draws no border.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("Width, in pixels, of button borders.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(Single), "1")> _
    Public Property BorderWidth() As Single
        Get
            Return m_sngPropBorderWidth
        End Get
        Set(ByVal value As Single)
            m_sngPropBorderWidth = value
            Invalidate()
        End Set
    End Property
    Private m_sngPropBorderWidth As Single = 1

    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("Color to draw borders with.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(Color), "Black")> _
    Public Property BorderColor() As Color
        Get
            Return m_cPropBorderColor
        End Get
        Set(ByVal value As Color)
            m_cPropBorderColor = value
            Invalidate()
        End Set
    End Property
    Private m_cPropBorderColor As Color = Color.Black

    ''' <summary>
    ''' Fill color of the caption path; it is stored in its own field, not in the inherited
    ''' ForeColor.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("Color to draw captions with.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(Color), "Black")> _
    Public Overrides Property ForeColor() As Color
        Get
            Return m_cPropForeColor
        End Get
        Set(ByVal value As Color)
            m_cPropForeColor = value
            Invalidate()
        End Set
    End Property
    Private m_cPropForeColor As Color = Color.Black

    ''' <summary>
    ''' Pen color of the caption outline; with the Transparent default, no outline shows until this
    ''' is changed.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("Color to draw caption outlines with.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(Color), "Transparent")> _
    Public Property ForeColorOutline() As Color
        Get
            Return m_cPropForeColorOutline
        End Get
        Set(ByVal value As Color)
            m_cPropForeColorOutline = value
            Invalidate()
        End Set
    End Property
    Private m_cPropForeColorOutline As Color = Color.Transparent

    ''' <summary>
    ''' With neither Overrides nor Overloads, this hides the inherited Visible by name. The setter
    ''' stores the flag that OnPaint checks and also sets the base property, so the control is
    ''' really shown or hidden.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("Determines whether or not the control is visible at runtine.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(True)> _
    Public Property Visible() As Boolean
        Get
            Return m_blnPropVisible
        End Get
        Set(ByVal value As Boolean)
            m_blnPropVisible = value
            MyBase.Visible = value
            Invalidate()
        End Set
    End Property
    Private m_blnPropVisible As Boolean = True

    ''' <summary>
    ''' PaintControl fills the whole bitmap with this color before drawing the image, so it shows
    ''' only where the image is absent or transparent.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("Color to draw button backgrounds with.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(Color), "White")> _
    Public Overrides Property BackColor() As Color
        Get
            Return m_cPropBackColor
        End Get
        Set(ByVal value As Color)
            m_cPropBackColor = value
            Invalidate()
        End Set
    End Property
    Private m_cPropBackColor As Color = Color.White

    ''' <summary>
    ''' DrawButtonText strokes the caption with a pen twice this width and then fills the glyphs
    ''' over it, hiding the pen's inner half: the default 1.5 gives a 3-pixel pen, of which 1.5
    ''' pixels stay visible outside the letters.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("Width of caption outlines.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(1.5F)> _
    Public Property ForeOutlineWidth() As Single
        Get
            Return m_sngPropForeOutlineWidth
        End Get
        Set(ByVal value As Single)
            m_sngPropForeOutlineWidth = value
            Invalidate()
        End Set
    End Property
    Private m_sngPropForeOutlineWidth As Single = 1.5

    ''' <summary>
    ''' DrawButtonText turns this into the horizontal and vertical StringFormat alignment.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Appearance")> _
    <Description("The position on the button that text will be displayed.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(GetType(ContentAlignment), "MiddleCenter")> _
    Public Property Alignment() As ContentAlignment
        Get
            Return m_caPropAlignment
        End Get
        Set(ByVal value As ContentAlignment)
            m_caPropAlignment = value
            Invalidate()
        End Set
    End Property
    Private m_caPropAlignment As ContentAlignment = ContentAlignment.MiddleCenter

    ''' <summary>
    ''' Controls both starting drags from this button and accepting drops onto it; drag events reach
    ''' the control only while the inherited AllowDrop is true.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Behaviour")> _
    <Description("When true, the user may begin a drag operation from this control.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(False)> _
    Public Property EnableDrag() As Boolean
        Get
            Return Me.m_blnEnableDrag
        End Get
        Set(ByVal value As Boolean)
            Me.m_blnEnableDrag = value
        End Set
    End Property
    Private m_blnEnableDrag As Boolean = False

    ''' <summary>
    ''' Each axis is tested with a strict greater-than: with 5, a press at (10, 10) followed by a
    ''' move to (15, 10) starts nothing, but a move to (16, 10) starts the drag.
    ''' </summary>
    <Browsable(True)> _
    <EditorBrowsable(EditorBrowsableState.Always)> _
    <Category("Behaviour")> _
    <Description("How many pixels the user must drag before a drag operation is triggered.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue(5)> _
    Public Property DragThreshold() As Integer
        Get
            Return m_intPropDragThreshold
        End Get
        Set(ByVal value As Integer)
            m_intPropDragThreshold = value

        End Set
    End Property
    Private m_intPropDragThreshold As Integer = 5

#End Region

    ''' <summary>
    ''' Writes most appearance fields directly, skipping the per-property Invalidate calls, and asks
    ''' for one repaint at the end. Size and Font go through their properties, so the inherited
    ''' resize and font handling still runs. The outline width arrives as Decimal and is converted
    ''' to Single. BorderWidth, EnableDrag and DragThreshold keep their values.
    ''' </summary>
    Public Sub UpdateProperties(ByVal imgTargetImage As Image, _
      ByVal blnTargetVisiblity As Boolean, _
      ByVal strTargetText As String, _
      ByVal sTargetSize As Size, _
      ByVal cTargetBorderColor As Color, _
      ByVal fFont As Font, _
      ByVal caAlignment As ContentAlignment, _
      ByVal cTextColor As Color, _
      ByVal cTextOutlineColor As Color, _
      ByVal decOutlineWidth As Decimal, _
      ByVal cBackColor As Color)

        ' Update the dependent properties    
        m_imgPropImage = imgTargetImage
        m_blnPropVisible = blnTargetVisiblity
        ' Both the flag that OnPaint reads and the base visibility have to change, as in the
        ' Visible setter.
        MyBase.Visible = blnTargetVisiblity
        m_strPropText = strTargetText
        Size = sTargetSize
        m_cPropBorderColor = cTargetBorderColor
        Font = fFont
        m_caPropAlignment = caAlignment
        m_cPropForeColor = cTextColor
        m_cPropForeColorOutline = cTextOutlineColor
        m_sngPropForeOutlineWidth = Convert.ToSingle(decOutlineWidth)
        m_cPropBackColor = cBackColor

        ' Force redraw
        Invalidate()

    End Sub

    ''' <summary>
    ''' The same without a size, for a button whose size its layout sets.
    ''' </summary>
    Public Sub UpdateProperties(ByVal imgTargetImage As Image, ByVal blnTargetVisiblity As Boolean, ByVal strTargetText As String, _
      ByVal cTargetBorderColor As Color, ByVal fFont As Font, ByVal caAlignment As ContentAlignment, _
      ByVal cTextColor As Color, ByVal cTextOutlineColor As Color, ByVal decOutlineWidth As Decimal, ByVal cBackColor As Color)
        ' Passes the current Size back in, so the assignment in the full overload leaves the size
        ' as it is.
        UpdateProperties(imgTargetImage, blnTargetVisiblity, strTargetText, Size, cTargetBorderColor, fFont, caAlignment, _
                         cTextColor, cTextOutlineColor, decOutlineWidth, cBackColor)
    End Sub

    ''' <summary>
    ''' Set by a left press while EnableDrag is on, and cleared on release, when a drag starts or
    ''' when it is cancelled; while it is set, X and Y hold the press point in client coordinates,
    ''' which OnMouseMove measures from.
    ''' </summary>
    Private m_blnIsMouseDown As Boolean
    Private m_intMouseDownX As Integer
    Private m_intMouseDownY As Integer

#Region "Events"

    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        If Me.m_blnEnableDrag Then
            If e.Button.HasFlag(MouseButtons.Left) Then
                ' Only a press while disarmed records the origin, so a press while already armed
                ' keeps the earlier point.
                If Not Me.m_blnIsMouseDown Then
                    Me.m_blnIsMouseDown = True
                    Me.m_intMouseDownX = e.X
                    Me.m_intMouseDownY = e.Y

                End If

            End If

        End If

    End Sub

    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        If Me.m_blnEnableDrag Then
            ' During a move e.Button holds every button that is down, so HasFlag still accepts a
            ' drag when other buttons are held along with the left one.
            If e.Button.HasFlag(MouseButtons.Left) Then
                If Me.m_blnIsMouseDown Then
                    ' Offsets from the press point; their sign doesn't matter because only their
                    ' absolute values are compared.
                    Dim dX As Integer = Me.m_intMouseDownX - e.X
                    Dim dY As Integer = Me.m_intMouseDownY - e.Y
                    ' The flag is cleared before DragStart is raised, so further moves can't start
                    ' a second drag until the button is pressed again.
                    If Math.Abs(dX) > Me.m_intPropDragThreshold _
                      OrElse Math.Abs(dY) > Me.m_intPropDragThreshold Then
                        ' Reset the flag
                        Me.m_blnIsMouseDown = False
                        ' Throw the event
                        Dim dse As New DragStartEventArgs
                        RaiseEvent DragStart(Me, dse)
                        ' DoDragDrop runs its own modal loop and returns only when the drop
                        ' completes or is cancelled. It offers only Move, with the handler's Data
                        ' wrapped together with this button as the source.
                        If Not dse.Cancel Then
                            ' Begin the drag operation
                            Me.DoDragDrop(New DropData(Me, dse.Data), DragDropEffects.Move)

                        Else
                            ' Dont allow drag
                            Me.m_blnIsMouseDown = False

                        End If

                    End If

                End If

            End If

        End If

    End Sub

    Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        If Me.m_blnEnableDrag Then
            If e.Button.HasFlag(MouseButtons.Left) Then
                ' Disarming on release matters because OnMouseDown records a new origin only while
                ' the flag is clear; a flag left set would keep the stale press point.
                If Me.m_blnIsMouseDown Then
                    Me.m_blnIsMouseDown = False

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Offers Move only for a DropData from a different button, so a button can't be dropped onto
    ''' itself, and any other data gets None. With EnableDrag off, the effect is left as the base
    ''' handler set it.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)

        If Me.m_blnEnableDrag Then
            If drgevent.Data.GetDataPresent(GetType(DropData)) Then
                If DirectCast(drgevent.Data.GetData(GetType(DropData)), DropData).DragSource IsNot Me Then
                    drgevent.Effect = DragDropEffects.Move

                Else
                    drgevent.Effect = DragDropEffects.None

                End If

            Else
                drgevent.Effect = DragDropEffects.None

            End If

        End If

    End Sub

    ''' <summary>
    ''' Repeats the DragEnter test because the effect is worked out again on every DragOver while
    ''' the pointer moves across the control.
    ''' </summary>
    Protected Overrides Sub OnDragOver(drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(drgevent)

        If Me.m_blnEnableDrag Then
            If drgevent.Data.GetDataPresent(GetType(DropData)) Then
                If DirectCast(drgevent.Data.GetData(GetType(DropData)), DropData).DragSource IsNot Me Then
                    drgevent.Effect = DragDropEffects.Move

                Else
                    drgevent.Effect = DragDropEffects.None

                End If

            Else
                drgevent.Effect = DragDropEffects.None

            End If

        End If

    End Sub

    Protected Overrides Sub OnDragDrop(drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(drgevent)

        If Me.m_blnEnableDrag Then
            If drgevent.Data.GetDataPresent(GetType(DropData)) Then
                ' The source is checked again so that DataDropped fires only on a different
                ' button; the target gets only the payload.
                If DirectCast(drgevent.Data.GetData(GetType(DropData)), DropData).DragSource IsNot Me Then
                    RaiseEvent DataDropped(Me, New DataDroppedEventArgs(DirectCast(drgevent.Data.GetData(GetType(DropData)), DropData).Data))

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' MyBase.OnPaint isn't called, so handlers attached to the Paint event don't run; while the
    ''' Visible flag is off, nothing is drawn.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        If m_blnPropVisible Then PaintControl(e.Graphics)

    End Sub

#End Region

    ''' <summary>
    ''' Builds the whole button in an off-screen bitmap and copies it to the screen in one call, so
    ''' half-drawn states never appear. Layers go background, stretched image, caption, then border,
    ''' so the border lies on top of everything.
    ''' </summary>
    Private Sub PaintControl(ByVal gCanvas As Graphics)

        gCanvas.PageUnit = GraphicsUnit.Pixel

        ' Passing the canvas gives the bitmap the canvas's resolution.
        Using pbMasterBuffer As New Bitmap(Me.Width, Me.Height, gCanvas)

            Using gBuffer As Graphics = Graphics.FromImage(pbMasterBuffer)

                Using sbBackBrush As New SolidBrush(m_cPropBackColor)
                    gBuffer.FillRectangle(sbBackBrush, _
                                          New Rectangle(New Point(0, 0), _
                                                        New Size(Me.Width, Me.Height)))
                End Using

                gBuffer.TextRenderingHint = TextRenderingHint.AntiAlias
                gBuffer.SmoothingMode = SmoothingMode.AntiAlias
                Dim rRect As New Rectangle(New Point(0, 0), New Size(Me.Width, Me.Height))

                ' Draw the image 
                If Me.Image IsNot Nothing Then gBuffer.DrawImage(m_imgPropImage, rRect)

                ' Get the control rect
                rRect.Width -= 1
                ' Shrinking by one puts DrawRectangle's right and bottom edges on the last pixel
                ' column and row: a 128-wide button gets its right edge at x = 127 instead of at
                ' 128, outside the bitmap. The caption is laid out in the same reduced rectangle.
                rRect.Height -= 1

                ' Draw the caption
                DrawButtonText(gBuffer, rRect)

                ' Draw the border
                If m_sngPropBorderWidth > 0 Then

                    ' The pen is centred on the rectangle, so roughly its outer half falls outside
                    ' the bitmap; see BorderWidth for the numbers.
                    Using pLinePen As New Pen(m_cPropBorderColor, (m_sngPropBorderWidth * 2) - 1)

                        gBuffer.DrawRectangle(pLinePen, rRect)

                    End Using

                End If

                ' Render to graphics
                gCanvas.DrawImageUnscaled(pbMasterBuffer, New Point(0, 0))

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Builds the caption as a GraphicsPath so that it can be stroked and filled separately. The
    ''' outline is drawn first and the fill second, so the fill covers the pen's inner half.
    ''' </summary>
    Private Sub DrawButtonText(ByVal gCanvas As Graphics, ByVal rRect As Rectangle)

        Using gpPath As New GraphicsPath

            Using sbBrush As New SolidBrush(m_cPropForeColor)

                Using pbPen As New Pen(m_cPropForeColorOutline, m_sngPropForeOutlineWidth * 2)

                    Using sfFormat As New StringFormat

                        ' Ignore whatever wont fit in display space
                        sfFormat.Trimming = StringTrimming.Character

                        ' Maps the nine ContentAlignment values to horizontal (Alignment) and
                        ' vertical (LineAlignment) placement; any other value leaves
                        ' StringFormat's Near defaults, which means top-left.
                        Select Case m_caPropAlignment
                            Case ContentAlignment.TopLeft
                                sfFormat.Alignment = StringAlignment.Near
                                sfFormat.LineAlignment = StringAlignment.Near

                            Case ContentAlignment.TopCenter
                                sfFormat.Alignment = StringAlignment.Center
                                sfFormat.LineAlignment = StringAlignment.Near

                            Case ContentAlignment.TopRight
                                sfFormat.Alignment = StringAlignment.Far
                                sfFormat.LineAlignment = StringAlignment.Near

                            Case ContentAlignment.MiddleLeft
                                sfFormat.Alignment = StringAlignment.Near
                                sfFormat.LineAlignment = StringAlignment.Center

                            Case ContentAlignment.MiddleCenter
                                sfFormat.Alignment = StringAlignment.Center
                                sfFormat.LineAlignment = StringAlignment.Center

                            Case ContentAlignment.MiddleRight
                                sfFormat.Alignment = StringAlignment.Far
                                sfFormat.LineAlignment = StringAlignment.Center

                            Case ContentAlignment.BottomLeft
                                sfFormat.Alignment = StringAlignment.Near
                                sfFormat.LineAlignment = StringAlignment.Far

                            Case ContentAlignment.BottomCenter
                                sfFormat.Alignment = StringAlignment.Center
                                sfFormat.LineAlignment = StringAlignment.Far

                            Case ContentAlignment.BottomRight
                                sfFormat.Alignment = StringAlignment.Far
                                sfFormat.LineAlignment = StringAlignment.Far

                        End Select

                        ' Draw the text
                        gpPath.AddString(m_strPropText, Me.Font.FontFamily, Me.Font.Style, Me.Font.Size, rRect, sfFormat)

                        ' Paint text outline
                        gCanvas.DrawPath(pbPen, gpPath)

                        ' Render the path
                        gCanvas.FillPath(sbBrush, gpPath)

                    End Using

                End Using

            End Using

        End Using

    End Sub

End Class
End Namespace
