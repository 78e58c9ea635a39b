' Draws a scrollable, owner-painted list of sale lines from a typed DataTable. Each line is nested
' under the line whose Index its ParentIndex names, and the list shows quantity, product and price
' columns. GetDisplayList rebuilds the tree of DisplayItem nodes from the table on every size
' adjustment, hit test, scroll-to-selection and paint, so the table is the only source of truth
' and no tree is kept between calls. Table events keep the scroll height, the selection and
' SelectedRowChanged in step with edits, and left clicks map a vertical position back to a row
' through HitTest. Selection is held as a row reference: painting highlights that row and tints
' the whole top-level block that holds its root.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

''' <summary>
''' Makes SelectedRowChanged the event the Windows Forms designer wires up when the control is
''' double-clicked.
''' </summary>
<DefaultEvent("SelectedRowChanged")>
Public Class SaleDisplayMultipart
    Inherits ScrollableControl

    ''' <summary>
    ''' Horizontal offset in pixels added to the product column for each nesting level, so a
    ''' grandchild's text starts 32 pixels further right than a top-level line's.
    ''' </summary>
    Private Const ITEM_INDENT = 16
    ''' <summary>
    ''' Thickness of the line drawn between top-level blocks and under the header. It is also the
    ''' loop count for drawing those lines and the one-pixel step added per block in the height and
    ''' offset sums.
    ''' </summary>
    Private Const ITEM_SEPARATOR_HEIGHT = 1
    Private Const COLUMN_SEPARATOR_WIDTH = 1
    ''' <summary>
    ''' Win32 window style bits combined into CreateParams when the window handle is created.
    ''' </summary>
    Private Const WS_EX_CONTROLPARENT As Int32 = 65536
    Private Const WS_EX_CLIENTEDGE As Int32 = 512
    Private Const WS_BORDER As Int32 = 8388608

    ''' <summary>
    ''' Raised on every selection change. The row in the arguments can be Nothing after the table is
    ''' cleared or the last remaining row is deleted.
    ''' </summary>
    Public Event SelectedRowChanged(ByVal sender As Object, ByVal e As SelectedRowChangedEventArgs)

