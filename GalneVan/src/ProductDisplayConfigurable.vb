' Shows a scrolling, owner-drawn list with one row per product in a ProductCollection, split into
' configurable columns and with an optional header row. Column geometry is worked out by one
' algorithm in two places: RecalculateWidths stores it on the column objects and raises
' RowLayoutChanged, and each paint or header hit test builds its own DisplaySizing snapshot from
' the current width. AdjustSize sets the virtual scroll height from row count and row pitch.
' OnPaint walks the products from the scroll offset, draws the rows it can see into an off-screen
' bitmap, and then draws the header on top. Mouse clicks try HitTestHeader first and then HitTest,
' and they either raise HeaderClicked or change the selection, scroll it into view and raise
' SelectedRowChanged.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Makes SelectedRowChanged the event the Windows Forms designer wires up when the control is
''' double-clicked.
''' </summary>
<DefaultEvent("SelectedRowChanged")>
Public Class ProductDisplayConfigurable
    Inherits ScrollableControl

    ''' <summary>
    ''' Raised by the SelectedProduct setter, by SelectLastLine and by a row click; the product it
    ''' carries can be Nothing when it comes from SelectLastLine on an empty or missing list.
    ''' </summary>
    Public Event SelectedRowChanged(sender As Object, e As SelectedRowChangedEventArgs)
    ''' <summary>
    ''' Raised only for a left click that lands inside a column's header rectangle while ShowHeaders
    ''' is true.
    ''' </summary>
    Public Event HeaderClicked(sender As Object, e As HeaderClickedEventArgs)
    ''' <summary>
    ''' Raised at the end of each RecalculateWidths run that has a column collection to lay out.
    ''' </summary>
    Public Event RowLayoutChanged(sender As Object, e As EventArgs)


    ''' <summary>
    ''' Declared WithEvents so ProductUpdated triggers a repaint; assigning a new collection through
    ''' ProductList moves the handler to that collection.
    ''' </summary>
    Private WithEvents m_pcProducts As ProductCollection
    ''' <summary>
    ''' Created lazily by the Columns getter; until then RecalculateWidths returns at once and the
    ''' painting snapshot has no columns.
    ''' </summary>
    Private WithEvents m_pdccColumns As ProductDisplayColumnCollection
    Private m_cHeaderSeparatorColor As Color = Color.FromArgb(255, 128, 128, 128)
    Private m_cRowSeparatorColor As Color = Color.Silver
    Private m_cColumnSeparatorColor As Color = Color.Silver
    Private m_cSelectedItemBackColor As Color = Color.FromKnownColor(KnownColor.Highlight)
    Private m_cSelectedItemForeColor As Color = Color.FromKnownColor(KnownColor.HighlightText)
    Private m_fHeaderFont As Font
    Private m_cHeaderBackColor As Color = Color.FromKnownColor(KnownColor.Window)
    Private m_cHeaderForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    Private m_cRowBackColor As Color = Color.White
    Private m_cRowForeColor As Color = Color.Black
    Private m_cRowBackColorAlternate As Color = Color.FromArgb(255, 224, 224, 224)
    Private m_cRowForeColorAlternate As Color = Color.Black
    Private m_blnShowHeaders As Boolean = False
    ''' <summary>
    ''' Compared by reference in DrawItem and in the SelectedProduct setter, so only the same object
    ''' instance counts as selected.
    ''' </summary>
    Private m_pSelectedProduct As Product
    ''' <summary>
    ''' Each row takes RowHeight plus RowSeparatorHeight pixels of vertical space, e.g. 32 + 1 = 33
    ''' with the defaults; the scroll, hit-test and paint arithmetic all step by this pitch.
    ''' </summary>
    Private m_intPropColumnSeparatorWidth As Integer = 1
    Private m_intPropRowSeparatorHeight As Integer = 1
    Private m_intPropRowHeight As Integer = 32


    ''' <summary>
    ''' Content visibility makes the designer serialize the items of the collection instead of
    ''' assigning the property, which is read-only.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    <MergableProperty(False)>
    Public ReadOnly Property Columns As ProductDisplayColumnCollection
        Get
            ' Lazy creation means reading Columns is enough to attach the WithEvents handlers
            ' before any column is added.
            If m_pdccColumns Is Nothing Then
                m_pdccColumns = New ProductDisplayColumnCollection()
            End If

            Return (m_pdccColumns)
        End Get
    End Property

    <DefaultValue(1)>
    <Category("Appearance")>
    <Description("The width of the column separator.")>
    Public Property ColumnSeparatorWidth As Integer
        Get
            Return (m_intPropColumnSeparatorWidth)
        End Get
        Set(ByVal intValue As Integer)
            m_intPropColumnSeparatorWidth = intValue
            ' Only repaints; the painting snapshot picks up the new width at once, while the
            ' ActualWidth and StartPosition stored by RecalculateWidths change at the next resize
            ' or column change.
            Invalidate()
        End Set
    End Property


    <DefaultValue(1)>
    <Category("Appearance")>
    <Description("The height of the row separator.")>
    Public Property RowSeparatorHeight As Integer
        Get
            Return (m_intPropRowSeparatorHeight)
        End Get
        Set(ByVal intValue As Integer)
            m_intPropRowSeparatorHeight = intValue
            ' Changes the row pitch, but only repaints here; the scroll height from AdjustSize is
            ' recomputed the next time ProductList or ShowHeaders is assigned.
            Invalidate()
        End Set
    End Property

    <DefaultValue(32)>
    <Category("Appearance")>
    <Description("The height of each product row.")>
    Public Property RowHeight As Integer
        Get
            Return (m_intPropRowHeight)
        End Get
        Set(ByVal intValue As Integer)
            m_intPropRowHeight = intValue
            ' Also sets the header height, because the header band reuses RowHeight; as with the
            ' separator height, AdjustSize is not called from here.
            Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(DataTable), Nothing)>
    <Category("Data")>
    <Description("The DataTable object to display buttons from.")>
    Public Property ProductList As ProductCollection
        Get
            Return (m_pcProducts)
        End Get
        Set(ByVal pcProducts As ProductCollection)
            ' Assigning the WithEvents field detaches the handler from the old collection and
            ' attaches it to the new one; AdjustSize then sizes the scroll area from the current
            ' count.
            m_pcProducts = pcProducts
            AdjustSize()
        End Set
    End Property

    <DefaultValue(GetType(Color), "FF808080")>
    <Category("Appearance")>
    <Description("The color to use for separating rows.")>
    Public Property HeaderSeparatorColor As Color
        Get
            Return (m_cHeaderSeparatorColor)
        End Get
        Set(ByVal cColor As Color)
            ' Skipping unchanged values avoids a needless repaint; the other color setters follow
            ' the same pattern.
            If (m_cHeaderSeparatorColor <> cColor) Then
                m_cHeaderSeparatorColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Silver")>
    <Category("Appearance")>
    <Description("The color to use for separating rows.")>
    Public Property RowSeparatorColor As Color
        Get
            Return (m_cRowSeparatorColor)
        End Get
        Set(ByVal cColor As Color)
            If (m_cRowSeparatorColor <> cColor) Then
                m_cRowSeparatorColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Silver")>
    <Category("Appearance")>
    <Description("The color to use for separating columns.")>
    Public Property ColumnSeparatorColor As Color
        Get
            Return (m_cColumnSeparatorColor)
        End Get
        Set(ByVal cColor As Color)
            If (m_cColumnSeparatorColor <> cColor) Then
                m_cColumnSeparatorColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overridden so a change repaints; OnPaint uses BackColor to fill the area below the last row,
    ''' and the ControlDark default matches what the constructor sets.
    ''' </summary>
    <DefaultValue(GetType(Color), "ControlDark")>
    <Category("Appearance")>
    <Description("The background color of the component.")>
    Public Overrides Property BackColor As Color
        Get
            Return (MyBase.BackColor)
        End Get
        Set(ByVal value As Color)
            If (MyBase.BackColor <> value) Then
                MyBase.BackColor = value
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText")>
    <Category("Appearance")>
    <Description("The foreground color of this component, which is used to display text.")>
    Public Overrides Property ForeColor As Color
        Get
            Return (MyBase.ForeColor)
        End Get
        Set(ByVal value As Color)
            If (MyBase.ForeColor <> value) Then
                MyBase.ForeColor = value
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Highlight")>
    <Category("Appearance")>
    <Description("The background color to use for selected item.")>
    Public Property SelectedItemBackColor As Color
        Get
            Return (m_cSelectedItemBackColor)
        End Get
        Set(ByVal cColor As Color)
            If (m_cSelectedItemBackColor <> cColor) Then
                m_cSelectedItemBackColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "HighlightText")>
    <Category("Appearance")>
    <Description("The text color to use for selected item.")>
    Public Property SelectedItemForeColor As Color
        Get
            Return (m_cSelectedItemForeColor)
        End Get
        Set(ByVal cColor As Color)
            If (m_cSelectedItemForeColor <> cColor) Then
                m_cSelectedItemForeColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Has no default value; while it is Nothing, DrawHeader uses the control's own Font.
    ''' </summary>
    <Category("Appearance")>
    <Description("The font to use for column headers.")>
    Public Property HeaderFont As Font
        Get
            Return (m_fHeaderFont)
        End Get
        Set(ByVal fFont As Font)
            m_fHeaderFont = fFont
            Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(Color), "Window")>
    <Category("Appearance")>
    <Description("The background color to use for column headers.")>
    Public Property HeaderBackColor As Color
        Get
            Return (m_cHeaderBackColor)
        End Get
        Set(ByVal cColor As Color)
            If (m_cHeaderBackColor <> cColor) Then
                m_cHeaderBackColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText")>
    <Category("Appearance")>
    <Description("The text color to use for column headers.")>
    Public Property HeaderForeColor As Color
        Get
            Return (m_cHeaderForeColor)
        End Get
        Set(ByVal cColor As Color)
            If (m_cHeaderForeColor <> cColor) Then
                m_cHeaderForeColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "White")>
    <Category("Appearance")>
    <Description("The background color to use for product rows.")>
    Public Property RowBackColor As Color
        Get
            Return (m_cRowBackColor)
        End Get
        Set(ByVal cColor As Color)
            If (m_cRowBackColor <> cColor) Then
                m_cRowBackColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Black")>
    <Category("Appearance")>
    <Description("The text color to use for product rows.")>
    Public Property RowForeColor As Color
        Get
            Return (m_cRowForeColor)
        End Get
        Set(ByVal cColor As Color)
            If (m_cRowForeColor <> cColor) Then
                m_cRowForeColor = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "FFE0E0E0")>
    <Category("Appearance")>
    <Description("The background color to use for alternate product rows.")>
    Public Property RowBackColorAlternate As Color
        Get
            Return (m_cRowBackColorAlternate)
        End Get
        Set(ByVal cColor As Color)
            If (m_cRowBackColorAlternate <> cColor) Then
                m_cRowBackColorAlternate = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Black")>
    <Category("Appearance")>
    <Description("The text color to use for alternate product rows.")>
    Public Property RowForeColorAlternate As Color
        Get
            Return (m_cRowForeColorAlternate)
        End Get
        Set(ByVal cColor As Color)
            If (m_cRowForeColorAlternate <> cColor) Then
                m_cRowForeColorAlternate = cColor
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Appearance")>
    <Description("When true, column headers will be shown.")>
    Public Property ShowHeaders As Boolean
        Get
            Return (m_blnShowHeaders)
        End Get
        Set(ByVal blnShowHeaders As Boolean)
            ' Showing headers adds one row pitch to the scroll height through AdjustSize, and
            ' hiding them removes it.
            m_blnShowHeaders = blnShowHeaders
            AdjustSize()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property SelectedProduct As Product
        Get
            Return (m_pSelectedProduct)
        End Get
        Set(ByVal pValue As Product)
            ' Reference equality: assigning the product that is already selected neither raises
            ' SelectedRowChanged nor repaints.
            If (m_pSelectedProduct Is pValue) Then Exit Property
            ' Without a product list the assignment is ignored; Exit Property and Return both
            ' simply leave the setter.
            If (m_pcProducts Is Nothing) Then Return
            ' Unlike a click or SelectLastLine, this path does not scroll the new selection into
            ' view.
            m_pSelectedProduct = pValue
            RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_pSelectedProduct))
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Uses the outer Size minus the system scrollbar width when the vertical bar shows, e.g. 300 -
    ''' 17 = 283, so row fills and separators stop at the scrollbar.
    ''' </summary>
    Private ReadOnly Property ClientWidth As Integer
        Get
            If (VerticalScroll.Visible) Then
                Return (Size.Width - SystemInformation.VerticalScrollBarWidth)
            Else
                Return (Size.Width)
            End If
        End Get
    End Property

    ''' <summary>
    ''' The header band is RowHeight tall when shown; the header separator below it is not included
    ''' in this value.
    ''' </summary>
    Private ReadOnly Property HeaderHeight As Integer
        Get
            If (m_blnShowHeaders) Then
                Return (m_intPropRowHeight)
            Else
                Return (0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Height left for product rows under the header; OnPaint uses it as the clip height for the
    ''' rows.
    ''' </summary>
    Private ReadOnly Property ItemsHeight As Integer
        Get
            Return (ClientSize.Height - HeaderHeight)
        End Get
    End Property


    ''' <summary>
    ''' With UserPaint and AllPaintingInWmPaint set and OnPaintBackground left empty, all drawing
    ''' happens in OnPaint; ResizeRedraw repaints the whole control on every resize.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        DoubleBuffered = False
        ResizeRedraw = True
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        AutoScrollMinSize = New Size(0, 0)
        MyBase.BackColor = Color.FromKnownColor(KnownColor.ControlDark)
        MyBase.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        ' No column collection exists yet at this point, so this call returns without doing
        ' anything.
        RecalculateWidths()
    End Sub

    Public Sub SelectLastLine()
        ' With no list or an empty list, the lookup is skipped, so Nothing is selected and still
        ' reported. This bypasses the SelectedProduct setter, so the event fires even when the
        ' last row was already selected.
        Dim spItem = If(m_pcProducts IsNot Nothing AndAlso m_pcProducts.Count > 0, m_pcProducts.Item(m_pcProducts.Count - 1), Nothing)
        m_pSelectedProduct = spItem
        ' Scrolling happens before the event is raised, so handlers already see the row in view;
        ' with Nothing selected, ScrollToSelected does nothing.
        ScrollToSelected()
        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(spItem))
        Invalidate()
    End Sub

    ''' <summary>
    ''' Adding, removing or editing a column re-lays out the stored column widths and repaints.
    ''' </summary>
    Private Sub m_sdccColumns_CollectionChanged(sender As Object, e As EventArgs) Handles m_pdccColumns.CollectionChanged
        RecalculateWidths()
        Invalidate()
    End Sub

    Private Sub m_sdccColumns_CollectionItemChanged(sender As Object, e As EventArgs) Handles m_pdccColumns.CollectionItemChanged
        RecalculateWidths()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Only repaints; a product update does not change the scroll height set by AdjustSize.
    ''' </summary>
    Private Sub m_pcProducts_ProductUpdated(sender As Object, e As ProductCollection.ProductUpdatedEventArgs) Handles m_pcProducts.ProductUpdated
        Invalidate()
    End Sub

    ''' <summary>
    ''' Scroll height is count times row pitch, plus one more pitch for the header; e.g. 10 products
    ''' at 32 + 1 give 330, or 363 with headers. The width stays 0, so no horizontal scrollbar
    ''' appears.
    ''' </summary>
    Private Sub AdjustSize()
        Dim intNewHeight As Integer
        If (m_pcProducts IsNot Nothing) Then
            intNewHeight = m_pcProducts.Count * (m_intPropRowHeight + m_intPropRowSeparatorHeight)
        End If

        If (m_blnShowHeaders) Then
            intNewHeight += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
        End If

        AutoScrollMinSize = New Size(0, intNewHeight)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Fixed-width visible columns keep their Width, and the space left after separators is split
    ''' evenly among AutoSize columns. E.g. width 400, three visible columns, separator 1: 398
    ''' available; one fixed at 100 leaves 298, so two fill columns get 149 each and start at 0, 101
    ''' and 251.
    ''' </summary>
    Private Sub RecalculateWidths()
        If (m_pdccColumns Is Nothing) Then Return

        Dim intVisibleColumns As Integer = 0
        For i = 0 To m_pdccColumns.Count - 1
            If m_pdccColumns(i).Visible Then
                intVisibleColumns += 1
            End If
        Next
        ' Separators sit only between visible columns, hence count minus one, floored at 0 when no
        ' column is visible.
        Dim availableWidth As Integer = ClientSize.Width - (m_intPropColumnSeparatorWidth * Math.Max(intVisibleColumns - 1, 0))
        Dim intFillSpaces As Integer = 0
        For i = 0 To m_pdccColumns.Count - 1
            If m_pdccColumns(i).Visible Then
                If Not m_pdccColumns(i).AutoSize Then
                    m_pdccColumns(i).ActualWidth = m_pdccColumns(i).Width
                    availableWidth -= m_pdccColumns(i).ActualWidth
                Else
                    intFillSpaces += 1
                End If
            Else
                m_pdccColumns(i).ActualWidth = 0
            End If
        Next

        Dim intFillWidth As Integer
        If intFillSpaces > 0 Then
            ' The division yields a Double that is rounded to the nearest Integer on assignment,
            ' with ties going to the even value, e.g. 299 / 2 = 149.5 becomes 150, so fill columns
            ' can overrun or underrun the width by a pixel each; fixed widths larger than the
            ' client area make this negative.
            intFillWidth = availableWidth / intFillSpaces
        Else
            intFillWidth = 0
        End If

        Dim intStart As Integer = 0
        For i As Integer = 0 To m_pdccColumns.Count - 1
            If m_pdccColumns(i).Visible Then
                If m_pdccColumns(i).AutoSize Then m_pdccColumns(i).ActualWidth = intFillWidth
                m_pdccColumns(i).StartPosition = intStart
                intStart += m_pdccColumns(i).ActualWidth + m_intPropColumnSeparatorWidth
            Else
                ' A hidden column takes the start of the next visible column, and no separator is
                ' added for it.
                m_pdccColumns(i).StartPosition = intStart
            End If
        Next

        RaiseEvent RowLayoutChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Builds a fresh geometry snapshot and tests the click against each column's header cell at y
    ''' 0, with no scroll offset because the header stays fixed at the top. Bounds are inclusive on
    ''' all sides, so where cells touch, the lower column index wins; with no columns or no headers
    ''' the result is Nothing.
    ''' </summary>
    Private Function HitTestHeader(ByVal intX As Integer, ByVal intY As Integer) As ProductDisplayColumn
        Dim dsMetrics As DisplaySizing = New DisplaySizing(m_pdccColumns, m_intPropColumnSeparatorWidth, m_intPropRowSeparatorHeight, ClientSize.Width, VerticalScroll.Visible)
        Dim rItemRect As Rectangle
        If (m_blnShowHeaders) Then
            For i As Integer = 0 To dsMetrics.Columns.Count - 1
                rItemRect = dsMetrics.GetRect(i, 0, m_intPropRowHeight)
                If (intY >= rItemRect.Top AndAlso intY <= rItemRect.Bottom AndAlso
                    intX >= rItemRect.Left AndAlso intX <= rItemRect.Right) Then
                    Return dsMetrics.Columns(i)
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' AutoScrollPosition.Y is zero or negative, so walking down from it gives each row's on-screen
    ''' top. E.g. no header, height 32, separator 1, scrolled by 66: rows start at -66, -33 and 0,
    ''' so y = 0 returns the third product. The band includes top + RowHeight, so a one-pixel
    ''' separator counts as part of the row above it.
    ''' </summary>
    Private Function HitTest(ByVal intX As Integer, ByVal intY As Integer) As Product
        Dim intTopPosition As Integer = AutoScrollPosition.Y
        If (m_blnShowHeaders) Then intTopPosition += (m_intPropRowHeight + m_intPropRowSeparatorHeight)

        If (m_pcProducts IsNot Nothing) Then
            For Each pProduct As Product In m_pcProducts
                If (intY >= intTopPosition AndAlso intY <= (intTopPosition + m_intPropRowHeight)) Then
                    Return pProduct
                End If

                intTopPosition += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
            Next
        End If

        Return Nothing
    End Function

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        ' Tested as a bit flag so other buttons pass straight to the base handler.
        If ((e.Button And MouseButtons.Left) <> 0) Then
            Dim pdcColumn As ProductDisplayColumn = HitTestHeader(e.X, e.Y)
            ' A header hit takes priority and leaves the selection unchanged.
            If (pdcColumn IsNot Nothing) Then
                RaiseEvent HeaderClicked(Me, New HeaderClickedEventArgs(pdcColumn))
            Else
                Dim pSelectedProduct As Product = HitTest(e.X, e.Y)
                If (pSelectedProduct IsNot Nothing) Then
                    ' Bypasses the SelectedProduct setter, so clicking the row that is already
                    ' selected raises SelectedRowChanged again; a click below the last row leaves
                    ' the selection as it was.
                    m_pSelectedProduct = pSelectedProduct
                    ScrollToSelected()
                    RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_pSelectedProduct))
                    Invalidate()
                End If
            End If
        End If

        ' Called last, so MouseClick subscribers run after the selection and events above.
        MyBase.OnMouseClick(e)
    End Sub

    Private Const WS_EX_CONTROLPARENT As Integer = &H10000
    Private Const WS_EX_CLIENTEDGE As Integer = &H200
    Private Const WS_BORDER As Integer = &H800000

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cpParams As CreateParams = MyBase.CreateParams
            ' WS_EX_CONTROLPARENT lets dialog keyboard navigation move into child controls hosted
            ' by this control.
            cpParams.ExStyle = cpParams.ExStyle Or WS_EX_CONTROLPARENT
            ' Removes the sunken 3-D client edge and adds the thin single-line border instead.
            cpParams.ExStyle = cpParams.ExStyle And (Not WS_EX_CLIENTEDGE)
            cpParams.Style = cpParams.Style Or WS_BORDER

            Return cpParams
        End Get
    End Property

    ''' <summary>
    ''' Finds the row index through the current list; the selection is expected to come from that
    ''' same list.
    ''' </summary>
    Private Sub ScrollToSelected()
        If (m_pSelectedProduct Is Nothing) Then Return
        ScrollToVisible(m_pcProducts.IndexOf(m_pSelectedProduct))
    End Sub

    Private Sub ScrollToVisible(ByVal intRowIndex As Integer)
        ' If the row is not visible, adjust the scrollbar so that it becomes visible.
        Dim FirstVisibleLine As Integer = Math.Ceiling((0 - AutoScrollPosition.Y) / (m_intPropRowHeight + m_intPropRowSeparatorHeight))
        ' Last row index whose full body fits above the bottom edge. E.g. height 200, no header,
        ' pitch 33, not scrolled: floor((200 - 32 + 1 + 1) / 33) = floor(170 / 33) = 5.
        Dim LastVisibleLine As Integer = Math.Floor(((0 - AutoScrollPosition.Y) + ClientSize.Height - HeaderHeight - m_intPropRowHeight + m_intPropRowSeparatorHeight + 1) / (m_intPropRowHeight + m_intPropRowSeparatorHeight))

        Dim intVisibleHeight As Integer = ClientSize.Height - HeaderHeight

        ' Row position in content coordinates, leaving the header out because the header is not
        ' part of the scrolled content.
        Dim intRowY As Integer = intRowIndex * (m_intPropRowHeight + m_intPropRowSeparatorHeight)
        Dim intRowBottomY As Integer = intRowY + m_intPropRowHeight

        If (intRowIndex < FirstVisibleLine) Then
            ' Setting AutoScrollPosition takes a positive offset even though the getter reports a
            ' negative one, so this puts the row at the top of the row area.
            AutoScrollPosition = New Point(0, intRowY)
        ElseIf (intRowIndex > LastVisibleLine) Then
            ' Aligns the row's bottom with the bottom of the row area, e.g. row 7 with pitch 33
            ' and height 200: bottom 263, so the offset becomes 63.
            AutoScrollPosition = New Point(0, intRowBottomY - intVisibleHeight)
        End If
    End Sub

    ''' <summary>
    ''' Reads the public property named by the column's DataMember through reflection on the Product
    ''' type. An empty name, an unknown property or a Nothing value gives an empty string; otherwise
    ''' the value goes through the column's composite Format string, such as "{0:C2}", or through
    ''' ToString.
    ''' </summary>
    Private Function GetDisplayText(ByVal pProduct As Product, ByVal intIndex As Integer) As String
        Dim strMember As String = m_pdccColumns(intIndex).DataMember

        Dim pValue As Object = Nothing

        If (Not String.IsNullOrEmpty(strMember)) Then
            Dim pMember = GetType(Product).GetProperty(strMember)
            If pMember IsNot Nothing Then
                pValue = pMember.GetValue(pProduct, Nothing)
            End If
        End If

        If (pValue Is Nothing) Then Return String.Empty
        If (Not String.IsNullOrEmpty(m_pdccColumns(intIndex).Format)) Then
            Return String.Format(m_pdccColumns(intIndex).Format, pValue)
        End If
        Return pValue.ToString()
    End Function

    ''' <summary>
    ''' A snapshot of column geometry for one paint or header hit test, computed from the width
    ''' passed in rather than from the ActualWidth and StartPosition stored on the columns. Its
    ''' arrays run parallel to the column collection, index for index.
    ''' </summary>
    Private Class DisplaySizing
        Public ReadOnly Property Columns As ProductDisplayColumn()

        Public ReadOnly Property Starts As Integer()
        Public ReadOnly Property Widths As Integer()
        Public ReadOnly Property Visibility As Boolean()

        Public ReadOnly Property Count As Integer

        ''' <summary>
        ''' Gets or sets the width of the column separators.
        ''' </summary>
        Public Property ColumnSepWidth As Integer
        ''' <summary>
        ''' Gets or sets the height of the row separators.
        ''' </summary>
        Public Property RowSepHeight As Integer

        ''' <summary>
        ''' Gets the total width of the display.
        ''' </summary>
        Public ReadOnly Property FullWidth As Integer
            Get
                ' Right edge of the last column in collection order; if that column is hidden, its
                ' width is 0 and this is its start position.
                Return Starts(Starts.Length - 1) + Widths(Starts.Length - 1)
            End Get
        End Property

        ''' <summary>
        ''' Follows the same fixed-then-fill algorithm as RecalculateWidths but writes into local
        ''' arrays, so painting does not depend on when that method last ran.
        ''' </summary>
        Public Sub New(ByVal sdccColumns As ProductDisplayColumnCollection, ByVal intColumnSepWidth As Integer, ByVal intRowSepHeight As Integer, ByVal intClientWidth As Integer, ByVal blnScrollVisible As Boolean)
            If (sdccColumns IsNot Nothing) Then
                Dim intStarts As Integer() = New Integer(sdccColumns.Count - 1) {}
                Dim intWidths As Integer() = New Integer(sdccColumns.Count - 1) {}
                Dim blnVisibility As Boolean() = New Boolean(sdccColumns.Count - 1) {}

                Dim intScrollWidth As Integer = 0

                If (blnScrollVisible) Then intScrollWidth = SystemInformation.VerticalScrollBarWidth

                Dim intVisibleColumns As Integer = 0
                For i As Integer = 0 To sdccColumns.Count - 1
                    If sdccColumns(i).Visible Then intVisibleColumns += 1
                Next

                ' Separators are counted only between visible columns, as in RecalculateWidths.
                Dim intAvailableWidth As Integer = intClientWidth - (intColumnSepWidth * Math.Max(intVisibleColumns - 1, 0))
                Dim intFillSpaces As Integer = 0
                For i As Integer = 0 To sdccColumns.Count - 1
                    If sdccColumns(i).Visible Then
                        If (Not sdccColumns(i).AutoSize) Then
                            intWidths(i) = sdccColumns(i).Width
                            intAvailableWidth -= intWidths(i)
                        Else
                            intFillSpaces += 1
                        End If

                        blnVisibility(i) = True
                    Else
                        intWidths(i) = 0
                        blnVisibility(i) = False
                    End If
                Next

                Dim intFillWidth As Integer
                If (intFillSpaces > 0) Then
                    ' Same rounding as in RecalculateWidths: the Double quotient is rounded to the
                    ' nearest Integer, with ties going to even.
                    intFillWidth = intAvailableWidth / intFillSpaces
                Else
                    intFillWidth = 0
                End If

                Dim intStart As Integer = 0
                For i As Integer = 0 To sdccColumns.Count - 1
                    If (sdccColumns(i).Visible) Then
                        If (sdccColumns(i).AutoSize) Then intWidths(i) = intFillWidth
                        intStarts(i) = intStart
                        intStart += intWidths(i) + intColumnSepWidth
                    Else
                        ' Hidden columns keep width 0 and share the start of the next visible
                        ' column; Visibility records which is which for GetSeparatorList.
                        intStarts(i) = intStart
                    End If
                Next

                ' Keeps the collection's index order, so callers can use the same index for the
                ' collection and for these arrays.
                Columns = sdccColumns.ToArray()
                Starts = intStarts
                Widths = intWidths
                Visibility = blnVisibility
                Count = sdccColumns.Count
                ColumnSepWidth = intColumnSepWidth
                RowSepHeight = intRowSepHeight
            Else
                ' Without a collection every array is empty and Count is 0, so drawing and
                ' hit-test loops simply do nothing.
                Columns = New ProductDisplayColumn() {}
                Starts = New Integer(-1) {}
                Widths = New Integer(-1) {}
                Visibility = New Boolean(-1) {}

                Count = 0
                ColumnSepWidth = intColumnSepWidth
                RowSepHeight = intRowSepHeight
            End If
        End Sub

        ''' <summary>
        ''' Cell rectangle for one column at a caller-given top and height; the index must be below
        ''' Count.
        ''' </summary>
        Public Function GetRect(ByVal intIndex As Integer, ByVal intTop As Integer, ByVal intHeight As Integer) As Rectangle
            Return (New Rectangle(Starts(intIndex), intTop, Widths(intIndex), intHeight))
        End Function

        ''' <summary>
        ''' Returns one separator strip just left of every visible column except the first visible
        ''' one, so hidden columns add none. E.g. starts 0, 101 and 251 with separator 1 give strips
        ''' at x 100 and 250.
        ''' </summary>
        Public Function GetSeparatorList(ByVal intTop As Integer, ByVal intHeight As Integer) As List(Of Rectangle)
            Dim lstSeparators As List(Of Rectangle) = New List(Of Rectangle)()

            Dim blnFirstFound As Boolean = True
            For i As Integer = 0 To Columns.Length - 1
                If Visibility(i) Then
                    If (Not blnFirstFound) Then
                        lstSeparators.Add(New Rectangle(Starts(i) - ColumnSepWidth, intTop, ColumnSepWidth, intHeight))
                    End If
                    blnFirstFound = False
                End If
            Next

            Return lstSeparators
        End Function
    End Class

    ''' <summary>
    ''' Window message that turns window redrawing on (wParam 1) or off (wParam 0).
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = &HB

    <DllImport("user32.dll", EntryPoint:="LockWindowUpdate", SetLastError:=True)>
    Private Shared Function LockWindowUpdate(hWnd As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function SendMessage(hWnd As IntPtr, Msg As Integer, wParam As Integer, lParam As IntPtr) As IntPtr
    End Function

    Protected Overrides Sub OnScroll(se As ScrollEventArgs)
        ' While the thumb is dragged, redraw is switched on only for a synchronous Refresh and
        ' then switched off again, so each drag step shows one complete repaint.
        If se.Type = ScrollEventType.ThumbTrack Then
            SendMessage(Handle, WM_SETREDRAW, 1, Nothing)
            Refresh()
            SendMessage(Handle, WM_SETREDRAW, 0, Nothing)
        Else
            ' Any other scroll type turns redraw back on and queues a normal repaint, which also
            ' restores drawing after a drag ends.
            SendMessage(Handle, WM_SETREDRAW, 1, Nothing)
            Invalidate()
        End If
        MyBase.OnScroll(se)
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        ' The base call runs first so ClientSize already has the new size when the column widths
        ' are recalculated; ResizeRedraw takes care of the repaint.
        MyBase.OnSizeChanged(e)
        RecalculateWidths()
    End Sub

    ''' <summary>
    ''' Left empty so no separate erase runs before each paint; OnPaint paints the rows, fills the
    ''' area below them and draws the header.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' yOffset tracks row positions in the translated canvas, and intTopPosition tracks the
        ' same rows in screen coordinates, both starting below the header when it is shown.
        Dim dsMetrics As DisplaySizing = New DisplaySizing(m_pdccColumns, m_intPropColumnSeparatorWidth, m_intPropRowSeparatorHeight, ClientSize.Width, VerticalScroll.Visible)
        Dim containerState As Drawing2D.GraphicsContainer
        Dim yOffset As Integer = 0, intTopPosition As Integer = AutoScrollPosition.Y, intHeaderHeight As Integer

        Using bmpCanvas = New Bitmap(ClientSize.Width, ClientSize.Height, Imaging.PixelFormat.Format32bppArgb)
            Using gCanvas = Graphics.FromImage(bmpCanvas)
                If (m_pcProducts IsNot Nothing) Then
                    containerState = gCanvas.BeginContainer()
                    If (m_blnShowHeaders) Then
                        yOffset += HeaderHeight
                        intTopPosition += HeaderHeight
                        intHeaderHeight = HeaderHeight

                        ' The clip is set before the scroll translation, so it stays fixed on
                        ' screen and keeps scrolled rows out of the header band.
                        gCanvas.SetClip(New Rectangle(0, HeaderHeight, ClientSize.Width, ItemsHeight))
                    End If

                    ' Shifts content up by the scroll amount, so rows are drawn at unscrolled
                    ' positions.
                    gCanvas.TranslateTransform(0, AutoScrollPosition.Y)

                    Using pnSeparator = New Pen(m_cRowSeparatorColor)
                        Dim blnAlternate As Boolean = False
                        For Each pProduct As Product In m_pcProducts
                            ' Rows that end above the header's bottom edge are skipped, and rows
                            ' that start below the bottom edge are not drawn. The loop still
                            ' visits every product, so positions and alternation stay in step with
                            ' the list index.
                            If ((intTopPosition + m_intPropRowHeight + m_intPropRowSeparatorHeight) >= intHeaderHeight) Then
                                If (intTopPosition < ClientSize.Height) Then
                                    ' DrawItem advances yOffset by RowHeight through its ByRef
                                    ' parameter, so the separator lines below land directly under
                                    ' the row body.
                                    DrawItem(gCanvas, pProduct, yOffset, blnAlternate, dsMetrics)

                                    ' Drawn as one-pixel lines, one for each pixel of separator
                                    ' height.
                                    For i As Integer = 0 To m_intPropRowSeparatorHeight - 1
                                        gCanvas.DrawLine(pnSeparator, 0, yOffset + i, ClientWidth, yOffset + i)
                                    Next

                                    yOffset += m_intPropRowSeparatorHeight
                                    intTopPosition += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
                                Else
                                    yOffset += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
                                    intTopPosition += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
                                End If
                            Else
                                yOffset += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
                                intTopPosition += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
                            End If

                            ' Toggled for every product, drawn or skipped, so shading depends on
                            ' the row index (first row plain, second alternate) and not on the
                            ' scroll position.
                            blnAlternate = Not blnAlternate
                        Next
                    End Using

                    ' Restores the original clip and transform, so the fill and header below use
                    ' plain screen coordinates.
                    gCanvas.EndContainer(containerState)
                End If

                ' After the loop, intTopPosition is the screen y just below the last row; the rest
                ' is filled with BackColor, starting from 0 if every row is scrolled above the
                ' top.
                If (intTopPosition < ClientSize.Height) Then
                    If (intTopPosition < 0) Then intTopPosition = 0
                    Using brushBackground = New SolidBrush(BackColor)
                        gCanvas.FillRectangle(brushBackground, New Rectangle(0, intTopPosition, ClientWidth, ClientSize.Height - intTopPosition))
                    End Using
                End If

                If (m_blnShowHeaders) Then
                    ' Drawn after the rows, in unscrolled coordinates, so the header stays put
                    ' while the rows scroll under it.
                    DrawHeader(gCanvas, ClientWidth, dsMetrics)

                    Using pnHeaderSeparator = New Pen(m_cHeaderSeparatorColor)
                        ' Header separator lines start at y = RowHeight, directly below the header
                        ' band, one line for each pixel of separator height.
                        For i As Integer = 0 To m_intPropRowSeparatorHeight - 1
                            gCanvas.DrawLine(pnHeaderSeparator, 0, m_intPropRowHeight + i, ClientWidth, m_intPropRowHeight + i)
                        Next
                    End Using
                End If

                Using compGraphics = CreateGraphics()
                    compGraphics.DrawImageUnscaled(bmpCanvas, 0, 0)
                End Using
                ' The finished frame is copied unscaled at the origin, so everything above was
                ' drawn off-screen first.
                e.Graphics.DrawImageUnscaled(bmpCanvas, 0, 0)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Selection colors take priority over alternate shading. The row fills the full client width,
    ''' and intYPos is advanced by RowHeight so the caller can draw the row separator just below.
    ''' </summary>
    Private Sub DrawItem(ByVal gCanvas As Graphics, ByVal pProduct As Product, ByRef intYPos As Integer, ByVal blnAlternate As Boolean, ByVal dsMetrics As DisplaySizing)
        Dim cBackColor As Color
        Dim cForeColor As Color

        If (m_pSelectedProduct Is pProduct) Then
            cBackColor = m_cSelectedItemBackColor
            cForeColor = m_cSelectedItemForeColor
        ElseIf (blnAlternate) Then
            cBackColor = m_cRowBackColorAlternate
            cForeColor = m_cRowForeColorAlternate
        Else
            cBackColor = m_cRowBackColor
            cForeColor = m_cRowForeColor
        End If

        Dim i As Integer
        Using brushBackground = New SolidBrush(cBackColor), brushForeground = New SolidBrush(cForeColor), brushSeparator = New SolidBrush(m_cColumnSeparatorColor), brushRowSeparator = New SolidBrush(m_cRowSeparatorColor), fmCaptionStringFormat = New StringFormat() With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character, .FormatFlags = (StringFormatFlags.NoWrap)},
                                                      fmValueStringFormat = New StringFormat() With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character, .FormatFlags = (StringFormatFlags.NoWrap)},
                                                      fmHeaderStringFormat = New StringFormat() With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = (StringFormatFlags.NoWrap)}
            ' Row background; column text and separators are painted over it.
            gCanvas.FillRectangle(brushBackground, New Rectangle(0, intYPos, ClientWidth, m_intPropRowHeight))

            For i = 0 To dsMetrics.Count - 1
                ' The loop runs to the snapshot's Count, which is 0 without a column collection,
                ' so m_pdccColumns is only indexed when it exists.
                If (m_pdccColumns.Item(i).Visible) Then
                    Using fmColumnFormat = New StringFormat With {.Alignment = m_pdccColumns(i).Alignment, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character, .FormatFlags = StringFormatFlags.NoWrap}
                        ' Text uses the control's Font and the column's own alignment; NoWrap with
                        ' character trimming keeps each value on one line inside its cell.
                        gCanvas.DrawString(GetDisplayText(pProduct, i), Font, brushForeground, dsMetrics.GetRect(i, intYPos, m_intPropRowHeight), fmColumnFormat)
                    End Using
                End If
            Next
            ' A separator-colored strip is also painted across the top edge of the row.
            gCanvas.FillRectangle(brushRowSeparator, New Rectangle(0, intYPos, ClientWidth, m_intPropRowSeparatorHeight))
            ' Column separators span the row's height at this row's y.
            For Each separator In dsMetrics.GetSeparatorList(intYPos, m_intPropRowHeight)
                gCanvas.FillRectangle(brushSeparator, separator)
            Next
            intYPos += m_intPropRowHeight
        End Using
    End Sub

    ''' <summary>
    ''' Fills the header band at y 0 across the given width, then draws each visible caption in its
    ''' cell and the column separators over the band.
    ''' </summary>
    Private Sub DrawHeader(ByVal gCanvas As Graphics, ByVal intWidth As Integer, ByVal dsMetrics As DisplaySizing)
        Dim fNewFont As Font
        If (m_fHeaderFont Is Nothing) Then
            fNewFont = Font
        Else
            fNewFont = m_fHeaderFont
        End If

        Using brushBackground = New SolidBrush(m_cHeaderBackColor), brushForeground = New SolidBrush(m_cHeaderForeColor), brushSeparator = New SolidBrush(m_cColumnSeparatorColor)
            gCanvas.FillRectangle(brushBackground, New Rectangle(0, 0, intWidth, m_intPropRowHeight))

            If (m_pdccColumns IsNot Nothing) Then
                Dim i As Integer
                For i = 0 To m_pdccColumns.Count - 1
                    Dim pCurrentColumn As ProductDisplayColumn = m_pdccColumns(i)
                    If (pCurrentColumn.Visible) Then
                        Dim rArea As Rectangle

                        rArea = dsMetrics.GetRect(i, 0, m_intPropRowHeight)

                        ' A column with a sort indicator gives up a square RowHeight wide at the
                        ' right of its cell for the arrow, e.g. a 149-wide cell at height 32
                        ' leaves 117 pixels for the caption.
                        If (pCurrentColumn.SortIndicator.HasValue) Then
                            DrawSortArrow(gCanvas, New Rectangle(rArea.Right - m_intPropRowHeight, rArea.Y, m_intPropRowHeight, rArea.Height), brushForeground, pCurrentColumn.SortIndicator.Value)
                            rArea = New Rectangle(rArea.X, rArea.Y, rArea.Width - m_intPropRowHeight, rArea.Height)
                        End If

                        Using fmColumnFormat = New StringFormat() With {.Alignment = m_pdccColumns(i).Alignment, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character, .FormatFlags = (StringFormatFlags.NoWrap)}
                            gCanvas.DrawString(m_pdccColumns(i).Caption, fNewFont, brushForeground, rArea, fmColumnFormat)
                        End Using
                    End If
                Next
            End If

            For Each separator In dsMetrics.GetSeparatorList(0, m_intPropRowHeight)
                gCanvas.FillRectangle(brushSeparator, separator)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The arrow sits in the central half of the given box, e.g. a 32 by 32 box gives a 16 by 16
    ''' area offset by 8; divisions are rounded to whole pixels. Ascending points up, descending
    ''' points down, and any other value draws nothing.
    ''' </summary>
    Private Sub DrawSortArrow(ByVal gCanvas As Graphics, ByVal rRect As Rectangle, ByVal bBrush As Brush, ByVal lstDirection As ListSortDirection)
        Dim ptPoints As Point() = Nothing
        Dim rArrowRect As Rectangle = New Rectangle(rRect.X + (rRect.Width / 4), rRect.Y + (rRect.Height / 4), rRect.Width / 2, rRect.Height / 2)

        Select Case lstDirection
            Case ListSortDirection.Ascending
                ptPoints = New Point() {New Point(rArrowRect.Left, rArrowRect.Bottom), New Point(rArrowRect.Left + (rArrowRect.Width / 2), rArrowRect.Top), New Point(rArrowRect.Right, rArrowRect.Bottom)}
            Case ListSortDirection.Descending
                ptPoints = New Point() {New Point(rArrowRect.Left, rArrowRect.Top), New Point(rArrowRect.Right, rArrowRect.Top), New Point(rArrowRect.Left + (rArrowRect.Width / 2), rArrowRect.Bottom)}
        End Select

        If (ptPoints IsNot Nothing) Then
            gCanvas.FillPolygon(bBrush, ptPoints)
        End If
    End Sub

#Region "Column Axis Class"
    ''' <summary>
    ''' Carries the column whose header cell was clicked to HeaderClicked subscribers.
    ''' </summary>
    Public Class HeaderClickedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Column As ProductDisplayColumn

        Public Sub New(ByVal pdcColumn As ProductDisplayColumn)
            Column = pdcColumn
        End Sub
    End Class

#End Region

#Region "Simple Display Classes"
    ''' <summary>
    ''' Carries the newly selected product, which may be Nothing, to SelectedRowChanged subscribers.
    ''' </summary>
    Public Class SelectedRowChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property SelectedProduct() As Product

        Public Sub New(ByVal pSelectedProduct As Product)
            SelectedProduct = pSelectedProduct
        End Sub
    End Class
#End Region
End Class
