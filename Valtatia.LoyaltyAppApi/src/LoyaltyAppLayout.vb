' Turns an XML layout description into a bitmap, such as a loyalty receipt with text, images, QR
' codes and grids filled from a dictionary of transaction values. The shared Load methods parse
' the XML into a tree of LayoutElement subclasses, one per recognised tag, each with CSS-like
' margin, border, padding and width read by LoadAttribs. Render walks that tree twice with a
' LayoutParams object whose AreaStartY each element moves down by its own height: first on a
' one-pixel-high scratch bitmap to learn the total height, then on the real bitmap. Elements draw
' through BeginElement, which narrows the area for their content, and EndElement or
' EndElementNoBorder, which measure what the content used and move the parent's cursor down. Image
' bytes come from whoever handles the RequestFile event, which is raised during drawing.
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports System.Drawing

Imports ZXing.QrCode
Imports ZXing.QrCode.Internal
Imports ZXing.Common
Imports ZXing
Imports System.Drawing.Imaging
Imports System.Text
Imports System.Drawing.Text

Public Class LoyaltyAppLayout
    ''' <summary>
    ''' Top-level elements in document order; Render draws them one under another.
    ''' </summary>
    Private m_lstElements As New List(Of LayoutElement)
    ''' <summary>
    ''' Raised while drawing an img element, once per image in each render pass. The handler must
    ''' put the file's bytes into the event args before returning, since GetTemplateFile wraps them
    ''' in a stream at once.
    ''' </summary>
    Public Event RequestFile(ByVal sender As Object, ByVal e As RequestFileEventArgs)

    ''' <summary>
    ''' Unspecified is used only for grid cells with no width, which then share the row's leftover
    ''' width.
    ''' </summary>
    Private Enum UnitSizeEnum
        Pixel = 0
        Percentage = 1
        Unspecified = 2
    End Enum

    Private Class UnitSize
        ''' <summary>
        ''' Value and Unit are read-only, so these shared defaults can be handed to every element;
        ''' LoadAttribs swaps in new instances instead of changing these.
        ''' </summary>
        Private Shared _HundredPercent As New UnitSize(100, UnitSizeEnum.Percentage)
        Private Shared _ZeroPixels As New UnitSize(0, UnitSizeEnum.Pixel)
        Private Shared _Unspecified As New UnitSize(0, UnitSizeEnum.Unspecified)

        Public Shared ReadOnly Property HundredPercent As UnitSize
            Get
                Return _HundredPercent
            End Get
        End Property

        Public Shared ReadOnly Property ZeroPixels As UnitSize
            Get
                Return _ZeroPixels
            End Get
        End Property

        Public Shared ReadOnly Property Unspecified As UnitSize
            Get
                Return _Unspecified
            End Get
        End Property

        Public ReadOnly Property Value As Single
        Public ReadOnly Property Unit As UnitSizeEnum

        Public Sub New()
            Value = 100
            Unit = UnitSizeEnum.Percentage
        End Sub

        ''' <summary>
        ''' Parses a size attribute: "25%" becomes 25 percent, and "12px" or a bare "12" becomes 12
        ''' pixels. An empty or non-numeric value makes Single.Parse throw, which aborts loading of
        ''' the whole layout.
        ''' </summary>
        Public Sub New(ByVal strValue As String)
            If strValue.Trim.EndsWith("%") Then
                Value = Single.Parse(strValue.Trim.Substring(0, strValue.Trim.Length - 1))
                Unit = UnitSizeEnum.Percentage
            ElseIf strValue.Trim.EndsWith("px") Then
                Value = Single.Parse(strValue.Trim.Substring(0, strValue.Trim.Length - 2))
                Unit = UnitSizeEnum.Pixel
            Else
                Value = Single.Parse(strValue)
                Unit = UnitSizeEnum.Pixel
            End If
        End Sub

        Private Sub New(ByVal sngValue As Single, ByVal useUnit As UnitSizeEnum)
            Value = sngValue
            Unit = useUnit
        End Sub

        ''' <summary>
        ''' Percentages are always taken of the area width, also for vertical margins and padding:
        ''' 5% in a 400-wide area is 20 pixels whether it sits on the left or the top. Unspecified
        ''' yields the whole width.
        ''' </summary>
        Public Function GetSize(ByVal lpParams As LayoutParams) As Single
            Select Case Unit
                Case UnitSizeEnum.Percentage
                    Return lpParams.AreaWidth * (Value / 100)
                Case UnitSizeEnum.Pixel
                    Return Value
                Case UnitSizeEnum.Unspecified
                    Return lpParams.AreaWidth
                Case Else
                    Return Value
            End Select
        End Function

        ''' <summary>
        ''' Same rule against an explicit amount. It is used for element widths after box spacing is
        ''' removed, and for font sizes against the base font size, where 150% of 16 gives 24.
        ''' </summary>
        Public Function GetSize(ByVal sngAvailable As Single) As Single
            Select Case Unit
                Case UnitSizeEnum.Percentage
                    Return sngAvailable * (Value / 100)
                Case UnitSizeEnum.Pixel
                    Return Value
                Case UnitSizeEnum.Unspecified
                    Return sngAvailable
                Case Else
                    Return Value
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Describes the box an element may draw into. Children receive their own instance and move its
    ''' AreaStartY down as they draw, and the parent reads that movement back as the child's height.
    ''' </summary>
    Private Class LayoutParams
        Public Property AreaStartX As Single
        Public Property AreaStartY As Single
        Public Property AreaWidth As Single

        ''' <summary>
        ''' Record the parent's area at the moment the element began.
        ''' </summary>
        Public Property OutsideAreaStartX As Single
        Public Property OutsideAreaStartY As Single
        Public Property OutsideAreaWidth As Single

        ''' <summary>
        ''' Start Y fixed at construction; AreaStartY minus this is the height the content has used
        ''' so far.
        ''' </summary>
        Public Property OrigAreaStartY As Single
        Public Property FontSizeBase As Single
        Public Property ShowAreas As Boolean

        Public Property Layout As LoyaltyAppLayout

        ''' <summary>
        ''' Root parameters for one render pass: the area starts at 0,0 and spans the whole bitmap
        ''' width.
        ''' </summary>
        Public Sub New(ByVal sngWidth As Single, ByVal sngFontSizeBase As Single, ByVal blnShowAreas As Boolean, ByVal lalLayout As LoyaltyAppLayout)
            AreaWidth = sngWidth
            FontSizeBase = sngFontSizeBase
            ShowAreas = blnShowAreas
            Layout = lalLayout
        End Sub

        ''' <summary>
        ''' Child parameters; font base, debug flag and owning layout are copied from the template
        ''' so every element in the tree shares them.
        ''' </summary>
        Public Sub New(ByVal sngAreaStartX As Single, ByVal sngAreaStartY As Single, ByVal sngAreaWidth As Single, ByVal sngOutsideAreaStartX As Single, ByVal sngOutsideAreaStartY As Single, ByVal sngOutsideAreaWidth As Single, ByVal lpTemplate As LayoutParams)
            AreaStartX = sngAreaStartX
            AreaStartY = sngAreaStartY
            AreaWidth = sngAreaWidth

            OutsideAreaStartX = sngOutsideAreaStartX
            OutsideAreaStartY = sngOutsideAreaStartY
            OutsideAreaWidth = sngOutsideAreaWidth

            OrigAreaStartY = sngAreaStartY
            FontSizeBase = lpTemplate.FontSizeBase
            ShowAreas = lpTemplate.ShowAreas

            Layout = lpTemplate.Layout
        End Sub

        ''' <summary>
        ''' Routes the request to the owning layout, which raises RequestFile.
        ''' </summary>
        Public Function GetFile(ByVal strFileName As String) As MemoryStream
            Return Layout.GetTemplateFile(strFileName)
        End Function
    End Class

    ''' <summary>
    ''' Base of every drawable tag. The fields hold the box model parsed by LoadAttribs, and
    ''' BeginElement and EndElement turn it into offsets, drawn borders and vertical advance.
    ''' </summary>
    Private MustInherit Class LayoutElement
        Protected m_usMarginLeft As UnitSize = UnitSize.ZeroPixels
        Protected m_usMarginTop As UnitSize = UnitSize.ZeroPixels
        Protected m_usMarginRight As UnitSize = UnitSize.ZeroPixels
        Protected m_usMarginBottom As UnitSize = UnitSize.ZeroPixels

        ''' <summary>
        ''' Default width fills whatever space is left inside margin, border and padding.
        ''' </summary>
        Protected m_usWidth As UnitSize = UnitSize.HundredPercent

        ''' <summary>
        ''' Border thickness in whole pixels; it is added on both sides, horizontally and
        ''' vertically.
        ''' </summary>
        Protected m_intBorder As Integer = 0

        Protected m_usPaddingLeft As UnitSize = UnitSize.ZeroPixels
        Protected m_usPaddingTop As UnitSize = UnitSize.ZeroPixels
        Protected m_usPaddingRight As UnitSize = UnitSize.ZeroPixels
        Protected m_usPaddingBottom As UnitSize = UnitSize.ZeroPixels

        Public ReadOnly Property MarginLeft As UnitSize
            Get
                Return m_usMarginLeft
            End Get
        End Property

        Public ReadOnly Property MarginTop As UnitSize
            Get
                Return m_usMarginTop
            End Get
        End Property

        Public ReadOnly Property MarginRight As UnitSize
            Get
                Return m_usMarginRight
            End Get
        End Property

        Public ReadOnly Property MarginBottom As UnitSize
            Get
                Return m_usMarginBottom
            End Get
        End Property

        Public ReadOnly Property Width As UnitSize
            Get
                Return m_usWidth
            End Get
        End Property

        Public ReadOnly Property Border As Integer
            Get
                Return m_intBorder
            End Get
        End Property

        Public ReadOnly Property PaddingLeft As UnitSize
            Get
                Return m_usPaddingLeft
            End Get
        End Property

        Public ReadOnly Property PaddingTop As UnitSize
            Get
                Return m_usPaddingTop
            End Get
        End Property

        Public ReadOnly Property PaddingRight As UnitSize
            Get
                Return m_usPaddingRight
            End Get
        End Property

        Public ReadOnly Property PaddingBottom As UnitSize
            Get
                Return m_usPaddingBottom
            End Get
        End Property

        ''' <summary>
        ''' Draws the element at lpParams and must advance lpParams.AreaStartY by the height it
        ''' used, because following siblings and the measuring pass in Render depend on it.
        ''' </summary>
        Public MustOverride Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))

        ''' <summary>
        ''' Chooses the subclass from the tag name, case-insensitively, so "Div" and "div" both
        ''' work. Each subclass constructor reads its own attributes and children; the shared box
        ''' attributes are applied afterwards by LoadAttribs. Any other tag throws, so one unknown
        ''' tag stops the whole layout from loading.
        ''' </summary>
        Public Shared Function Load(ByVal xeElement As XElement) As Object
            Dim leParts As LayoutElement

            Select Case xeElement.Name.LocalName.ToLower
                Case "div"
                    leParts = New LayoutDiv(xeElement)
                Case "text"
                    leParts = New LayoutText(xeElement)
                Case "br"
                    leParts = New LayoutBreak(xeElement)
                Case "img"
                    leParts = New LayoutImage(xeElement)
                Case "qrcode"
                    leParts = New LayoutQr(xeElement)
                Case "grid"
                    leParts = New LayoutGrid(xeElement)
                Case Else
                    Throw New ApplicationException("Loyalty app layout element """ & xeElement.Name.LocalName & """ not understood.")
            End Select

            leParts.LoadAttribs(xeElement)

            Return leParts
        End Function

        ''' <summary>
        ''' Reads only margin, width, border and padding; other attribute names are left to the
        ''' subclass constructors. Margin and padding follow the CSS shorthand order with commas:
        ''' one value sets all sides, two set top/bottom then left/right, three set top, left/right,
        ''' bottom, and four set top, right, bottom, left. Five or more values leave the sides
        ''' unchanged.
        ''' </summary>
        Public Sub LoadAttribs(ByVal xeElement As XElement)
            For Each xaAttrib As XAttribute In xeElement.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "margin"
                        Dim strUnitSizes() As String = xaAttrib.Value.Split(",")
                        If strUnitSizes.Length = 1 Then
                            m_usMarginTop = New UnitSize(strUnitSizes(0).Trim)
                            m_usMarginRight = New UnitSize(strUnitSizes(0).Trim)
                            m_usMarginBottom = New UnitSize(strUnitSizes(0).Trim)
                            m_usMarginLeft = New UnitSize(strUnitSizes(0).Trim)
                        ElseIf strUnitSizes.Length = 2 Then
                            m_usMarginTop = New UnitSize(strUnitSizes(0).Trim)
                            m_usMarginRight = New UnitSize(strUnitSizes(1).Trim)
                            m_usMarginBottom = New UnitSize(strUnitSizes(0).Trim)
                            m_usMarginLeft = New UnitSize(strUnitSizes(1).Trim)
                        ElseIf strUnitSizes.Length = 3 Then
                            m_usMarginTop = New UnitSize(strUnitSizes(0).Trim)
                            m_usMarginRight = New UnitSize(strUnitSizes(1).Trim)
                            m_usMarginBottom = New UnitSize(strUnitSizes(2).Trim)
                            m_usMarginLeft = New UnitSize(strUnitSizes(1).Trim)
                        ElseIf strUnitSizes.Length = 4 Then
                            m_usMarginTop = New UnitSize(strUnitSizes(0).Trim)
                            m_usMarginRight = New UnitSize(strUnitSizes(1).Trim)
                            m_usMarginBottom = New UnitSize(strUnitSizes(2).Trim)
                            m_usMarginLeft = New UnitSize(strUnitSizes(3).Trim)
                        End If
                    Case "width"
                        m_usWidth = New UnitSize(xaAttrib.Value)
                    Case "border"
                        ' Integer.Parse, so a border such as "2px" throws; only a bare whole
                        ' number is accepted.
                        m_intBorder = Integer.Parse(xaAttrib.Value)
                    Case "padding"
                        Dim strUnitSizes() As String = xaAttrib.Value.Split(",")
                        If strUnitSizes.Length = 1 Then
                            m_usPaddingTop = New UnitSize(strUnitSizes(0).Trim)
                            m_usPaddingRight = New UnitSize(strUnitSizes(0).Trim)
                            m_usPaddingBottom = New UnitSize(strUnitSizes(0).Trim)
                            m_usPaddingLeft = New UnitSize(strUnitSizes(0).Trim)
                        ElseIf strUnitSizes.Length = 2 Then
                            m_usPaddingTop = New UnitSize(strUnitSizes(0).Trim)
                            m_usPaddingRight = New UnitSize(strUnitSizes(1).Trim)
                            m_usPaddingBottom = New UnitSize(strUnitSizes(0).Trim)
                            m_usPaddingLeft = New UnitSize(strUnitSizes(1).Trim)
                        ElseIf strUnitSizes.Length = 3 Then
                            m_usPaddingTop = New UnitSize(strUnitSizes(0).Trim)
                            m_usPaddingRight = New UnitSize(strUnitSizes(1).Trim)
                            m_usPaddingBottom = New UnitSize(strUnitSizes(2).Trim)
                            m_usPaddingLeft = New UnitSize(strUnitSizes(1).Trim)
                        ElseIf strUnitSizes.Length = 4 Then
                            m_usPaddingTop = New UnitSize(strUnitSizes(0).Trim)
                            m_usPaddingRight = New UnitSize(strUnitSizes(1).Trim)
                            m_usPaddingBottom = New UnitSize(strUnitSizes(2).Trim)
                            m_usPaddingLeft = New UnitSize(strUnitSizes(3).Trim)
                        End If
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Works out the content box inside margin, border and padding. Example: parent area at X 0
        ''' and width 400, margin 10px, border 2, padding 5 and width 50%: content starts at X 17,
        ''' the space left is 400 - 34 = 366, and the content width is 183. Percent margins and
        ''' padding are measured against the parent width 400, the width percentage against the
        ''' remaining 366.
        ''' </summary>
        Protected Function BeginElement(ByVal lpParams As LayoutParams) As LayoutParams
            Dim sngAreaStartX As Single = lpParams.AreaStartX + (m_usMarginLeft.GetSize(lpParams) + m_intBorder + m_usPaddingLeft.GetSize(lpParams))
            Dim sngAreaStartY As Single = lpParams.AreaStartY + (m_usMarginTop.GetSize(lpParams) + m_intBorder + m_usPaddingTop.GetSize(lpParams))
            Dim sngAreaWidth As Single = lpParams.AreaWidth - (m_usMarginLeft.GetSize(lpParams) + m_intBorder + m_usPaddingLeft.GetSize(lpParams) + m_usPaddingRight.GetSize(lpParams) + m_intBorder + m_usMarginRight.GetSize(lpParams))
            ' Pixel widths are used as given, even when larger than the space left.
            Dim sngWidth As Single = m_usWidth.GetSize(sngAreaWidth)

            ' The content area keeps the left start, so a narrower element sits at the left edge
            ' rather than centred.
            Return New LayoutParams(sngAreaStartX, sngAreaStartY, sngWidth, lpParams.AreaStartX, lpParams.AreaStartY, lpParams.AreaWidth, lpParams)
        End Function

        ''' <summary>
        ''' Must be called with the same two parameter objects BeginElement was given and produced,
        ''' after the children have drawn into lpNewParams.
        ''' </summary>
        Protected Sub EndElement(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal lpNewParams As LayoutParams)
            ' Content height is how far the children moved the cursor from where BeginElement
            ' started it.
            Dim sngElementHeight As Single = lpNewParams.AreaStartY - lpNewParams.OrigAreaStartY

            If lpParams.ShowAreas Then
                DrawElementAreas(gGraphics, lpParams, sngElementHeight)
            End If

            ' The border box spans the parent width minus horizontal margins, not the element's
            ' width setting, and its height is content plus vertical padding and both border
            ' edges. Each pass draws a one-pixel rectangle one pixel further in; the -1 keeps
            ' DrawRectangle, which covers width+1 pixels, inside the box.
            If m_intBorder > 0 Then
                Dim sngStartX As Single = lpParams.AreaStartX + m_usMarginLeft.GetSize(lpParams)
                Dim sngStartY As Single = lpParams.AreaStartY + m_usMarginTop.GetSize(lpParams)
                Dim sngWidth As Single = lpParams.AreaWidth - (m_usMarginLeft.GetSize(lpParams) + m_usMarginRight.GetSize(lpParams))
                Dim sngHeight As Single = sngElementHeight + (m_usPaddingTop.GetSize(lpParams) + (m_intBorder * 2) + m_usPaddingBottom.GetSize(lpParams))

                For i As Integer = 0 To m_intBorder - 1
                    gGraphics.DrawRectangle(Pens.Black, New Rectangle(sngStartX + i, sngStartY + i, sngWidth - (i * 2) - 1, sngHeight - (i * 2) - 1))
                Next
            End If


            ' Moves the parent's cursor past the whole box. Example: content 30, margins 10,
            ' border 2, padding 5 top and bottom: 30+10+2+5+5+2+10 = 64 pixels.
            lpParams.AreaStartY += sngElementHeight + m_usMarginTop.GetSize(lpParams) + m_intBorder + m_usPaddingTop.GetSize(lpParams) + m_usPaddingBottom.GetSize(lpParams) + m_intBorder + m_usMarginBottom.GetSize(lpParams)
        End Sub

        ''' <summary>
        ''' Same vertical advance as EndElement, without drawing a border or the debug overlay;
        ''' grids and rows draw their own cell borders instead.
        ''' </summary>
        Protected Sub EndElementNoBorder(ByVal lpParams As LayoutParams, ByVal lpNewParams As LayoutParams)
            Dim sngElementHeight As Single = lpNewParams.AreaStartY - lpNewParams.OrigAreaStartY

            lpParams.AreaStartY += sngElementHeight + m_usMarginTop.GetSize(lpParams) + m_intBorder + m_usPaddingTop.GetSize(lpParams) + m_usPaddingBottom.GetSize(lpParams) + m_intBorder + m_usMarginBottom.GetSize(lpParams)
        End Sub

        ''' <summary>
        ''' Debug overlay for DebugView: the margin box is filled red, the border box green and the
        ''' content box blue, each painted over the previous one on a separate bitmap.
        ''' </summary>
        Private Sub DrawElementAreas(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal sngElementHeight As Single)
            Dim sngStartX As Single = lpParams.AreaStartX
            Dim sngStartY As Single = lpParams.AreaStartY
            Dim sngWidth As Single = lpParams.AreaWidth
            Dim sngHeight As Single = sngElementHeight + (m_usMarginTop.GetSize(lpParams) + m_intBorder + m_usPaddingTop.GetSize(lpParams) + m_usPaddingBottom.GetSize(lpParams) + m_intBorder + m_usMarginBottom.GetSize(lpParams))
            ' Rectangle takes whole numbers, so the fractional sizes computed above are converted
            ' to pixels here.
            Dim rOutsideArea As New Rectangle(sngStartX, sngStartY, sngWidth, sngHeight)

            sngStartX = lpParams.AreaStartX + m_usMarginLeft.GetSize(lpParams)
            sngStartY = lpParams.AreaStartY + m_usMarginTop.GetSize(lpParams)
            sngWidth = lpParams.AreaWidth - (m_usMarginLeft.GetSize(lpParams) + m_usMarginRight.GetSize(lpParams))
            sngHeight = sngElementHeight + (m_usPaddingTop.GetSize(lpParams) + (m_intBorder * 2) + m_usPaddingBottom.GetSize(lpParams))
            Dim rBorderArea As New Rectangle(sngStartX, sngStartY, sngWidth, sngHeight)

            sngStartX = lpParams.AreaStartX + m_usMarginLeft.GetSize(lpParams) + m_intBorder + m_usPaddingLeft.GetSize(lpParams)
            sngStartY = lpParams.AreaStartY + m_usMarginTop.GetSize(lpParams) + m_intBorder + m_usPaddingTop.GetSize(lpParams)
            sngWidth = lpParams.AreaWidth - (m_usMarginLeft.GetSize(lpParams) + m_intBorder + m_usPaddingLeft.GetSize(lpParams) + m_usPaddingRight.GetSize(lpParams) + m_intBorder + m_usMarginRight.GetSize(lpParams))
            sngHeight = sngElementHeight
            Dim rInsideArea As New Rectangle(sngStartX, sngStartY, sngWidth, sngHeight)

            ' A box with no width or height, such as an empty break, gets no overlay.
            If rOutsideArea.Width > 0 AndAlso rOutsideArea.Height > 0 Then
                Using bmpFrame As New Bitmap(rOutsideArea.Width, rOutsideArea.Height, PixelFormat.Format24bppRgb)
                    Using gFrame As Graphics = Graphics.FromImage(bmpFrame)
                        Using sbFill As New SolidBrush(Color.FromArgb(255, 0, 0))
                            gFrame.FillRectangle(sbFill, New Rectangle(0, 0, rOutsideArea.Width, rOutsideArea.Height))
                        End Using

                        Using sbFill As New SolidBrush(Color.FromArgb(0, 255, 0))
                            gFrame.FillRectangle(sbFill, New Rectangle(rBorderArea.X - rOutsideArea.X, rBorderArea.Y - rOutsideArea.Y, rBorderArea.Width, rBorderArea.Height))
                        End Using

                        Using sbFill As New SolidBrush(Color.FromArgb(0, 0, 255))
                            gFrame.FillRectangle(sbFill, New Rectangle(rInsideArea.X - rOutsideArea.X, rInsideArea.Y - rOutsideArea.Y, rInsideArea.Width, rInsideArea.Height))
                        End Using
                    End Using

                    Dim cmFrame As New ColorMatrix
                    Using iaFrame As New ImageAttributes

                        ' Matrix33 scales the alpha channel, so the overlay is drawn at 20%
                        ' opacity and the real content stays visible under it.
                        cmFrame.Matrix33 = 0.2
                        iaFrame.SetColorMatrix(cmFrame, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
                        gGraphics.DrawImage(bmpFrame, rOutsideArea, 0, 0, bmpFrame.Width, bmpFrame.Height, GraphicsUnit.Pixel, iaFrame)
                    End Using

                    Using pFrame As New Pen(Color.Yellow)
                        gGraphics.DrawRectangle(pFrame, rOutsideArea)
                    End Using
                End Using
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Block container: children are drawn one under another inside its content box, and its border
    ''' surrounds them all.
    ''' </summary>
    Private Class LayoutDiv
        Inherits LayoutElement

        Private m_lstContent As New List(Of LayoutElement)

        Public ReadOnly Property Content As LayoutElement()
            Get
                Return m_lstContent.ToArray
            End Get
        End Property

        ''' <summary>
        ''' Child tags are parsed through LayoutElement.Load; bare text between them becomes a plain
        ''' text element with collapsed whitespace.
        ''' </summary>
        Public Sub New(ByVal xeEntry As XElement)
            For Each xnNode As XNode In xeEntry.Nodes
                If TypeOf xnNode Is XElement Then
                    m_lstContent.Add(LayoutElement.Load(xnNode))
                ElseIf TypeOf xnNode Is XText Then
                    m_lstContent.Add(New LayoutText(DirectCast(xnNode, XText).Value))
                End If
            Next
        End Sub

        Public Overrides Sub Draw(ByVal gGraphics As System.Drawing.Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As System.Collections.Generic.Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = BeginElement(lpParams)

            For Each leElement As LayoutElement In m_lstContent
                leElement.Draw(gGraphics, lpNewParams, dicSource)
            Next

            EndElement(gGraphics, lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' Paragraph made of literal pieces and values looked up in the data dictionary at draw time,
    ''' wrapped to the content width.
    ''' </summary>
    Private Class LayoutText
        Inherits LayoutElement

        Private m_lstContent As New List(Of LayoutTextEntry)

        ''' <summary>
        ''' Defaults used when the matching attribute is absent or has an unrecognised value.
        ''' </summary>
        Public ReadOnly Property Family As FontFamily = FontFamily.GenericSansSerif
        Public ReadOnly Property Size As UnitSize = UnitSize.HundredPercent
        Public ReadOnly Property Style As FontStyle = FontStyle.Regular
        Public ReadOnly Property Align As StringAlignment = StringAlignment.Near

        Public ReadOnly Property Content As LayoutTextEntry()
            Get
                Return m_lstContent.ToArray
            End Get
        End Property

        ''' <summary>
        ''' Used for text that sits directly inside a container; it has no font attributes and the
        ''' default box. Text that is only whitespace becomes an empty entry, which still reserves
        ''' one line when drawn; the XmlReader settings in this class skip such whitespace before it
        ''' gets here.
        ''' </summary>
        Public Sub New(ByVal strText As String)
            m_lstContent.Add(New LayoutTextStatic(FormatText(strText).Trim))
        End Sub

        ''' <summary>
        ''' Reads font attributes, then splits the mixed content into literal and value entries.
        ''' Unknown values for family and align are ignored and the default kept.
        ''' </summary>
        Public Sub New(ByVal xeEntry As XElement)
            For Each xaAttrib As XAttribute In xeEntry.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "family"
                        Select Case xaAttrib.Value.ToLower
                            Case "monospace"
                                _Family = FontFamily.GenericMonospace
                            Case "sansserif"
                                _Family = FontFamily.GenericSansSerif
                            Case "serif"
                                _Family = FontFamily.GenericSerif
                        End Select
                    Case "size"
                        _Size = New UnitSize(xaAttrib.Value)
                    Case "style"
                        ' Styles combine, so "bold, italic" sets both flags.
                        For Each strStyle As String In xaAttrib.Value.Split(",")
                            Select Case strStyle.Trim.ToLower
                                Case "bold"
                                    _Style = _Style Or FontStyle.Bold
                                Case "italic"
                                    _Style = _Style Or FontStyle.Italic
                                Case "underline"
                                    _Style = _Style Or FontStyle.Underline
                                Case "strikeout"
                                    _Style = _Style Or FontStyle.Strikeout
                            End Select
                        Next
                    Case "align"
                        Select Case xaAttrib.Value.ToLower
                            Case "left"
                                _Align = StringAlignment.Near
                            Case "center"
                                _Align = StringAlignment.Center
                            Case "right"
                                _Align = StringAlignment.Far
                        End Select
                End Select
            Next

            ' Only the outer ends of the content are trimmed; inner pieces keep their single
            ' spaces so they stay apart from the values around them. Example: " Points: <value
            ' source="PointsEarned"/> " gives "Points: ", the value, and a final piece that trims
            ' to nothing and is skipped. When there is just one text node, only its start is
            ' trimmed because the first branch wins.
            Dim lstNodes As List(Of XNode) = xeEntry.Nodes.ToList
            Dim strText As String

            For i As Integer = 0 To lstNodes.Count - 1
                Dim xnNode As XNode = lstNodes(i)

                If TypeOf xnNode Is XText Then
                    If i = 0 Then
                        strText = FormatText(DirectCast(xnNode, XText).Value).TrimStart
                    ElseIf i = lstNodes.Count - 1 Then
                        strText = FormatText(DirectCast(xnNode, XText).Value).TrimEnd
                    Else
                        strText = FormatText(DirectCast(xnNode, XText).Value)
                    End If

                    If strText.Length > 0 Then
                        m_lstContent.Add(New LayoutTextStatic(strText))
                    End If
                ElseIf TypeOf xnNode Is XElement Then
                    ' Any child element becomes a value lookup, whatever its tag name; only its
                    ' source and format attributes are read.
                    m_lstContent.Add(New LayoutTextValue(xnNode))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Turns every kind of line break into a space, then repeats the replacement until no
        ''' double spaces remain, so "a", a line break and three spaces, then "b" becomes "a b".
        ''' Tabs are left as they are.
        ''' </summary>
        Private Function FormatText(ByVal strText As String) As String
            strText = strText.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
            Do While strText.Contains("  ")
                strText = strText.Replace("  ", " ")
            Loop
            Return strText
        End Function

        ''' <summary>
        ''' Resolves the entries, measures the wrapped text against the content width with unlimited
        ''' height, draws it in that measured rectangle and advances by the measured height.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As System.Drawing.Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As System.Collections.Generic.Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = BeginElement(lpParams)

            Dim sbText As New StringBuilder
            For Each leEntry As LayoutTextEntry In m_lstContent
                sbText.Append(leEntry.GetText(dicSource))
            Next
            Dim strText As String = sbText.ToString

            ' Size is a percentage of the layout's base font size unless given in pixels; this
            ' Font constructor treats the number as points.
            Using fntMain As New Font(Family, Size.GetSize(lpNewParams.FontSizeBase), Style)
                Using fmtMain As New StringFormat
                    fmtMain.Alignment = Align
                    ' This setting stays on the shared Graphics for all later drawing in the same
                    ' pass.
                    gGraphics.TextRenderingHint = TextRenderingHint.AntiAlias

                    Dim szText As SizeF
                    ' Empty text still measures "#" so the element keeps one line of height,
                    ' letting an empty paragraph act as a blank line.
                    If String.IsNullOrEmpty(strText) Then
                        szText = gGraphics.MeasureString("#", fntMain,
                           lpNewParams.AreaWidth, fmtMain)
                    Else
                        szText = gGraphics.MeasureString(strText, fntMain,
                           New SizeF(lpNewParams.AreaWidth, Single.MaxValue), fmtMain)

                        gGraphics.DrawString(strText, fntMain, Brushes.Black,
                           New RectangleF(lpNewParams.AreaStartX, lpNewParams.AreaStartY, lpNewParams.AreaWidth, szText.Height), fmtMain)
                    End If

                    lpNewParams.AreaStartY += szText.Height
                    EndElement(gGraphics, lpParams, lpNewParams)
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Has no content of its own; its height comes only from the margin, border and padding in its
    ''' attributes, so a bare br adds no space.
    ''' </summary>
    Private Class LayoutBreak
        Inherits LayoutElement

        Public Sub New(ByVal xeEntry As XElement)

        End Sub

        Public Overrides Sub Draw(ByVal gGraphics As System.Drawing.Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As System.Collections.Generic.Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = BeginElement(lpParams)

            EndElement(gGraphics, lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' One piece of a text element; GetText runs on every draw, so values reflect the dictionary
    ''' passed to Render.
    ''' </summary>
    Private MustInherit Class LayoutTextEntry
        Public MustOverride Function GetText(ByVal dicSource As Dictionary(Of String, Object)) As String
    End Class

    Private Class LayoutTextStatic
        Inherits LayoutTextEntry

        Public ReadOnly Property Text As String = String.Empty

        Public Sub New(ByVal strText As String)
            Text = strText
        End Sub

        Public Overrides Function GetText(ByVal dicSource As Dictionary(Of String, Object)) As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' Placeholder filled from the data dictionary by key.
    ''' </summary>
    Private Class LayoutTextValue
        Inherits LayoutTextEntry

        Public ReadOnly Property Source As String
        Public ReadOnly Property Format As String

        Public Sub New(ByVal xeEntry As XElement)
            For Each xaAttrib In xeEntry.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "source"
                        _Source = xaAttrib.Value
                    Case "format"
                        _Format = xaAttrib.Value
                End Select
            Next
        End Sub

        ''' <summary>
        ''' A missing key throws, aborting the render. With a format attribute, numbers and dates
        ''' use the .NET format string in the current culture, for example a Decimal 12.5 with
        ''' "0.00" gives "12.50"; strings are returned unchanged and any other type falls back to
        ''' ToString, ignoring the format.
        ''' </summary>
        Public Overrides Function GetText(ByVal dicSource As Dictionary(Of String, Object)) As String
            If Not dicSource.ContainsKey(Source) Then
                Throw New ApplicationException("Data source element """ & Source & """ not found.")
            End If

            Dim objValue As Object = dicSource(Source)
            If Not Format Is Nothing Then
                If TypeOf objValue Is Decimal Then
                    Return DirectCast(objValue, Decimal).ToString(Format)
                ElseIf TypeOf objValue Is Integer Then
                    Return DirectCast(objValue, Integer).ToString(Format)
                ElseIf TypeOf objValue Is Long Then
                    Return DirectCast(objValue, Long).ToString(Format)
                ElseIf TypeOf objValue Is Single Then
                    Return DirectCast(objValue, Single).ToString(Format)
                ElseIf TypeOf objValue Is Double Then
                    Return DirectCast(objValue, Double).ToString(Format)
                ElseIf TypeOf objValue Is Date Then
                    Return DirectCast(objValue, Date).ToString(Format)
                ElseIf TypeOf objValue Is String Then
                    Return DirectCast(objValue, String)
                Else
                    Return dicSource(Source).ToString
                End If
            Else
                Return dicSource(Source).ToString
            End If
        End Function
    End Class

    ''' <summary>
    ''' Image drawn across the full content width with its aspect ratio kept.
    ''' </summary>
    Private Class LayoutImage
        Inherits LayoutElement

        Public ReadOnly Property Source As String

        Public Sub New(ByVal xeEntry As XElement)
            Dim xaAttrib As XAttribute

            For Each xaAttrib In xeEntry.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "src"
                        _Source = xaAttrib.Value
                End Select
            Next
        End Sub

        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As System.Collections.Generic.Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = BeginElement(lpParams)
            Dim sngHeight As Single

            ' The bytes come from the RequestFile handler; this runs in both render passes, so
            ' each image is requested twice per Render call.
            Using strmImage As MemoryStream = lpParams.GetFile(Source)
                Using bmpImage As Bitmap = Image.FromStream(strmImage)
                    ' VB's / operator yields a fraction even for whole numbers, so the ratio is
                    ' exact: a 200x100 image in a 300-wide area is drawn 150 high.
                    sngHeight = bmpImage.Height / bmpImage.Width * lpNewParams.AreaWidth
                    gGraphics.DrawImage(bmpImage, New Rectangle(lpNewParams.AreaStartX, lpNewParams.AreaStartY, lpNewParams.AreaWidth, sngHeight))
                End Using
            End Using

            lpNewParams.AreaStartY += sngHeight
            EndElement(gGraphics, lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' QR code for either a literal value attribute or a dictionary entry named by source; the
    ''' literal wins when it is non-empty.
    ''' </summary>
    Private Class LayoutQr
        Inherits LayoutElement

        Public ReadOnly Property Source As String
        Public ReadOnly Property Value As String

        Public Sub New(ByVal xeEntry As XElement)
            For Each xaAttrib In xeEntry.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "source"
                        _Source = xaAttrib.Value
                    Case "value"
                        _Value = xaAttrib.Value
                End Select
            Next
        End Sub

        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As System.Collections.Generic.Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = BeginElement(lpParams)
            Dim strValue As String

            If Not String.IsNullOrEmpty(Value) Then
                strValue = Value
            Else
                ' The dictionary indexer throws if the key is missing; the stored object is
                ' converted to a string implicitly.
                strValue = dicSource(Source)
            End If

            Dim sngSpace As Single
            ' The bitmap is usually a little narrower than the content width, so the leftover is
            ' split evenly on the left and, by the same amount, on top.
            Using bmpQr As Bitmap = GenerateQrBitmap(strValue, lpNewParams.AreaWidth)
                sngSpace = lpNewParams.AreaWidth - bmpQr.Width
                gGraphics.DrawImage(bmpQr, New Rectangle(lpNewParams.AreaStartX + sngSpace / 2, lpNewParams.AreaStartY + sngSpace / 2, bmpQr.Width, bmpQr.Height))
            End Using
            ' The element always reserves a square the size of the content width, whatever the
            ' bitmap's actual height.
            lpNewParams.AreaStartY += lpNewParams.AreaWidth
            EndElement(gGraphics, lpParams, lpNewParams)
        End Sub

        ''' <summary>
        ''' Encodes once with default options to learn the module matrix size, then sets the output
        ''' size to the largest whole multiple of it that fits. Example: a 29-module matrix and a
        ''' 300-pixel area give Int(300 / 29) * 29 = 290, so every module covers the same whole
        ''' number of pixels. The options object is shared with the writer, so sizes set after
        ''' Encode take effect in Write.
        ''' </summary>
        Private Function GenerateQrBitmap(ByVal strToken As String, Optional intSize As Integer = 0) As Bitmap

            ' Text is encoded as UTF-8 without an ECI marker in the symbol.
            Dim ecoQrOptions As QrCodeEncodingOptions = New QrCodeEncodingOptions With
                {
                    .DisableECI = True,
                    .CharacterSet = "UTF-8"
                }

            Dim bwrQrWriter As BarcodeWriter = New BarcodeWriter With
                {
                    .Format = BarcodeFormat.QR_CODE,
                    .Options = ecoQrOptions
                }

            Dim bmQrMatrix As BitMatrix = bwrQrWriter.Encode(strToken)

            If intSize > 0 Then
                ecoQrOptions.Width = Int(intSize / bmQrMatrix.Width) * bmQrMatrix.Width
                ecoQrOptions.Height = Int(intSize / bmQrMatrix.Height) * bmQrMatrix.Height
            Else
                ecoQrOptions.Width = bmQrMatrix.Width
                ecoQrOptions.Height = bmQrMatrix.Height
            End If

            Return bwrQrWriter.Write(bmQrMatrix)

        End Function
    End Class

    ''' <summary>
    ''' Table made of row children; other child tags are ignored. Its own border attribute adds
    ''' space but is never drawn.
    ''' </summary>
    Private Class LayoutGrid
        Inherits LayoutElement

        Private m_lstRows As New List(Of LayoutGridRow)

        Public ReadOnly Property Rows As LayoutGridRow()
            Get
                Return m_lstRows.ToArray
            End Get
        End Property

        Public Sub New(ByVal xeEntry As XElement)
            For Each xeChild As XElement In xeEntry.Elements
                Select Case xeChild.Name.LocalName.ToLower
                    Case "row"
                        Dim lgrRow As New LayoutGridRow(xeChild, Me)

                        ' Rows and cells are built directly rather than through
                        ' LayoutElement.Load, so their box attributes are applied here.
                        lgrRow.LoadAttribs(xeChild)
                        m_lstRows.Add(lgrRow)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Rows stack vertically inside the grid's content box, each advancing the shared cursor by
        ''' its tallest cell.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As System.Drawing.Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As System.Collections.Generic.Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams

            lpNewParams = BeginElement(lpParams)

            For Each lgrRow As LayoutGridRow In m_lstRows
                lgrRow.Draw(gGraphics, lpNewParams, dicSource)
            Next

            EndElementNoBorder(lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' One horizontal line of cells; the row's height is that of its tallest cell.
    ''' </summary>
    Private Class LayoutGridRow
        Inherits LayoutElement

        Private m_lstCells As New List(Of LayoutGridCell)

        Public ReadOnly Property Cells As LayoutGridCell()
            Get
                Return m_lstCells.ToArray
            End Get
        End Property

        Public ReadOnly Property Parent As LayoutGrid

        Public Sub New(ByVal xeEntry As XElement, ByVal lgParent As LayoutGrid)
            _Parent = lgParent

            For Each xeChild As XElement In xeEntry.Elements
                Select Case xeChild.Name.LocalName.ToLower
                    Case "cell"
                        Dim lgcCell As New LayoutGridCell(xeChild, Me)

                        lgcCell.LoadAttribs(xeChild)
                        m_lstCells.Add(lgcCell)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Places cells left to right at the same top edge, each with its own parameters so each
        ''' cell's cursor moves independently, then keeps the lowest cursor as the row's bottom.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As System.Drawing.Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As System.Collections.Generic.Dictionary(Of String, Object))
            Dim lstCellX As New List(Of Single)
            Dim sngCellWidth As Single
            Dim lpNewParams As LayoutParams
            Dim lpCellParams As LayoutParams
            Dim lstCellWidths As List(Of Single)
            Dim intCellStartX As Integer
            Dim sngElementEndY As Single

            lpNewParams = BeginElement(lpParams)
            lstCellWidths = GetCellWidths(lpNewParams)

            ' The running X is an Integer, so each fractional cell width is rounded to whole
            ' pixels as it accumulates.
            intCellStartX = lpNewParams.AreaStartX
            sngElementEndY = lpNewParams.AreaStartY
            ' lstCellWidths holds one entry per cell in the same order, so index i matches the
            ' cell.
            For i As Integer = 0 To m_lstCells.Count - 1
                Dim lgcCell As LayoutGridCell = m_lstCells(i)

                sngCellWidth = lstCellWidths(i)
                lstCellX.Add(intCellStartX)

                lpCellParams = New LayoutParams(intCellStartX, lpNewParams.AreaStartY, sngCellWidth,
                                                intCellStartX, lpNewParams.AreaStartY, sngCellWidth, lpNewParams)
                lgcCell.Draw(gGraphics, lpCellParams, dicSource)

                intCellStartX += sngCellWidth
                If lpCellParams.AreaStartY > sngElementEndY Then
                    sngElementEndY = lpCellParams.AreaStartY
                End If
            Next

            ' Passes the tallest cell's content height so every cell border in the row has the
            ' same height.
            DrawBorders(gGraphics, lpNewParams, lstCellX, lstCellWidths, sngElementEndY - lpNewParams.OrigAreaStartY)

            lpNewParams.AreaStartY = sngElementEndY
            EndElementNoBorder(lpParams, lpNewParams)
        End Sub

        ''' <summary>
        ''' Fixed cells, in pixels or as a percentage of the row's content width, take their share
        ''' first, and cells with no width split what is left equally. Example: width 400 with cells
        ''' 100px, 25%, none, none: 400 - 100 - 100 = 200 remains, so the last two get 100 each. The
        ''' division is reached only when at least one cell has no width, so intCellsWithoutSize is
        ''' never zero there.
        ''' </summary>
        Private Function GetCellWidths(ByVal lpNewParams As LayoutParams) As List(Of Single)
            Dim lstResult As New List(Of Single)
            Dim sngRemainingWidth As Single
            Dim intCellsWithoutSize As Integer

            sngRemainingWidth = lpNewParams.AreaWidth
            intCellsWithoutSize = 0
            For Each lgcCell As LayoutGridCell In m_lstCells
                If lgcCell.Width.Unit = UnitSizeEnum.Pixel Then
                    sngRemainingWidth -= lgcCell.Width.Value
                ElseIf lgcCell.Width.Unit = UnitSizeEnum.Percentage Then
                    sngRemainingWidth -= lgcCell.Width.GetSize(lpNewParams)
                Else
                    intCellsWithoutSize += 1
                End If
            Next

            For Each lgcCell As LayoutGridCell In m_lstCells
                If lgcCell.Width.Unit = UnitSizeEnum.Pixel Then
                    lstResult.Add(lgcCell.Width.Value)
                ElseIf lgcCell.Width.Unit = UnitSizeEnum.Percentage Then
                    lstResult.Add(lgcCell.Width.GetSize(lpNewParams))
                Else
                    lstResult.Add(sngRemainingWidth / intCellsWithoutSize)
                End If
            Next

            Return lstResult
        End Function

        ''' <summary>
        ''' Draws each cell's border at the row's content top, offset by the cell's own margins. The
        ''' height is the tallest content plus the row's vertical padding and twice the row's
        ''' border, and the thickness is the cell's border.
        ''' </summary>
        Private Sub DrawBorders(ByVal gGraphics As System.Drawing.Graphics,
                                ByVal lpParams As LayoutParams, ByVal lstCellX As List(Of Single), ByVal lstCellWidth As List(Of Single),
                                ByVal sngElementHeight As Single)
            Dim lpNewParams As LayoutParams = BeginElement(lpParams)
            Dim sngCellX As Single
            Dim sngCellY As Single
            Dim sngHeight As Single
            Dim sngWidth As Single
            Dim intTotal As Integer

            For i As Integer = 0 To m_lstCells.Count - 1
                Dim lgcCell As LayoutGridCell = m_lstCells(i)

                sngCellX = lstCellX(i) + lgcCell.MarginLeft.GetSize(lpParams)
                sngCellY = lpParams.AreaStartY + lgcCell.MarginTop.GetSize(lpParams)
                sngHeight = sngElementHeight + (PaddingTop.GetSize(lpParams) + (Border * 2) + PaddingBottom.GetSize(lpParams))
                ' All but the last cell are one pixel wider so neighbouring borders overlap on the
                ' shared edge instead of drawing two lines side by side.
                sngWidth = lstCellWidth(i) - (lgcCell.MarginLeft.GetSize(lpParams) + lgcCell.MarginRight.GetSize(lpParams)) + IIf(i < m_lstCells.Count - 1, 1, 0)

                DrawBorder(gGraphics, New Rectangle(sngCellX, sngCellY, sngWidth, sngHeight), lgcCell.Border)

                intTotal += sngWidth
            Next
        End Sub

        ''' <summary>
        ''' Draws intWidth nested one-pixel rectangles moving inwards; a width of 0 draws nothing.
        ''' </summary>
        Private Sub DrawBorder(ByVal gGraphics As Graphics, ByVal rRect As Rectangle, ByVal intWidth As Integer)
            For i As Integer = 0 To intWidth - 1
                gGraphics.DrawRectangle(Pens.Black, New Rectangle(rRect.X + i, rRect.Y + i, rRect.Width - (i * 2) - 1, rRect.Height - (i * 2) - 1))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Container inside a row. It draws its children straight into the area the row gives it, so
    ''' its own margins and border shape only the border lines DrawBorders draws around it.
    ''' </summary>
    Private Class LayoutGridCell
        Inherits LayoutElement

        Private m_lstContent As New List(Of LayoutElement)

        Public ReadOnly Property Parent As LayoutGridRow

        Public ReadOnly Property Content As LayoutElement()
            Get
                Return m_lstContent.ToArray
            End Get
        End Property

        Public Sub New(ByVal xeEntry As XElement, ByVal lgrParent As LayoutGridRow)
            _Parent = lgrParent
            ' Cells start without a width so they share leftover row space; a width attribute
            ' still overrides this because LoadAttribs runs after the constructor.
            m_usWidth = UnitSize.Unspecified

            For Each xnNode As XNode In xeEntry.Nodes
                If TypeOf xnNode Is XElement Then
                    m_lstContent.Add(LayoutElement.Load(xnNode))
                ElseIf TypeOf xnNode Is XText Then
                    m_lstContent.Add(New LayoutText(DirectCast(xnNode, XText).Value))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Children advance lpParams.AreaStartY directly, which is how the row learns the cell's
        ''' height.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As System.Drawing.Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As System.Collections.Generic.Dictionary(Of String, Object))
            For Each leElement As LayoutElement In m_lstContent
                leElement.Draw(gGraphics, lpParams, dicSource)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Instances are created only by the shared Load methods.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' DTDs cause an error instead of being processed, no resolver fetches external resources, and
    ''' whitespace-only text between tags is skipped.
    ''' </summary>
    Private Shared Function GetSafeReaderSettings() As XmlReaderSettings
        Return New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing, .IgnoreWhitespace = True}
    End Function

    ''' <summary>
    ''' Every Load overload ends in Load(XElement); the file, stream, byte array and string
    ''' overloads all read through the reader settings above.
    ''' </summary>
    Public Shared Function Load(ByVal strFileName As String) As LoyaltyAppLayout
        Using fsFile As New FileStream(strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Return Load(fsFile)
        End Using
    End Function

    Public Shared Function Load(ByVal sStream As Stream) As LoyaltyAppLayout
        Using xrReader As XmlReader = XmlReader.Create(sStream, GetSafeReaderSettings())
            Return Load(XDocument.Load(xrReader))
        End Using
    End Function

    Public Shared Function Load(ByVal abytLayout() As Byte) As LoyaltyAppLayout
        Using msFile As New MemoryStream(abytLayout)
            Using xrReader As XmlReader = XmlReader.Create(msFile, GetSafeReaderSettings())
                Return Load(XDocument.Load(xrReader))
            End Using
        End Using
    End Function

    Public Shared Function Load(ByVal xdDocument As XDocument) As LoyaltyAppLayout
        Return Load(xdDocument.Root)
    End Function

    Public Shared Function LoadFromString(ByVal strLayout As String) As LoyaltyAppLayout
        Using srString As New StringReader(strLayout)
            Using xrReader As XmlReader = XmlReader.Create(srString, GetSafeReaderSettings())
                Return Load(XDocument.Load(xrReader))
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Only the root's children are read; the root's own tag name and attributes are ignored.
    ''' Top-level text becomes a plain text element.
    ''' </summary>
    Public Shared Function Load(ByVal xeElement As XElement) As LoyaltyAppLayout
        Dim lalLayout As New LoyaltyAppLayout

        For Each xnChild As XNode In xeElement.Nodes
            If TypeOf xnChild Is XElement Then
                lalLayout.m_lstElements.Add(LayoutElement.Load(xnChild))
            ElseIf TypeOf xnChild Is XText Then
                lalLayout.m_lstElements.Add(New LayoutText(DirectCast(xnChild, XText).Value))
            End If
        Next

        Return lalLayout
    End Function

    ''' <summary>
    ''' The base font size scales with the width so a layout looks alike at any size: at 512 pixels
    ''' the base is 16, at 384 it is 12. The caller owns the returned bitmap.
    ''' </summary>
    Public Function Render(ByVal sngWidth As Single, ByVal dicSource As Dictionary(Of String, Object)) As Bitmap
        Const MOCK_WIDTH As Single = 512
        Const MOCK_FONTSIZE_BASE As Single = 16.0

        Dim sngFontSizeBase As Single = sngWidth / MOCK_WIDTH * MOCK_FONTSIZE_BASE
        Dim intHeight As Integer

        ' Measuring pass: everything is drawn onto a one-pixel-high bitmap only to find where the
        ' cursor ends, since the total height is unknown until the layout has run. Both passes
        ' must see the same data and file bytes, or the real image will not match the measured
        ' height.
        Using bmpTest As New Bitmap(Math.Ceiling(sngWidth), 1, PixelFormat.Format24bppRgb)
            Using gTest As Graphics = Graphics.FromImage(bmpTest)
                Dim lpParams As New LayoutParams(sngWidth, sngFontSizeBase, DebugView, Me)

                For Each leElement As LayoutElement In m_lstElements
                    leElement.Draw(gTest, lpParams, dicSource)
                Next
                ' The cursor end is fractional, so it is rounded up to keep the last line inside
                ' the bitmap.
                intHeight = Math.Ceiling(lpParams.AreaStartY)
            End Using
        End Using

        Dim bmpLayout As New Bitmap(Math.Ceiling(sngWidth), intHeight, PixelFormat.Format24bppRgb)

        Using gLayout As Graphics = Graphics.FromImage(bmpLayout)
            gLayout.Clear(Color.White)

            ' A new LayoutParams is needed because the measuring pass left the first one's cursor
            ' at the bottom.
            Dim lpParams As New LayoutParams(sngWidth, sngFontSizeBase, DebugView, Me)

            For Each leElement As LayoutElement In m_lstElements
                leElement.Draw(gLayout, lpParams, dicSource)
            Next
        End Using

        Return bmpLayout
    End Function

    ''' <summary>
    ''' Builds the dictionary that source attributes in the layout look up, keyed by the names
    ''' listed here.
    ''' </summary>
    Public Shared Function GetDataFromTransaction(ByVal tTransaction As Transaction) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{"TransactionID", tTransaction.TransactionID},
                                                               {"TransactionTimestamp", tTransaction.TransactionTimestamp},
                                                               {"Amount", tTransaction.Amount},
                                                               {"Token", tTransaction.Token},
                                                               {"PointsEarned", tTransaction.PointsEarned},
                                                               {"PointsSpent", tTransaction.PointsSpent}}
    End Function

    ''' <summary>
    ''' Same as the other overload with StoreName added, for layouts that print the store.
    ''' </summary>
    Public Shared Function GetDataFromTransaction(ByVal tTransaction As Transaction, ByVal strStoreName As String) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{"TransactionID", tTransaction.TransactionID},
                                                               {"TransactionTimestamp", tTransaction.TransactionTimestamp},
                                                               {"Amount", tTransaction.Amount},
                                                               {"Token", tTransaction.Token},
                                                               {"PointsEarned", tTransaction.PointsEarned},
                                                               {"PointsSpent", tTransaction.PointsSpent},
                                                               {"StoreName", strStoreName}}
    End Function

    ''' <summary>
    ''' When set, every element drawn through EndElement is overlaid with its margin, border and
    ''' content boxes.
    ''' </summary>
    Public Property DebugView As Boolean = False

    ''' <summary>
    ''' Raises RequestFile synchronously and wraps whatever bytes the handler left in the event
    ''' args.
    ''' </summary>
    Private Function GetTemplateFile(ByVal strFileName As String) As MemoryStream
        Dim rfaRequestFile As New RequestFileEventArgs(strFileName)
        RaiseEvent RequestFile(Me, rfaRequestFile)
        Return New IO.MemoryStream(rfaRequestFile.Bytes)
    End Function
End Class