#Disable Warning BC42105 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' Carries the row selected at the moment the event is raised. Handlers should test it for
    ''' Nothing.
    ''' </summary>
    Public Class SelectedRowChangedEventArgs
        Inherits EventArgs

        Private _SelectedRow As dsSaleEntry.dtSaleLinesRow
        Public ReadOnly Property SelectedRow As dsSaleEntry.dtSaleLinesRow
            Get
                Return _SelectedRow
            End Get
        End Property

        Public Sub New(ByVal drSelectedRow As dsSaleEntry.dtSaleLinesRow)
            Me._SelectedRow = drSelectedRow
        End Sub
    End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?

    ''' <summary>
    ''' One node of the display tree, copied from a table row when the tree is built. Children holds
    ''' the lines whose ParentIndex equals this node's ItemIndex.
    ''' </summary>
    Private Class DisplayItem
        Public Property Quantity As Integer
        Public Property ProductName As String
        Public Property Price As Decimal
        Public Property DisplayPrice As Boolean
        Public Property ItemIndex As Int32
        ''' <summary>
        ''' Set to -1 when the row's ParentIndex is null, so top-level nodes carry -1 here.
        ''' </summary>
        Public Property ParentItemIndex As Int32
        Public Property Children As List(Of DisplayItem)

        ''' <summary>
        ''' Full pixel height of this line plus all of its descendants, one row height per node.
        ''' Example: row height 32 and a parent with two children, one of which has a child, gives
        ''' 32 + 32 + (32 + 32) = 128. Separators between top-level blocks are not included; callers
        ''' add them.
        ''' </summary>
        Public ReadOnly Property ItemHeight As Integer
            Get
                Dim intItemHeight As Integer = m_intRowHeight
                If Children IsNot Nothing Then
                    For Each diChild As DisplayItem In Children
                        intItemHeight += diChild.ItemHeight
                    Next
                End If
                Return intItemHeight
            End Get
        End Property

        ''' <summary>
        ''' Row height captured when the node is built. A later change to RowHeight affects only
        ''' trees built after it.
        ''' </summary>
        Private m_intRowHeight As Integer

        Public Sub New(ByVal drRow As dsSaleEntry.dtSaleLinesRow, ByVal intRowHeight As Integer)
            Me.Quantity = drRow.Quantity
            Me.ProductName = drRow.Description
            Me.Price = drRow.GrandTotal
            ' A zero grand total hides the price text entirely rather than printing a zero amount.
            Me.DisplayPrice = (drRow.GrandTotal <> 0)
            Me.ItemIndex = drRow.Index
            If (Not drRow.IsParentIndexNull()) Then Me.ParentItemIndex = drRow.ParentIndex Else Me.ParentItemIndex = -1

            m_intRowHeight = intRowHeight
        End Sub

        ''' <summary>
        ''' Depth-first search of this node and all descendants for a line Index. Painting uses it
        ''' to decide whether a whole top-level block holds the selected root. It relies on Children
        ''' being set, which both tree builders always do.
        ''' </summary>
        Public Function ContainsIndex(ByVal intIndex As Integer) As Boolean
            If ItemIndex = intIndex Then Return True

            For Each diChild As DisplayItem In Children
                If diChild.ContainsIndex(intIndex) Then Return True
            Next

            Return False
        End Function

        Public Overrides Function ToString() As String
            If Children Is Nothing OrElse Children.Count = 0 Then
                Return ItemIndex & ": " & ProductName
            Else
                Return ItemIndex & ": " & ProductName & " (" & Children.Count & " children)"
            End If
        End Function
    End Class


    ''' <summary>
    ''' Declared WithEvents, so assigning a new table moves the RowChanged, RowDeleting, RowDeleted
    ''' and TableCleared handlers below from the old table to the new one.
    ''' </summary>
    Private WithEvents m_dtSaleLinesTable As dsSaleEntry.dtSaleLinesDataTable
    <DefaultValue(GetType(DataTable), Nothing),
     Category("Data"),
     Description("The DataTable object to display buttons from.")>
    Public Property SaleLinesTable() As dsSaleEntry.dtSaleLinesDataTable
        Get
            Return m_dtSaleLinesTable
        End Get
        Set(ByVal value As dsSaleEntry.dtSaleLinesDataTable)
            ' The scroll height is recomputed from the new table's rows straight away. The current
            ' selection is left as it is.
            m_dtSaleLinesTable = value
            AdjustSize()
        End Set
    End Property

    Private m_intRowHeight As Integer = 32
    <DefaultValue(32),
     Category("Appearance"),
     Description("The height of each row.")>
    Public Property RowHeight() As Integer
        Get
            Return m_intRowHeight
        End Get
        Set(ByVal value As Integer)
            If m_intRowHeight <> value Then
                m_intRowHeight = value
                ' Only a repaint is requested here. The scroll height is not recomputed.
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_intQuantityWidth As Integer = 50
    <DefaultValue(50),
     Category("Appearance"),
     Description("The width of the quantity column.")>
    Public Property QuantityWidth() As Integer
        Get
            Return m_intQuantityWidth
        End Get
        Set(ByVal value As Integer)
            If m_intQuantityWidth <> value Then
                m_intQuantityWidth = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_intPriceWidth As Integer = 130
    <DefaultValue(130),
     Category("Appearance"),
     Description("The width of the price column.")>
    Public Property PriceWidth() As Integer
        Get
            Return m_intPriceWidth
        End Get
        Set(ByVal value As Integer)
            If m_intPriceWidth <> value Then
                m_intPriceWidth = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_cRowSeparatorColor As Color = Color.FromArgb(&HFF404040)
    <DefaultValue(GetType(Color), "FF404040"),
     Category("Data"),
     Description("The color to use for separating rows.")>
    Public Property RowSeparatorColor() As Color
        Get
            Return m_cRowSeparatorColor
        End Get
        Set(ByVal value As Color)
            If m_cRowSeparatorColor <> value Then
                m_cRowSeparatorColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_cColumnSeparatorColor As Color = Color.FromArgb(&HFF404040)
    <DefaultValue(GetType(Color), "FF404040"),
     Category("Data"),
     Description("The color to use for separating columns.")>
    Public Property ColumnSeparatorColor() As Color
        Get
            Return m_cColumnSeparatorColor
        End Get
        Set(ByVal value As Color)
            If m_cColumnSeparatorColor <> value Then
                m_cColumnSeparatorColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Window"),
     Category("Appearance"),
     Description("The background color of the component.")>
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            If MyBase.BackColor <> value Then
                MyBase.BackColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"),
     Category("Appearance"),
     Description("The foreground color of this component, which is used to display text.")>
    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Color)
            If MyBase.ForeColor <> value Then
                MyBase.ForeColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_cSelectedItemBackColor As Color = Color.FromKnownColor(KnownColor.Highlight)
    <DefaultValue(GetType(Color), "Highlight"),
     Category("Appearance"),
     Description("The background color to use for selected item.")>
    Public Property SelectedItemBackColor() As Color
        Get
            Return m_cSelectedItemBackColor
        End Get
        Set(ByVal value As Color)
            If m_cSelectedItemBackColor <> value Then
                m_cSelectedItemBackColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_cSelectedItemForeColor As Color = Color.FromKnownColor(KnownColor.HighlightText)
    <DefaultValue(GetType(Color), "HighlightText"),
     Category("Appearance"),
     Description("The text color to use for selected item.")>
    Public Property SelectedItemForeColor() As Color
        Get
            Return m_cSelectedItemForeColor
        End Get
        Set(ByVal value As Color)
            If m_cSelectedItemForeColor <> value Then
                m_cSelectedItemForeColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_cSelectedRelatedItemsBackColor As Color = Color.LightGray
    <DefaultValue(GetType(Color), "LightGray"),
     Category("Appearance"),
     Description("The background color to use for items related to the selected item.")>
    Public Property SelectedRelatedItemsBackColor() As Color
        Get
            Return m_cSelectedRelatedItemsBackColor
        End Get
        Set(ByVal value As Color)
            If m_cSelectedRelatedItemsBackColor <> value Then
                m_cSelectedRelatedItemsBackColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_cSelectedRelatedItemsForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    <DefaultValue(GetType(Color), "WindowText"),
     Category("Appearance"),
     Description("The text color to use for items related to the selected item.")>
    Public Property SelectedRelatedItemsForeColor() As Color
        Get
            Return m_cSelectedRelatedItemsForeColor
        End Get
        Set(ByVal value As Color)
            If m_cSelectedRelatedItemsForeColor <> value Then
                m_cSelectedRelatedItemsForeColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_cHeaderBackColor As Color = Color.FromKnownColor(KnownColor.Window)
    <DefaultValue(GetType(Color), "Window"),
     Category("Appearance"),
     Description("The background color to use for column headers.")>
    Public Property HeaderBackColor() As Color
        Get
            Return m_cHeaderBackColor
        End Get
        Set(ByVal value As Color)
            If m_cHeaderBackColor <> value Then
                m_cHeaderBackColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_cHeaderForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    <DefaultValue(GetType(Color), "WindowText"),
     Category("Appearance"),
     Description("The text color to use for column headers.")>
    Public Property HeaderForeColor() As Color
        Get
            Return m_cHeaderForeColor
        End Get
        Set(ByVal value As Color)
            If m_cHeaderForeColor <> value Then
                m_cHeaderForeColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private m_blnShowHeaders As Boolean = False
    <DefaultValue(False),
     Category("Appearance"),
     Description("When true, column headers will be shown.")>
    Public Property ShowHeaders() As Boolean
        Get
            Return m_blnShowHeaders
        End Get
        Set(ByVal value As Boolean)
            ' Showing headers adds one row height plus a separator to the scrollable height, so
            ' the size is recomputed rather than only repainted.
            m_blnShowHeaders = value
            AdjustSize()
        End Set
    End Property

    Private m_drSelectedRow As dsSaleEntry.dtSaleLinesRow
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Browsable(False)>
    Public Property SelectedRow As dsSaleEntry.dtSaleLinesRow
        Get
            Return m_drSelectedRow
        End Get
        Set(ByVal value As dsSaleEntry.dtSaleLinesRow)
            ' Assignments equal to the current row, and values that are not rows of the
            ' table, are ignored without raising SelectedRowChanged. The table
            ' events and mouse clicks write m_drSelectedRow directly and always raise the
            ' event.
            If (Not m_drSelectedRow Is value) AndAlso
               (Not m_dtSaleLinesTable Is Nothing AndAlso
               m_dtSaleLinesTable.Rows.IndexOf(value) >= 0) Then
                m_drSelectedRow = value
                RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
                Me.Invalidate()
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Browsable(False)>
    Public ReadOnly Property SelectedRootRow As dsSaleEntry.dtSaleLinesRow
        Get
            ' Walks up the parent chain from the selected row to the topmost line still present.
            ' Each step scans the table for a non-deleted row whose Index equals the current
            ' ParentIndex, skipping a row that names itself. Example: row 5 has parent 3, and row
            ' 3 has parent 1, which has no parent, so the result is row 1. If row 3 were deleted,
            ' the walk would stop at row 5.
            If (Not m_dtSaleLinesTable Is Nothing AndAlso
                Not m_drSelectedRow Is Nothing) Then
                Dim drRoot As dsSaleEntry.dtSaleLinesRow = m_drSelectedRow
                Do Until drRoot.IsParentIndexNull()
                    Dim blnFound As Boolean = False
                    For Each dataRow As dsSaleEntry.dtSaleLinesRow In m_dtSaleLinesTable
                        If (dataRow.RowState <> DataRowState.Deleted AndAlso dataRow.Index = drRoot.ParentIndex AndAlso Not drRoot.Index = dataRow.Index) Then
                            drRoot = dataRow
                            blnFound = True
                            Exit For
                        End If
                    Next
                    ' A parent that is missing or deleted ends the walk, so the last row reached
                    ' is treated as the root.
                    If (Not blnFound) Then Exit Do
                Loop
                Return drRoot
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub New()
        ' The SetStyle calls that follow run after DoubleBuffered is cleared, so
        ' OptimizedDoubleBuffer ends up enabled. ResizeRedraw repaints the whole client area on
        ' every resize, because column positions depend on the width.
        Me.DoubleBuffered = False
        Me.ResizeRedraw = True
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        AutoScrollMinSize = New Size(0, 0)
        ' Sets the base colours directly, which skips the overriding setters and their Invalidate
        ' calls while the control is still being built.
        MyBase.BackColor = Color.FromKnownColor(KnownColor.Window)
        MyBase.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
    End Sub

