' A scrollable Windows Forms control that owner-draws the lines of a sale from a typed sale-lines
' DataTable as a tree. Top-level lines (those with a null parent index) appear in Index order,
' each followed by an optional notes band and then its nested child lines, which are indented.
' Table events, a left click and the SelectedRow property move the shared selected row, and each
' of those paths raises SelectedRowChanged. GetDisplayList rebuilds the DisplayItem tree from the
' table on every resize, scroll-to, hit test and paint, so no layout survives between calls.
' DisplaySizing turns the column width properties into per-column rectangles, and OnPaint draws
' into an off-screen bitmap shifted by the scroll offset before copying it out.
Imports System.ComponentModel

''' <summary>
''' Makes SelectedRowChanged the event the designer wires up when the control is double-clicked.
''' </summary>
<DefaultEvent("SelectedRowChanged")>
Public Class SaleDisplayOriginal
    Inherits ScrollableControl

#Region "Constants and Win32 API"

    ''' <summary>
    ''' Window style bits applied in CreateParams: the first two adjust the extended style and the
    ''' last the ordinary style.
    ''' </summary>
    Private Const WS_EX_CONTROLPARENT As Integer = &H10000
    Private Const WS_EX_CLIENTEDGE As Integer = &H200
    Private Const WS_BORDER As Integer = &H800000

    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="LockWindowUpdate", SetLastError:=True)>
    Private Shared Function LockWindowUpdate(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Win32 message that suspends (wParam 0) or resumes (wParam 1) redrawing of a window; OnScroll
    ''' sends it through SendMessage.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = 11

    ''' <summary>
    ''' Used only with WM_SETREDRAW here, where lParam carries no data and is passed as 0.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=Runtime.InteropServices.CharSet.Auto)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    End Function

