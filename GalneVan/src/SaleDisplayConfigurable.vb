' Draws the sale lines of a dsSaleEntry.dtSaleLines table as a tree and keeps a single selected
' line. Every paint, hit test, scroll and resize rebuilds the tree of DisplayItem objects from the
' table through GetDisplayList, and builds a DisplaySizing snapshot of the column positions from
' the column collection and the current width. The selected row in m_slSelectedRow is shared by
' the click, keyboard-free selection API and table event handlers, and each of them raises
' SelectedRowChanged. AdjustSize keeps AutoScrollMinSize equal to the height of all rows, so
' scrolling and ScrollToSelected can reach the last line. OnPaint needs the column collection to
' exist, which the Columns getter creates on first use.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' Owner-drawn list of the sale lines in a dsSaleEntry.dtSaleLines table, laid out in configurable
''' columns (kit and option lines nested under their parent line). Rows are laid out from
''' GetDisplayList on every paint, hit test, scroll and size change. The column positions are
''' written back to the columns (StartPosition, ActualWidth), and RowLayoutChanged tells the entry
''' boxes of SaleDisplayConfigurableEntry to follow them.
''' </summary>
<DefaultEvent("SelectedRowChanged")> _
Public Class SaleDisplayConfigurable
    Inherits ScrollableControl

    ''' <summary>
    ''' Window styles applied in CreateParams: the control acts as a container for keyboard
    ''' navigation into child controls.
    ''' </summary>
    Private Const WS_EX_CONTROLPARENT As Integer = &H10000
    ''' <summary>
    ''' Removed in CreateParams, so the control has no sunken 3D edge.
    ''' </summary>
    Private Const WS_EX_CLIENTEDGE As Integer = &H200
    ''' <summary>
    ''' Added in CreateParams, so the control has a thin single-line border instead.
    ''' </summary>
    Private Const WS_BORDER As Integer = &H800000

    ''' <summary>
    ''' Raised by SelectLastLine, the SelectedRow setter, a click, and the add, deleting and cleared
    ''' table events. The argument may carry Nothing when no line is selected.
    ''' </summary>
    Public Event SelectedRowChanged(ByVal sender As Object, ByVal e As SelectedRowChangedEventArgs)
    ''' <summary>
    ''' Raised only at the end of RecalculateWidths, after the column StartPosition and ActualWidth
    ''' values have been rewritten.
    ''' </summary>
    Public Event RowLayoutChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' WithEvents, so RowChanged, RowDeleting, RowDeleted and TableCleared below follow whichever
    ''' table is assigned through SaleLinesTable.
    ''' </summary>
    Private WithEvents m_dtSaleLinesTable As dsSaleEntry.dtSaleLinesDataTable
    ''' <summary>
    ''' Created lazily by the Columns getter; its CollectionChanged, ItemUpdated and
    ''' CollectionItemChanged events relayout or repaint the control.
    ''' </summary>
    Private WithEvents m_sdccColumns As SaleDisplayColumnCollection
    Private m_cHeaderSeparatorColor As Color = Color.FromArgb(&HFF808080)
    Private m_cRowSeparatorColor As Color = Color.Silver
    Private m_cColumnSeparatorColor As Color = Color.Silver
    Private m_cSelectedItemBackColor As Color = Color.FromKnownColor(KnownColor.Highlight)
    Private m_cSelectedItemForeColor As Color = Color.FromKnownColor(KnownColor.HighlightText)
    Private m_cSelectedRelatedItemsBackColor As Color = Color.LightGray
    Private m_cSelectedRelatedItemsForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    Private m_fHeaderFont As Font
    Private m_cHeaderBackColor As Color = Color.FromKnownColor(KnownColor.Window)
    Private m_cHeaderForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    Private m_cRowBackColor As Color = Color.White
    Private m_cRowForeColor As Color = Color.Black
    Private m_cRowBackColorAlternate As Color = Color.FromArgb(&HFFE0E0E0)
    Private m_cRowForeColorAlternate As Color = Color.Black
    Private m_blnShowHeaders As Boolean = False
    ''' <summary>
    ''' May be a child (kit or option) line; SelectedRootRow walks up from it to the top-level line
    ''' that group highlighting and scrolling use.
    ''' </summary>
    Private m_slSelectedRow As dsSaleEntry.dtSaleLinesRow
    ''' <summary>
    ''' When True, every line of the selected line's top-level group is painted in the related-item
    ''' colours.
    ''' </summary>
    Private m_blnGroupSelection As Boolean = True
    Private m_intPropColumnSeparatorWidth As Integer = 1
    Private m_intPropRowSeparatorHeight As Integer = 1
    ''' <summary>
    ''' Used for the header row, each line's main row and each notes row alike.
    ''' </summary>
    Private m_intPropRowHeight As Integer = 32
    Private m_intPropNotesIndent As Integer = 8
    Private m_intPropSubItemIndent As Integer = 16

    Public Sub New()
        MyBase.New()

        ' All drawing goes through an offscreen bitmap built in OnPaint, and OnPaintBackground is
        ' empty, so each paint covers the whole client area itself.
        DoubleBuffered = False
        ' A resize repaints everything, because column widths and the background fill depend on
        ' the width.
        ResizeRedraw = True

        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ' Starts with no scrollable area; AdjustSize sets the height once there are lines.
        Me.AutoScrollMinSize = New Size(0, 0)
        ' BackColor is the fill below the last row, not the row colour.
        MyBase.BackColor = Color.FromKnownColor(KnownColor.ControlDark)
        MyBase.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
    End Sub

    Public Sub SelectLastLine()
        ' Starting at -1 means a top-level line with an Index of -1 or lower is never picked.
        Dim intHighestIndex As Integer = -1
        Dim slHighest As dsSaleEntry.dtSaleLinesRow = Nothing

        If m_dtSaleLinesTable IsNot Nothing Then
            For Each slLine As dsSaleEntry.dtSaleLinesRow In Lines()
                If slLine.IsParentIndexNull AndAlso slLine.Index > intHighestIndex Then
                    slHighest = slLine
                    intHighestIndex = slLine.Index
                End If
            Next
        End If

        m_slSelectedRow = slHighest
        ' Brings the selected line's group into view before listeners are told about it.
        ScrollToSelected()

        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(slHighest))
        Invalidate()
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
     MergableProperty(False)> _
    Public ReadOnly Property Columns() As SaleDisplayColumnCollection
        Get
            ' Assigning the WithEvents field here is what connects the collection handlers.
            If m_sdccColumns Is Nothing Then m_sdccColumns = New SaleDisplayColumnCollection
            Return m_sdccColumns
        End Get
    End Property
    ''' <summary>
    ''' Adding or removing a column changes every position after it, so the layout is written back
    ''' before the repaint.
    ''' </summary>
    Private Sub m_sdccColumns_CollectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_sdccColumns.CollectionChanged
        RecalculateWidths()
        Invalidate()
    End Sub
    Private Sub m_sdccColumns_ItemUpdated(ByVal sender As Object, ByVal e As SaleDisplayColumnCollection.SaleDisplayColumnCollectionItemUpdatedEventArgs) Handles m_sdccColumns.ItemUpdated
        ' Only a change that moves columns is laid out again; the positions written back by
        ' RecalculateWidths come here too and must not start another pass.
        Select Case e.PropertyName
            ' Alignment and Editable do not enter DisplaySizing; listing them here only makes
            ' RowLayoutChanged fire for them.
            Case NameOf(SaleDisplayColumn.Visible), NameOf(SaleDisplayColumn.Width), NameOf(SaleDisplayColumn.AutoSize), NameOf(SaleDisplayColumn.Alignment), NameOf(SaleDisplayColumn.Editable)
                RecalculateWidths()
        End Select
    End Sub

    ''' <summary>
    ''' Writes each column's start and width, as DisplaySizing works them out for the current client
    ''' width, back to the column, then raises RowLayoutChanged.
    ''' </summary>
    Private Sub RecalculateWidths()
        ' Before the Columns getter has run there is nothing to lay out, and no event is raised.
        If m_sdccColumns Is Nothing Then Exit Sub
        ' Uses ClientWidth, the outer width less the scroll bar width when the bar shows.
        Dim dsMetrics As New DisplaySizing(m_sdccColumns, m_intPropColumnSeparatorWidth, m_intPropRowSeparatorHeight, ClientWidth, VerticalScroll.Visible)
        For intIndex As Integer = 0 To m_sdccColumns.Count - 1
            ' Hidden columns also get a start, equal to the start of the next visible column.
            m_sdccColumns(intIndex).StartPosition = dsMetrics.Starts(intIndex)
            ' Hidden columns keep whatever ActualWidth they had last.
            If m_sdccColumns(intIndex).Visible Then m_sdccColumns(intIndex).ActualWidth = dsMetrics.Widths(intIndex)
        Next
        ' Lets the entry boxes move after the column values are all written.
        RaiseEvent RowLayoutChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' ResizeRedraw already repaints, so only the written-back positions need refreshing here.
        RecalculateWidths()
    End Sub

    <DefaultValue(True), _
     Category("Appearance"), _
     Description("When True, parent and child items will be shown as selected together.")> _
    Public Property GroupSelection As Boolean
        Get
            Return m_blnGroupSelection
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' Only the colouring changes, so no relayout is needed.
            m_blnGroupSelection = blnNewValue
            Invalidate()
        End Set
    End Property
    Private Sub m_sdccColumns_CollectionItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_sdccColumns.CollectionItemChanged
        ' A change inside a column that does not move columns only needs a repaint.
        Invalidate()
    End Sub

    <System.ComponentModel.DefaultValue(1), _
     Category("Appearance"), _
     Description("The width of the column separator.")> _
    Public Property ColumnSeparatorWidth As Integer
        Get
            Return m_intPropColumnSeparatorWidth
        End Get
        Set(ByVal intNewValue As Integer)
            m_intPropColumnSeparatorWidth = intNewValue
            ' The separator width enters DisplaySizing, so the column positions are recalculated
            ' before the repaint.
            RecalculateWidths()
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(1), _
     Category("Appearance"), _
     Description("The height of the row separator.")> _
    Public Property RowSeparatorHeight As Integer
        Get
            Return m_intPropRowSeparatorHeight
        End Get
        Set(ByVal intNewValue As Integer)
            ' Only repaints; AutoScrollMinSize keeps its old height until AdjustSize next runs.
            m_intPropRowSeparatorHeight = intNewValue
            Invalidate()
        End Set
    End Property

    <DefaultValue(32), _
     Category("Appearance"), _
     Description("The height of each sale line row.")> _
    Public Property RowHeight As Integer
        Get
            Return m_intPropRowHeight
        End Get
        Set(ByVal intNewValue As Integer)
            ' Only repaints; AutoScrollMinSize keeps its old height until AdjustSize next runs.
            m_intPropRowHeight = intNewValue
            Invalidate()
        End Set
    End Property

    <DefaultValue(8), _
     Category("Appearance"), _
     Description("The width of the description indent for item notes.")> _
    Public Property NotesIndent As Integer
        Get
            Return m_intPropNotesIndent
        End Get
        Set(ByVal intNewValue As Integer)
            ' Added to the line's nesting indent when DrawItem places the notes text.
            m_intPropNotesIndent = intNewValue
            Invalidate()
        End Set
    End Property

    <DefaultValue(16), _
     Category("Appearance"), _
     Description("The width of the description indent for child items.")> _
    Public Property SubItemIndent As Integer
        Get
            Return m_intPropSubItemIndent
        End Get
        Set(ByVal intNewValue As Integer)
            ' Added once per nesting level as DrawItem recurses into children; it only shifts
            ' Description columns (see GetRect).
            m_intPropSubItemIndent = intNewValue
            Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(DataTable), Nothing), _
     Category("Data"), _
     Description("The sale lines table to display data from.")> _
    Public Property SaleLinesTable As dsSaleEntry.dtSaleLinesDataTable
        Get
            Return m_dtSaleLinesTable
        End Get
        Set(ByVal dtNewValue As dsSaleEntry.dtSaleLinesDataTable)
            ' Assigning the WithEvents field moves the row handlers from the previous table to the
            ' new one. The selection is cleared, as it belonged to the old table.
            m_dtSaleLinesTable = dtNewValue
            ' The selection is cleared here without raising SelectedRowChanged.
            m_slSelectedRow = Nothing
            ' Recomputes the scroll height for the new table's lines and repaints.
            AdjustSize()
        End Set
    End Property

    ''' <summary>
    ''' The table's rows that are still part of the sale (deleted rows are left out).
    ''' </summary>
    Private Function Lines() As List(Of dsSaleEntry.dtSaleLinesRow)
        ' With no table every caller sees an empty list rather than Nothing.
        If m_dtSaleLinesTable Is Nothing Then Return New List(Of dsSaleEntry.dtSaleLinesRow)
        ' Deleted rows are left out because their current field values can no longer be read.
        ' Detached rows are left out as well. The list is rebuilt on each call and keeps the
        ' table's row order, not Index order.
        Return (From dr In m_dtSaleLinesTable Where dr.RowState <> DataRowState.Deleted AndAlso dr.RowState <> DataRowState.Detached).ToList
    End Function

    <DefaultValue(GetType(Color), _
     "FF808080"), _
     Category("Appearance"), _
     Description("The color to use for separating rows.")> _
    Public Property HeaderSeparatorColor As Color
        Get
            Return m_cHeaderSeparatorColor
        End Get
        Set(ByVal cNewValue As Color)
            ' Each colour setter repaints only on a real change.
            If m_cHeaderSeparatorColor <> cNewValue Then
                m_cHeaderSeparatorColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), _
    "Silver"), _
    Category("Appearance"), _
    Description("The color to use for separating rows.")> _
   Public Property RowSeparatorColor As Color
        Get
            Return m_cRowSeparatorColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cRowSeparatorColor <> cNewValue Then
                m_cRowSeparatorColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), _
     "Silver"), _
     Category("Appearance"), _
     Description("The color to use for separating columns.")> _
    Public Property ColumnSeparatorColor As Color
        Get
            Return m_cColumnSeparatorColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cColumnSeparatorColor <> cNewValue Then
                m_cColumnSeparatorColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), _
     "ControlDark"), _
     Category("Appearance"), _
     Description("The background color of the component.")> _
    Public Overrides Property BackColor As Color
        Get
            ' Used by OnPaint to fill the area below the last row.
            Return MyBase.BackColor
        End Get
        Set(ByVal cNewValue As Color)
            If MyBase.BackColor <> cNewValue Then
                MyBase.BackColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), _
     "WindowText"), _
     Category("Appearance"), _
     Description("The foreground color of this component, which is used to display text.")> _
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal cNewValue As Color)
            If MyBase.ForeColor <> cNewValue Then
                MyBase.ForeColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), _
     "Highlight"), _
     Category("Appearance"), _
     Description("The background color to use for selected item.")> _
    Public Property SelectedItemBackColor As Color
        Get
            Return m_cSelectedItemBackColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cSelectedItemBackColor <> cNewValue Then
                m_cSelectedItemBackColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property
    <DefaultValue(GetType(Color), _
     "HighlightText"), _
     Category("Appearance"), _
     Description("The text color to use for selected item.")> _
    Public Property SelectedItemForeColor As Color
        Get
            Return m_cSelectedItemForeColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cSelectedItemForeColor <> cNewValue Then
                m_cSelectedItemForeColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), _
     "LightGray"), _
     Category("Appearance"), _
     Description("The background color to use for items related to the selected item.")> _
    Public Property SelectedRelatedItemsBackColor As Color
        Get
            Return m_cSelectedRelatedItemsBackColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cSelectedRelatedItemsBackColor <> cNewValue Then
                m_cSelectedRelatedItemsBackColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), _
    "WindowText"), _
    Category("Appearance"), _
    Description("The text color to use for items related to the selected item.")> _
   Public Property SelectedRelatedItemsForeColor As Color
        Get
            Return m_cSelectedRelatedItemsForeColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cSelectedRelatedItemsForeColor <> cNewValue Then
                m_cSelectedRelatedItemsForeColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance"), _
     Description("The font to use for column headers.")> _
    Public Property HeaderFont As Font
        Get
            Return m_fHeaderFont
        End Get
        Set(ByVal fNewValue As Font)
            m_fHeaderFont = fNewValue
            Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(Color), "Window"), _
     Category("Appearance"), _
     Description("The background color to use for column headers.")> _
    Public Property HeaderBackColor As Color
        Get
            Return m_cHeaderBackColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cHeaderBackColor <> cNewValue Then
                m_cHeaderBackColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "WindowText"), _
     Category("Appearance"), _
     Description("The text color to use for column headers.")> _
    Public Property HeaderForeColor As Color
        Get
            Return m_cHeaderForeColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cHeaderForeColor <> cNewValue Then
                m_cHeaderForeColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "White"), _
     Category("Appearance"), _
     Description("The background color to use for sale line rows.")> _
    Public Property RowBackColor As Color
        Get
            Return m_cRowBackColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cRowBackColor <> cNewValue Then
                m_cRowBackColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Black"), _
     Category("Appearance"), _
     Description("The text color to use for sale line rows.")> _
    Public Property RowForeColor As Color
        Get
            Return m_cRowForeColor
        End Get
        Set(ByVal cNewValue As Color)
            If m_cRowForeColor <> cNewValue Then
                m_cRowForeColor = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "FFE0E0E0"), _
     Category("Appearance"), _
     Description("The background color to use for alternate sale line rows.")> _
    Public Property RowBackColorAlternate As Color
        Get
            Return m_cRowBackColorAlternate
        End Get
        Set(ByVal cNewValue As Color)
            If m_cRowBackColorAlternate <> cNewValue Then
                m_cRowBackColorAlternate = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Black"), _
     Category("Appearance"), _
     Description("The text color to use for alternate sale line rows.")> _
    Public Property RowForeColorAlternate As Color
        Get
            Return m_cRowForeColorAlternate
        End Get
        Set(ByVal cNewValue As Color)
            If m_cRowForeColorAlternate <> cNewValue Then
                m_cRowForeColorAlternate = cNewValue
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(False), _
    Category("Appearance"), _
    Description("When true, column headers will be shown.")> _
    Public Property ShowHeaders As Boolean
        Get
            Return m_blnShowHeaders
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' The header row adds a row and a separator to the content height, so the scroll
            ' height is recomputed.
            m_blnShowHeaders = blnNewValue
            AdjustSize()
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedRow As dsSaleEntry.dtSaleLinesRow
        Get
            Return m_slSelectedRow
        End Get
        Set(ByVal slSelectedRow As dsSaleEntry.dtSaleLinesRow)
            ' Assigning the current row again does nothing and raises no event.
            If m_slSelectedRow IsNot slSelectedRow Then
                ' Rows of another table, deleted rows and Nothing are ignored, so the setter
                ' cannot clear the selection. It does not scroll either.
                If Lines.Contains(slSelectedRow) Then
                    m_slSelectedRow = slSelectedRow
                    RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_slSelectedRow))
                    Invalidate()
                End If
            End If
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedRootRow As dsSaleEntry.dtSaleLinesRow
        Get
            ' Returns Nothing when there is no table or no selection.
            If m_dtSaleLinesTable IsNot Nothing AndAlso m_slSelectedRow IsNot Nothing Then
                Dim slReturn As dsSaleEntry.dtSaleLinesRow = m_slSelectedRow
                Dim blnFound As Boolean

                Do While Not slReturn.IsParentIndexNull
                    blnFound = False

                    For Each slLine As dsSaleEntry.dtSaleLinesRow In Lines()
                        ' A line whose ParentIndex equals its own Index is not taken as its own
                        ' parent.
                        If slLine.Index = slReturn.ParentIndex AndAlso slReturn.Index <> slLine.Index Then
                            slReturn = slLine
                            blnFound = True
                            Exit For
                        End If
                    Next

                    ' When the parent line is not in the table, the walk stops and returns the
                    ' highest line found so far.
                    If Not blnFound Then Exit Do
                Loop
                Return slReturn
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private ReadOnly Property ClientWidth As Integer
        Get
            ' Based on the outer Size, so a visible vertical scroll bar's width is taken off.
            If VerticalScroll.Visible Then
                Return Size.Width - SystemInformation.VerticalScrollBarWidth
            Else
                Return Size.Width
            End If
        End Get
    End Property

    Private ReadOnly Property HeaderHeight As Integer
        Get
            If m_blnShowHeaders Then
                ' The header is one row height tall; its separator is counted separately by
                ' AdjustSize and HitTest.
                Return m_intPropRowHeight
            Else
                Return 0
            End If
        End Get
    End Property

    Private ReadOnly Property ItemsHeight As Integer
        Get
            ' The visible height left for lines; OnPaint clips to it and ScrollToArea compares
            ' against it.
            Return ClientSize.Height - HeaderHeight
        End Get
    End Property

    Private Sub m_dtSaleLinesTable_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowChanged
        ' A newly added line becomes the selection and is scrolled into view; other changes repaint.
        If e.Action = DataRowAction.Add Then
            ' A new line becomes the selection even when it is a child line.
            m_slSelectedRow = CType(e.Row, dsSaleEntry.dtSaleLinesRow)
            ' AdjustSize runs first so AutoScrollMinSize already includes the new line and
            ' ScrollToSelected can reach it.
            AdjustSize()
            ScrollToSelected()
            RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_slSelectedRow))
        Else
            ' Changes, commits and other row actions only change heights (for example notes
            ' appearing), so the size is recomputed and the control repainted.
            AdjustSize()
        End If
    End Sub
    Private Sub m_dtSaleLinesTable_RowDeleting(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowDeleting
        ' The selection moves to the next line, else to the previous one, or to Nothing when the
        ' deleted line was the only one.
        If e.Row Is m_slSelectedRow Then
            ' At this point the row is not yet marked Deleted, so it is still in Lines and IndexOf
            ' finds it.
            Dim lstLines As List(Of dsSaleEntry.dtSaleLinesRow) = Lines()
            Dim intIndex As Integer = lstLines.IndexOf(m_slSelectedRow)
            ' Neighbours are taken in table order. With three lines and the second selected, the
            ' third is picked; with the third selected, the second is picked. The neighbour may be
            ' a child line.
            If intIndex >= 0 AndAlso intIndex < lstLines.Count - 1 Then
                m_slSelectedRow = lstLines(intIndex + 1)
            ElseIf intIndex > 0 Then
                m_slSelectedRow = lstLines(intIndex - 1)
            Else
                m_slSelectedRow = Nothing
            End If
            ' No repaint here; RowDeleted follows and its AdjustSize invalidates.
            RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_slSelectedRow))
        End If
    End Sub
    Private Sub m_dtSaleLinesTable_RowDeleted(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles m_dtSaleLinesTable.RowDeleted
        ' Lines now leaves out the deleted row, so the scroll height shrinks.
        AdjustSize()
    End Sub
    Private Sub m_dtSaleLinesTable_TableCleared(ByVal sender As Object, ByVal e As DataTableClearEventArgs) Handles m_dtSaleLinesTable.TableCleared
        ' Clearing the table drops the selection in one step.
        m_slSelectedRow = Nothing
        AdjustSize()

        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_slSelectedRow))
    End Sub

    ''' <summary>
    ''' Sets the content height to the optional header row plus, for each top-level item, its
    ''' ItemHeight and one separator. With headers on, row height 32 and separator 1: one line with
    ''' notes gives 32 + 33 + 1 = 66, and a line with one child gives 64 + 1 = 65, so the total is
    ''' 33 + 66 + 65 = 164.
    ''' </summary>
    Private Sub AdjustSize()
        Dim intHeight As Integer

        If m_blnShowHeaders Then
            intHeight += m_intPropRowHeight + m_intPropRowSeparatorHeight
        End If

        For Each diItem As DisplayItem In GetDisplayList()
            ' ItemHeight already includes notes and children, and separators are added only
            ' between top-level items, matching OnPaint and HitTest.
            intHeight += diItem.ItemHeight + m_intPropRowSeparatorHeight
        Next

        Me.AutoScrollMinSize = New Size(0, intHeight)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Maps a client point to the display item under it by walking the tree in paint order. It
    ''' returns Nothing below the last row or when no table is set.
    ''' </summary>
    Private Function HitTest(ByVal intX As Integer, ByVal intY As Integer) As DisplayItem
        Dim diReturn As DisplayItem
        Dim intYPos As Integer

        GetDisplayList()

        Dim pntCurrentScrollPos As Point = Me.AutoScrollPosition
        ' AutoScrollPosition.Y is zero or negative, so this is the client y of the first row.
        intYPos = pntCurrentScrollPos.Y
        If m_blnShowHeaders Then
            ' Rows start below the header row and its separator.
            intYPos += m_intPropRowHeight + m_intPropRowSeparatorHeight
        End If

        For Each diItem As DisplayItem In GetDisplayList()
            diReturn = HitTestInner(intX, intY, intYPos, diItem)

            If diReturn IsNot Nothing Then Return diReturn
            ' A separator follows each top-level item, but not each child, as in OnPaint.
            intYPos += m_intPropRowSeparatorHeight
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' intYPos is ByRef, so it moves down through the item and its children and the caller
    ''' continues from where the subtree ended.
    ''' </summary>
    Private Function HitTestInner(ByVal intX As Integer, ByVal intY As Integer, ByRef intYPos As Integer, ByVal diItem As DisplayItem) As DisplayItem
        Dim intItemHeight As Integer = m_intPropRowHeight
        Dim diReturn As DisplayItem

        ' A notes row belongs to its line, so a click on the notes selects the line.
        If diItem.NotesValid Then intItemHeight += m_intPropRowSeparatorHeight + m_intPropRowHeight

        ' Both ends are inclusive, so a point on a boundary goes to the upper item. With row
        ' height 32, no notes and an unscrolled list, y = 40 misses the parent (0–32) and hits its
        ' first child (32–64).
        If intY >= intYPos AndAlso intY <= intYPos + intItemHeight Then
            Return diItem
        Else
            intYPos += intItemHeight

            If diItem.Children IsNot Nothing Then
                For Each diChild As DisplayItem In diItem.Children
                    diReturn = HitTestInner(intX, intY, intYPos, diChild)

                    If diReturn IsNot Nothing Then Return diReturn
                Next
            End If

            Return Nothing
        End If
    End Function

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        ' Only the left button selects; other buttons go straight to the base handler.
        If CType(CType(e.Button, Integer) And CType(MouseButtons.Left, Integer), Boolean) Then
            Dim diClicked As DisplayItem = HitTest(e.X, e.Y)

            ' HitTest returns Nothing when no table is set. The item
            ' maps back to the first line with the same Index, and clicking the selected line
            ' again still raises the event.
            If diClicked IsNot Nothing Then
                For Each slLine As dsSaleEntry.dtSaleLinesRow In Lines()
                    If slLine.Index = diClicked.ItemIndex Then
                        m_slSelectedRow = slLine
                        ' Scrolls to the root of the clicked line's group.
                        ScrollToSelected()
                        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_slSelectedRow))
                        Invalidate()
                        Exit For
                    End If
                Next
            End If
        End If

        MyBase.OnMouseClick(e)
    End Sub
    Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
        ' Row positions depend on AutoScrollPosition, so the whole control is redrawn.
        Invalidate()
        MyBase.OnScroll(se)
    End Sub
    ''' <summary>
    ''' The background is left alone because OnPaint fills every pixel of the client area itself,
    ''' including the area below the last row.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        'Don't paint the background
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Computed once per paint; each top-level item that contains this root gets the related
        ' colours.
        Dim slRoot As dsSaleEntry.dtSaleLinesRow = SelectedRootRow
        ' Layout is recomputed on every paint from the current columns and width.
        Dim dsMetrics As DisplaySizing = New DisplaySizing(m_sdccColumns, m_intPropColumnSeparatorWidth, m_intPropRowSeparatorHeight, ClientSize.Width, VerticalScroll.Visible)
        Dim intClientWidth As Integer = ClientWidth
        ' Row top in content coordinates, which the translate transform maps to the screen.
        Dim intYPos As Integer = 0
        ' Row top in client coordinates, used to skip rows outside the view and to find where the
        ' rows end.
        Dim intScrollAdjustedPos As Integer
        Dim intHeight As Integer
        Dim intItemHeight As Integer
        Dim blnAlternate As Boolean

        ' Zero or negative, as scrolling down moves the content up.
        intScrollAdjustedPos = AutoScrollPosition.Y

        ' The paint is built in this bitmap and copied to the screen in one draw.
        Using bmpBuffer As New Bitmap(ClientSize.Width, ClientSize.Height, Imaging.PixelFormat.Format32bppArgb)
            Using gBuffer As Graphics = Graphics.FromImage(bmpBuffer)
                Dim gsContainer As Drawing2D.GraphicsContainer = gBuffer.BeginContainer

                If m_blnShowHeaders Then
                    intYPos += HeaderHeight
                    ' Rows start below the header both in content and in client coordinates.
                    intScrollAdjustedPos += HeaderHeight

                    ' Rows whose bottom lies above this bound are hidden behind the header and are
                    ' skipped.
                    intHeight = HeaderHeight
                    ' Clips row drawing so a row scrolled up does not paint over the header.
                    gBuffer.SetClip(New Rectangle(0, HeaderHeight, ClientSize.Width, ItemsHeight))
                End If

                ' Shifts content coordinates up by the scroll offset, so intYPos can be used
                ' unscrolled.
                gBuffer.TranslateTransform(0, AutoScrollPosition.Y)

                Using penSeparator As New Pen(m_cRowSeparatorColor)
                    For Each diListing As DisplayItem In GetDisplayList()
                        intItemHeight = diListing.ItemHeight

                        ' Draws an item only when its bottom, separator included, reaches the top
                        ' bound and its top is above the client bottom. Scrolled to -100 with no
                        ' header and 32-pixel rows with 1-pixel separators, items start at -100,
                        ' -67, -34, -1 and 32, so the fourth item is the first one drawn.
                        If intScrollAdjustedPos + intItemHeight + m_intPropRowSeparatorHeight >= intHeight Then
                            If intScrollAdjustedPos < ClientSize.Height Then
                                If slRoot IsNot Nothing AndAlso m_blnGroupSelection Then
                                    ' Group highlight: the whole top-level item is painted as
                                    ' related when the selected root is inside it.
                                    DrawItem(gBuffer, diListing, 0, intYPos, intClientWidth, diListing.ContainsIndex(slRoot.Index), blnAlternate, dsMetrics)
                                Else
                                    DrawItem(gBuffer, diListing, 0, intYPos, intClientWidth, False, blnAlternate, dsMetrics)
                                End If

                                'draw the separator
                                For intCounter As Integer = 0 To m_intPropRowSeparatorHeight - 1
                                    ' One-pixel lines, drawn once per pixel of separator height.
                                    gBuffer.DrawLine(penSeparator, 0, intYPos + intCounter, intClientWidth, intYPos + intCounter)
                                Next
                                ' DrawItem has already moved intYPos past the item and its
                                ' children, so only the separator is added here.
                                intYPos += m_intPropRowSeparatorHeight
                                intScrollAdjustedPos += intItemHeight + m_intPropRowSeparatorHeight

                                ' Shading alternates per top-level item; children share their
                                ' parent's shade.
                                blnAlternate = Not blnAlternate
                                Continue For
                            End If
                        End If

                        ' Skipped items still advance both positions and the shading, so colours
                        ' do not shift as the list scrolls.
                        intYPos += intItemHeight + m_intPropRowSeparatorHeight
                        intScrollAdjustedPos += intItemHeight + m_intPropRowSeparatorHeight

                        blnAlternate = Not blnAlternate
                    Next
                End Using

                ' Restores the untranslated, unclipped state, so the fill and header below use
                ' client coordinates.
                gBuffer.EndContainer(gsContainer)

                ' After the loop, intScrollAdjustedPos is the client y just below the last row.
                If intScrollAdjustedPos < ClientSize.Height Then
                    ' When every row lies above the view, the fill starts at the top.
                    If intScrollAdjustedPos < 0 Then intScrollAdjustedPos = 0
                    Using brushBackground As New SolidBrush(BackColor)
                        gBuffer.FillRectangle(brushBackground, New Rectangle(0, intScrollAdjustedPos, intClientWidth, ClientSize.Height - intScrollAdjustedPos))
                    End Using
                End If

                If m_blnShowHeaders Then
                    ' The header is drawn last, over anything above the clip, and stays fixed
                    ' while the rows scroll.
                    DrawHeader(gBuffer, ClientWidth, dsMetrics)
                    Using penSeparator As New Pen(m_cHeaderSeparatorColor)
                        For intCounter As Integer = 0 To m_intPropRowSeparatorHeight - 1
                            ' The header separator lies directly under the header row, at y equal
                            ' to the row height.
                            gBuffer.DrawLine(penSeparator, 0, m_intPropRowHeight + intCounter, ClientWidth, m_intPropRowHeight + intCounter)
                        Next
                    End Using
                End If
            End Using

            Using gTarget As Graphics = Me.CreateGraphics
                gTarget.DrawImageUnscaled(bmpBuffer, 0, 0)
            End Using

            e.Graphics.DrawImageUnscaled(bmpBuffer, 0, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Draws one item's main row, its notes row and then its children, moving intYPos (ByRef) down
    ''' by each row drawn. Children are drawn with a deeper indent and the parent's related and
    ''' alternate flags.
    ''' </summary>
    Private Sub DrawItem(ByVal gCanvas As Graphics, _
                         ByVal diItem As DisplayItem, _
                         ByVal intIndent As Integer, _
                         ByRef intYPos As Integer, _
                         ByVal intWidth As Integer, _
                         ByVal blnRelated As Boolean, _
                         ByVal blnAlternate As Boolean, _
                         ByVal dsMetrics As DisplaySizing)
        Dim colBack As Color
        Dim colFore As Color

        ' Selection matches by Index, so any item with the selected line's Index is painted as
        ' selected. It wins over the related and alternate colours.
        If m_slSelectedRow IsNot Nothing AndAlso m_slSelectedRow.Index = diItem.ItemIndex Then
            colBack = m_cSelectedItemBackColor
            colFore = m_cSelectedItemForeColor
        ElseIf blnRelated Then
            colBack = m_cSelectedRelatedItemsBackColor
            colFore = m_cSelectedRelatedItemsForeColor
        Else
            If blnAlternate Then
                colBack = m_cRowBackColorAlternate
                colFore = m_cRowForeColorAlternate
            Else
                colBack = m_cRowBackColor
                colFore = m_cRowForeColor
            End If
        End If

        Using brushBackColor As New SolidBrush(colBack)
            Using brushForeColor As New SolidBrush(colFore)
                Using brushColumnSeparatorColor As New SolidBrush(m_cColumnSeparatorColor)
                    Using brushRowSeparatorColor As New SolidBrush(m_cRowSeparatorColor)
                        Using stringFormatDefault As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character, .FormatFlags = StringFormatFlags.NoWrap}
                            Using stringFormatRight As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character, .FormatFlags = StringFormatFlags.NoWrap}
                                Using stringFormatDescription As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                                    Dim intIndex As Integer

                                    ' Fills only the main row; the notes row gets its own fill
                                    ' below.
                                    gCanvas.FillRectangle(brushBackColor, New Rectangle(0, intYPos, intWidth, m_intPropRowHeight))

                                    For intIndex = 0 To m_sdccColumns.Count - 1
                                        If m_sdccColumns.Item(intIndex).Visible Then
                                            ' Each column's own alignment is used; hidden columns
                                            ' draw no text.
                                            Using stringFormat As New StringFormat With {.Alignment = m_sdccColumns(intIndex).Alignment, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character, .FormatFlags = StringFormatFlags.NoWrap}
                                                ' GetRect applies the indent only to Description
                                                ' columns, so child lines indent just their
                                                ' description.
                                                gCanvas.DrawString(diItem.GetDisplayText(intIndex), Me.Font, brushForeColor, dsMetrics.GetRect(intIndex, intYPos, m_intPropRowHeight, intIndent), stringFormat)
                                            End Using
                                        End If
                                    Next

                                    'draw the row separator
                                    gCanvas.FillRectangle(brushRowSeparatorColor, New Rectangle(0, intYPos, intWidth, m_intPropRowSeparatorHeight))

                                    'draw the column separators
                                    For Each rectSeparator As Rectangle In dsMetrics.GetSeparatorList(intYPos, m_intPropRowHeight)
                                        ' Drawn after the text, so the separators stay on top of
                                        ' any text that runs into the gap.
                                        gCanvas.FillRectangle(brushColumnSeparatorColor, rectSeparator)
                                    Next

                                    ' The row separator is drawn inside the top of the row, so the
                                    ' next row starts right after this row's height.
                                    intYPos += m_intPropRowHeight

                                    If diItem.NotesValid Then
                                        ' The fill covers both the separator strip and the notes
                                        ' row, so columns left of the notes area look like one
                                        ' tall cell.
                                        gCanvas.FillRectangle(brushBackColor, New Rectangle(0, intYPos, intWidth, m_intPropRowHeight + m_intPropRowSeparatorHeight))

                                        ' A separator is drawn only from the column after the
                                        ' notes column to the right edge. Starts {0, 60, 300},
                                        ' Widths {59, 239, 100}, separator width 1 and NotesIndex
                                        ' 1 give x = 299 and width 300 + 100 - 300 + 1 = 101. With
                                        ' no column after the notes column, none is drawn.
                                        If dsMetrics.Starts.Length > diItem.NotesIndex + 1 Then gCanvas.FillRectangle(brushRowSeparatorColor, New Rectangle(dsMetrics.Starts(diItem.NotesIndex + 1) - m_intPropColumnSeparatorWidth, intYPos, dsMetrics.Starts(dsMetrics.Count - 1) + dsMetrics.Widths(dsMetrics.Count - 1) - dsMetrics.Starts(diItem.NotesIndex + 1) + m_intPropColumnSeparatorWidth, m_intPropRowSeparatorHeight))
                                        intYPos += m_intPropRowSeparatorHeight

                                        ' The notes span from the notes column to the right edge,
                                        ' indented by the nesting indent plus NotesIndent, with an
                                        ' ellipsis when cut.
                                        gCanvas.DrawString(diItem.Notes, Me.Font, brushForeColor, dsMetrics.GetRectNotes(intYPos, m_intPropRowHeight, intIndent + m_intPropNotesIndent), stringFormatDescription)

                                        'draw the column separators
                                        For Each rectSeparator As Rectangle In dsMetrics.GetSeparatorListNotes(intYPos, m_intPropRowHeight)
                                            ' Column separators stop at the notes column and reach
                                            ' up across the separator strip, joining the cells
                                            ' above them.
                                            gCanvas.FillRectangle(brushColumnSeparatorColor, rectSeparator)
                                        Next
                                        intYPos += m_intPropRowHeight
                                    End If

                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        End Using

        If diItem.Children IsNot Nothing Then
            For Each diChild As DisplayItem In diItem.Children
                ' Each nesting level adds SubItemIndent; children continue at the intYPos left
                ' after the parent's rows.
                DrawItem(gCanvas, diChild, intIndent + m_intPropSubItemIndent, intYPos, intWidth, blnRelated, blnAlternate, dsMetrics)
            Next
        End If
    End Sub
    Private Sub DrawHeader(ByVal gCanvas As Graphics, ByVal intWidth As Integer, _
                           ByVal dsMetrics As DisplaySizing)
        Dim fHeaderFont As Font
        ' Without its own header font, the header uses the control's Font.
        If m_fHeaderFont Is Nothing Then
            fHeaderFont = Font
        Else
            fHeaderFont = m_fHeaderFont
        End If

        Using brushBackColor As New SolidBrush(m_cHeaderBackColor)
            Using brushForeColor As New SolidBrush(m_cHeaderForeColor)
                Using brushSeparatorColor As New SolidBrush(m_cColumnSeparatorColor)
                    Dim intIndex As Integer

                    gCanvas.FillRectangle(brushBackColor, New Rectangle(0, 0, intWidth, m_intPropRowHeight))

                    For intIndex = 0 To m_sdccColumns.Count - 1
                        If m_sdccColumns.Item(intIndex).Visible Then
                            Using stringFormat As New StringFormat With {.Alignment = m_sdccColumns(intIndex).Alignment, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.Character, .FormatFlags = StringFormatFlags.NoWrap}
                                ' Captions use indent 0 and the same column rectangles as the
                                ' rows, so headers line up with their cells.
                                gCanvas.DrawString(m_sdccColumns(intIndex).Caption, fHeaderFont, brushForeColor, dsMetrics.GetRect(intIndex, 0, m_intPropRowHeight, 0), stringFormat)
                            End Using
                        End If
                    Next

                    'draw the column separators
                    For Each rectSeparator As Rectangle In dsMetrics.GetSeparatorList(0, m_intPropRowHeight)
                        gCanvas.FillRectangle(brushSeparatorColor, rectSeparator)
                    Next
                End Using
            End Using
        End Using
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim paramsCurrent As CreateParams = MyBase.CreateParams
            ' Each style change starts from the base parameters, so the other window styles are
            ' kept.
            paramsCurrent.ExStyle = paramsCurrent.ExStyle Or WS_EX_CONTROLPARENT
            paramsCurrent.ExStyle = paramsCurrent.ExStyle And Not WS_EX_CLIENTEDGE
            paramsCurrent.Style = paramsCurrent.Style Or WS_BORDER
            Return paramsCurrent
        End Get
    End Property

    ''' <summary>
    ''' Scrolls to the top-level item holding the selected line's root, so the whole group is
    ''' brought into view.
    ''' </summary>
    Private Sub ScrollToSelected()
        Dim slRoot As dsSaleEntry.dtSaleLinesRow = SelectedRootRow
        Dim intStart As Integer
        Dim intHeight As Integer

        If slRoot IsNot Nothing Then
            For Each diDisplay As DisplayItem In GetDisplayList()
                intHeight = diDisplay.ItemHeight

                If diDisplay.ItemIndex = slRoot.Index Then
                    ScrollToArea(intStart, intHeight)
                    Return
                End If

                ' Offsets are in content coordinates from the first row; the header height is not
                ' included.
                intStart += intHeight + m_intPropRowSeparatorHeight
            Next
        End If
    End Sub
    ''' <summary>
    ''' Scrolls when the item is taller than the row area, or when its bottom lies past the first
    ''' screenful of rows. With ItemsHeight 300, start 280 and height 32, 312 &gt; 300, so the
    ''' item's top moves to the top of the view.
    ''' </summary>
    Private Sub ScrollToArea(ByVal intStart As Integer, ByVal intHeight As Integer)
        Dim blnScroll As Boolean

        If intHeight > ItemsHeight Then
            blnScroll = True
        ElseIf intStart + intHeight > ItemsHeight Then
            blnScroll = True
        End If

        ' The setter takes a positive offset, while the getter returns it negated.
        If blnScroll Then AutoScrollPosition = New Point(0, intStart)
    End Sub

    ''' <summary>
    ''' Builds the display tree: top-level lines in Index order, each with its children attached
    ''' recursively. It is rebuilt on every call from the table's current rows.
    ''' </summary>
    Private Function GetDisplayList() As List(Of DisplayItem)
        Dim lstReturn As New List(Of DisplayItem)
        Dim diAdd As DisplayItem
        ' Shared with every recursive call; once an Index is placed, any later line with the same
        ' Index, or a line reached again through a parent loop, is skipped.
        Dim lstProcessedIndexes As New List(Of Integer)

        If m_dtSaleLinesTable IsNot Nothing Then
            ' Only lines with a null ParentIndex start a tree; a line whose parent Index matches
            ' no line is never shown.
            For Each slLine As dsSaleEntry.dtSaleLinesRow In From sl As dsSaleEntry.dtSaleLinesRow In Lines() Where sl.IsParentIndexNull Order By sl.Index
                If Not lstProcessedIndexes.Contains(slLine.Index) Then
                    diAdd = New DisplayItem(slLine, m_sdccColumns, m_intPropRowHeight, m_intPropRowSeparatorHeight)
                    lstProcessedIndexes.Add(diAdd.ItemIndex)

                    ' Always set here, possibly to an empty list, so ContainsIndex can walk
                    ' Children without a null check.
                    diAdd.Children = GetDisplayListInner(slLine, lstProcessedIndexes)

                    lstReturn.Add(diAdd)
                End If
            Next
        End If

        Return lstReturn
    End Function
    Private Function GetDisplayListInner(ByVal slParent As dsSaleEntry.dtSaleLinesRow, ByVal lstProcessedIndexes As List(Of Integer)) As List(Of DisplayItem)
        Dim lstReturn As New List(Of DisplayItem)
        Dim diAdd As DisplayItem

        ' Children are the lines whose ParentIndex equals the parent's Index, in Index order.
        For Each slLine As dsSaleEntry.dtSaleLinesRow In From sl In Lines() Where Not sl.IsParentIndexNull AndAlso sl.ParentIndex = slParent.Index Order By sl.Index Select sl
            If Not lstProcessedIndexes.Contains(slLine.Index) Then
                diAdd = New DisplayItem(slLine, m_sdccColumns, m_intPropRowHeight, m_intPropRowSeparatorHeight)
                lstProcessedIndexes.Add(diAdd.ItemIndex)

                ' Recursion handles any nesting depth, for example options of a kit item.
                diAdd.Children = GetDisplayListInner(slLine, lstProcessedIndexes)

                lstReturn.Add(diAdd)
            End If
        Next

        Return lstReturn
    End Function

    ''' <summary>
    ''' Carries the selection after the change; SelectedRow is Nothing when nothing is selected.
    ''' </summary>
    Public Class SelectedRowChangedEventArgs
        Inherits EventArgs

        Private _SelectedRow As dsSaleEntry.dtSaleLinesRow
        Public ReadOnly Property SelectedRow As dsSaleEntry.dtSaleLinesRow
            Get
                Return _SelectedRow
            End Get
        End Property

        Public Sub New(ByVal slSelectedRow As dsSaleEntry.dtSaleLinesRow)
            _SelectedRow = slSelectedRow
        End Sub
    End Class

    ''' <summary>
    ''' A snapshot of the column layout for one width: where each column starts, how wide it is and
    ''' whether it shows. Hidden columns have width 0 and the start of the next visible column.
    ''' </summary>
    Private Class DisplaySizing
        Private _Columns As SaleDisplayColumn()
        Private _Starts As Integer()
        Private _Widths As Integer()
        Private _Visibility As Boolean()
        Private _Count As Integer
        Private _ColumnSepWidth As Integer
        Private _RowSepHeight As Integer

        Public ReadOnly Property Columns As SaleDisplayColumn()
            Get
                Return _Columns
            End Get
        End Property
        Public ReadOnly Property Starts As Integer()
            Get
                Return _Starts
            End Get
        End Property
        Public ReadOnly Property Widths As Integer()
            Get
                Return _Widths
            End Get
        End Property
        Public ReadOnly Property Visibility As Boolean()
            Get
                Return _Visibility
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _Count
            End Get
        End Property
        Public Property ColumnSepWidth As Integer
            Get
                Return _ColumnSepWidth
            End Get
            Set(ByVal intColumnSepWidth As Integer)
                _ColumnSepWidth = intColumnSepWidth
            End Set
        End Property
        Public Property RowSepHeight As Integer
            Get
                Return _RowSepHeight
            End Get
            Set(ByVal intRowSepHeight As Integer)
                _RowSepHeight = intRowSepHeight
            End Set
        End Property
        Public ReadOnly Property FullWidth As Integer
            Get
                ' The end of the last column, hidden or not.
                Return Me.Starts(Me.Starts.Length - 1) + Me.Widths(Me.Starts.Length - 1)
            End Get
        End Property

        ''' <summary>
        ''' Fixed-width visible columns keep their Width, and the auto-size columns share the
        ''' remaining width equally. Width 400, separator 1, with A fixed 60, B auto, C hidden, D
        ''' fixed 80 and E auto: 397 - 140 = 257, and 257 / 2 = 128.5 rounds to 128. The starts are
        ''' A 0, B 61, C 190, D 190 and E 271.
        ''' </summary>
        Public Sub New(ByVal sdccColumns As SaleDisplayColumnCollection, ByVal intColumnSepWidth As Integer, ByVal intRowSepHeight As Integer, ByVal intClientWidth As Integer, ByVal blnScrollVisible As Boolean)
            Dim intVisibleCount As Integer
            Dim intAutoSize As Integer
            Dim intAvailableWidth As Integer
            Dim intAutoSizeWidth As Integer
            Dim intCurrentWidth As Integer

            Dim intStarts(sdccColumns.Count - 1) As Integer
            Dim intWidths(sdccColumns.Count - 1) As Integer
            Dim blnVisibility(sdccColumns.Count - 1) As Boolean

            For intIndex As Integer = 0 To sdccColumns.Count - 1
                If sdccColumns(intIndex).Visible Then intVisibleCount += 1
            Next

            ' Separators are counted only between visible columns: one fewer than the number of
            ' visible columns, and none when no column shows.
            intAvailableWidth = intClientWidth - (intColumnSepWidth * Math.Max(intVisibleCount - 1, 0))

            For intIndex As Integer = 0 To sdccColumns.Count - 1
                If sdccColumns(intIndex).Visible Then
                    If Not sdccColumns(intIndex).AutoSize Then
                        intWidths(intIndex) = sdccColumns(intIndex).Width
                        intAvailableWidth -= intWidths(intIndex)
                    Else
                        intAutoSize += 1
                    End If
                    blnVisibility(intIndex) = True
                Else
                    intWidths(intIndex) = 0
                    blnVisibility(intIndex) = False
                End If
            Next

            If intAutoSize > 0 Then
                ' The Double-to-Integer conversion rounds half to even (128.5 gives 128), and the
                ' result is negative when the fixed widths exceed the room.
                intAutoSizeWidth = CType(intAvailableWidth / intAutoSize, Integer)
            Else
                intAutoSizeWidth = 0
            End If

            For intIndex As Integer = 0 To sdccColumns.Count - 1
                If sdccColumns(intIndex).Visible Then
                    If sdccColumns(intIndex).AutoSize Then intWidths(intIndex) = intAutoSizeWidth

                    intStarts(intIndex) = intCurrentWidth
                    ' Each visible column moves the next start past its width and one separator.
                    intCurrentWidth += intWidths(intIndex) + intColumnSepWidth
                Else
                    ' A hidden column takes the current start without moving it, and keeps width
                    ' 0.
                    intStarts(intIndex) = intCurrentWidth
                End If
            Next

            ' The columns are copied as they are now, so later collection changes do not affect
            ' this layout.
            _Columns = sdccColumns.ToArray
            _Starts = intStarts
            _Widths = intWidths
            _Visibility = blnVisibility
            _Count = sdccColumns.Count
            Me.ColumnSepWidth = intColumnSepWidth
            Me.RowSepHeight = intRowSepHeight
        End Sub

        Public Function GetRect(ByVal intIndex As Integer, ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            ' Only Description columns move right by the indent and shrink by it; other columns
            ' ignore the indent.
            If Me.Columns(intIndex).DisplayType = SaleDisplayColumnDisplayTypeEnum.Description Then
                Return New Rectangle(Me.Starts(intIndex) + intIndent, intTop, Me.Widths(intIndex) - intIndent, intHeight)
            Else
                Return New Rectangle(Me.Starts(intIndex), intTop, Me.Widths(intIndex), intHeight)
            End If
        End Function
        ''' <summary>
        ''' The notes rectangle starts at the first NotesColumn and spans it and every column after
        ''' it, plus one separator width for each further column. Starts 60 with widths 239 and 100
        ''' and separator 1 give 340. With no notes column it returns an empty rectangle.
        ''' </summary>
        Public Function GetRectNotes(ByVal intTop As Integer, ByVal intHeight As Integer, ByVal intIndent As Integer) As Rectangle
            Dim intWidth As Integer

            For intIndex As Integer = 0 To Me.Columns.Length - 1
                If Me.Columns(intIndex).NotesColumn Then
                    For intCounter2 As Integer = intIndex To Me.Columns.Length - 1
                        intWidth += Me.Widths(intCounter2)

                        If intCounter2 > intIndex Then
                            intWidth += Me.ColumnSepWidth
                        End If
                    Next

                    If Me.Columns(intIndex).DisplayType = SaleDisplayColumnDisplayTypeEnum.Description Then
                        Return New Rectangle(Me.Starts(intIndex) + intIndent, intTop, intWidth - intIndent, intHeight)
                    Else
                        Return New Rectangle(Me.Starts(intIndex), intTop, intWidth, intHeight)
                    End If
                End If
            Next

            Return Nothing
        End Function
        ''' <summary>
        ''' One separator sits in the gap left of each visible column after the first, using the
        ''' start already computed for that column.
        ''' </summary>
        Public Function GetSeparatorList(ByVal intTop As Integer, ByVal intHeight As Integer) As List(Of Rectangle)
            Dim lstReturn As New List(Of Rectangle)
            Dim blnFirst As Boolean

            blnFirst = True
            For intIndex As Integer = 0 To Me.Columns.Length - 1
                If Me.Visibility(intIndex) Then
                    If blnFirst = False Then
                        lstReturn.Add(New Rectangle(Me.Starts(intIndex) - Me.ColumnSepWidth, intTop, Me.ColumnSepWidth, intHeight))
                    End If
                    blnFirst = False
                End If
            Next

            Return lstReturn
        End Function
        ''' <summary>
        ''' Like GetSeparatorList, but it stops at the notes column and each rectangle reaches up
        ''' across the row separator above the notes row.
        ''' </summary>
        Public Function GetSeparatorListNotes(ByVal intTop As Integer, ByVal intHeight As Integer) As List(Of Rectangle)
            Dim lstReturn As New List(Of Rectangle)
            Dim blnFirst As Boolean

            blnFirst = True
            For intIndex As Integer = 0 To Me.Columns.Length - 1
                If Me.Visibility(intIndex) Then
                    If blnFirst = False Then
                        lstReturn.Add(New Rectangle(Me.Starts(intIndex) - Me.ColumnSepWidth, intTop - Me.RowSepHeight, Me.ColumnSepWidth, intHeight + Me.RowSepHeight))
                    End If
                    blnFirst = False
                    ' Columns right of the notes column get no separators on the notes row, where
                    ' the notes text spans them.
                    If Me.Columns(intIndex).NotesColumn Then Exit For
                End If
            Next

            Return lstReturn
        End Function
    End Class

    ''' <summary>
    ''' One display row, with its notes and nested children, built from a sale line row. Cell values are
    ''' read from the line when drawn.
    ''' </summary>
    Private Class DisplayItem
        Public Property ItemIndex As Integer
        ''' <summary>
        ''' Set when the line has a parent; GetDisplayText uses it to apply the SuppressWhenChild
        ''' settings.
        ''' </summary>
        Public Property ParentItemIndex As Integer?
        Public Property WeightBased As Boolean
        ''' <summary>
        ''' Set by GetDisplayList after construction; it stays Nothing only for an item built
        ''' outside that method.
        ''' </summary>
        Public Property Children As List(Of DisplayItem)

        Private m_intRowHeight As Integer
        Private m_intRowSepHeight As Integer
        Private m_slLine As dsSaleEntry.dtSaleLinesRow
        Private m_sdccColumns As SaleDisplayColumnCollection
        ''' <summary>
        ''' Index of the first NotesColumn, or 0 when the line has no notes.
        ''' </summary>
        Public ReadOnly Property NotesIndex As Integer
        Public ReadOnly Property Notes As String
        ''' <summary>
        ''' Null and empty notes both give no notes row.
        ''' </summary>
        Public ReadOnly Property NotesValid As Boolean
            Get
                Return (Not String.IsNullOrEmpty(Notes))
            End Get
        End Property
        ''' <summary>
        ''' The item's own row, plus a notes row and its separator, plus every child's height
        ''' recursively. No separators are added between parent and children. With row height 32 and
        ''' separator 1, a line with notes and one child without notes is 32 + 33 + 32 = 97.
        ''' </summary>
        Public ReadOnly Property ItemHeight As Integer
            Get
                Dim intCurrent As Integer = m_intRowHeight

                If NotesValid Then intCurrent += m_intRowHeight + m_intRowSepHeight

                If Children IsNot Nothing Then
                    For Each diItem As DisplayItem In Children
                        intCurrent += diItem.ItemHeight
                    Next
                End If
                Return intCurrent
            End Get
        End Property

        Public Sub New(ByVal slLine As dsSaleEntry.dtSaleLinesRow, ByVal sdccColumns As SaleDisplayColumnCollection, ByVal intRowHeight As Integer, ByVal intRowSepHeight As Integer)
            Me.ItemIndex = slLine.Index
            Me.ParentItemIndex = If(slLine.IsParentIndexNull, CType(Nothing, Integer?), slLine.ParentIndex)
            m_slLine = slLine
            m_sdccColumns = sdccColumns

            ' Only the first column marked NotesColumn is considered; any later one is ignored.
            For intCounter As Integer = 0 To sdccColumns.Count - 1
                If sdccColumns(intCounter).NotesColumn Then
                    If slLine.IsNotesNull Then
                        Exit For
                    Else
                        _Notes = slLine.Notes
                        _NotesIndex = intCounter
                    End If
                    Exit For
                End If
            Next

            Me.WeightBased = slLine.WeightBased
            m_intRowHeight = intRowHeight
            m_intRowSepHeight = intRowSepHeight
        End Sub

        ''' <summary>
        ''' Builds a cell's text in this order: an empty or unknown DataMember, or a null value,
        ''' gives an empty cell; then the child suppression settings; then the display-type rules;
        ''' then the format.
        ''' </summary>
        Public Function GetDisplayText(ByVal intIndex As Integer) As String
            Dim strField As String = m_sdccColumns(intIndex).DataMember
            Dim strField2 As String = m_sdccColumns(intIndex).DataMember2
            Dim varValue As Object = Nothing
            Dim varValue2 As Object = Nothing

            If Not String.IsNullOrEmpty(strField) Then varValue = GetValue(strField)

            If varValue Is Nothing Then
                Return String.Empty
            ElseIf ParentItemIndex.HasValue AndAlso (m_sdccColumns(intIndex).SuppressWhenChild OrElse
                   (m_sdccColumns(intIndex).SuppressWhenChildAndPriceZero AndAlso Not m_slLine.IsGrandTotalNull AndAlso m_slLine.GrandTotal = 0D) OrElse
                   (m_sdccColumns(intIndex).SuppressWhenChildAndQuantityOne AndAlso Not m_slLine.IsQuantityNull AndAlso m_slLine.Quantity = 1)) Then
                ' Kit and option lines leave out what their parent line already shows.
                Return String.Empty
            Else
                ' Only PricePerItem reads the second field; Quantity and Weight may blank the
                ' cell, and other types fall through to formatting.
                Select Case m_sdccColumns(intIndex).DisplayType
                    Case SaleDisplayColumnDisplayTypeEnum.PricePerItem
                        If Not String.IsNullOrEmpty(strField2) Then varValue2 = GetValue(strField2)
                        Exit Select
                    Case SaleDisplayColumnDisplayTypeEnum.Quantity
                        ' A weight-based line shows its weight instead, so the quantity cell stays
                        ' empty, as does a zero quantity.
                        If m_slLine.WeightBased OrElse m_slLine.Quantity = 0 Then
                            Return String.Empty
                        End If
                        Exit Select
                    Case SaleDisplayColumnDisplayTypeEnum.Weight
                        ' Weight shows only on weight-based lines with a non-zero weight.
                        If Not m_slLine.WeightBased OrElse m_slLine.Weight = 0 Then
                            Return String.Empty
                        End If
                        Exit Select
                End Select

                ' Shows the lower of the two prices: a regular 2.50 against a price-break 2.00
                ' shows 2.00. Both values must convert to Decimal.
                If varValue2 IsNot Nothing AndAlso CType(varValue2, Decimal) < CType(varValue, Decimal) Then
                    varValue = varValue2
                End If

                If Not String.IsNullOrEmpty(m_sdccColumns(intIndex).Format) Then
                    ' Format is a composite format string applied to the single value, such as
                    ' "{0:N2}".
                    Return String.Format(m_sdccColumns(intIndex).Format, varValue)
                Else
                    ' Without a format, the value's own ToString is used, under the current
                    ' culture.
                    Return varValue.ToString
                End If
            End If
        End Function
        ''' <summary>
        ''' Reads a field by column name from the current row version; the result is the boxed field
        ''' value.
        ''' </summary>
        Private Function GetValue(ByVal strField As String) As Object
            Dim varReturn As Object = Nothing

            ' An unknown column, or a null value, gives Nothing.
            If m_slLine.Table.Columns.Contains(strField) AndAlso Not m_slLine.IsNull(strField) Then varReturn = m_slLine(strField)
            Return varReturn
        End Function
        ''' <summary>
        ''' Depth-first search of this item and all its descendants; OnPaint uses it to mark a whole
        ''' top-level group as related to the selection.
        ''' </summary>
        Public Function ContainsIndex(ByVal intIndex As Integer) As Boolean
            If Me.ItemIndex = intIndex Then
                Return True
            Else
                For Each diItem As DisplayItem In Me.Children
                    If diItem.ContainsIndex(intIndex) Then Return True
                Next
                Return False
            End If
        End Function
    End Class

End Class