#Region "Sale Lines Table Events"

    Private Sub m_dtSaleLinesTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowChanged
        ' Any row change, including edits to Quantity, Description or ParentIndex, can change the
        ' tree's shape, so the height is recomputed before the selection is touched.
        AdjustSize()
        Select Case e.Action
            Case DataRowAction.Add
                ' A newly added row always becomes the selection and is scrolled into view. The
                ' event is raised even if handlers are already reacting to the add.
                m_drSelectedRow = e.Row
                ScrollToSelected()
                RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
        End Select
    End Sub

    Private Sub m_dtSaleLinesTable_RowDeleting(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowDeleting
        ' RowDeleting runs before the row is marked deleted, so the replacement is chosen by
        ' table position while the row is still counted. It is the next row not already
        ' deleted if there is one, else the nearest earlier such row, and Nothing if none.
        ' Example: with five rows, deleting the fifth selects the fourth.
        If (Object.Equals(e.Row, m_drSelectedRow)) Then
            Dim intIndex As Integer = m_dtSaleLinesTable.Rows.IndexOf(e.Row)
            If (intIndex >= 0) Then
                Dim intNext As Integer = intIndex + 1
                Do While intNext < m_dtSaleLinesTable.Rows.Count AndAlso m_dtSaleLinesTable.Rows(intNext).RowState = DataRowState.Deleted
                    intNext += 1
                Loop
                Dim intPrev As Integer = intIndex - 1
                Do While intPrev >= 0 AndAlso m_dtSaleLinesTable.Rows(intPrev).RowState = DataRowState.Deleted
                    intPrev -= 1
                Loop
                If (intNext < m_dtSaleLinesTable.Rows.Count) Then
                    m_drSelectedRow = m_dtSaleLinesTable.Rows(intNext)
                ElseIf (intPrev < 0) Then
                    m_drSelectedRow = Nothing
                Else
                    m_drSelectedRow = m_dtSaleLinesTable.Rows(intPrev)
                End If
                ScrollToSelected()

                RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
            End If
        End If
    End Sub

    ''' <summary>
    ''' By this point the row is marked deleted, and GetDisplayList filters it out, so the
    ''' recomputed height no longer counts it.
    ''' </summary>
    Private Sub m_dtSaleLinesTable_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowDeleted
        AdjustSize()
    End Sub

    Private Sub m_dtSaleLinesTable_TableCleared(ByVal sender As Object, ByVal e As DataTableClearEventArgs) Handles m_dtSaleLinesTable.TableCleared
        ' Selection is cleared and the event is raised with Nothing, whatever was selected before.
        m_drSelectedRow = Nothing
        AdjustSize()
        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the scroller with the current data.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AdjustSize()
        ' Total content height is the header row plus its separator when shown, then each
        ' top-level block's ItemHeight plus one separator pixel. Example: header on, row height
        ' 32, one single line and one line with one child gives 33 + 33 + 65 = 131. Width stays 0,
        ' so only a vertical scroll bar can appear.
        Dim intHeight As Integer

        If (m_blnShowHeaders) Then intHeight += m_intRowHeight + 1

        For Each diItem As DisplayItem In GetDisplayList()
            intHeight += diItem.ItemHeight + 1
        Next

        AutoScrollMinSize = New Size(0, intHeight)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Translates coordinates to an actual item based on current data.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function HitTest(ByVal intX As Integer, ByVal intY As Integer) As DisplayItem
        Dim diHit As DisplayItem
        Dim intYPos As Integer
        GetDisplayList()

        ' AutoScrollPosition.Y is zero or negative, so starting from it converts content offsets
        ' into client coordinates. The header height is then added because the header stays fixed
        ' above the items.
        intYPos = AutoScrollPosition.Y
        If (m_blnShowHeaders) Then intYPos += m_intRowHeight + 1

        For Each diItem As DisplayItem In GetDisplayList()
            diHit = HitTestInner(intX, intY, intYPos, diItem)
            If (Not diHit Is Nothing) Then Return diHit

            ' Steps over the one-pixel separator that follows each top-level block, matching the
            ' layout used by AdjustSize and OnPaint.
            intYPos += 1
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Walks a block depth-first in drawing order. intYPos is passed ByRef, so each row it passes
    ''' advances the caller's running position by one row height. Example: row height 32, no scroll,
    ''' no header, click at y 40: the parent spans 0 to 32 and misses, the position moves to 32, and
    ''' the first child spans 32 to 64 and is returned.
    ''' </summary>
    Private Function HitTestInner(ByVal intX As Integer, ByVal intY As Integer, ByRef intYPos As Integer, ByVal diItem As DisplayItem) As DisplayItem
        Dim diHit As DisplayItem
        ' Both bounds are inclusive, so a click on the boundary pixel between two rows hits the
        ' upper row, which is tested first.
        If (intY >= intYPos AndAlso intY <= intYPos + m_intRowHeight) Then
            Return diItem
        Else
            intYPos += m_intRowHeight
            If (Not diItem.Children Is Nothing) Then
                For Each diChild As DisplayItem In diItem.Children
                    diHit = HitTestInner(intX, intY, intYPos, diChild)
                    If (Not diHit Is Nothing) Then Return diHit
                Next
            End If
            Return Nothing
        End If
    End Function

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only left clicks change the selection. The base handler still runs for every button.
        If ((e.Button And MouseButtons.Left) <> 0) Then
            Dim diHit As DisplayItem = HitTest(e.X, e.Y)

            If (Not diHit Is Nothing) Then
                ' The hit node stores only the line Index, so it is mapped back to the first
                ' non-deleted table row carrying that Index.
                For Each drItem As dsSaleEntry.dtSaleLinesRow In m_dtSaleLinesTable.Rows
                    If (drItem.RowState <> DataRowState.Deleted AndAlso drItem.Index = diHit.ItemIndex) Then

                        m_drSelectedRow = drItem
                        ScrollToSelected()

                        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))

                        Me.Invalidate()
                        Exit For
                    End If
                Next
            End If
        End If

        MyBase.OnMouseClick(e)
    End Sub

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    End Function

    Private Declare Function LockWindowUpdate Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean
    Const WM_SETREDRAW = 11

    ''' <summary>
    ''' During thumb dragging, redraw is switched on with WM_SETREDRAW, the control is painted at
    ''' once with Refresh, and redraw is switched off again until the next drag step. Any other
    ''' scroll type turns redraw back on and queues a normal repaint.
    ''' </summary>
    Protected Overrides Sub OnScroll(ByVal se As System.Windows.Forms.ScrollEventArgs)
        If (se.Type = ScrollEventType.ThumbTrack) Then
            SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)
            Me.Refresh()
            SendMessage(Me.Handle, WM_SETREDRAW, 0, 0)
        Else
            SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)
            Me.Invalidate()
        End If
        MyBase.OnScroll(se)
    End Sub

    ''' <summary>
    ''' Disables framework painting of background.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'Do not call base class
    End Sub

    ''' <summary>
    ''' Custom painting of control.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Each frame is built in an off-screen bitmap and then copied to the screen. intYPos
        ' tracks content coordinates drawn under a scroll translation, while intStartY tracks the
        ' same position in client coordinates to decide visibility.
        Dim drRoot As dsSaleEntry.dtSaleLinesRow = SelectedRootRow
        Dim intItemHeight As Integer
        Dim intAllHeight As Integer
        Dim gCanvas As Graphics
        Dim intHeaderHeight As Integer
        Dim gcState As GraphicsContainer
        Dim intWidth As Integer = ClientWidth
        Dim intYPos As Integer = 0
        Dim intStartY As Integer = AutoScrollPosition.Y

        Using biBuffer As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, PixelFormat.Format32bppArgb)

            Using gCanvasRaw As Graphics = Graphics.FromImage(biBuffer)
                gCanvas = gCanvasRaw

                ' The container saves the clip and transform, so that after EndContainer the fill
                ' and header below draw in plain client coordinates.
                gcState = gCanvas.BeginContainer()
                If (m_blnShowHeaders) Then
                    intYPos += HeaderHeight
                    intStartY += HeaderHeight
                    intHeaderHeight = HeaderHeight

                    'Clip out the header area
                    gCanvas.SetClip(New Rectangle(0, HeaderHeight, Me.ClientSize.Width, ItemsHeight))
                End If

                ' Shifts all item drawing up by the scroll offset. Items are laid out from
                ' intYPos, which begins at the header height, so scrolled content slides under the
                ' clipped header area.
                gCanvas.TranslateTransform(0, AutoScrollPosition.Y)

                'Draw the data
                Using pnSeparator As New Pen(m_cRowSeparatorColor)
                    For Each diItem As DisplayItem In GetDisplayList()
                        intItemHeight = diItem.ItemHeight
                        intAllHeight = intStartY + intItemHeight + 1
                        ' A block is drawn only if its bottom, including the separator, reaches
                        ' the bottom of the header and its top is above the bottom of the control.
                        ' Example: row height 32, no header, scrolled 100 pixels: the first
                        ' single-line block has intStartY -100 and bottom -67, so it is skipped
                        ' but still advances both positions.
                        If (intAllHeight >= intHeaderHeight) AndAlso (intStartY < Me.ClientSize.Height) Then
                            'Within the items area, draw normally
                            If (Not drRoot Is Nothing) Then
                                ' Every line in the block that contains the selected row's root
                                ' gets the related colours, unless it is the selected line itself.
                                DrawItem(gCanvas, diItem, 0, intYPos, intWidth, diItem.ContainsIndex(drRoot.Index))
                            Else
                                DrawItem(gCanvas, diItem, 0, intYPos, intWidth, False)
                            End If

                            intYPos += intItemHeight
                            intStartY += intItemHeight

                            For i As Integer = 1 To ITEM_SEPARATOR_HEIGHT
                                gCanvas.DrawLine(pnSeparator, 0, intYPos + i, intWidth, intYPos + i)
                            Next i
                        Else
                            'Outside the visible items area
                            intYPos += intItemHeight
                            intStartY += intItemHeight
                        End If

                        intYPos += ITEM_SEPARATOR_HEIGHT
                        intStartY += ITEM_SEPARATOR_HEIGHT
                    Next
                End Using

                gCanvas.EndContainer(gcState)

                ' Because OnPaintBackground paints nothing, the area below the last block must be
                ' filled with BackColor here or it would keep stale pixels.
                If (intStartY < Me.ClientSize.Height) Then       'If there is empty space after the last item
                    If (intStartY < 0) Then intStartY = 0

                    Using bshFill As New SolidBrush(Me.BackColor)
                        gCanvas.FillRectangle(bshFill, New Rectangle(0, intStartY + 1, intWidth, Me.ClientSize.Height - intStartY))
                    End Using
                End If

                'Draw the header
                If (m_blnShowHeaders) Then
                    ' The header is painted last, over the unclipped top band, so scrolled items
                    ' never show through it. Its separator line sits just below the row height.
                    DrawHeader(gCanvas, ClientWidth)

                    Using pnSeparator As Pen = New Pen(m_cRowSeparatorColor)
                        For i As Integer = 1 To ITEM_SEPARATOR_HEIGHT
                            gCanvas.DrawLine(pnSeparator, 0, (m_intRowHeight + i), ClientWidth, (m_intRowHeight + i))
                        Next i
                    End Using
                End If
            End Using

            Using gDraw As Graphics = Me.CreateGraphics
                gDraw.DrawImageUnscaled(biBuffer, 0, 0)
            End Using

            e.Graphics.DrawImageUnscaled(biBuffer, 0, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Paints one line and then, recursively, its children below it. Colour is chosen per line: the
    ''' selected line itself first, then lines in the related block, then the control's own colours.
    ''' blnRelated is passed unchanged to every descendant.
    ''' </summary>
    Private Sub DrawItem(ByVal gCanvas As Graphics, ByVal diItem As DisplayItem, ByVal intIndent As Integer, ByVal intYPos As Integer, ByVal intWidth As Integer, ByVal blnRelated As Boolean)
        Dim rcBounds As Rectangle
        Dim strText As String

        Dim cItemBackColor As Color
        Dim cItemForeColor As Color

        If (Not m_drSelectedRow Is Nothing AndAlso
            m_drSelectedRow.Index = diItem.ItemIndex) Then
            cItemBackColor = m_cSelectedItemBackColor
            cItemForeColor = m_cSelectedItemForeColor
        ElseIf (blnRelated) Then
            cItemBackColor = m_cSelectedRelatedItemsBackColor
            cItemForeColor = m_cSelectedRelatedItemsForeColor
        Else
            cItemBackColor = Me.BackColor
            cItemForeColor = Me.ForeColor
        End If

        Using bshFill As New SolidBrush(cItemBackColor),
              bshText As New SolidBrush(cItemForeColor)
            ' The fill starts one pixel below intYPos so it does not cover the separator line
            ' drawn at the top edge of the row.
            rcBounds = New Rectangle(0, intYPos + 1, intWidth, m_intRowHeight)
            gCanvas.FillRectangle(bshFill, rcBounds)

            ' Top-level lines always show their quantity. Nested lines show it only when it is not
            ' 1, so the usual single add-on line leaves the column blank.
            If (intIndent = 0 OrElse diItem.Quantity <> 1) Then
                rcBounds = New Rectangle(0, intYPos, m_intQuantityWidth, m_intRowHeight)
                strText = diItem.Quantity.ToString
                Using sfQty As New StringFormat
                    sfQty.Alignment = StringAlignment.Far
                    sfQty.LineAlignment = StringAlignment.Center
                    sfQty.Trimming = StringTrimming.Character
                    sfQty.FormatFlags = StringFormatFlags.NoWrap
                    gCanvas.DrawString(strText, Me.Font, bshText, rcBounds, sfQty)
                End Using
            End If

            If (diItem.DisplayPrice) Then
                rcBounds = New Rectangle(intWidth - m_intPriceWidth, intYPos, m_intPriceWidth, m_intRowHeight)
                ' Formatted as currency with two decimals, using the current culture's symbol and
                ' separators.
                strText = diItem.Price.ToString("C2")
                Using sfPrice As New StringFormat
                    sfPrice.Alignment = StringAlignment.Far
                    sfPrice.LineAlignment = StringAlignment.Center
                    sfPrice.Trimming = StringTrimming.Character
                    sfPrice.FormatFlags = StringFormatFlags.NoWrap
                    gCanvas.DrawString(strText, Me.Font, bshText, rcBounds, sfPrice)
                End Using
            End If

            ' The product column lies between the two column separators and moves right by the
            ' indent. Example: width 400, quantity 50, price 130, indent 0 gives x 51 and width
            ' 400 - 50 - 1 - 0 - 130 - 1 = 218.
            rcBounds = New Rectangle(m_intQuantityWidth + COLUMN_SEPARATOR_WIDTH + intIndent, intYPos, intWidth - m_intQuantityWidth - COLUMN_SEPARATOR_WIDTH - intIndent - m_intPriceWidth - COLUMN_SEPARATOR_WIDTH, m_intRowHeight)
            strText = diItem.ProductName
            Using sfProduct As New StringFormat
                sfProduct.Alignment = StringAlignment.Near
                sfProduct.LineAlignment = StringAlignment.Center
                sfProduct.Trimming = StringTrimming.Character
                sfProduct.FormatFlags = StringFormatFlags.NoWrap
                gCanvas.DrawString(strText, Me.Font, bshText, rcBounds, sfProduct)
            End Using

            Using pnColumnSeparator As Pen = New Pen(m_cColumnSeparatorColor)
                gCanvas.DrawLine(pnColumnSeparator, m_intQuantityWidth, intYPos, m_intQuantityWidth, intYPos + m_intRowHeight)
                gCanvas.DrawLine(pnColumnSeparator, intWidth - m_intPriceWidth - COLUMN_SEPARATOR_WIDTH, intYPos, intWidth - m_intPriceWidth - COLUMN_SEPARATOR_WIDTH, intYPos + m_intRowHeight)
            End Using
        End Using

        intYPos += m_intRowHeight

        If (diItem.Children IsNot Nothing) Then
            For Each diChild As DisplayItem In diItem.Children
                ' Each child is placed below the previous one by its full ItemHeight, so a child's
                ' own descendants get their space before the next sibling.
                DrawItem(gCanvas, diChild, intIndent + ITEM_INDENT, intYPos, intWidth, blnRelated)
                intYPos += diChild.ItemHeight
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws fixed Qty, Product and Price captions in the same three columns as the item rows,
    ''' using the header colours and no indent.
    ''' </summary>
    Private Sub DrawHeader(ByVal gCanvas As Graphics, ByVal intWidth As Integer)
        Dim rcBounds As Rectangle

        Using bshFill As New SolidBrush(m_cHeaderBackColor),
              bshText As New SolidBrush(m_cHeaderForeColor)
            ' Like item rows, the fill starts one separator height below the top edge.
            rcBounds = New Rectangle(0, ITEM_SEPARATOR_HEIGHT, intWidth, m_intRowHeight)
            gCanvas.FillRectangle(bshFill, rcBounds)


            rcBounds = New Rectangle(0, 0, m_intQuantityWidth, m_intRowHeight)
            Using sfQty As New StringFormat
                sfQty.Alignment = StringAlignment.Far
                sfQty.LineAlignment = StringAlignment.Center
                sfQty.Trimming = StringTrimming.Character
                sfQty.FormatFlags = StringFormatFlags.NoWrap
                gCanvas.DrawString("Qty", Me.Font, bshText, rcBounds, sfQty)
            End Using

            rcBounds = New Rectangle(intWidth - m_intPriceWidth, 0, m_intPriceWidth, m_intRowHeight)
            Using sfPrice As New StringFormat
                sfPrice.Alignment = StringAlignment.Far
                sfPrice.LineAlignment = StringAlignment.Center
                sfPrice.Trimming = StringTrimming.Character
                sfPrice.FormatFlags = StringFormatFlags.NoWrap
                gCanvas.DrawString("Price", Me.Font, bshText, rcBounds, sfPrice)
            End Using

            rcBounds = New Rectangle(m_intQuantityWidth + COLUMN_SEPARATOR_WIDTH, 0, intWidth - m_intQuantityWidth - COLUMN_SEPARATOR_WIDTH - m_intPriceWidth - COLUMN_SEPARATOR_WIDTH, m_intRowHeight)
            Using sfProduct As New StringFormat
                sfProduct.Alignment = StringAlignment.Near
                sfProduct.LineAlignment = StringAlignment.Center
                sfProduct.Trimming = StringTrimming.Character
                sfProduct.FormatFlags = StringFormatFlags.NoWrap
                gCanvas.DrawString("Product", Me.Font, bshText, rcBounds, sfProduct)
            End Using

            Using pnColumnSeparator As Pen = New Pen(m_cColumnSeparatorColor)
                gCanvas.DrawLine(pnColumnSeparator, m_intQuantityWidth, 0, m_intQuantityWidth, m_intRowHeight)
                gCanvas.DrawLine(pnColumnSeparator, intWidth - m_intPriceWidth - COLUMN_SEPARATOR_WIDTH, 0, intWidth - m_intPriceWidth - COLUMN_SEPARATOR_WIDTH, m_intRowHeight)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the windows CreateParams with tweaks for this control.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cpParams As CreateParams = MyBase.CreateParams

            ' WS_EX_CONTROLPARENT lets dialog keyboard navigation step into child windows. The
            ' sunken client edge is removed and replaced with a plain one-pixel WS_BORDER frame.
            cpParams.ExStyle = cpParams.ExStyle Or WS_EX_CONTROLPARENT
            cpParams.ExStyle = cpParams.ExStyle And (Not WS_EX_CLIENTEDGE)
            cpParams.Style = cpParams.Style Or WS_BORDER

            Return cpParams
        End Get
    End Property