#End Region

    ' Default constructor and event handlers
    Public Sub New()
        ' ResizeRedraw matters because the description column takes whatever width is left, so
        ' every resize changes the column layout. Together with AllPaintingInWmPaint and the empty
        ' OnPaintBackground, all pixels come from OnPaint.
        Me.DoubleBuffered = False
        Me.ResizeRedraw = True
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ' With a height of zero there is no vertical scrollbar until AdjustSize computes a height
        ' from a bound table.
        MyBase.AutoScrollMinSize = New Size(0, 0)
        ' BackColor fills the area below the last sale line, and ForeColor is the default text
        ' colour; both match the DefaultValue attributes on the overrides further down.
        MyBase.BackColor = Color.FromKnownColor(KnownColor.ControlDark)
        MyBase.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
    End Sub

    ''' <summary>
    ''' Raised after every selection move, whether it comes from a click, table events,
    ''' SelectLastLine or the SelectedRow setter; the argument may carry Nothing.
    ''' </summary>
    Public Event SelectedRowChanged(ByVal sender As Object, ByVal e As SelectedRowChangedEventArgs)

    ''' <summary>
    ''' WithEvents lets the Handles clauses below follow whatever table is assigned. Setting
    ''' SaleLinesTable detaches the old table's handlers and attaches the new one's automatically.
    ''' </summary>
    Private WithEvents m_dtSaleLinesTable As dsSaleEntry.dtSaleLinesDataTable

    Public Sub SelectLastLine()
        Dim intMaxIndex As Integer = -1
        Dim drCurrent As dsSaleEntry.dtSaleLinesRow
        Dim drMax As dsSaleEntry.dtSaleLinesRow = Nothing

        If m_dtSaleLinesTable IsNot Nothing Then
            For Each drCurrent In m_dtSaleLinesTable
                If drCurrent.IsParentIndexNull AndAlso drCurrent.Index > intMaxIndex Then
                    drMax = drCurrent
                    intMaxIndex = drCurrent.Index
                End If
            Next
        End If

        ' Set the selection
        m_drSelectedRow = drMax
        ' The selected row is its own root here, so ScrollToSelected brings that top-level item
        ' into view.
        ScrollToSelected()
        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(drMax))
        Invalidate()
    End Sub

    ''' <summary>
    ''' RowChanged fires for additions and for edits. AdjustSize runs every time because an edit can
    ''' add or remove notes, and that changes an item's height by one row plus a separator.
    ''' </summary>
    Private Sub m_dtSaleLinesTable_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowChanged
        AdjustSize()

        Select Case e.Action
            ' Only an addition moves the selection: a newly added line becomes selected and is
            ' scrolled into view. Edits leave the selection where it is.
            Case DataRowAction.Add
                m_drSelectedRow = e.Row
                ScrollToSelected()
                RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
        End Select
    End Sub

    ''' <summary>
    ''' RowDeleting fires while the row is still in Rows, so IndexOf can still find it. The
    ''' selection moves to the next row in physical table order (not display order), or to the
    ''' previous row when the deleted row is last, or to Nothing when it is the only row. The
    ''' replacement may be a child line.
    ''' </summary>
    Private Sub m_dtSaleLinesTable_RowDeleting(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowDeleting
        If e.Row Is m_drSelectedRow Then
            Dim intIndex As Integer = m_dtSaleLinesTable.Rows.IndexOf(e.Row)
            ' IndexOf gives -1 when the row is not in Rows, and in that case the selection is left
            ' alone.
            If intIndex >= 0 Then
                If intIndex < m_dtSaleLinesTable.Rows.Count - 1 Then
                    m_drSelectedRow = m_dtSaleLinesTable.Rows(intIndex + 1)
                ElseIf m_dtSaleLinesTable.Rows.Count = 1 Then
                    m_drSelectedRow = Nothing
                Else
                    m_drSelectedRow = m_dtSaleLinesTable.Rows(intIndex - 1)
                End If
                ScrollToSelected()
                RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the scroll height once the deletion has happened. GetDisplayList skips rows whose
    ''' state is Deleted, so rows that are only marked deleted also stop counting.
    ''' </summary>
    Private Sub m_dtSaleLinesTable_RowDeleted(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowDeleted
        AdjustSize()
    End Sub

    ''' <summary>
    ''' Clear empties the table, so the selection is dropped and listeners are told with a Nothing
    ''' row.
    ''' </summary>
    Private Sub m_dtSaleLinesTable_TableCleared(ByVal sender As Object, ByVal e As DataTableClearEventArgs) Handles m_dtSaleLinesTable.TableCleared
        m_drSelectedRow = Nothing
        AdjustSize()
        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
    End Sub

#Region "Sizing and Ordering"

    ''' <summary>
    ''' Sums the scroll height from the display tree: an optional header row plus separator, then
    ''' each top-level item's full height plus one separator. For example, with headers, RowHeight
    ''' 32 and separator 1, one plain item and one item with notes give 33 + 33 + 66 = 132. Width 0
    ''' keeps horizontal scrolling off.
    ''' </summary>
    Private Sub AdjustSize()
        Dim intHeight As Integer

        ' Calculate the required size
        If m_blnShowHeaders Then
            intHeight += m_intPropRowHeight + m_intPropRowSeparatorHeight
        End If
        For Each diCurrent As DisplayItem In GetDisplayList()
            ' ItemHeight already includes the item's notes band and all of its descendants, so
            ' separators are counted only between top-level items.
            intHeight += diCurrent.ItemHeight + m_intPropRowSeparatorHeight
        Next

        ' Set the calclated size
        MyBase.AutoScrollMinSize = New Size(0, intHeight)

        ' Repaint
        Invalidate()
    End Sub

    ''' <summary>
    ''' Finds the top-level item whose tree holds the selection by comparing its Index with the
    ''' selection's root row. It passes that item's offset, measured from the first item, and its
    ''' whole subtree height to ScrollToArea. Nothing happens without a selection or when the root
    ''' is not in the display list, for example because it is deleted.
    ''' </summary>
    Private Sub ScrollToSelected()
        Dim drSelectedRoot As dsSaleEntry.dtSaleLinesRow = Me.SelectedRootRow
        Dim intYSelected As Integer
        Dim intHeightTemp As Integer

        If drSelectedRoot IsNot Nothing Then
            ' Scroll to the first item
            For Each diCurrent As DisplayItem In GetDisplayList()
                intHeightTemp = diCurrent.ItemHeight
                If diCurrent.ItemIndex = drSelectedRoot.Index Then
                    ScrollToArea(intYSelected, intHeightTemp)
                    Return
                Else
                    ' Running offset from the first item. The header is not included, which
                    ' matches ItemsHeight and excludes the header.
                    intYSelected += intHeightTemp + m_intPropRowSeparatorHeight
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Scrolls only when the item is taller than the visible item area or when its bottom edge lies
    ''' past that area, measured from the first item. The item's top is then placed at the top of
    ''' the area. For example, with ItemsHeight 200, start 180 and height 32, 212 &gt; 200, so the
    ''' position becomes 180. Start 50 with height 32 causes no scroll.
    ''' </summary>
    Private Sub ScrollToArea(ByVal intStart As Integer, ByVal intHeight As Integer)
        Dim blnShowCompleteItem As Boolean
        Dim intRem As Integer
        Dim intTop As Integer

        If intHeight > Me.ItemsHeight Then
            blnShowCompleteItem = True
        ElseIf intStart + intHeight > Me.ItemsHeight Then
            intRem = Me.ItemsHeight - (intStart + intHeight)
            blnShowCompleteItem = True
        Else
            intTop = intStart
            intRem = MyBase.AutoScrollPosition.Y
        End If

        If blnShowCompleteItem Then
            ' Setting AutoScrollPosition takes a positive offset.
            MyBase.AutoScrollPosition = New Point(0, intStart)
        End If
    End Sub

    ''' <summary>
    ''' Builds the display tree from non-deleted top-level rows in Index order, attaching each row's
    ''' descendants recursively. For example, Index 1 (top), Index 2 with parent 1 and Index 3 with
    ''' parent 2 give item 1 containing 2 containing 3. A row whose ParentIndex matches no row never
    ''' appears. The tree is rebuilt from scratch on every call.
    ''' </summary>
    Private Function GetDisplayList() As List(Of DisplayItem)
        Dim lstDisplayItems As New List(Of DisplayItem)
        Dim diCurrent As DisplayItem
        ' Shared across the whole build. Each Index is placed at most once, so a duplicate Index
        ' keeps only its first row, in the order the rows are visited.
        Dim lstProcessedIndexes As New List(Of Integer)

        If m_dtSaleLinesTable IsNot Nothing Then
            For Each drCurrent As dsSaleEntry.dtSaleLinesRow In (From dr In m_dtSaleLinesTable
                                                                  Where dr.RowState <> DataRowState.Deleted AndAlso dr.IsParentIndexNull
                                                                  Order By dr.Index)
                ' Skips a top-level row whose Index was already used, either by an earlier
                ' duplicate or as some other item's descendant.
                If Not lstProcessedIndexes.Contains(drCurrent.Index) Then
                    diCurrent = New DisplayItem(drCurrent, m_intPropRowHeight, m_intPropRowSeparatorHeight)
                    ' The Index is recorded before recursing, so a child whose ParentIndex points
                    ' back at an ancestor is skipped instead of recursing without end.
                    lstProcessedIndexes.Add(diCurrent.ItemIndex)
                    diCurrent.Children = GetDisplayListInner(drCurrent, lstProcessedIndexes)
                    lstDisplayItems.Add(diCurrent)
                End If
            Next
        End If

        Return lstDisplayItems
    End Function

    ''' <summary>
    ''' Returns the direct children of drParent in Index order, each with its own children filled
    ''' in. The processed list is passed down, so the same exclusion rules apply at every depth.
    ''' </summary>
    Private Function GetDisplayListInner(ByVal drParent As dsSaleEntry.dtSaleLinesRow, ByVal lstProcessedIndexes As List(Of Integer)) As List(Of DisplayItem)
        Dim lstDisplayItems As New List(Of DisplayItem)
        Dim diCurrent As DisplayItem

        ' IsParentIndexNull is tested before ParentIndex is read, because the typed getter throws
        ' on a null column value.
        For Each drCurrent As dsSaleEntry.dtSaleLinesRow In (From dr In m_dtSaleLinesTable
                                                              Where dr.RowState <> DataRowState.Deleted AndAlso
                                                                  Not dr.IsParentIndexNull AndAlso dr.ParentIndex = drParent.Index
                                                              Order By dr.Index)
            If Not lstProcessedIndexes.Contains(drCurrent.Index) Then
                diCurrent = New DisplayItem(drCurrent, m_intPropRowHeight, m_intPropRowSeparatorHeight)
                lstProcessedIndexes.Add(diCurrent.ItemIndex)
                diCurrent.Children = GetDisplayListInner(drCurrent, lstProcessedIndexes)
                lstDisplayItems.Add(diCurrent)
            End If
        Next

        Return lstDisplayItems
    End Function

#End Region

#Region "Mouse Support"

    ''' <summary>
    ''' Maps a client y coordinate to the display item drawn there, or returns Nothing when the
    ''' point falls below the last item. The walk repeats the layout order that OnPaint uses.
    ''' </summary>
    Private Function HitTest(ByVal intX As Integer, ByVal intY As Integer) As DisplayItem
        Dim intYPos As Integer
        Dim diItem As DisplayItem

        ' Get the location for the first item
        GetDisplayList()
        ' AutoScrollPosition.Y reads as zero or negative, so starting from it puts the layout in
        ' the same client coordinates as the mouse. For example, scrolled 100 pixels down, the
        ' first item begins at -100.
        intYPos = Me.AutoScrollPosition.Y
        If m_blnShowHeaders Then
            intYPos += m_intPropRowHeight + m_intPropRowSeparatorHeight
        End If

        ' Iterate through the items
        For Each diTop As DisplayItem In GetDisplayList()
            diItem = HitTestInner(intX, intY, intYPos, diTop)
            If diItem IsNot Nothing Then
                Return diItem
            Else
                ' Adds the separator that follows each top-level subtree; HitTestInner has already
                ' advanced past the subtree itself.
                intYPos += m_intPropRowSeparatorHeight
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Tests the item's own band, which is its line plus a notes band of separator and row when it
    ''' has notes. Both ends count, so a click exactly on a boundary goes to the earlier item. On a
    ''' miss it advances intYPos ByRef past the band and tests the children in order, so the
    ''' caller's position ends up after the whole subtree. Example: no header, no scroll, RowHeight
    ''' 32, first item without notes: y 40 misses the band 0 to 32, and the next top-level band
    ''' begins at 33.
    ''' </summary>
    Private Function HitTestInner(ByVal intX As Integer, ByVal intY As Integer, ByRef intYPos As Integer, ByVal diItem As DisplayItem) As DisplayItem
        Dim intItemHeight As Integer = m_intPropRowHeight

        If Not String.IsNullOrEmpty(diItem.Notes) Then
            intItemHeight += m_intPropRowSeparatorHeight + m_intPropRowHeight
        End If

        ' The parent's band is tested before its children, and the children lie below it, so the
        ' result is the item drawn at that y.
        If intY >= intYPos AndAlso intY <= intYPos + intItemHeight Then
            Return diItem
        Else
            intYPos += intItemHeight
            If diItem.Children IsNot Nothing Then
                For Each diChild As DisplayItem In diItem.Children
                    diItem = HitTestInner(intX, intY, intYPos, diChild)
                    If diItem IsNot Nothing Then
                        Return diItem
                    End If
                Next
            End If
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' A left click selects the row behind the item that was hit, scrolls its tree into view,
    ''' raises the event and repaints. A click on empty space leaves the selection as it was. The
    ''' base call comes last, so MouseClick handlers see the new selection.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim diSelection As DisplayItem

        ' A bitwise test of the button flags, where a non-zero result counts as true.
        If e.Button And MouseButtons.Left Then
            diSelection = HitTest(e.X, e.Y)
            If diSelection IsNot Nothing Then
                ' HitTest returns an item only when a table is bound, so the table is not Nothing
                ' here. Rows are scanned in physical order, and the first row with the hit Index
                ' wins.
                For Each drCurrent As dsSaleEntry.dtSaleLinesRow In m_dtSaleLinesTable.Rows
                    If drCurrent.Index = diSelection.ItemIndex Then
                        m_drSelectedRow = drCurrent
                        ScrollToSelected()
                        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
                        Invalidate()
                        Exit For
                    End If
                Next
            End If
        End If

        MyBase.OnMouseClick(e)
    End Sub

    ''' <summary>
    ''' During a thumb drag, redraw is turned on only long enough for one synchronous Refresh and
    ''' then turned off again. Any other scroll event type turns it back on and queues a repaint.
    ''' </summary>
    Protected Overrides Sub OnScroll(ByVal se As System.Windows.Forms.ScrollEventArgs)
        If se.Type = ScrollEventType.ThumbTrack Then
            SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)
            Me.Refresh()
            SendMessage(Me.Handle, WM_SETREDRAW, 0, 0)
        Else
            SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)
            Invalidate()
        End If
        ' The base call raises the Scroll event after the redraw state has been set.
        MyBase.OnScroll(se)
    End Sub

    ''' <summary>
    ''' Left empty so that no background erase happens before OnPaint, which copies a bitmap the
    ''' size of the client area over the control.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

#End Region

#Region "Properties"

    ' Internal properties
    Private m_drSelectedRow As dsSaleEntry.dtSaleLinesRow

    ' Private properties
    Private m_intPropColumnBarcodeWidth As Integer = 139
    Private m_intPropColumnQuantityWidth As Integer = 129
    Private m_intPropColumnWeightWidth As Integer = 129
    Private m_intPropColumnTaxWidth As Integer = 129
    Private m_intPropColumnPriceWidth As Integer = 129
    Private m_intPropColumnSeparatorWidth As Integer = 1
    ''' <summary>
    ''' Thickness of the horizontal separators, drawn as that many one-pixel lines. It also sets the
    ''' gap between top-level items and between a line and its notes band.
    ''' </summary>
    Private m_intPropRowSeparatorHeight As Integer = 1
    ''' <summary>
    ''' Height of each sale line, of each notes band and of the header row.
    ''' </summary>
    Private m_intPropRowHeight As Integer = 32
    ''' <summary>
    ''' Extra left indent applied to notes text, on top of any child indent.
    ''' </summary>
    Private m_intPropNotesIndent As Integer = 8
    ''' <summary>
    ''' Added to the indent once per nesting level, so a grandchild line is indented by twice this
    ''' value.
    ''' </summary>
    Private m_intPropSubItemIndent As Integer = 16

    ' Property accessors
    <DefaultValue(139), Category("Appearance")>
    <Description("The width of the barcode column.")>
    Public Property ColumnBarcodeWidth() As Integer
        Get
            Return m_intPropColumnBarcodeWidth
        End Get
        Set(ByVal Value As Integer)
            ' Only repaints; the new width takes effect the next time OnPaint builds a
            ' DisplaySizing.
            m_intPropColumnBarcodeWidth = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(129), Category("Appearance")>
    <Description("The width of the quantity column.")>
    Public Property ColumnQuantityWidth() As Integer
        Get
            Return m_intPropColumnQuantityWidth
        End Get
        Set(ByVal Value As Integer)
            m_intPropColumnQuantityWidth = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(129), Category("Appearance")>
    <Description("The width of the weight column.")>
    Public Property ColumnWeightWidth() As Integer
        Get
            Return m_intPropColumnWeightWidth
        End Get
        Set(ByVal Value As Integer)
            m_intPropColumnWeightWidth = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(129), Category("Appearance")>
    <Description("The width of the tax column.")>
    Public Property ColumnTaxWidth() As Integer
        Get
            Return m_intPropColumnTaxWidth
        End Get
        Set(ByVal Value As Integer)
            m_intPropColumnTaxWidth = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(129), Category("Appearance")>
    <Description("The width of the price column.")>
    Public Property ColumnPriceWidth() As Integer
        Get
            Return m_intPropColumnPriceWidth
        End Get
        Set(ByVal Value As Integer)
            m_intPropColumnPriceWidth = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(1), Category("Appearance")>
    <Description("The width of the column separator.")>
    Public Property ColumnSeparatorWidth() As Integer
        Get
            Return m_intPropColumnSeparatorWidth
        End Get
        Set(ByVal Value As Integer)
            m_intPropColumnSeparatorWidth = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(1), Category("Appearance")>
    <Description("The height of the row separator.")>
    Public Property RowSeparatorHeight() As Integer
        Get
            Return m_intPropRowSeparatorHeight
        End Get
        Set(ByVal Value As Integer)
            ' Only repaints. The scroll height that depends on this value is recalculated when
            ' AdjustSize next runs, on a table change or when ShowHeaders or SaleLinesTable is
            ' set.
            m_intPropRowSeparatorHeight = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(32), Category("Appearance")>
    <Description("The height of each sale line row.")>
    Public Property RowHeight() As Integer
        Get
            Return m_intPropRowHeight
        End Get
        Set(ByVal Value As Integer)
            ' Display items copy this height when they are built, and the list is rebuilt on each
            ' paint, so the next paint uses it. AutoScrollMinSize waits for the next AdjustSize.
            m_intPropRowHeight = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(8), Category("Appearance")>
    <Description("The width of the description indent for item notes.")>
    Public Property NotesIndent() As Integer
        Get
            Return m_intPropNotesIndent
        End Get
        Set(ByVal Value As Integer)
            m_intPropNotesIndent = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(16), Category("Appearance")>
    <Description("The width of the description indent for child items.")>
    Public Property SubItemIndent() As Integer
        Get
            Return m_intPropSubItemIndent
        End Get
        Set(ByVal Value As Integer)
            m_intPropSubItemIndent = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(DataTable), Nothing), Category("Data")> _
    <Description("The DataTable object to display buttons from.")> _
    Public Property SaleLinesTable() As dsSaleEntry.dtSaleLinesDataTable
        Get
            Return m_dtSaleLinesTable
        End Get
        Set(ByVal Value As dsSaleEntry.dtSaleLinesDataTable)
            ' Assigning moves the WithEvents handlers to the new table and recomputes the scroll
            ' height. Nothing gives an empty display with no scroll height.
            m_dtSaleLinesTable = Value
            AdjustSize()
        End Set
    End Property

    ' Color properties
    Private m_cHeaderSeparatorColor As Color = Color.FromArgb(-8355712)
    Private m_cRowSeparatorColor As Color = Color.Silver
    Private m_cColumnSeparatorColor As Color = Color.Silver

    Private m_cSelectedItemBackColor As Color = Color.FromKnownColor(KnownColor.Highlight)
    Private m_cSelectedItemForeColor As Color = Color.FromKnownColor(KnownColor.HighlightText)
    Private m_cSelectedRelatedItemsBackColor As Color = Color.LightGray
    Private m_cSelectedRelatedItemsForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)

    ''' <summary>
    ''' When Nothing, DrawHeader falls back to the control's Font.
    ''' </summary>
    Private m_fHeaderFont As Font
    Private m_cHeaderBackColor As Color = Color.FromKnownColor(KnownColor.Window)
    Private m_cHeaderForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    Private m_cRowBackColor As Color = Color.White
    Private m_cRowForeColor As Color = Color.Black
    Private m_cRowBackColorAlternate As Color = Color.FromArgb(-2039584)
    Private m_cRowForeColorAlternate As Color = Color.Black

    <DefaultValue(GetType(Color), "FF808080"), Category("Appearance")> _
    <Description("The color to use for separating rows.")> _
    Public Property HeaderSeparatorColor() As Color
        Get
            Return m_cHeaderSeparatorColor
        End Get
        Set(ByVal Value As Color)
            ' Comparing first avoids a needless repaint when the designer or code assigns the
            ' current value again.
            If m_cHeaderSeparatorColor <> Value Then
                m_cHeaderSeparatorColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Silver"), Category("Appearance")> _
    <Description("The color to use for separating rows.")> _
    Public Property RowSeparatorColor() As Color
        Get
            Return m_cRowSeparatorColor
        End Get
        Set(ByVal Value As Color)
            If m_cRowSeparatorColor <> Value Then
                m_cRowSeparatorColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Silver"), Category("Appearance")> _
    <Description("The color to use for separating columns.")> _
    Public Property ColumnSeparatorColor() As Color
        Get
            Return m_cColumnSeparatorColor
        End Get
        Set(ByVal Value As Color)
            If m_cColumnSeparatorColor <> Value Then
                m_cColumnSeparatorColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overridden to add the DefaultValue that matches the constructor's colour and to repaint on
    ''' change. BackColor is also the fill below the last line.
    ''' </summary>
    <DefaultValue(GetType(Color), "ControlDark"), Category("Appearance")> _
    <Description("The background color of the component.")> _
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            If MyBase.BackColor <> Value Then
                MyBase.BackColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), Category("Appearance")> _
    <Description("The foreground color of this component, which is used to display text.")> _
    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal Value As Color)
            If MyBase.ForeColor <> Value Then
                MyBase.ForeColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Highlight"), Category("Appearance")> _
    <Description("The background color to use for selected item.")> _
    Public Property SelectedItemBackColor() As Color
        Get
            Return m_cSelectedItemBackColor
        End Get
        Set(ByVal Value As Color)
            If m_cSelectedItemBackColor <> Value Then
                m_cSelectedItemBackColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "HighlightText"), Category("Appearance")> _
    <Description("The text color to use for selected item.")> _
    Public Property SelectedItemForeColor() As Color
        Get
            Return m_cSelectedItemForeColor
        End Get
        Set(ByVal Value As Color)
            If m_cSelectedItemForeColor <> Value Then
                m_cSelectedItemForeColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "LightGray"), Category("Appearance")> _
    <Description("The background color to use for items related to the selected item.")> _
    Public Property SelectedRelatedItemsBackColor() As Color
        Get
            Return m_cSelectedRelatedItemsBackColor
        End Get
        Set(ByVal Value As Color)
            If m_cSelectedRelatedItemsBackColor <> Value Then
                m_cSelectedRelatedItemsBackColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), Category("Appearance")> _
    <Description("The text color to use for items related to the selected item.")> _
    Public Property SelectedRelatedItemsForeColor() As Color
        Get
            Return m_cSelectedRelatedItemsForeColor
        End Get
        Set(ByVal Value As Color)
            If m_cSelectedRelatedItemsForeColor <> Value Then
                m_cSelectedRelatedItemsForeColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("The font to use for column headers.")> _
    Public Property HeaderFont() As Font
        Get
            Return m_fHeaderFont
        End Get
        Set(ByVal Value As Font)
            ' No DefaultValue is given, so the designer persists any font that is assigned.
            ' Assigning Nothing returns to the control's Font.
            m_fHeaderFont = Value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(Color), "Window"), Category("Appearance")> _
    <Description("The background color to use for column headers.")> _
    Public Property HeaderBackColor() As Color
        Get
            Return m_cHeaderBackColor
        End Get
        Set(ByVal Value As Color)
            If m_cHeaderBackColor <> Value Then
                m_cHeaderBackColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), Category("Appearance")> _
    <Description("The text color to use for column headers.")> _
    Public Property HeaderForeColor() As Color
        Get
            Return m_cHeaderForeColor
        End Get
        Set(ByVal Value As Color)
            If m_cHeaderForeColor <> Value Then
                m_cHeaderForeColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "White"), Category("Appearance")> _
    <Description("The background color to use for sale line rows.")> _
    Public Property RowBackColor() As Color
        Get
            Return m_cRowBackColor
        End Get
        Set(ByVal Value As Color)
            If m_cRowBackColor <> Value Then
                m_cRowBackColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Black"), Category("Appearance")> _
    <Description("The text color to use for sale line rows.")> _
    Public Property RowForeColor() As Color
        Get
            Return m_cRowForeColor
        End Get
        Set(ByVal Value As Color)
            If m_cRowForeColor <> Value Then
                m_cRowForeColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "FFE0E0E0"), Category("Appearance")> _
    <Description("The background color to use for alternate sale line rows.")> _
    Public Property RowBackColorAlternate() As Color
        Get
            Return m_cRowBackColorAlternate
        End Get
        Set(ByVal Value As Color)
            If m_cRowBackColorAlternate <> Value Then
                m_cRowBackColorAlternate = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Black"), Category("Appearance")> _
    <Description("The text color to use for alternate sale line rows.")> _
    Public Property RowForeColorAlternate() As Color
        Get
            Return m_cRowForeColorAlternate
        End Get
        Set(ByVal Value As Color)
            If m_cRowForeColorAlternate <> Value Then
                m_cRowForeColorAlternate = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Drives the header offset in AdjustSize, HitTest and OnPaint, and the HeaderHeight and
    ''' ItemsHeight values.
    ''' </summary>
    Private m_blnShowHeaders As Boolean = False
    <DefaultValue(False), Category("Appearance")> _
    <Description("When true, column headers will be shown.")> _
    Public Property ShowHeaders() As Boolean
        Get
            Return m_blnShowHeaders
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowHeaders = Value
            ' Toggling headers adds or removes one row plus a separator from the scroll height, so
            ' AdjustSize runs rather than a bare repaint.
            AdjustSize()
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer and from serialization, because the value is a live row.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property SelectedRow() As dsSaleEntry.dtSaleLinesRow
        Get
            Return m_drSelectedRow
        End Get
        Set(ByVal Value As dsSaleEntry.dtSaleLinesRow)
            ' Accepts only rows that IndexOf finds in the bound table's Rows; other values are
            ' ignored and no event is raised. Unlike a click, this does not scroll the row into
            ' view.
            If m_drSelectedRow IsNot Value Then
                If m_dtSaleLinesTable IsNot Nothing AndAlso m_dtSaleLinesTable.Rows.IndexOf(Value) >= 0 Then
                    m_drSelectedRow = Value
                    RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_drSelectedRow))
                    Me.Invalidate()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Climbs from the selected row to the top of its chain by repeatedly finding a row whose Index
    ''' equals the current row's ParentIndex. For example, selection 7 with parent 5, row 5 with
    ''' parent 2 and row 2 with no parent returns row 2. If row 5's parent cannot be found, row 5 is
    ''' returned.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property SelectedRootRow() As dsSaleEntry.dtSaleLinesRow
        Get
            Dim drRow As dsSaleEntry.dtSaleLinesRow

            If m_dtSaleLinesTable IsNot Nothing AndAlso m_drSelectedRow IsNot Nothing Then
                drRow = m_drSelectedRow
                While Not drRow.IsParentIndexNull
                    Dim blnFound As Boolean = False
                    For Each drCurrent As dsSaleEntry.dtSaleLinesRow In m_dtSaleLinesTable
                        ' Excluding the row itself makes a row that names its own Index as parent
                        ' count as a root, so the loop ends.
                        If drCurrent.Index = drRow.ParentIndex AndAlso drRow.Index <> drCurrent.Index Then
                            drRow = drCurrent
                            blnFound = True
                            Exit For
                        End If
                    Next
                    If Not blnFound Then
                        Exit While
                    End If
                End While
                Return drRow
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Based on the control's outer Size rather than ClientSize, less the system scrollbar width
    ''' while the vertical scrollbar shows. Rows and the header are filled across this width.
    ''' </summary>
    Private ReadOnly Property ClientWidth() As Integer
        Get
            If VerticalScroll.Visible Then
                Return Me.Size.Width - SystemInformation.VerticalScrollBarWidth
            Else
                Return Me.Size.Width
            End If
        End Get
    End Property

    ''' <summary>
    ''' Zero without headers, so ItemsHeight then spans the whole client height.
    ''' </summary>
    Private ReadOnly Property HeaderHeight() As Integer
        Get
            If m_blnShowHeaders Then
                Return m_intPropRowHeight
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Visible height left for items below the header row. ScrollToArea uses it to decide whether
    ''' an item fits.
    ''' </summary>
    Private ReadOnly Property ItemsHeight() As Integer
        Get
            Return Me.ClientSize.Height - HeaderHeight
        End Get
    End Property

    Private m_intWeightDecimalPlaces As Integer
    Private m_strWeightFormat As String = Nothing
    ''' <summary>
    ''' Builds a custom numeric format with group separators, exactly WeightDecimalPlaces decimals
    ''' and a literal kg suffix. For example, 3 places gives #,##0.000 "kg", so 1234.5 shows as
    ''' 1,234.500 kg under a culture with comma grouping. The string is rebuilt whenever it is
    ''' Nothing or the configured places differ from m_intWeightDecimalPlaces.
    ''' </summary>
    Private ReadOnly Property WeightFormat() As String
        Get
            If m_strWeightFormat Is Nothing OrElse Config.WeightDecimalPlaces <> m_intWeightDecimalPlaces Then
                If Config.WeightDecimalPlaces > 0 Then
                    m_strWeightFormat = "#,##0." + New String("0", Config.WeightDecimalPlaces) + " ""kg"""
                Else
                    m_strWeightFormat = "#,##0 ""kg"""
                End If
            End If
            Return m_strWeightFormat
        End Get
    End Property

