' Turns an XML layout description into a receipt-style bitmap filled with values from a key/value
' dictionary. The Load overloads parse the root's child nodes into a tree of LayoutElement
' subclasses (div, text, br, img, qrcode, grid with rows and cells). Render walks that tree twice:
' once on a throwaway one-pixel-tall bitmap to learn the total height, then on a bitmap of that
' height. Layout position travels through a LayoutParams object whose AreaStartY each element
' advances after drawing. Image bytes are not read from disk by elements but requested from the
' host through the RequestFile event.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Text
Imports ZXing
Imports ZXing.QrCode

''' <summary>
''' Holds the parsed top-level elements and renders them top to bottom; instances come only from the
''' shared Load methods because the constructor is private.
''' </summary>
Public Class LoyaltyAppLayout
    ''' <summary>
    ''' Top-level elements in document order, which is also the vertical drawing order in Render.
    ''' </summary>
    Private m_lstElements As New List(Of LayoutElement)

    ''' <summary>
    ''' Raised synchronously by GetTemplateFile whenever an img element draws; the handler is
    ''' expected to put the file's contents into e.Bytes. Because Render draws twice, each image is
    ''' requested twice per render.
    ''' </summary>
    Public Event RequestFile(ByVal sender As Object, ByVal e As RequestFileEventArgs)

    ''' <summary>
    ''' When True, every element that ends through EndElement also gets a translucent overlay of its
    ''' margin, border and content boxes.
    ''' </summary>
    Public Property DebugView As Boolean = False

    ''' <summary>
    ''' Private so that a layout can only be built by parsing XML through the Load family.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Opens the file read-only with shared read access and parses it; the stream is closed before
    ''' the layout is returned, since the whole XML is read during parsing.
    ''' </summary>
    Public Shared Function Load(ByVal strFileName As String) As LoyaltyAppLayout
        Using sStream As New FileStream(strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Return Load(sStream)
        End Using
    End Function

    ''' <summary>
    ''' This overload and the byte-array, XDocument and LoadFromString overloads all end in
    ''' Load(XElement) on the document root.
    ''' </summary>
    Public Shared Function Load(ByVal sStream As Stream)
        Return Load(Xml.Linq.XDocument.Load(sStream))
    End Function

    Public Shared Function Load(ByVal abytLayout As Byte())
        Using msStream As New MemoryStream(abytLayout)
            Return Load(Xml.Linq.XDocument.Load(msStream))
        End Using
    End Function

    Public Shared Function Load(ByVal xdDocument As Xml.Linq.XDocument)
        Return Load(xdDocument.Root)
    End Function

    ''' <summary>
    ''' Named differently from Load because a String argument would clash with the file-name
    ''' overload Load(String).
    ''' </summary>
    Public Shared Function LoadFromString(ByVal strLayout As String)
        Using srStream As New StringReader(strLayout)
            Return Load(Xml.Linq.XDocument.Load(srStream))
        End Using
    End Function

    ''' <summary>
    ''' Each child element of the root goes through LayoutElement.Load, which throws on an unknown
    ''' element name; bare text between elements becomes a LayoutText. Attributes on the root are
    ''' ignored, and other node kinds such as comments are skipped.
    ''' </summary>
    Public Shared Function Load(ByVal xeElement As Xml.Linq.XElement)
        Dim lalReturn As New LoyaltyAppLayout
        For Each xnNode In xeElement.Nodes
            ' Only XElement and XText nodes are kept; XText also covers CDATA sections.
            If TypeOf xnNode Is Xml.Linq.XElement Then
                lalReturn.m_lstElements.Add(LayoutElement.Load(CType(xnNode, Xml.Linq.XElement)))
            ElseIf TypeOf xnNode Is Xml.Linq.XText Then
                lalReturn.m_lstElements.Add(New LayoutText(CType(xnNode, Xml.Linq.XText).Value))
            End If
        Next
        Return lalReturn
    End Function

    ''' <summary>
    ''' Two-pass render: the first pass draws onto a bitmap one pixel tall purely so that every
    ''' element advances lpParams.AreaStartY, and the final value becomes the height of the real
    ''' bitmap drawn in the second pass. Both passes need the same width and data so that measured
    ''' heights match.
    ''' </summary>
    Public Function Render(ByVal sngWidth As Single, ByVal dicSource As Dictionary(Of String, Object)) As Bitmap
        Dim lpParams As LayoutParams

        ' Font sizes scale with output width, with 512 pixels wide mapping to a base of 16; a
        ' 384-pixel render gets a base of 12 and a 1024-pixel render a base of 32.
        Dim sngFontSizeBase As Single = sngWidth / 512 * 16

        Dim intCalcHeight As Integer
        ' Draw calls only need a Graphics for measuring here; text, images and QR codes still
        ' measure and advance as they would in the real pass.
        Using bmpTemp = New Bitmap(CInt(Math.Ceiling(sngWidth)), 1, Drawing.Imaging.PixelFormat.Format24bppRgb)
            Using grTemp As Graphics = Graphics.FromImage(bmpTemp)
                lpParams = New LayoutParams(sngWidth, sngFontSizeBase, Me.DebugView, Me)
                For Each leElement In m_lstElements
                    leElement.Draw(grTemp, lpParams, dicSource)
                Next
                ' After the last element, AreaStartY holds the bottom of the content, rounded up
                ' so no partial pixel row is cut off.
                intCalcHeight = CInt(Math.Ceiling(lpParams.AreaStartY))
            End Using
        End Using

        ' The caller owns and must dispose the returned bitmap.
        Dim bmpReturn As New Bitmap(CInt(Math.Ceiling(sngWidth)), intCalcHeight, Drawing.Imaging.PixelFormat.Format24bppRgb)
        Using grTemp As Graphics = Graphics.FromImage(bmpReturn)
            grTemp.Clear(Color.White)
            ' A fresh LayoutParams is needed because the first pass moved AreaStartY to the
            ' bottom; reusing it would start drawing below the bitmap.
            lpParams = New LayoutParams(sngWidth, sngFontSizeBase, Me.DebugView, Me)
            For Each leElement In m_lstElements
                leElement.Draw(grTemp, lpParams, dicSource)
            Next
        End Using

        Return bmpReturn
    End Function

    ''' <summary>
    ''' Builds the dictionary that Render expects, using keys that value elements and QR codes name
    ''' in their source attributes; timestamps and amounts keep their types so format attributes can
    ''' apply to them.
    ''' </summary>
    Public Shared Function GetDataFromTransaction(ByVal tTransaction As Transaction, ByVal strStoreName As String) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"TransactionID", tTransaction.TransactionID},
            {"TransactionTimestamp", tTransaction.TransactionTimestamp},
            {"Amount", tTransaction.Amount},
            {"Token", tTransaction.Token},
            {"PointsEarned", tTransaction.PointsEarned},
            {"PointsSpent", tTransaction.PointsSpent},
            {"StoreName", strStoreName}
        }
    End Function

    ''' <summary>
    ''' Asks the host for a file by raising RequestFile and wraps whatever bytes the handler
    ''' supplied in a stream; elements reach this through LayoutParams.GetFile.
    ''' </summary>
    Private Function GetTemplateFile(ByVal strFileName As String) As MemoryStream
        Dim rfeArgs As New RequestFileEventArgs(strFileName)
        RaiseEvent RequestFile(Me, rfeArgs)
        Return New MemoryStream(rfeArgs.Bytes)
    End Function

    ''' <summary>
    ''' Mutable drawing cursor passed down the element tree. Elements read AreaStartX, AreaStartY
    ''' and AreaWidth as the box they may draw in and advance AreaStartY by the height they used,
    ''' which is how the caller learns where the next sibling starts.
    ''' </summary>
    Private Class LayoutParams
        Public Property AreaStartX As Single
        Public Property AreaStartY As Single
        Public Property AreaWidth As Single
        Public Property OutsideAreaStartX As Single
        Public Property OutsideAreaStartY As Single
        Public Property OutsideAreaWidth As Single
        ''' <summary>
        ''' Starting Y recorded at construction, so EndElement can compute the content height as
        ''' AreaStartY minus this value.
        ''' </summary>
        Public Property OrigAreaStartY As Single
        Public Property FontSizeBase As Single
        Public Property ShowAreas As Boolean
        Public Property Layout As LoyaltyAppLayout

        ''' <summary>
        ''' Root cursor used by Render: the area starts at 0,0 and spans the full output width.
        ''' </summary>
        Public Sub New(ByVal sngWidth As Single, ByVal sngFontSizeBase As Single, ByVal blnShowAreas As Boolean, ByVal lalLayout As LoyaltyAppLayout)
            Me.AreaWidth = sngWidth
            Me.FontSizeBase = sngFontSizeBase
            Me.ShowAreas = blnShowAreas
            Me.Layout = lalLayout
        End Sub

        ''' <summary>
        ''' Nested cursor for a child area; font base, debug flag and owning layout are copied from
        ''' the parent cursor so they stay the same throughout the tree.
        ''' </summary>
        Public Sub New(ByVal sngAreaStartX As Single, ByVal sngAreaStartY As Single, ByVal sngAreaWidth As Single, ByVal sngOutsideAreaStartX As Single, ByVal sngOutsideAreaStartY As Single, ByVal sngOutsideAreaWidth As Single, ByVal lpTemplate As LayoutParams)
            Me.AreaStartX = sngAreaStartX
            Me.AreaStartY = sngAreaStartY
            Me.AreaWidth = sngAreaWidth
            Me.OutsideAreaStartX = sngOutsideAreaStartX
            Me.OutsideAreaStartY = sngOutsideAreaStartY
            Me.OutsideAreaWidth = sngOutsideAreaWidth
            Me.OrigAreaStartY = sngAreaStartY
            Me.FontSizeBase = lpTemplate.FontSizeBase
            Me.ShowAreas = lpTemplate.ShowAreas
            Me.Layout = lpTemplate.Layout
        End Sub

        Public Function GetFile(ByVal strFileName As String) As MemoryStream
            Return Me.Layout.GetTemplateFile(strFileName)
        End Function
    End Class

    ''' <summary>
    ''' Base for every drawable element, holding the box model shared by all of them: margin, then a
    ''' border of whole pixels, then padding, then content. BeginElement shrinks the parent's area
    ''' to the content box, and EndElement or EndElementNoBorder moves the parent's cursor past the
    ''' whole box.
    ''' </summary>
    Private MustInherit Class LayoutElement
        Protected m_usMarginLeft As UnitSize = UnitSize.ZeroPixels
        Protected m_usMarginTop As UnitSize = UnitSize.ZeroPixels
        Protected m_usMarginRight As UnitSize = UnitSize.ZeroPixels
        Protected m_usMarginBottom As UnitSize = UnitSize.ZeroPixels
        ''' <summary>
        ''' Width is relative to the content area left after margins, border and padding; by default
        ''' an element fills all of it.
        ''' </summary>
        Protected m_usWidth As UnitSize = UnitSize.HundredPercent
        ''' <summary>
        ''' Border thickness in whole pixels; it is added on both sides horizontally and vertically,
        ''' and zero draws no border.
        ''' </summary>
        Protected m_intBorder As Integer = 0
        Protected m_usPaddingLeft As UnitSize = UnitSize.ZeroPixels
        Protected m_usPaddingTop As UnitSize = UnitSize.ZeroPixels
        Protected m_usPaddingRight As UnitSize = UnitSize.ZeroPixels
        Protected m_usPaddingBottom As UnitSize = UnitSize.ZeroPixels

        Public MustOverride Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))

        Protected Sub New()

        End Sub

        Public ReadOnly Property MarginLeft As UnitSize
            Get
                Return Me.m_usMarginLeft
            End Get
        End Property

        Public ReadOnly Property MarginTop As UnitSize
            Get
                Return Me.m_usMarginTop
            End Get
        End Property

        Public ReadOnly Property MarginRight As UnitSize
            Get
                Return Me.m_usMarginRight
            End Get
        End Property

        Public ReadOnly Property MarginBottom As UnitSize
            Get
                Return Me.m_usMarginBottom
            End Get
        End Property

        Public ReadOnly Property Width As UnitSize
            Get
                Return Me.m_usWidth
            End Get
        End Property

        Public ReadOnly Property Border As Integer
            Get
                Return Me.m_intBorder
            End Get
        End Property

        Public ReadOnly Property PaddingLeft As UnitSize
            Get
                Return Me.m_usPaddingLeft
            End Get
        End Property

        Public ReadOnly Property PaddingTop As UnitSize
            Get
                Return Me.m_usPaddingTop
            End Get
        End Property

        Public ReadOnly Property PaddingRight As UnitSize
            Get
                Return Me.m_usPaddingRight
            End Get
        End Property

        Public ReadOnly Property PaddingBottom As UnitSize
            Get
                Return Me.m_usPaddingBottom
            End Get
        End Property

        ''' <summary>
        ''' Factory that maps an element name, compared case-insensitively, to its subclass and then
        ''' applies the shared box attributes. Subclass constructors parse their own attributes and
        ''' children first, so LoadAttribs runs last.
        ''' </summary>
        Public Shared Function Load(ByVal xeElement As Xml.Linq.XElement)
            Dim leNew As LayoutElement
            Select Case xeElement.Name.LocalName.ToLower
                Case "div"
                    leNew = New LayoutDiv(xeElement)
                Case "text"
                    leNew = New LayoutText(xeElement)
                Case "br"
                    leNew = New LayoutBreak(xeElement)
                Case "img"
                    leNew = New LayoutImage(xeElement)
                Case "qrcode"
                    leNew = New LayoutQr(xeElement)
                Case "grid"
                    leNew = New LayoutGrid(xeElement)
                Case Else
                    Throw New ApplicationException("Loyalty app layout element """ & xeElement.Name.LocalName & """ not understood.")
            End Select
            ' LoadAttribs ignores attribute names it does not know, so subclass-specific
            ' attributes such as src or family pass through untouched.
            leNew.LoadAttribs(xeElement)
            Return leNew
        End Function

        ''' <summary>
        ''' Parses margin, padding, width and border. Margin and padding accept one to four
        ''' comma-separated sizes in CSS order (top, right, bottom, left): "4, 8" gives top and
        ''' bottom 4 and left and right 8, and "1,2,3" gives top 1, left and right 2, bottom 3. Any
        ''' other count leaves the current values unchanged.
        ''' </summary>
        Public Sub LoadAttribs(ByVal xeElement As Xml.Linq.XElement)
            For Each xaAttrib In xeElement.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "margin"
                        Dim astrTemp() As String = xaAttrib.Value.Split(","c)
                        If astrTemp.Length = 1 Then
                            Me.m_usMarginTop = New UnitSize(astrTemp(0).Trim)
                            Me.m_usMarginRight = New UnitSize(astrTemp(0).Trim)
                            Me.m_usMarginBottom = New UnitSize(astrTemp(0).Trim)
                            Me.m_usMarginLeft = New UnitSize(astrTemp(0).Trim)
                        ElseIf astrTemp.Length = 2 Then
                            Me.m_usMarginTop = New UnitSize(astrTemp(0).Trim)
                            Me.m_usMarginRight = New UnitSize(astrTemp(1).Trim)
                            Me.m_usMarginBottom = New UnitSize(astrTemp(0).Trim)
                            Me.m_usMarginLeft = New UnitSize(astrTemp(1).Trim)
                        ElseIf astrTemp.Length = 3 Then
                            Me.m_usMarginTop = New UnitSize(astrTemp(0).Trim)
                            Me.m_usMarginRight = New UnitSize(astrTemp(1).Trim)
                            Me.m_usMarginBottom = New UnitSize(astrTemp(2).Trim)
                            Me.m_usMarginLeft = New UnitSize(astrTemp(1).Trim)
                        ElseIf astrTemp.Length = 4 Then
                            Me.m_usMarginTop = New UnitSize(astrTemp(0).Trim)
                            Me.m_usMarginRight = New UnitSize(astrTemp(1).Trim)
                            Me.m_usMarginBottom = New UnitSize(astrTemp(2).Trim)
                            Me.m_usMarginLeft = New UnitSize(astrTemp(3).Trim)
                        End If
                    ' Width is not trimmed here, but the UnitSize constructor trims its input
                    ' itself.
                    Case "width"
                        Me.m_usWidth = New UnitSize(xaAttrib.Value)
                    ' Integer.Parse throws on a non-integer border value, which aborts loading the
                    ' whole layout.
                    Case "border"
                        Me.m_intBorder = Integer.Parse(xaAttrib.Value)
                    Case "padding"
                        Dim astrTemp() As String = xaAttrib.Value.Split(","c)
                        If astrTemp.Length = 1 Then
                            Me.m_usPaddingTop = New UnitSize(astrTemp(0).Trim)
                            Me.m_usPaddingRight = New UnitSize(astrTemp(0).Trim)
                            Me.m_usPaddingBottom = New UnitSize(astrTemp(0).Trim)
                            Me.m_usPaddingLeft = New UnitSize(astrTemp(0).Trim)
                        ElseIf astrTemp.Length = 2 Then
                            Me.m_usPaddingTop = New UnitSize(astrTemp(0).Trim)
                            Me.m_usPaddingRight = New UnitSize(astrTemp(1).Trim)
                            Me.m_usPaddingBottom = New UnitSize(astrTemp(0).Trim)
                            Me.m_usPaddingLeft = New UnitSize(astrTemp(1).Trim)
                        ElseIf astrTemp.Length = 3 Then
                            Me.m_usPaddingTop = New UnitSize(astrTemp(0).Trim)
                            Me.m_usPaddingRight = New UnitSize(astrTemp(1).Trim)
                            Me.m_usPaddingBottom = New UnitSize(astrTemp(2).Trim)
                            Me.m_usPaddingLeft = New UnitSize(astrTemp(1).Trim)
                        ElseIf astrTemp.Length = 4 Then
                            Me.m_usPaddingTop = New UnitSize(astrTemp(0).Trim)
                            Me.m_usPaddingRight = New UnitSize(astrTemp(1).Trim)
                            Me.m_usPaddingBottom = New UnitSize(astrTemp(2).Trim)
                            Me.m_usPaddingLeft = New UnitSize(astrTemp(3).Trim)
                        End If
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns a child cursor for the content box. Example: area starting at X 0 with width
        ''' 400, margin 10, border 2 and padding 5 gives a content start at X 17, available width
        ''' 400 minus 34 = 366, and with width="50%" a content width of 183. Percentage margins and
        ''' padding are taken from the parent's width.
        ''' </summary>
        Protected Function BeginElement(ByVal lpParams As LayoutParams) As LayoutParams
            Dim sngNewStartX As Single = lpParams.AreaStartX + (Me.m_usMarginLeft.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingLeft.GetSize(lpParams))
            Dim sngNewStartY As Single = lpParams.AreaStartY + (Me.m_usMarginTop.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingTop.GetSize(lpParams))
            Dim sngNewAreaWidth As Single = lpParams.AreaWidth - (Me.m_usMarginLeft.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingLeft.GetSize(lpParams) + Me.m_usPaddingRight.GetSize(lpParams) + Me.m_intBorder + Me.m_usMarginRight.GetSize(lpParams))
            ' The element's own width is resolved against what remains inside margins, border and
            ' padding, not against the parent area.
            Dim sngWidth As Single = Me.m_usWidth.GetSize(sngNewAreaWidth)

            Return New LayoutParams(sngNewStartX, sngNewStartY, sngWidth, lpParams.AreaStartX, lpParams.AreaStartY, lpParams.AreaWidth, lpParams)
        End Function

        ''' <summary>
        ''' Finishes an element that BeginElement opened: it measures how far the child cursor
        ''' moved, optionally draws the debug overlay and the border, then advances the parent's
        ''' cursor past the full box, both margins included.
        ''' </summary>
        Protected Sub EndElement(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal lpNewParams As LayoutParams)
            ' Content height is however far the element's drawing moved the child cursor from
            ' where BeginElement placed it.
            Dim sngElementHeight As Single = lpNewParams.AreaStartY - lpNewParams.OrigAreaStartY

            If lpParams.ShowAreas Then DrawElementAreas(gGraphics, lpParams, sngElementHeight)

            Dim sngBorderX As Single
            Dim sngBorderY As Single
            Dim sngWidth As Single
            Dim sngHeight As Single
            ' The border box excludes margins but spans the full parent width between them,
            ' regardless of the element's width setting.
            If Me.m_intBorder > 0 Then
                sngBorderX = lpParams.AreaStartX + Me.m_usMarginLeft.GetSize(lpParams)
                sngBorderY = lpParams.AreaStartY + Me.m_usMarginTop.GetSize(lpParams)
                sngWidth = lpParams.AreaWidth - (Me.m_usMarginLeft.GetSize(lpParams) + Me.m_usMarginRight.GetSize(lpParams))
                sngHeight = sngElementHeight + (Me.m_usPaddingTop.GetSize(lpParams) + Me.m_intBorder * 2 + Me.m_usPaddingBottom.GetSize(lpParams))
                For intLoop As Integer = 0 To Me.m_intBorder - 1
                    ' Draws Border nested one-pixel rectangles, each inset by one more pixel. The
                    ' -1 on width and height accounts for DrawRectangle covering width+1 pixels.
                    ' Example: border 2 on a 100-wide box draws a 99-wide outline at x and a
                    ' 97-wide one at x+1.
                    gGraphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(sngBorderX + intLoop, sngBorderY + intLoop, sngWidth - intLoop * 2 - 1, sngHeight - intLoop * 2 - 1))
                Next
            End If

            ' Example: 40 pixels of content with margin 10, border 2 and padding 5 on every side
            ' moves the parent cursor down by 40 + 10+2+5+5+2+10 = 74.
            lpParams.AreaStartY += sngElementHeight + Me.m_usMarginTop.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingTop.GetSize(lpParams) + Me.m_usPaddingBottom.GetSize(lpParams) + Me.m_intBorder + Me.m_usMarginBottom.GetSize(lpParams)
        End Sub

        ''' <summary>
        ''' Same cursor advance as EndElement but draws neither the border nor the debug overlay;
        ''' grids and rows use it because rows draw per-cell borders themselves.
        ''' </summary>
        Protected Sub EndElementNoBorder(ByVal lpParams As LayoutParams, ByVal lpNewParams As LayoutParams)
            Dim sngElementHeight As Single = lpNewParams.AreaStartY - lpNewParams.OrigAreaStartY

            lpParams.AreaStartY += sngElementHeight + Me.m_usMarginTop.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingTop.GetSize(lpParams) + Me.m_usPaddingBottom.GetSize(lpParams) + Me.m_intBorder + Me.m_usMarginBottom.GetSize(lpParams)
        End Sub

        ''' <summary>
        ''' Debug overlay: paints the margin box red, the border box green and the content box blue
        ''' on a scratch bitmap, so inner boxes overwrite outer ones, then blends it onto the output
        ''' at 20 percent opacity and outlines the margin box in yellow.
        ''' </summary>
        Private Sub DrawElementAreas(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal sngElementHeight As Single)
            Dim sngMarginX As Single = lpParams.AreaStartX
            Dim sngMarginY As Single = lpParams.AreaStartY
            Dim sngMarginWidth As Single = lpParams.AreaWidth
            ' The margin box height equals exactly the amount EndElement adds to AreaStartY, so
            ' the overlays of consecutive elements touch without gaps.
            Dim sngMarginHeight As Single = sngElementHeight + (Me.m_usMarginTop.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingTop.GetSize(lpParams) + Me.m_usPaddingBottom.GetSize(lpParams) + Me.m_intBorder + Me.m_usMarginBottom.GetSize(lpParams))
            Dim rMargin As Rectangle = New Rectangle(sngMarginX, sngMarginY, sngMarginWidth, sngMarginHeight)

            Dim sngBorderX As Single = lpParams.AreaStartX + Me.m_usMarginLeft.GetSize(lpParams)
            Dim sngBorderY As Single = lpParams.AreaStartY + Me.m_usMarginTop.GetSize(lpParams)
            Dim sngBorderWidth As Single = lpParams.AreaWidth - (Me.m_usMarginLeft.GetSize(lpParams) + Me.m_usMarginRight.GetSize(lpParams))
            ' Vertically the border box covers content, padding and both border widths, matching
            ' the outline EndElement draws.
            Dim sngBorderHeight As Single = sngElementHeight + (Me.m_usPaddingTop.GetSize(lpParams) + Me.m_intBorder * 2 + Me.m_usPaddingBottom.GetSize(lpParams))
            Dim rBorder As Rectangle = New Rectangle(sngBorderX, sngBorderY, sngBorderWidth, sngBorderHeight)

            Dim sngContentX As Single = lpParams.AreaStartX + Me.m_usMarginLeft.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingLeft.GetSize(lpParams)
            Dim sngContentY As Single = lpParams.AreaStartY + Me.m_usMarginTop.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingTop.GetSize(lpParams)
            Dim sngContentWidth As Single = lpParams.AreaWidth - (Me.m_usMarginLeft.GetSize(lpParams) + Me.m_intBorder + Me.m_usPaddingLeft.GetSize(lpParams) + Me.m_usPaddingRight.GetSize(lpParams) + Me.m_intBorder + Me.m_usMarginRight.GetSize(lpParams))
            Dim sngContentHeight As Single = sngElementHeight
            Dim rContent As Rectangle = New Rectangle(sngContentX, sngContentY, sngContentWidth, sngContentHeight)

            ' Skipped for zero-height elements, since a Bitmap cannot have a zero dimension.
            If rMargin.Width > 0 AndAlso rMargin.Height > 0 Then
                Using bmpAreas = New Bitmap(rMargin.Width, rMargin.Height, Drawing.Imaging.PixelFormat.Format24bppRgb)

                    Using gAreas As Graphics = Graphics.FromImage(bmpAreas)
                        Using brushTemp As System.Drawing.SolidBrush = New SolidBrush(Color.FromArgb(&HFF, &H0, &H0))
                            gAreas.FillRectangle(brushTemp, New Rectangle(0, 0, rMargin.Width, rMargin.Height))
                        End Using
                        Using brushTemp As System.Drawing.SolidBrush = New SolidBrush(Color.FromArgb(&H0, &HFF, &H0))
                            gAreas.FillRectangle(brushTemp, New Rectangle(rBorder.X - rMargin.X, rBorder.Y - rMargin.Y, rBorder.Width, rBorder.Height))
                        End Using
                        Using brushTemp As System.Drawing.SolidBrush = New SolidBrush(Color.FromArgb(&H0, &H0, &HFF))
                            gAreas.FillRectangle(brushTemp, New Rectangle(rContent.X - rMargin.X, rContent.Y - rMargin.Y, rContent.Width, rContent.Height))
                        End Using
                    End Using

                    Dim cmEffect As New Drawing.Imaging.ColorMatrix
                    Using iaEffect As New Drawing.Imaging.ImageAttributes
                    ' Matrix33 scales the alpha channel, so the overlay is drawn at 20 percent
                    ' opacity and the content beneath remains visible.
                    cmEffect.Matrix33 = 0.2F
                    iaEffect.SetColorMatrix(cmEffect, Drawing.Imaging.ColorMatrixFlag.Default, Drawing.Imaging.ColorAdjustType.Bitmap)
                    gGraphics.DrawImage(bmpAreas, rMargin, 0, 0, bmpAreas.Width, bmpAreas.Height, GraphicsUnit.Pixel, iaEffect)
                    End Using

                    ' The outline is drawn at full opacity to mark where each element's margin box
                    ' ends.
                    Using pyTemp As New Pen(Color.Yellow)
                        gGraphics.DrawRectangle(pyTemp, rMargin)
                    End Using
                End Using
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Block container: its child elements and bare text are drawn one below another inside the
    ''' div's content box, and the div's height is whatever its children consumed.
    ''' </summary>
    Private Class LayoutDiv
        Inherits LayoutElement

        Private m_lstContent As New List(Of LayoutElement)

        Public ReadOnly Property Content As LayoutElement()
            Get
                Return Me.m_lstContent.ToArray
            End Get
        End Property

        Public Sub New(ByVal xeEntry As Xml.Linq.XElement)
            For Each xnNode In xeEntry.Nodes
                If TypeOf xnNode Is Xml.Linq.XElement Then
                    Me.m_lstContent.Add(LayoutElement.Load(CType(xnNode, Xml.Linq.XElement)))
                ElseIf TypeOf xnNode Is Xml.Linq.XText Then
                    Me.m_lstContent.Add(New LayoutText(CType(xnNode, Xml.Linq.XText).Value))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Children share one child cursor, so each one starts where the previous one ended;
        ''' EndElement then uses the total movement as the div's content height.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = Me.BeginElement(lpParams)
            For Each leElement In Me.m_lstContent
                leElement.Draw(gGraphics, lpNewParams, dicSource)
            Next
            Me.EndElement(gGraphics, lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' Paragraph made of static text pieces and data values, joined at draw time and drawn as one
    ''' wrapped string in a single font and alignment.
    ''' </summary>
    Private Class LayoutText
        Inherits LayoutElement

        Private m_lstContent As New List(Of LayoutTextEntry)

        ''' <summary>
        ''' Font settings default to a regular sans-serif face at the full font base with left
        ''' alignment; unrecognised attribute values leave the default in place.
        ''' </summary>
        Public ReadOnly Property Family As FontFamily = FontFamily.GenericSansSerif
        Public ReadOnly Property Size As UnitSize = UnitSize.HundredPercent
        Public ReadOnly Property Style As FontStyle = FontStyle.Regular
        Public ReadOnly Property Align As StringAlignment = StringAlignment.Near

        Public ReadOnly Property Content As LayoutTextEntry()
            Get
                Return Me.m_lstContent.ToArray
            End Get
        End Property

        ''' <summary>
        ''' Used for bare text found between elements; whitespace is collapsed and both ends
        ''' trimmed.
        ''' </summary>
        Public Sub New(ByVal strText As String)
            Me.m_lstContent.Add(New LayoutTextStatic(FormatText(strText).Trim))
        End Sub

        ''' <summary>
        ''' Reads font attributes, then turns child nodes into entries: text nodes become static
        ''' pieces and child elements become data values looked up at draw time. The child element's
        ''' name is not checked, so any element inside text acts as a value placeholder.
        ''' </summary>
        Public Sub New(ByVal xeEntry As Xml.Linq.XElement)
            For Each xaAttrib In xeEntry.Attributes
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
                        ' Styles combine: "bold, italic" ORs both flags onto Regular.
                        For Each strTemp In xaAttrib.Value.Split(","c)
                            Select Case strTemp.Trim.ToLower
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

            ' Indexing the node list lets the first and last text pieces be trimmed on their outer
            ' side only, keeping the single spaces that separate text from embedded values.
            Dim lstNodes = xeEntry.Nodes.ToList
            For intLoop1 As Integer = 0 To lstNodes.Count - 1
                Dim xnNode = lstNodes(intLoop1)
                If TypeOf xnNode Is Xml.Linq.XText Then
                    Dim strTemp As String
                    ' A single text node is both first and last, but only the first branch runs
                    ' for it.
                    If intLoop1 = 0 Then
                        strTemp = FormatText(CType(xnNode, Xml.Linq.XText).Value).TrimStart
                    ElseIf intLoop1 = lstNodes.Count - 1 Then
                        strTemp = FormatText(CType(xnNode, Xml.Linq.XText).Value).TrimEnd
                    Else
                        strTemp = FormatText(CType(xnNode, Xml.Linq.XText).Value)
                    End If
                    ' Pieces left empty after trimming are dropped, so a trailing newline before
                    ' the closing tag adds nothing.
                    If strTemp.Length > 0 Then
                        Me.m_lstContent.Add(New LayoutTextStatic(strTemp))
                    End If
                ElseIf TypeOf xnNode Is Xml.Linq.XElement Then
                    ' The value element's own attributes decide what is shown; its content is not
                    ' read.
                    Me.m_lstContent.Add(New LayoutTextValue(CType(xnNode, Xml.Linq.XElement)))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Flattens XML formatting: every line break becomes a space and runs of spaces shrink to
        ''' one, so "a\r\n   b" becomes "a b". Tabs are not touched.
        ''' </summary>
        Private Function FormatText(ByVal strText As String) As String
            strText = strText.Replace(ControlChars.CrLf, " ").Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ")
            ' Looped because one Replace pass leaves pairs behind: four spaces become two, which
            ' need another pass.
            While strText.Contains("  ")
                strText = strText.Replace("  ", " ")
            End While
            Return strText
        End Function

        ''' <summary>
        ''' Builds the final string from static and data entries, then measures and draws it wrapped
        ''' to the content width; the measured height becomes the element's content height.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))
            Dim sbTemp As New System.Text.StringBuilder
            For Each lteEntry In Me.m_lstContent
                sbTemp.Append(lteEntry.GetText(dicSource))
            Next
            Dim strText As String = sbTemp.ToString

            Dim lpNewParams As LayoutParams = Me.BeginElement(lpParams)

            Dim szfText As SizeF
            ' Size is resolved against the font base, so size="150%" gives 24 at 512 pixels wide,
            ' while a plain number is used as is in the unit the Font constructor defaults to.
            Using ftFont As New Font(Me.Family, Me.Size.GetSize(lpNewParams.FontSizeBase), Me.Style)
                Using sfFormat = New StringFormat
                    sfFormat.Alignment = Me.Align
                    gGraphics.TextRenderingHint = TextRenderingHint.AntiAlias
                    ' Empty text is measured as "#" without drawing, so an empty paragraph still
                    ' takes one line height instead of collapsing.
                    If String.IsNullOrEmpty(strText) Then
                        szfText = gGraphics.MeasureString("#", ftFont, CInt(lpNewParams.AreaWidth), sfFormat)
                    Else
                        ' The text wraps at the same area width it is drawn at. The
                        ' measured height is used both for the draw rectangle and for how far
                        ' the element advances.
                        szfText = gGraphics.MeasureString(strText, ftFont, New SizeF(lpNewParams.AreaWidth, Single.MaxValue), sfFormat)
                        gGraphics.DrawString(strText, ftFont, Brushes.Black, New RectangleF(lpNewParams.AreaStartX, lpNewParams.AreaStartY, lpNewParams.AreaWidth, szfText.Height), sfFormat)
                    End If
                End Using
            End Using

            ' Moves the child cursor by the measured height so EndElement sees the text's height.
            lpNewParams.AreaStartY += szfText.Height

            Me.EndElement(gGraphics, lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' Vertical spacer: it has no content of its own, so its height comes only from its margins,
    ''' border and padding.
    ''' </summary>
    Private Class LayoutBreak
        Inherits LayoutElement

        Public Sub New(ByVal xeEntry As Xml.Linq.XElement)

        End Sub

        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))
            ' With no content between these calls, the element adds just its box sizes; with every
            ' box value zero it takes no space at all.
            Dim lpNewParams As LayoutParams = Me.BeginElement(lpParams)
            EndElement(gGraphics, lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' One piece of a text element's content; GetText returns the piece's text for the given data
    ''' dictionary.
    ''' </summary>
    Private MustInherit Class LayoutTextEntry
        Public MustOverride Function GetText(ByVal dicSource As Dictionary(Of String, Object)) As String

        Protected Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Literal text fixed at load time; the data dictionary is ignored.
    ''' </summary>
    Private Class LayoutTextStatic
        Inherits LayoutTextEntry

        Public ReadOnly Property Text As String = String.Empty

        Public Sub New(ByVal strText As String)
            Me.Text = strText
        End Sub

        Public Overrides Function GetText(ByVal dicSource As Dictionary(Of String, Object)) As String
            Return Me.Text
        End Function
    End Class

    ''' <summary>
    ''' Placeholder filled from the data dictionary at draw time, with an optional .NET format
    ''' string.
    ''' </summary>
    Private Class LayoutTextValue
        Inherits LayoutTextEntry

        Public ReadOnly Property Source As String
        Public ReadOnly Property Format As String

        ''' <summary>
        ''' Attributes other than source and format are ignored; if source is absent, Source stays
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal xeEntry As Xml.Linq.XElement)
            For Each xaAttrib In xeEntry.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "source"
                        Me.Source = xaAttrib.Value
                    Case "format"
                        Me.Format = xaAttrib.Value
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Looks the key up in the data dictionary and formats it: known numeric types and DateTime
        ''' use the format string, strings are returned unchanged, other IFormattable values get the
        ''' format with the default provider, and anything else falls back to ToString.
        ''' </summary>
        Public Overrides Function GetText(ByVal dicSource As Dictionary(Of String, Object)) As String
            ' A key missing from the dictionary stops the whole render with an
            ' ApplicationException naming the key.
            If Not dicSource.ContainsKey(Me.Source) Then Throw New ApplicationException("Data source element """ & Me.Source & """ not found.")

            Dim objTemp As Object = dicSource(Me.Source)

            If Me.Format IsNot Nothing Then
                If TypeOf objTemp Is Decimal Then
                    Return CType(objTemp, Decimal).ToString(Me.Format)
                ElseIf TypeOf objTemp Is Integer Then
                    Return CType(objTemp, Integer).ToString(Me.Format)
                ElseIf TypeOf objTemp Is Long Then
                    Return CType(objTemp, Long).ToString(Me.Format)
                ElseIf TypeOf objTemp Is Single Then
                    Return CType(objTemp, Single).ToString(Me.Format)
                ElseIf TypeOf objTemp Is Double Then
                    Return CType(objTemp, Double).ToString(Me.Format)
                ElseIf TypeOf objTemp Is DateTime Then
                    Return CType(objTemp, DateTime).ToString(Me.Format)
                ElseIf TypeOf objTemp Is String Then
                    Return CType(objTemp, String)
                ElseIf TypeOf objTemp Is IFormattable Then
                    Return CType(objTemp, IFormattable).ToString(Me.Format, Nothing)
                Else
                    Return dicSource(Me.Source).ToString
                End If
            End If

            ' Without a format attribute every value uses its default ToString.
            Return dicSource(Me.Source).ToString
        End Function
    End Class

    ''' <summary>
    ''' Picture fetched through the host's RequestFile handler and scaled to the full content width
    ''' with its aspect ratio kept.
    ''' </summary>
    Private Class LayoutImage
        Inherits LayoutElement

        Public ReadOnly Property Source As String

        Public Sub New(ByVal xeEntry As Xml.Linq.XElement)
            For Each xaAttrib In xeEntry.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "src"
                        Me.Source = xaAttrib.Value
                End Select
            Next
        End Sub

        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = Me.BeginElement(lpParams)

            Dim sngHeight As Single
            ' The file comes from the layout's RequestFile event rather than the file system; the
            ' src value is passed to the handler as given.
            Using msStream As MemoryStream = lpParams.GetFile(Me.Source)
                Using bmpTemp As Bitmap = Image.FromStream(msStream)
                    ' Height follows the aspect ratio: a 200 by 100 image in a 300-wide area is
                    ' drawn 150 high.
                    sngHeight = CSng(bmpTemp.Height / bmpTemp.Width * lpNewParams.AreaWidth)
                    gGraphics.DrawImage(bmpTemp, New Rectangle(CInt(lpNewParams.AreaStartX), CInt(lpNewParams.AreaStartY), CInt(lpNewParams.AreaWidth), CInt(sngHeight)))
                End Using
            End Using

            lpNewParams.AreaStartY += sngHeight

            Me.EndElement(gGraphics, lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' QR code drawn centred in a square area as wide as the content box; the encoded text is
    ''' either a fixed value attribute or a dictionary entry named by source.
    ''' </summary>
    Private Class LayoutQr
        Inherits LayoutElement

        Public ReadOnly Property Source As String
        Public ReadOnly Property Value As String

        Public Sub New(ByVal xeEntry As Xml.Linq.XElement)
            For Each xaAttrib In xeEntry.Attributes
                Select Case xaAttrib.Name.LocalName.ToLower
                    Case "source"
                        Me.Source = xaAttrib.Value
                    Case "value"
                        Me.Value = xaAttrib.Value
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Reserves a square of AreaWidth by AreaWidth and centres the generated code inside it, so
        ''' the element's height equals its width whatever the code's exact pixel size.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = Me.BeginElement(lpParams)

            Dim strValue As String
            ' A non-empty value attribute takes priority, and the data dictionary is used only
            ' without one.
            If Not String.IsNullOrEmpty(Me.Value) Then
                strValue = Me.Value
            Else
                strValue = CStr(dicSource(Me.Source))
            End If

            Using bmpQrTemp As Bitmap = Me.GenerateQrBitmap(strValue, CInt(lpNewParams.AreaWidth))
                ' The generated bitmap can be slightly smaller than the area because it is snapped
                ' to whole pixels per module; half the gap goes on each side. Example: a 300-wide
                ' area and a 290-wide code give a 5-pixel offset both horizontally and vertically.
                Dim sngLeftRight As Single = lpNewParams.AreaWidth - bmpQrTemp.Width
                gGraphics.DrawImage(bmpQrTemp, New Rectangle(CInt(lpNewParams.AreaStartX + sngLeftRight / 2), CInt(lpNewParams.AreaStartY + sngLeftRight / 2), bmpQrTemp.Width, bmpQrTemp.Height))
            End Using
            ' Advancing by the width rather than the bitmap height keeps the square area whatever
            ' the rounding was.
            lpNewParams.AreaStartY += lpNewParams.AreaWidth

            Me.EndElement(gGraphics, lpParams, lpNewParams)
        End Sub

        ''' <summary>
        ''' Encodes as UTF-8 QR without an ECI marker, then sizes the output to a whole multiple of
        ''' the module matrix so every module is the same number of pixels.
        ''' </summary>
        Private Function GenerateQrBitmap(ByVal strToken As String, Optional ByVal intSize As Integer = 0) As Bitmap
            Dim qrEncode As New QrCodeEncodingOptions
            qrEncode.DisableECI = True
            qrEncode.CharacterSet = "UTF-8"

            Dim bcrTemp As New BarcodeWriter
            bcrTemp.Format = BarcodeFormat.QR_CODE
            bcrTemp.Options = qrEncode

            ' The first Encode only discovers the matrix dimensions; it is also the matrix that
            ' Write renders below.
            Dim bmImage As Common.BitMatrix = bcrTemp.Encode(strToken)

            ' Example: intSize 300 with a 29-module-wide matrix gives Int(300 / 29) = 10 pixels
            ' per module, so 290 pixels. A size of 0 keeps the matrix's own dimensions.
            If intSize > 0 Then
                qrEncode.Width = CInt(Int(intSize / bmImage.Width) * bmImage.Width)
                qrEncode.Height = CInt(Int(intSize / bmImage.Height) * bmImage.Height)
            Else
                qrEncode.Width = bmImage.Width
                qrEncode.Height = bmImage.Height
            End If

            ' qrEncode is the same object as bcrTemp.Options, so the Width and Height set above
            ' are the ones Write sees.
            Return bcrTemp.Write(bmImage)
        End Function
    End Class

    ''' <summary>
    ''' Table container: only child elements named row are read, and rows stack vertically inside
    ''' the grid's content box.
    ''' </summary>
    Private Class LayoutGrid
        Inherits LayoutElement

        Private m_lstRows As New List(Of LayoutGridRow)

        Public ReadOnly Property Rows As LayoutGridRow()
            Get
                Return Me.m_lstRows.ToArray
            End Get
        End Property

        Public Sub New(ByVal xeEntry As Xml.Linq.XElement)
            ' Other child elements and text are silently ignored; each row is given its parent
            ' grid and then its box attributes.
            For Each xeNode In xeEntry.Elements
                Select Case xeNode.Name.LocalName.ToLower
                    Case "row"
                        Dim lgrTemp As New LayoutGridRow(xeNode, Me)
                        lgrTemp.LoadAttribs(xeNode)
                        Me.m_lstRows.Add(lgrTemp)
                End Select
            Next
        End Sub

        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))
            Dim lpNewParams As LayoutParams = Me.BeginElement(lpParams)
            For Each lgrRow In Me.m_lstRows
                lgrRow.Draw(gGraphics, lpNewParams, dicSource)
            Next
            ' The grid draws no border of its own, but its border width is still counted in the
            ' spacing.
            Me.EndElementNoBorder(lpParams, lpNewParams)
        End Sub
    End Class

    ''' <summary>
    ''' One table row: the content width is split among its cells, they are drawn side by side from
    ''' the same top, and the row is as tall as its tallest cell.
    ''' </summary>
    Private Class LayoutGridRow
        Inherits LayoutElement

        Private m_lstCells As New List(Of LayoutGridCell)

        Public ReadOnly Property Cells As LayoutGridCell()
            Get
                Return Me.m_lstCells.ToArray
            End Get
        End Property
        Public ReadOnly Property Parent As LayoutGrid

        Public Sub New(ByVal xeEntry As Xml.Linq.XElement, ByVal lgParent As LayoutGrid)
            Me.Parent = lgParent

            For Each xeNode In xeEntry.Elements
                Select Case xeNode.Name.LocalName.ToLower
                    Case "cell"
                        Dim lgcTemp As New LayoutGridCell(xeNode, Me)
                        lgcTemp.LoadAttribs(xeNode)
                        Me.m_lstCells.Add(lgcTemp)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Each cell gets its own cursor at the row's top and its computed width; after all are
        ''' drawn, the lowest bottom reached becomes the row's bottom and the cell borders are drawn
        ''' to that shared height.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))
            Dim lstLeftMargins As New List(Of Single)
            Dim lpNewParams As LayoutParams = Me.BeginElement(lpParams)

            ' Widths are fixed before drawing, so cell content cannot widen a column.
            Dim lstWidths As List(Of Single) = Me.GetCellWidths(lpNewParams)
            ' This is an Integer, so each cell's left edge snaps to a whole pixel.
            Dim intStartX As Integer = CInt(lpNewParams.AreaStartX)
            Dim sngStartY As Single = lpNewParams.AreaStartY
            For intLoop As Integer = 0 To Me.m_lstCells.Count - 1
                Dim lgcTemp As LayoutGridCell = Me.m_lstCells(intLoop)
                Dim sngNewWidth As Single = lstWidths(intLoop)
                lstLeftMargins.Add(intStartX)
                ' Each cell's cursor starts at the row's top, so cells do not push each other
                ' down; the row then reads back how far each one moved.
                Dim lpCellsParams As New LayoutParams(intStartX, lpNewParams.AreaStartY, sngNewWidth, intStartX, lpNewParams.AreaStartY, sngNewWidth, lpNewParams)
                lgcTemp.Draw(gGraphics, lpCellsParams, dicSource)
                intStartX = CInt(intStartX + sngNewWidth)
                ' Keeps the maximum bottom, so a short cell does not shorten the row.
                If lpCellsParams.AreaStartY > sngStartY Then sngStartY = lpCellsParams.AreaStartY
            Next

            ' Because sngStartY started at the row's top, the height passed is that of the tallest
            ' cell, which makes all borders in the row equally tall.
            Me.DrawBorders(gGraphics, lpNewParams, lstLeftMargins, lstWidths, sngStartY - lpNewParams.OrigAreaStartY)

            lpNewParams.AreaStartY = sngStartY

            Me.EndElementNoBorder(lpParams, lpNewParams)
        End Sub

        ''' <summary>
        ''' Splits the row's content width: pixel and percentage cells get their sizes first and the
        ''' rest is shared equally among cells with no width. Example: in 300 pixels, cells of
        ''' 100px, 20% and two unsized cells get 100, 60, 70 and 70.
        ''' </summary>
        Private Function GetCellWidths(ByVal lpNewParams As LayoutParams) As List(Of Single)
            Dim lstReturn As New List(Of Single)

            ' Starts from the full content width and subtracts every sized cell, so what remains
            ' goes to the unsized cells.
            Dim sngWidthLeft As Single = lpNewParams.AreaWidth
            Dim intUnsizedCount As Integer
            For Each lgcCell In Me.m_lstCells
                If lgcCell.Width.Unit = UnitSizeEnum.Pixel Then
                    sngWidthLeft -= lgcCell.Width.Value
                ElseIf lgcCell.Width.Unit = UnitSizeEnum.Percentage Then
                    sngWidthLeft -= lgcCell.Width.GetSize(lpNewParams)
                Else
                    intUnsizedCount += 1
                End If
            Next

            For Each lgcCell In Me.m_lstCells
                If lgcCell.Width.Unit = UnitSizeEnum.Pixel Then
                    lstReturn.Add(lgcCell.Width.Value)
                ElseIf lgcCell.Width.Unit = UnitSizeEnum.Percentage Then
                    lstReturn.Add(lgcCell.Width.GetSize(lpNewParams))
                Else
                    ' The division happens only for an unsized cell, so intUnsizedCount is at
                    ' least one here.
                    lstReturn.Add(sngWidthLeft / intUnsizedCount)
                End If
            Next

            Return lstReturn
        End Function

        ''' <summary>
        ''' Draws each cell's border at the cell's x position and width, inset by the cell's own
        ''' margins, with the given row height plus the row's padding and border.
        ''' </summary>
        Private Sub DrawBorders(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal lstCellX As List(Of Single), ByVal lstCellWidth As List(Of Single), ByVal sngElementHeight As Single)
            Dim lpNewParams As LayoutParams = Me.BeginElement(lpParams)

            Dim sngBorderX As Single
            Dim sngBorderY As Single
            Dim sngWidth As Single
            Dim sngHeight As Single

            Dim sngBorderLeft As Single
            For intLoop As Integer = 0 To Me.m_lstCells.Count - 1
                Dim lgcTemp As LayoutGridCell = Me.m_lstCells(intLoop)
                sngBorderX = lstCellX(intLoop) + lgcTemp.MarginLeft.GetSize(lpParams)
                sngBorderY = lpParams.AreaStartY + lgcTemp.MarginTop.GetSize(lpParams)
                sngHeight = sngElementHeight + (Me.PaddingTop.GetSize(lpParams) + Me.Border * 2 + Me.PaddingBottom.GetSize(lpParams))
                ' Every cell except the last is widened by one pixel so neighbouring borders
                ' overlap into one shared line instead of a double line.
                sngWidth = lstCellWidth(intLoop) - (lgcTemp.MarginLeft.GetSize(lpParams) + lgcTemp.MarginRight.GetSize(lpParams)) + If(intLoop < Me.m_lstCells.Count - 1, 1, 0)

                ' The Single values are narrowed to Integer when the Rectangle is built, and each
                ' cell's own border width sets the thickness.
                Me.DrawBorder(gGraphics, New Rectangle(sngBorderX, sngBorderY, sngWidth, sngHeight), lgcTemp.Border)

                sngBorderLeft += sngWidth
            Next
        End Sub

        ''' <summary>
        ''' Same nested one-pixel outline technique as EndElement, inset one pixel per step of
        ''' thickness.
        ''' </summary>
        Private Sub DrawBorder(ByVal gGraphics As Graphics, ByVal rRect As Rectangle, ByVal intWidth As Integer)
            For intLoop As Integer = 0 To intWidth - 1
                gGraphics.DrawRectangle(System.Drawing.Pens.Black, New Rectangle(rRect.X + intLoop, rRect.Y + intLoop, rRect.Width - intLoop * 2 - 1, rRect.Height - intLoop * 2 - 1))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Grid cell holding any layout elements; its width takes part in the row's column split, and
    ''' its margins and border are drawn by the row.
    ''' </summary>
    Private Class LayoutGridCell
        Inherits LayoutElement

        Private m_lstContent As New List(Of LayoutElement)

        Public ReadOnly Property Parent As LayoutGridRow
        Public ReadOnly Property Content As LayoutElement()
            Get
                Return Me.m_lstContent.ToArray
            End Get
        End Property

        Public Sub New(ByVal xeEntry As Xml.Linq.XElement, ByVal lgrParent As LayoutGridRow)
            Me.Parent = lgrParent

            ' Without a width attribute a cell counts as unsized and shares the leftover row
            ' width; LoadAttribs afterwards overrides this if a width is given.
            Me.m_usWidth = UnitSize.Unspecified

            For Each xnNode In xeEntry.Nodes
                If TypeOf xnNode Is Xml.Linq.XElement Then
                    Me.m_lstContent.Add(LayoutElement.Load(CType(xnNode, Xml.Linq.XElement)))
                ElseIf TypeOf xnNode Is Xml.Linq.XText Then
                    Me.m_lstContent.Add(New LayoutText(CType(xnNode, Xml.Linq.XText).Value))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Draws children straight into the cursor the row built for this cell, without
        ''' BeginElement, so the cell's own padding does not shift its content; the row reads the
        ''' cursor afterwards to get the cell's height.
        ''' </summary>
        Public Overrides Sub Draw(ByVal gGraphics As Graphics, ByVal lpParams As LayoutParams, ByVal dicSource As Dictionary(Of String, Object))
            For Each leElement As LayoutElement In Me.m_lstContent
                leElement.Draw(gGraphics, lpParams, dicSource)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A length given in pixels, as a percentage of an available width, or as unspecified, meaning
    ''' the full available width.
    ''' </summary>
    Private Class UnitSize
        ''' <summary>
        ''' The shared defaults cannot be changed after construction, so every element can point at
        ''' the same instance.
        ''' </summary>
        Private Shared _HundredPercent As New UnitSize(100, UnitSizeEnum.Percentage)
        Public Shared ReadOnly Property HundredPercent As UnitSize
            Get
                Return _HundredPercent
            End Get
        End Property

        Private Shared _ZeroPixels As New UnitSize(0, UnitSizeEnum.Pixel)
        Public Shared ReadOnly Property ZeroPixels As UnitSize
            Get
                Return _ZeroPixels
            End Get
        End Property

        Private Shared _Unspecified As New UnitSize(0, UnitSizeEnum.Unspecified)
        Public Shared ReadOnly Property Unspecified As UnitSize
            Get
                Return _Unspecified
            End Get
        End Property

        Public ReadOnly Property Value As Single
        Public ReadOnly Property Unit As UnitSizeEnum

        ''' <summary>
        ''' Defaults to 100 percent, the same as HundredPercent.
        ''' </summary>
        Public Sub New()
            Me.Value = 100
            Me.Unit = UnitSizeEnum.Percentage
        End Sub

        ''' <summary>
        ''' Parses "50%" as a percentage, and "12px" or a bare "12" as pixels. Single.Parse uses the
        ''' current culture's number format, and anything unparsable throws and stops loading.
        ''' </summary>
        Public Sub New(ByVal strValue As String)
            strValue = strValue.Trim
            ' The percent check comes first; a value with no recognised suffix falls through to
            ' bare pixels.
            If strValue.Trim.EndsWith("%") Then
                _Value = Single.Parse(strValue.Substring(0, strValue.Length - 1))
                _Unit = UnitSizeEnum.Percentage
            ElseIf strValue.Trim.EndsWith("px") Then
                _Value = Single.Parse(strValue.Substring(0, strValue.Length - 2))
                _Unit = UnitSizeEnum.Pixel
            Else
                _Value = Single.Parse(strValue)
                _Unit = UnitSizeEnum.Pixel
            End If
        End Sub

        Private Sub New(ByVal sngValue As Single, ByVal useUnit As UnitSizeEnum)
            Me.Value = sngValue
            Me.Unit = useUnit
        End Sub

        ''' <summary>
        ''' Percentages are always taken from the area's width, even for top and bottom margins or
        ''' padding: 10% in a 400-wide area is 40 pixels in both directions.
        ''' </summary>
        Public Function GetSize(ByVal lpParams As LayoutParams) As Single
            Select Case Me.Unit
                Case UnitSizeEnum.Percentage
                    Return lpParams.AreaWidth * (Me.Value / 100)
                Case UnitSizeEnum.Pixel
                    Return Me.Value
                Case UnitSizeEnum.Unspecified
                    Return lpParams.AreaWidth
                Case Else
                    Return Me.Value
            End Select
        End Function

        ''' <summary>
        ''' Same resolution against an explicit width, used where the available space is not yet in
        ''' a LayoutParams, such as an element's own width in BeginElement.
        ''' </summary>
        Public Function GetSize(ByVal sngAvailable As Single) As Single
            Select Case Me.Unit
                Case UnitSizeEnum.Percentage
                    Return sngAvailable * (Me.Value / 100)
                Case UnitSizeEnum.Pixel
                    Return Me.Value
                Case UnitSizeEnum.Unspecified
                    Return sngAvailable
                Case Else
                    Return Me.Value
            End Select
        End Function
    End Class

    Private Enum UnitSizeEnum As Integer
        Pixel = 0
        Percentage = 1
        Unspecified = 2
    End Enum
End Class