#Region "Data Creation"

    ''' <summary>
    ''' Brings the selected row's root block into view. The whole block is the unit of scrolling, so
    ''' selecting a child line also shows its parent and siblings.
    ''' </summary>
    Private Sub ScrollToSelected()
        Dim drRoot As dsSaleEntry.dtSaleLinesRow = SelectedRootRow
        Dim intPos As Integer
        Dim intHeight As Integer

        If (Not drRoot Is Nothing) Then
            ' Offsets are counted per top-level block, with one separator pixel each, matching
            ' AdjustSize. The root's whole block is brought into view. The header height is
            ' left out, as the header stays fixed above the scrolled items.
            For Each diItem As DisplayItem In GetDisplayList()
                intHeight = diItem.ItemHeight
                If (diItem.ItemIndex = drRoot.Index) Then
                    ScrollToArea(intPos, intHeight)
                    Exit Sub
                End If

                intPos += intHeight + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' intStart is an offset within the item content, measured from the top of the first block.
    ''' AutoScrollPosition.Y is zero or negative, so adding it gives the block's current position
    ''' inside the items area.
    ''' </summary>
    Private Sub ScrollToArea(ByVal intStart As Integer, ByVal intHeight As Integer)
        Dim blnChangeScrollPos As Boolean

        ' A block taller than the items area cannot fit, so its top is aligned with the top of the
        ' items area.
        If (intHeight > ItemsHeight) Then
            'Taller Than visible, Scroll to top of area
            blnChangeScrollPos = True
        Else
            'Can entirely fit, check to see if its already visible
            Dim intTop As Integer = intStart + AutoScrollPosition.Y
            Dim intBottom As Integer = intTop + intHeight

            ' Example: items area 200, block at offset 300 with height 64, no scroll: top 300 and
            ' bottom 364 fall outside 0 to 200, so the view scrolls. A block already fully inside
            ' the area leaves the scroll position unchanged.
            If (intTop < 0 OrElse intBottom > ItemsHeight) Then
                Dim intAmount As Integer
                intAmount = ItemsHeight - (intStart + intHeight)
                'Partially visible, scroll into view
                blnChangeScrollPos = True
            Else
                'Entirely visible
            End If
        End If

        ' AutoScrollPosition is assigned a positive offset but reads back as a negative one. The
        ' block is always placed with its top at the top of the items area, not scrolled the
        ' minimum distance.
        If (blnChangeScrollPos) Then AutoScrollPosition = New Point(0, intStart)
    End Sub

    ''' <summary>
    ''' The drawable width excludes the vertical scroll bar only while it is shown, so the price
    ''' column stays right-aligned against whichever edge is visible.
    ''' </summary>
    Private ReadOnly Property ClientWidth As Integer
        Get
            If (Me.VerticalScroll.Visible) Then
                Return Me.Size.Width - SystemInformation.VerticalScrollBarWidth
            Else
                Return Me.Size.Width
            End If
        End Get
    End Property

    Private ReadOnly Property HeaderHeight As Integer
        Get
            ' One pixel less than the row height, because the header's separator line takes the
            ' last pixel. Example: row height 32 gives 31.
            If (m_blnShowHeaders) Then Return m_intRowHeight - ITEM_SEPARATOR_HEIGHT Else Return 0
        End Get
    End Property

    Private ReadOnly Property ItemsHeight As Integer
        Get
            ' The vertical space left for scrolled items under the header. ScrollToArea and the
            ' paint clip both use it.
            Return Me.ClientSize.Height - HeaderHeight
        End Get
    End Property

    ''' <summary>
    ''' Builds the current data into a list of top-level rows and sub-rows.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDisplayList() As List(Of DisplayItem)
        ' Builds the tree from scratch on each call. Top-level nodes are non-deleted rows with a
        ' null ParentIndex, ordered by Index. Rows whose parent is missing or deleted are never
        ' reached, so they are not shown.
        Dim lstDisplayList As New List(Of DisplayItem)
        Dim diCurrent As DisplayItem
        ' Shared with every recursive call. An Index already placed is skipped when it turns up
        ' again, so duplicate Index values and parent chains that lead back to an earlier line add
        ' no second node and do not recurse without end.
        Dim lstProcessedIndexes As New List(Of Integer)

        If (m_dtSaleLinesTable IsNot Nothing) Then
            For Each drCurrent As dsSaleEntry.dtSaleLinesRow In (From i In m_dtSaleLinesTable
                                    Where i.RowState <> DataRowState.Deleted AndAlso i.IsParentIndexNull
                                    Order By i.Index)
                If (Not lstProcessedIndexes.Contains(drCurrent.Index)) Then
                    diCurrent = New DisplayItem(drCurrent, m_intRowHeight)

                    lstProcessedIndexes.Add(diCurrent.ItemIndex)
                    diCurrent.Children = GetDisplayListInner(drCurrent, lstProcessedIndexes)
                    lstDisplayList.Add(diCurrent)
                End If
            Next
        End If

        Return lstDisplayList
    End Function

    ''' <summary>
    ''' Recrusively builds a list of rows under a single parent entry.
    ''' </summary>
    ''' <param name="drParent"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDisplayListInner(ByVal drParent As dsSaleEntry.dtSaleLinesRow, ByVal lstProcessedIndexes As List(Of Integer)) As List(Of DisplayItem)
        Dim lstDisplayList As New List(Of DisplayItem)
        Dim diCurrent As DisplayItem

        For Each drCurrent As dsSaleEntry.dtSaleLinesRow In (From i In m_dtSaleLinesTable
                                Where i.RowState <> DataRowState.Deleted AndAlso Not i.IsParentIndexNull AndAlso i.ParentIndex = drParent.Index
                                Order By i.Index)
            If (Not lstProcessedIndexes.Contains(drCurrent.Index)) Then
                diCurrent = New DisplayItem(drCurrent, m_intRowHeight)

                lstProcessedIndexes.Add(diCurrent.ItemIndex)
                diCurrent.Children = GetDisplayListInner(drCurrent, lstProcessedIndexes)
                lstDisplayList.Add(diCurrent)
            End If
        Next

        Return lstDisplayList
    End Function

#End Region

End Class