#Region "Painting"

    ''' <summary>
    ''' Snapshot of column positions for one paint: six columns laid out left to right, starting at
    ''' x 0, with a separator gap between each pair.
    ''' </summary>
    Private Class DisplaySizing

        Private _BarcodeStart As Integer
        Private _BarcodeWidth As Integer
        Private _DescriptionStart As Integer
        Private _DescriptionWidth As Integer
        Private _QuantityStart As Integer
        Private _QuantityWidth As Integer
        Private _WeightStart As Integer
        Private _WeightWidth As Integer
        Private _TaxStart As Integer
        Private _TaxWidth As Integer
        Private _PriceStart As Integer
        Private _PriceWidth As Integer
        Private _ColumnSepWidth As Integer
        Private _RowSepHeight As Integer

        Public ReadOnly Property BarcodeStart() As Integer
            Get
                Return _BarcodeStart
            End Get
        End Property

        Public ReadOnly Property BarcodeWidth() As Integer
            Get
                Return _BarcodeWidth
            End Get
        End Property

        Public ReadOnly Property DescriptionStart() As Integer
            Get
                Return _DescriptionStart
            End Get
        End Property

        Public ReadOnly Property DescriptionWidth() As Integer
            Get
                Return _DescriptionWidth
            End Get
        End Property

        Public ReadOnly Property QuantityStart() As Integer
            Get
                Return _QuantityStart
            End Get
        End Property

        Public ReadOnly Property QuantityWidth() As Integer
            Get
                Return _QuantityWidth
            End Get
        End Property

        Public ReadOnly Property WeightStart() As Integer
            Get
                Return _WeightStart
            End Get
        End Property

        Public ReadOnly Property WeightWidth() As Integer
            Get
                Return _WeightWidth
            End Get
        End Property

        Public ReadOnly Property TaxStart() As Integer
            Get
                Return _TaxStart
            End Get
        End Property

        Public ReadOnly Property TaxWidth() As Integer
            Get
                Return _TaxWidth
            End Get
        End Property

        Public ReadOnly Property PriceStart() As Integer
            Get
                Return _PriceStart
            End Get
        End Property

        Public ReadOnly Property PriceWidth() As Integer
            Get
                Return _PriceWidth
            End Get
        End Property

        Public Property ColumnSepWidth() As Integer
            Get
                Return _ColumnSepWidth
            End Get
            Set(ByVal Value As Integer)
                _ColumnSepWidth = Value
            End Set
        End Property

        Public Property RowSepHeight() As Integer
            Get
                Return _RowSepHeight
            End Get
            Set(ByVal Value As Integer)
                _RowSepHeight = Value
            End Set
        End Property

        ''' <summary>
        ''' The fixed columns keep their widths, and the description takes the rest. Example with no
        ''' scrollbar, client 800, barcode 139, four 129 columns and separator 1: description = 800
        ''' - (139 + 4 × 129 + 5) = 140. The columns then start at 0, 140, 281, 411, 541 and 671,
        ''' and price ends at 800. If the fixed widths exceed the client width, DescriptionWidth
        ''' comes out negative.
        ''' </summary>
        Public Sub New(ByVal intBarcodeWidth As Integer, _
            ByVal intQuantityWidth As Integer, ByVal intWeightWidth As Integer, _
            ByVal intTaxWidth As Integer, ByVal intPriceWidth As Integer, _
            ByVal intColumnSepWidth As Integer, ByVal intRowSepHeight As Integer, _
            ByVal intClientWidth As Integer, ByVal blnScrollVisible As Boolean)

            ' Takes the scrollbar width from the price column. Since the description is computed
            ' from the remainder, it widens by the same amount and the right edge of price stays
            ' put.
            If blnScrollVisible Then
                intPriceWidth -= SystemInformation.VerticalScrollBarWidth
            End If

            ' Set the widths and starting points for the columns
            _BarcodeStart = 0
            _BarcodeWidth = intBarcodeWidth
            ' Each start is the previous column's start plus its width plus one separator, so the
            ' separator gaps sit just left of each start from description onward.
            _DescriptionStart = BarcodeStart + BarcodeWidth + intColumnSepWidth
            _DescriptionWidth = intClientWidth - (intBarcodeWidth + intQuantityWidth + _
                intWeightWidth + intTaxWidth + intPriceWidth + intColumnSepWidth * 5)
            _QuantityStart = DescriptionStart + DescriptionWidth + intColumnSepWidth
            _QuantityWidth = intQuantityWidth
            _WeightStart = QuantityStart + QuantityWidth + intColumnSepWidth
            _WeightWidth = intWeightWidth
            _TaxStart = WeightStart + WeightWidth + intColumnSepWidth
            _TaxWidth = intTaxWidth
            _PriceStart = TaxStart + TaxWidth + intColumnSepWidth
            _PriceWidth = intPriceWidth

            ' Add other info
            Me.ColumnSepWidth = intColumnSepWidth
            Me.RowSepHeight = intRowSepHeight
        End Sub

        ''' <summary>
        ''' The indent moves the left edge right and shrinks the width by the same amount, keeping
        ''' the right edge fixed. DrawItem uses it to indent child lines.
        ''' </summary>
        Public Function GetRectBarcode(ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            Return New Rectangle(Me.BarcodeStart + intIndent, intTop, Me.BarcodeWidth - intIndent, intHeight)
        End Function

        Public Function GetRectDescription(ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            Return New Rectangle(Me.DescriptionStart + intIndent, intTop, Me.DescriptionWidth - intIndent, intHeight)
        End Function

        Public Function GetRectQuantity(ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            Return New Rectangle(Me.QuantityStart + intIndent, intTop, Me.QuantityWidth - intIndent, intHeight)
        End Function

        Public Function GetRectWeight(ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            Return New Rectangle(Me.WeightStart + intIndent, intTop, Me.WeightWidth - intIndent, intHeight)
        End Function

        Public Function GetRectTax(ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            Return New Rectangle(Me.TaxStart + intIndent, intTop, Me.TaxWidth - intIndent, intHeight)
        End Function

        Public Function GetRectPrice(ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            Return New Rectangle(Me.PriceStart + intIndent, intTop, Me.PriceWidth - intIndent, intHeight)
        End Function

        ''' <summary>
        ''' Spans from the description column to the end of the price column: five widths plus the
        ''' four separators between them. With the widths from the sizing example that is 140 + 4 ×
        ''' 129 + 4 = 660, less the indent.
        ''' </summary>
        Public Function GetRectNotes(ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            Return New Rectangle(Me.DescriptionStart + intIndent, intTop, Me.DescriptionWidth + Me.QuantityWidth + Me.WeightWidth + Me.TaxWidth + Me.PriceWidth + Me.ColumnSepWidth * 4 - intIndent, intHeight)
        End Function

        ''' <summary>
        ''' Five strips, one in each gap to the left of description, quantity, weight, tax and
        ''' price. There is none before barcode or after price.
        ''' </summary>
        Public Function GetSeparatorList(ByVal intTop As Integer, ByVal intHeight As Integer) As List(Of Rectangle)
            Return New List(Of Rectangle) From {New Rectangle(Me.DescriptionStart - Me.ColumnSepWidth, intTop, Me.ColumnSepWidth, intHeight), _
                New Rectangle(Me.QuantityStart - Me.ColumnSepWidth, intTop, Me.ColumnSepWidth, intHeight), _
                New Rectangle(Me.WeightStart - Me.ColumnSepWidth, intTop, Me.ColumnSepWidth, intHeight), _
                New Rectangle(Me.TaxStart - Me.ColumnSepWidth, intTop, Me.ColumnSepWidth, intHeight), _
                New Rectangle(Me.PriceStart - Me.ColumnSepWidth, intTop, Me.ColumnSepWidth, intHeight)}
        End Function

        ''' <summary>
        ''' A single strip left of description that reaches up by RowSepHeight, so it crosses the
        ''' separator line drawn between a line and its notes.
        ''' </summary>
        Public Function GetSeparatorListNotes(ByVal intTop As Integer, ByVal intHeight As Integer) As List(Of Rectangle)
            Return New List(Of Rectangle) From {New Rectangle(Me.DescriptionStart - Me.ColumnSepWidth, intTop - Me.RowSepHeight, Me.ColumnSepWidth, intHeight + Me.RowSepHeight)}
        End Function
    End Class

    ''' <summary>
    ''' Draws the tree into an off-screen bitmap. intYPos is the layout y inside the translated
    ''' canvas, and intYScrollPos is the same point in client coordinates (layout plus the negative
    ''' scroll offset), which is used to skip items outside the view. Skipped items still advance
    ''' both positions, so later items land in the right place.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim drSelectedRoot As dsSaleEntry.dtSaleLinesRow = SelectedRootRow
        Dim dsMetrics As DisplaySizing
        Dim gcContainer As Drawing2D.GraphicsContainer
        Dim intYPos As Integer
        Dim intYScrollPos As Integer
        Dim intItemHeight As Integer
        Dim intWidth As Integer
        Dim intYItemStart As Integer
        Dim blnAlternate As Boolean

        ' Setup the size information
        dsMetrics = Me.GetDisplaySizing
        intWidth = Me.ClientWidth
        intYPos = 0
        intYScrollPos = MyBase.AutoScrollPosition.Y

        ' The bitmap covers exactly the client area. Pixels left undrawn are transparent, which is
        ' why the area below the items is filled explicitly.
        Using bmpBuffer As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Using gCanvas As Graphics = Graphics.FromImage(bmpBuffer)
                ' Saving the state lets the clip and translation be undone at EndContainer, before
                ' the background fill and the header, which use plain client coordinates.
                gcContainer = gCanvas.BeginContainer()
                ' Draw the header if any
                If m_blnShowHeaders Then
                    ' With headers, items start one header row plus separator lower in both
                    ' coordinate systems, and intYItemStart becomes the top of the visible item
                    ' area.
                    intYPos += HeaderHeight + m_intPropRowSeparatorHeight
                    intYScrollPos += HeaderHeight + m_intPropRowSeparatorHeight
                    intYItemStart = HeaderHeight + m_intPropRowSeparatorHeight
                    ' Keeps scrolled items from painting over the header row.
                    gCanvas.SetClip(New Rectangle(0, HeaderHeight, Me.ClientSize.Width, Me.ItemsHeight))
                End If
                ' Draw the items
                gCanvas.TranslateTransform(0, Me.AutoScrollPosition.Y)
                Using pRowSep As New Pen(m_cRowSeparatorColor)
                    For Each diCurrent As DisplayItem In GetDisplayList()
                        intItemHeight = diCurrent.ItemHeight
                        ' Draws an item whose subtree plus separator reaches the top of the item
                        ' area and whose top is above the bottom of the client area. Example, no
                        ' header, scroll offset -100, items 32 high with separator 1: the first
                        ' three end above 0 and are skipped, and the fourth starts at client y -1
                        ' and is drawn.
                        If intYScrollPos + intItemHeight + m_intPropRowSeparatorHeight >= intYItemStart AndAlso intYScrollPos < Me.ClientSize.Height Then
                            If drSelectedRoot IsNot Nothing Then
                                ' The related colours apply to the whole top-level tree that holds
                                ' the selection's root, not only to the selected line.
                                DrawItem(gCanvas, diCurrent, 0, intYPos, intWidth, _
                                    diCurrent.ContainsIndex(drSelectedRoot.Index), blnAlternate, dsMetrics)
                            Else
                                DrawItem(gCanvas, diCurrent, 0, intYPos, intWidth, _
                                    False, blnAlternate, dsMetrics)
                            End If
                            ' Draw the row separator
                            For intLoop As Integer = 0 To Me.m_intPropRowSeparatorHeight - 1
                                gCanvas.DrawLine(pRowSep, 0, intYPos + intLoop, intWidth, intYPos + intLoop)
                            Next
                            ' In this branch intYPos only needs the separator, because DrawItem
                            ' advanced it ByRef by the item height; the skipped branch adds both.
                            intYPos += m_intPropRowSeparatorHeight
                            intYScrollPos += intItemHeight + m_intPropRowSeparatorHeight
                        Else
                            intYPos += intItemHeight + m_intPropRowSeparatorHeight
                            intYScrollPos += intItemHeight + m_intPropRowSeparatorHeight
                        End If
                        ' Toggled once per top-level item. Children get their parent's value, so a
                        ' whole tree shares one stripe colour.
                        blnAlternate = Not blnAlternate
                    Next
                End Using
                gCanvas.EndContainer(gcContainer)
                ' If we didn't show enough to fill the whole display, pad the rest
                If intYScrollPos < Me.ClientSize.Height Then
                    If intYScrollPos < 0 Then
                        intYScrollPos = 0
                    End If
                    ' Paint just the background of the rest of the data
                    Using bBackground As New SolidBrush(Me.BackColor)
                        gCanvas.FillRectangle(bBackground, New Rectangle(0, intYScrollPos, intWidth, _
                            Me.ClientSize.Height - intYScrollPos))
                    End Using
                End If

                ' Draw the header if any
                If m_blnShowHeaders Then
                    ' Drawn after EndContainer, so the header stays at the top whatever the scroll
                    ' position. The header separator lines follow at y RowHeight.
                    DrawHeader(gCanvas, Me.ClientWidth, dsMetrics)
                    ' Draw the header separator
                    Using pHeaderSep As New Pen(m_cHeaderSeparatorColor)
                        For intLoop As Integer = 0 To m_intPropRowSeparatorHeight - 1
                            gCanvas.DrawLine(pHeaderSep, 0, m_intPropRowHeight + intLoop, Me.ClientWidth, _
                                m_intPropRowHeight + intLoop)
                        Next
                    End Using
                End If
            End Using

            Using gCanvas As Graphics = Me.CreateGraphics()
                gCanvas.DrawImageUnscaled(bmpBuffer, 0, 0)
            End Using

            ' Copies the finished frame onto the surface supplied for this paint.
            e.Graphics.DrawImageUnscaled(bmpBuffer, 0, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Draws one item's line, its optional notes band and then its children recursively, each level
    ''' indented by SubItemIndent more. intYPos is ByRef and comes back just below everything drawn.
    ''' Colours are chosen in order: selected line, then related tree, then stripe, then normal. The
    ''' selection is matched by Index, so any item sharing that Index is also highlighted.
    ''' </summary>
    Private Sub DrawItem(ByVal gCanvas As Graphics, ByVal diItem As DisplayItem, ByVal intIndent As Integer, _
            ByRef intYPos As Integer, ByVal intWidth As Integer, ByVal blnRelated As Boolean, _
            ByVal blnAlternate As Boolean, ByVal dsMetrics As DisplaySizing)
        Dim cBackColor As Color
        Dim cForeColor As Color

        If m_drSelectedRow IsNot Nothing AndAlso m_drSelectedRow.Index = diItem.ItemIndex Then
            cBackColor = m_cSelectedItemBackColor
            cForeColor = m_cSelectedItemForeColor
        ElseIf blnRelated Then
            cBackColor = m_cSelectedRelatedItemsBackColor
            cForeColor = m_cSelectedRelatedItemsForeColor
        ElseIf blnAlternate Then
            cBackColor = m_cRowBackColorAlternate
            cForeColor = m_cRowForeColorAlternate
        Else
            cBackColor = m_cRowBackColor
            cForeColor = m_cRowForeColor
        End If

        Using bBackColor As New SolidBrush(cBackColor), bForeColor As New SolidBrush(cForeColor), _
                bColumnSeparator As New SolidBrush(m_cColumnSeparatorColor)
            Using sfCentered As New StringFormat, sfRight As New StringFormat, sfLeft As New StringFormat
                ' sfCentered centres text vertically only and keeps it at the left of its cell;
                ' sfRight right-aligns the numeric columns; sfLeft adds an ellipsis when notes are
                ' too long.
                sfCentered.Alignment = StringAlignment.Near
                sfCentered.LineAlignment = StringAlignment.Center
                sfCentered.Trimming = StringTrimming.Character
                sfCentered.FormatFlags = StringFormatFlags.NoWrap
                sfRight.Alignment = StringAlignment.Far
                sfRight.LineAlignment = StringAlignment.Center
                sfRight.Trimming = StringTrimming.Character
                sfRight.FormatFlags = StringFormatFlags.NoWrap
                ' Use a trimming character for the description
                sfLeft.Alignment = StringAlignment.Near
                sfLeft.LineAlignment = StringAlignment.Center
                sfLeft.Trimming = StringTrimming.EllipsisCharacter
                sfLeft.FormatFlags = StringFormatFlags.NoWrap
                ' Draw the background
                gCanvas.FillRectangle(bBackColor, New Rectangle(0, intYPos, intWidth, m_intPropRowHeight))
                ' Draw the text
                gCanvas.DrawString(diItem.Barcode, Me.Font, bForeColor, dsMetrics.GetRectBarcode(intYPos, _
                    m_intPropRowHeight, intIndent), sfCentered)
                gCanvas.DrawString(diItem.ProductName, Me.Font, bForeColor, dsMetrics.GetRectDescription(intYPos, _
                    m_intPropRowHeight, intIndent), sfCentered)
                ' Quantity is hidden only for a weight-based line with quantity 1. A weight-based
                ' line with quantity 2 shows 2, and other lines always show their quantity.
                If Not diItem.WeightBased OrElse diItem.Quantity <> 1 Then
                    gCanvas.DrawString(diItem.Quantity.ToString, Me.Font, bForeColor, dsMetrics.GetRectQuantity(intYPos, _
                        m_intPropRowHeight, intIndent), sfRight)
                End If
                ' Weight shows for weight-based lines, and for any other line whose weight is not
                ' zero.
                If diItem.WeightBased OrElse diItem.Weight <> 0 Then
                    gCanvas.DrawString(diItem.Weight.ToString(WeightFormat), Me.Font, bForeColor, dsMetrics.GetRectWeight(intYPos, _
                        m_intPropRowHeight, intIndent), sfRight)
                End If
                ' C2 formats as currency with two decimals, using the current culture's symbol.
                gCanvas.DrawString(diItem.Tax.ToString("C2"), Me.Font, bForeColor, dsMetrics.GetRectTax(intYPos, _
                    m_intPropRowHeight, intIndent), sfRight)
                gCanvas.DrawString(diItem.Price.ToString("C2"), Me.Font, bForeColor, dsMetrics.GetRectPrice(intYPos, _
                    m_intPropRowHeight, intIndent), sfRight)
                ' Draw the column separator
                For Each rSeparator As Rectangle In dsMetrics.GetSeparatorList(intYPos, m_intPropRowHeight)
                    gCanvas.FillRectangle(bColumnSeparator, rSeparator)
                Next
                ' Draw the notes
                intYPos += m_intPropRowHeight
                If Not String.IsNullOrEmpty(diItem.Notes) Then
                    ' The fill covers the separator gap and the notes row in the line's colours,
                    ' so the notes look like part of the same item.
                    gCanvas.FillRectangle(bBackColor, New Rectangle(0, intYPos, intWidth, m_intPropRowHeight + m_intPropRowSeparatorHeight))
                    ' Draw a row separator
                    Using pRowSep As New Pen(m_cRowSeparatorColor)
                        For intLoop As Integer = 0 To Me.m_intPropRowSeparatorHeight - 1
                            ' The split between line and notes is drawn only under the numeric
                            ' columns, from the gap before quantity to one separator past price.
                            ' The description area stays open into the notes text.
                            gCanvas.DrawLine(pRowSep, dsMetrics.QuantityStart - Me.m_intPropColumnSeparatorWidth, intYPos + intLoop, dsMetrics.PriceStart + dsMetrics.PriceWidth + Me.m_intPropColumnSeparatorWidth, intYPos + intLoop)
                        Next
                    End Using
                    intYPos += m_intPropRowSeparatorHeight
                    gCanvas.DrawString(diItem.Notes, Me.Font, bForeColor, dsMetrics.GetRectNotes(intYPos, _
                        m_intPropRowHeight, intIndent + m_intPropNotesIndent), sfLeft)
                    ' Draw the column separator
                    For Each rSeparator As Rectangle In dsMetrics.GetSeparatorListNotes(intYPos, m_intPropRowHeight)
                        gCanvas.FillRectangle(bColumnSeparator, rSeparator)
                    Next
                    ' Leaves intYPos below the notes band, ready for the first child.
                    intYPos += m_intPropRowHeight
                End If
            End Using
        End Using

        ' Draw it's children
        If diItem.Children IsNot Nothing Then
            ' Children inherit blnRelated and blnAlternate, so a subtree keeps its parent's
            ' related and stripe colours while only the selected line changes.
            For Each diChild As DisplayItem In diItem.Children
                DrawItem(gCanvas, diChild, intIndent + m_intPropSubItemIndent, intYPos, _
                    intWidth, blnRelated, blnAlternate, dsMetrics)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws the fixed header row at y 0 in client coordinates, using the same column rectangles as
    ''' the lines with no indent, so headings line up with the data.
    ''' </summary>
    Private Sub DrawHeader(ByVal gCanvas As Graphics, ByVal intWidth As Integer, _
            ByVal dsMetrics As DisplaySizing)
        Dim fUse As Font

        If m_fHeaderFont Is Nothing Then
            fUse = Me.Font
        Else
            fUse = m_fHeaderFont
        End If

        Using bBackColor As New SolidBrush(m_cHeaderBackColor), bForeColor As New SolidBrush(m_cHeaderForeColor), _
                bColumnSeparator As New SolidBrush(m_cColumnSeparatorColor)
            Using sfCentered As New StringFormat, sfRight As New StringFormat
                sfCentered.Alignment = StringAlignment.Near
                sfCentered.LineAlignment = StringAlignment.Center
                sfCentered.Trimming = StringTrimming.Character
                sfCentered.FormatFlags = StringFormatFlags.NoWrap
                sfRight.Alignment = StringAlignment.Far
                sfRight.LineAlignment = StringAlignment.Center
                sfRight.Trimming = StringTrimming.Character
                sfRight.FormatFlags = StringFormatFlags.NoWrap
                ' Draw the background
                gCanvas.FillRectangle(bBackColor, New Rectangle(0, 0, intWidth, m_intPropRowHeight))
                ' Draw the text
                gCanvas.DrawString("Item Barcode", fUse, bForeColor, dsMetrics.GetRectBarcode(0, _
                    m_intPropRowHeight, 0), sfCentered)
                gCanvas.DrawString("Description", fUse, bForeColor, dsMetrics.GetRectDescription(0, _
                    m_intPropRowHeight, 0), sfCentered)
                gCanvas.DrawString("Quantity", fUse, bForeColor, dsMetrics.GetRectQuantity(0, _
                    m_intPropRowHeight, 0), sfRight)
                gCanvas.DrawString("Net Weight", fUse, bForeColor, dsMetrics.GetRectWeight(0, _
                    m_intPropRowHeight, 0), sfRight)
                gCanvas.DrawString("Total Tax", fUse, bForeColor, dsMetrics.GetRectTax(0, _
                    m_intPropRowHeight, 0), sfRight)
                gCanvas.DrawString("Total Price", fUse, bForeColor, dsMetrics.GetRectPrice(0, _
                    m_intPropRowHeight, 0), sfRight)
                ' Draw the column separator
                For Each rSeparator As Rectangle In dsMetrics.GetSeparatorList(0, m_intPropRowHeight)
                    gCanvas.FillRectangle(bColumnSeparator, rSeparator)
                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Takes a snapshot of the current width properties, the client width and scrollbar visibility.
    ''' OnPaint builds one per paint, so width changes show on the next repaint.
    ''' </summary>
    Private Function GetDisplaySizing() As DisplaySizing
        Return New DisplaySizing(m_intPropColumnBarcodeWidth, m_intPropColumnQuantityWidth, _
            m_intPropColumnWeightWidth, m_intPropColumnTaxWidth, m_intPropColumnPriceWidth, _
            m_intPropColumnSeparatorWidth, m_intPropRowSeparatorHeight, Me.ClientSize.Width, _
            Me.VerticalScroll.Visible)
    End Function

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Make sure we can be used in a dialog box under wine etc
            Dim cp As CreateParams = MyBase.CreateParams
            ' Adds the control-parent extended style and removes the sunken client edge in favour
            ' of a single-line border.
            cp.ExStyle = cp.ExStyle Or WS_EX_CONTROLPARENT
            cp.ExStyle = cp.ExStyle And Not WS_EX_CLIENTEDGE
            cp.Style = cp.Style Or WS_BORDER
            Return cp
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Carries the newly selected row. It is Nothing after the table is cleared, after the only row
    ''' is deleted, or when SelectLastLine finds no top-level line.
    ''' </summary>
    Public Class SelectedRowChangedEventArgs
        Inherits EventArgs

        Private _SelectedRow As dsSaleEntry.dtSaleLinesRow
        Public ReadOnly Property SelectedRow() As dsSaleEntry.dtSaleLinesRow
            Get
                Return _SelectedRow
            End Get
        End Property

        Public Sub New(ByVal drSelectedRow As dsSaleEntry.dtSaleLinesRow)
            _SelectedRow = drSelectedRow
        End Sub
    End Class

    ''' <summary>
    ''' Copies one row's display values when the tree is built, plus its child items. Row edits
    ''' appear only after the tree is rebuilt, which happens on the next paint.
    ''' </summary>
    Private Class DisplayItem
        Private _ItemIndex As Integer
        Public Property ItemIndex() As Integer
            Get
                Return _ItemIndex
            End Get
            Set(ByVal Value As Integer)
                _ItemIndex = Value
            End Set
        End Property

        Private _ParentItemIndex As Integer?
        Public Property ParentItemIndex() As Integer?
            Get
                Return _ParentItemIndex
            End Get
            Set(ByVal Value As Integer?)
                _ParentItemIndex = Value
            End Set
        End Property

        Private _Barcode As String
        Public Property Barcode() As String
            Get
                Return _Barcode
            End Get
            Set(ByVal Value As String)
                _Barcode = Value
            End Set
        End Property

        Private _ProductName As String
        Public Property ProductName() As String
            Get
                Return _ProductName
            End Get
            Set(ByVal Value As String)
                _ProductName = Value
            End Set
        End Property

        Private _Quantity As Integer
        Public Property Quantity() As Integer
            Get
                Return _Quantity
            End Get
            Set(ByVal Value As Integer)
                _Quantity = Value
            End Set
        End Property

        Private _Weight As Decimal
        Public Property Weight() As Decimal
            Get
                Return _Weight
            End Get
            Set(ByVal Value As Decimal)
                _Weight = Value
            End Set
        End Property

        Private _Tax As Decimal
        Public Property Tax() As Decimal
            Get
                Return _Tax
            End Get
            Set(ByVal Value As Decimal)
                _Tax = Value
            End Set
        End Property

        Private _Price As Decimal
        Public Property Price() As Decimal
            Get
                Return _Price
            End Get
            Set(ByVal Value As Decimal)
                _Price = Value
            End Set
        End Property

        Private _Notes As String
        Public Property Notes() As String
            Get
                Return _Notes
            End Get
            Set(ByVal Value As String)
                _Notes = Value
            End Set
        End Property

        Private _WeightBased As Boolean
        Public Property WeightBased() As Boolean
            Get
                Return _WeightBased
            End Get
            Set(ByVal Value As Boolean)
                _WeightBased = Value
            End Set
        End Property

        Private _Taxable As Boolean
        Public Property Taxable() As Boolean
            Get
                Return _Taxable
            End Get
            Set(ByVal Value As Boolean)
                _Taxable = Value
            End Set
        End Property

        Private _Children As List(Of DisplayItem)
        Public Property Children() As List(Of DisplayItem)
            Get
                Return _Children
            End Get
            Set(ByVal Value As List(Of DisplayItem))
                _Children = Value
            End Set
        End Property

        Private m_intRowHeight As Integer
        Private m_intRowSepHeight As Integer

        ''' <summary>
        ''' Full vertical extent of the item: its line, plus RowHeight and a separator when it has
        ''' notes, plus the recursive heights of all children, with no separators between children.
        ''' Example, RowHeight 32, separator 1, an item with notes and one plain child: 32 + 33 + 32
        ''' = 97.
        ''' </summary>
        Public ReadOnly Property ItemHeight() As Integer
            Get
                Dim intResult As Integer

                intResult = m_intRowHeight
                If Not String.IsNullOrEmpty(Notes) Then
                    intResult += m_intRowHeight + m_intRowSepHeight
                End If

                If Children IsNot Nothing Then
                    For Each diChild As DisplayItem In Children
                        intResult += diChild.ItemHeight
                    Next
                End If

                Return intResult
            End Get
        End Property

        ''' <summary>
        ''' Reads the typed columns of the row. ParentIndex and Notes are checked for null first
        ''' because their typed getters throw on a null value. Children are assigned afterwards by
        ''' GetDisplayList.
        ''' </summary>
        Public Sub New(ByVal drRow As dsSaleEntry.dtSaleLinesRow, ByVal intRowHeight As Integer, ByVal intRowSepHeight As Integer)
            With drRow
                Me.ItemIndex = .Index
                If Not .IsParentIndexNull Then
                    Me.ParentItemIndex = .ParentIndex
                Else
                    Me.ParentItemIndex = Nothing
                End If
                Me.Barcode = .Barcode
                Me.ProductName = .Description
                Me.Quantity = .Quantity
                Me.Weight = .Weight
                Me.Tax = .TaxTotal
                Me.Price = .GrandTotal
                If .IsNotesNull Then
                    Me.Notes = Nothing
                Else
                    Me.Notes = .Notes
                End If
                Me.WeightBased = .WeightBased
                Me.Taxable = .Taxable
            End With
            m_intRowHeight = intRowHeight
            m_intRowSepHeight = intRowSepHeight
        End Sub

        ''' <summary>
        ''' Depth-first search of this item and its descendants for an Index. It expects Children to
        ''' be set, which GetDisplayList always does, with an empty list when there are no children.
        ''' </summary>
        Public Function ContainsIndex(ByVal intIndex As Integer) As Boolean
            If Me.ItemIndex = intIndex Then
                Return True
            Else
                For Each diChild As DisplayItem In Me.Children
                    If diChild.ContainsIndex(intIndex) Then
                        Return True
                    End If
                Next
                Return False
            End If
        End Function

        ''' <summary>
        ''' Produces text such as 3: Apples (2 children) for an item with two direct children, or 3:
        ''' Apples for one with none.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Children Is Nothing OrElse Children.Count = 0 Then
                Return Me.ItemIndex & ": " & Me.ProductName
            Else
                Return Me.ItemIndex & ": " & Me.ProductName & " (" & Children.Count & " children)"
            End If
        End Function
    End Class

End Class
