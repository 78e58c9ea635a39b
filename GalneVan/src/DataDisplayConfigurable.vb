''' <summary>
''' Component for displaying a list of objects in a customisable format.  The display can be configured to display only visible columns, in the
''' specified order, and with the specified column width (auto-scale or fixed size), alignment and sort indicator.  The heading
''' captions can also be customised.
''' </summary>
<System.ComponentModel.DefaultEvent("SelectedRowChanged")> Public Class DataDisplayConfigurable
    Inherits ScrollableControl

    Public Sub New
        MyBase.New
        DoubleBuffered = False
        ResizeRedraw = True
        ' Whatever the DoubleBuffered = False line above cleared, this SetStyle call runs after it
        ' and turns OptimizedDoubleBuffer back on, together with AllPaintingInWmPaint and
        ' UserPaint. The control therefore paints everything itself in OnPaint, and the
        ' background-erase step is skipped.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer,
                    True
                    )

        ' The scroll extent starts empty. AdjustSize later sets its height when DataList,
        ' RowHeight or ShowHeaders is assigned. The width stays 0, so the control never scrolls
        ' horizontally.
        AutoScrollMinSize = New Size(0, 0)
        ' Writes straight to the base properties, skipping the overriding setters below and their
        ' change test and Invalidate call.
        MyBase.BackColor = Color.FromKnownColor(KnownColor.ControlDark)
        MyBase.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        ' At this point the column collection does not exist yet, because only the Columns getter
        ' creates it. RecalculateWidths therefore returns without laying anything out and without
        ' raising RowLayoutChanged.
        RecalculateWidths
    End Sub

    ''' <summary>
    ''' Allows external code to simulate mouse clicking on the final row that has been added, 
    ''' so that the row is painted as being selected.
    ''' </summary>
    Public Sub SelectLastLine()
        ' When DataList is Nothing or empty, the selection is cleared.
        Dim objRow As Object = If(m_lstDataList Is Nothing OrElse m_lstDataList.Count = 0, Nothing, m_lstDataList(m_lstDataList.Count - 1))
        ' Assigns the field directly instead of going through SelectedRow. The event fires and the
        ' view repaints even when the last row was already selected, or when the list is empty and
        ' the selection becomes Nothing. ScrollToSelected reads the field, so the field has to be
        ' set before it runs.
        m_objSelectedRow = objRow
        ScrollToSelected
        RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(objRow))
        Invalidate
    End Sub

#Region "Members"

#Region "Constants"

    ''' <summary>
    ''' Win32 window style bits applied in CreateParams: the extended control-parent style, the
    ''' plain border style and the client-edge extended style, which CreateParams removes.
    ''' </summary>
    Private Const WS_EX_CONTROLPARENT As Integer = &H10000

    Private Const WS_BORDER As Integer = &H800000
    Private Const WS_EX_CLIENTEDGE As Integer = &H200

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised when a row is clicked on (i.e. when selected row is changed).
    ''' </summary>
    ''' <param name="sender">Event sender.</param>
    ''' <param name="e">Event arguments, containing the newly selected row.</param>
    Public Event SelectedRowChanged(sender As Object, e As SelectedRowChangedEventArgs)

    ''' <summary>
    ''' Raised when a column header is clicked on.
    ''' </summary>
    ''' <param name="sender">Event sender.</param>
    ''' <param name="e">Event arguments, containing the clicked column.</param>
    Public Event HeaderClicked(sender As Object, e As HeaderClickedEventArgs)

    ''' <summary>
    ''' Raised when the row layout changes as a result of column settings.
    ''' </summary>
    ''' <param name="sender">Event sender.</param>
    ''' <param name="e">Event arguments.</param>
    Public Event RowLayoutChanged(sender As Object, e As EventArgs)

#End Region

#Region "Local"

    ''' <summary>
    ''' The row source, held by reference. AdjustSize runs only from property setters, so adding
    ''' items to this list, or removing them, leaves the scroll extent unchanged until DataList,
    ''' RowHeight or ShowHeaders is set again.
    ''' </summary>
    Private WithEvents m_lstDataList As List(Of Object)
    ''' <summary>
    ''' Created lazily by the Columns getter. Being WithEvents, assigning it hooks the handlers
    ''' below, so any change to the collection or to one of its columns reruns the width layout.
    ''' </summary>
    Private WithEvents m_ddccColumns As DataDisplayColumnCollection
    Private m_cHeaderSeparatorColor As Color = Color.FromArgb(-8355712)
    Private m_cRowSeparatorColor As Color = Color.Silver
    Private m_cColumnSeparatorColor As Color = Color.Silver
    Private m_cSelectedItemBackColor As Color = Color.FromKnownColor(KnownColor.Highlight)
    Private m_cSelectedItemForeColor As Color = Color.FromKnownColor(KnownColor.HighlightText)
    Private m_fHeaderFont As Font
    Private m_cHeaderBackColor As Color = Color.FromKnownColor(KnownColor.Window)
    Private m_cHeaderForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    Private m_cRowBackColor As Color = Color.White
    Private m_cRowForeColor As Color = Color.Black
    Private m_cRowBackColorAlternate As Color = Color.FromArgb(-2039584)
    Private m_cRowForeColorAlternate As Color = Color.Black
    Private m_blnShowHeaders As Boolean = False
    ''' <summary>
    ''' The current selection. DrawItem compares it to each row by reference, and Nothing means no
    ''' row is selected.
    ''' </summary>
    Private m_objSelectedRow As Object
    ''' <summary>
    ''' These three sizes are shared by layout, painting, hit testing and scrolling. One row stride
    ''' is RowHeight plus RowSeparatorHeight, which is 33 pixels with the defaults.
    ''' </summary>
    Private m_intPropColumnSeparatorWidth As Integer = 1
    Private m_intPropRowSeparatorHeight As Integer = 1
    Private m_intPropRowHeight As Integer = 32
#End Region

#End Region

#Region "Properties"

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)>
    <System.ComponentModel.MergableProperty(False)>
    Public ReadOnly Property Columns As DataDisplayColumnCollection
        Get
            ' Reading this property is what first creates the collection and attaches its change
            ' handlers.
            If m_ddccColumns Is Nothing Then m_ddccColumns = New DataDisplayColumnCollection
            Return m_ddccColumns
        End Get
    End Property

    <System.ComponentModel.DefaultValue(1),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The width of the column separator.")>
    Public Property ColumnSeparatorWidth As Integer
        Get
            Return m_intPropColumnSeparatorWidth
        End Get
        Set(value As Integer)
            ' OnPaint rebuilds DisplaySizing from this value on every paint, so the drawn layout
            ' follows at once. The ActualWidth and StartPosition values stored on the columns keep
            ' the old layout until RecalculateWidths runs again after a resize or a column change.
            m_intPropColumnSeparatorWidth = value
            Invalidate
        End Set
    End Property

    <System.ComponentModel.DefaultValue(1),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The height of the row separator.")>
    Public Property RowSeparatorHeight As Integer
        Get
            Return m_intPropRowSeparatorHeight
        End Get
        Set(value As Integer)
            ' Painting, hit testing and scrolling read this value each time. The scroll extent
            ' keeps the value AdjustSize last computed until DataList, RowHeight or ShowHeaders is
            ' set again.
            m_intPropRowSeparatorHeight = value
            Invalidate
        End Set
    End Property

    <System.ComponentModel.DefaultValue(32),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The height of each data row.")>
    Public Property RowHeight As Integer
        Get
            Return m_intPropRowHeight
        End Get
        Set(value As Integer)
            ' The scroll extent is recalculated here, and the header band grows with this value.
            m_intPropRowHeight = value
            AdjustSize
            Invalidate
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(DataTable), Nothing),
    System.ComponentModel.Category("Data"),
    System.ComponentModel.Description("The DataTable object to display buttons from.")>
    Public Property DataList As List(Of Object)
        Get
            Return m_lstDataList
        End Get
        Set(value As List(Of Object))
            ' Replacing the list always clears the selection and raises SelectedRowChanged with
            ' Nothing. This happens even if the same list is assigned again or nothing was
            ' selected. AdjustSize then resizes the scroll extent and repaints.
            m_lstDataList = value
            m_objSelectedRow = Nothing
            RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_objSelectedRow))
            AdjustSize
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "FF808080"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The color to use for separating rows.")>
    Public Property HeaderSeparatorColor As Color
        Get
            Return m_cHeaderSeparatorColor
        End Get
        Set(value As Color)
            ' Repaints only on a real change. Color equality also compares whether a colour is
            ' named, so switching between a known colour and a plain colour with the same ARGB
            ' value still counts as a change. The colour setters below follow the same pattern.
            If m_cHeaderSeparatorColor <> value Then
                m_cHeaderSeparatorColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "Silver"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The color to use for separating rows.")>
    Public Property RowSeparatorColor As Color
        Get
            Return m_cRowSeparatorColor
        End Get
        Set(value As Color)
            If m_cRowSeparatorColor <> value Then
                m_cRowSeparatorColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "Silver"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The color to use for separating columns.")>
    Public Property ColumnSeparatorColor As Color
        Get
            Return m_cColumnSeparatorColor
        End Get
        Set(value As Color)
            If m_cColumnSeparatorColor <> value Then
                m_cColumnSeparatorColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "ControlDark"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The background color of the component.")>
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            If MyBase.BackColor <> value Then
                MyBase.BackColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "WindowText"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The foreground color of this component, which is used to display text.")>
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            If MyBase.ForeColor <> value Then
                MyBase.ForeColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "Highlight"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The background color to use for selected item.")>
    Public Property SelectedItemBackColor As Color
        Get
            Return m_cSelectedItemBackColor
        End Get
        Set(value As Color)
            If m_cSelectedItemBackColor <> value Then
                m_cSelectedItemBackColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "HighlightText"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The text color to use for selected item.")>
    Public Property SelectedItemForeColor As Color
        Get
            Return m_cSelectedItemForeColor
        End Get
        Set(value As Color)
            If m_cSelectedItemForeColor <> value Then
                m_cSelectedItemForeColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The font to use for column headers.")>
    Public Property HeaderFont As Font
        Get
            Return m_fHeaderFont
        End Get
        Set(value As Font)
            ' No change test here. Nothing is accepted, and DrawHeader then falls back to the
            ' control's Font.
            m_fHeaderFont = value
            Invalidate
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "Window"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The background color to use for column headers.")>
    Public Property HeaderBackColor As Color
        Get
            Return m_cHeaderBackColor
        End Get
        Set(value As Color)
            If m_cHeaderBackColor <> value Then
                m_cHeaderBackColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "WindowText"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The text color to use for column headers.")>
    Public Property HeaderForeColor As Color
        Get
            Return m_cHeaderForeColor
        End Get
        Set(value As Color)
            If m_cHeaderForeColor <> value Then
                m_cHeaderForeColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "White"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The background color to use for data rows.")>
    Public Property RowBackColor As Color
        Get
            Return m_cRowBackColor
        End Get
        Set(value As Color)
            If m_cRowBackColor <> value Then
                m_cRowBackColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "Black"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The text color to use for data rows.")>
    Public Property RowForeColor As Color
        Get
            Return m_cRowForeColor
        End Get
        Set(value As Color)
            If m_cRowForeColor <> value Then
                m_cRowForeColor = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "FFE0E0E0"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The background color to use for alternate data rows.")>
    Public Property RowBackColorAlternate As Color
        Get
            Return m_cRowBackColorAlternate
        End Get
        Set(value As Color)
            If m_cRowBackColorAlternate <> value Then
                m_cRowBackColorAlternate = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Color), "Black"),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("The text color to use for alternate data rows.")>
    Public Property RowForeColorAlternate As Color
        Get
            Return m_cRowForeColorAlternate
        End Get
        Set(value As Color)
            If m_cRowForeColorAlternate <> value Then
                m_cRowForeColorAlternate = value
                Invalidate
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False),
    System.ComponentModel.Category("Appearance"),
    System.ComponentModel.Description("When true, column headers will be shown.")>
    Public Property ShowHeaders As Boolean
        Get
            Return m_blnShowHeaders
        End Get
        Set(value As Boolean)
            ' Showing the header adds one row stride to the scroll extent, for the header band and
            ' the separator under it. AdjustSize also repaints.
            m_blnShowHeaders = value
            AdjustSize
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden),
    System.ComponentModel.Browsable(False)>
    Public Property SelectedRow As Object
        Get
            Return m_objSelectedRow
        End Get
        Set(value As Object)
            ' Ignores the value if it is already selected, if there is no list, or if the list
            ' does not contain it (Contains uses Equals). Setting Nothing therefore leaves the
            ' selection as it is unless the list holds a Nothing entry. Clicking empty space or
            ' assigning DataList are the ways to clear the selection.
            If m_objSelectedRow IsNot value AndAlso m_lstDataList IsNot Nothing AndAlso m_lstDataList.Contains(value) Then
                m_objSelectedRow = value
                ScrollToSelected
                RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_objSelectedRow))
                Invalidate
            End If
        End Set
    End Property

    ''' <summary>
    ''' Width used for row backgrounds and separator lines. It is taken from the outer Size, less
    ''' the system vertical scroll bar width while that bar is shown. For example, Size.Width 300
    ''' with a 17-pixel bar gives 283.
    ''' </summary>
    Private ReadOnly Property ClientWidth As Integer
        Get
            If VerticalScroll.Visible Then
                Return Size.Width - SystemInformation.VerticalScrollBarWidth
            Else
                Return Size.Width
            End If
        End Get
    End Property

    Private ReadOnly Property HeaderHeight As Integer
        Get
            ' The header band is exactly one row tall. The separator drawn under the header is not
            ' included, so code adding HeaderHeight places row content directly after the band.
            If m_blnShowHeaders Then Return m_intPropRowHeight Else Return 0
        End Get
    End Property

    Private ReadOnly Property ItemsHeight As Integer
        Get
            ' Height left for rows below the header band. OnPaint uses it as the clip height.
            Return ClientSize.Height - HeaderHeight
        End Get
    End Property

#End Region

#Region "Events"

    ''' <summary>
    ''' Every structural change to the collection reruns the layout, which raises RowLayoutChanged,
    ''' and then repaints.
    ''' </summary>
    Private Sub m_sdccColumns_CollectionChanged(sender As Object, e As EventArgs) Handles m_ddccColumns.CollectionChanged
        RecalculateWidths
        Invalidate
    End Sub

    ''' <summary>
    ''' A change to a single column's settings goes through the same relayout and repaint as a
    ''' structural change.
    ''' </summary>
    Private Sub m_sdccColumns_CollectionItemChanged(sender As Object, e As EventArgs) Handles m_ddccColumns.CollectionItemChanged
        RecalculateWidths
        Invalidate
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Adjusts size of this component to accomodate all rows in the underlying data list.
    ''' </summary>
    Private Sub AdjustSize
        ' Content height is one stride per row plus one stride for the header. For example, 10
        ' rows with RowHeight 32, separator 1 and headers shown gives 10*33 + 33 = 363. With no
        ' list, only the header stride or 0 remains.
        Dim intNewHeight As Integer

        If m_lstDataList IsNot Nothing Then intNewHeight = m_lstDataList.Count * (m_intPropRowHeight + m_intPropRowSeparatorHeight)
        If m_blnShowHeaders Then intNewHeight += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
        AutoScrollMinSize = New Size(0, intNewHeight)
        Invalidate
    End Sub

    ''' <summary>
    ''' Lays out the columns into ActualWidth and StartPosition on each column object, so code
    ''' outside the control can read them. It uses the same arithmetic as DisplaySizing but takes
    ''' ClientSize.Width with no scroll bar adjustment.
    ''' </summary>
    Private Sub RecalculateWidths()
        Dim intVisibleColumnCount As Integer
        Dim intAvailableWidth As Integer
        Dim intColumnCounter As Integer
        Dim intRelativeColumnCount As Integer
        Dim intAverageColumnWidth As Integer
        Dim intColumnStart As Integer

        ' There are three passes. The first counts visible columns, the second subtracts fixed
        ' widths, and the third shares what is left equally among auto-size columns and assigns
        ' start positions. For example, width 400, separator 1, a fixed 100-pixel column and two
        ' auto columns: 400 - 2 = 398, then 398 - 100 = 298, so each auto column gets 149 and the
        ' starts are 0, 101 and 251.
        If m_ddccColumns IsNot Nothing Then
            intVisibleColumnCount = 0
            For intColumnCounter = 0 To m_ddccColumns.Count - 1
                If m_ddccColumns(intColumnCounter).Visible Then intVisibleColumnCount += 1
            Next intColumnCounter

            'Initial available width is client width minus all width between columns.
            intAvailableWidth = ClientSize.Width - (m_intPropColumnSeparatorWidth * Math.Max(intVisibleColumnCount - 1, 0))

            For intColumnCounter = 0 To m_ddccColumns.Count - 1
                If m_ddccColumns(intColumnCounter).Visible Then
                    'If column is of fixed width, remove its width from available width.
                    If Not m_ddccColumns(intColumnCounter).AutoSize Then
                        m_ddccColumns(intColumnCounter).ActualWidth = m_ddccColumns(intColumnCounter).Width
                        intAvailableWidth -= m_ddccColumns(intColumnCounter).ActualWidth
                    Else
                        'If column is auto-size, count it in order to calculate average width.
                        intRelativeColumnCount += 1
                    End If
                Else
                    'Ignore and set width = 0 for invisible columns.
                    m_ddccColumns(intColumnCounter).ActualWidth = 0
                End If
            Next

            'Calculate average column with.
            If intRelativeColumnCount > 0 Then
                ' VB's / yields a Double, and assigning it to an Integer rounds half to even. So
                ' 299 shared by two gives 150 each, and the columns together reach one pixel past
                ' the available width. If the fixed widths exceed the width, the average becomes
                ' negative.
                intAverageColumnWidth = intAvailableWidth / intRelativeColumnCount
            Else
                intAverageColumnWidth = 0
            End If

            For intColumnCounter = 0 To m_ddccColumns.Count - 1
                If m_ddccColumns(intColumnCounter).Visible Then
                    'Assign average width to auto-scaled columns.
                    If m_ddccColumns(intColumnCounter).AutoSize Then
                        m_ddccColumns(intColumnCounter).ActualWidth = intAverageColumnWidth
                    End If
                    'Calculate start position.
                    m_ddccColumns(intColumnCounter).StartPosition = intColumnStart
                    'If column is visible, increase start by the column width.
                    intColumnStart += (m_ddccColumns(intColumnCounter).ActualWidth + m_intPropColumnSeparatorWidth)
                Else
                    'Save start position of an invisible column for pixel context menu positioning.
                    m_ddccColumns(intColumnCounter).StartPosition = intColumnStart
                End If
            Next

            ' Need to know in the calling code when layout changes (for resetting scroll positions etc.)
            RaiseEvent RowLayoutChanged(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Determines which DataDisplayColumn header is located at the specified point.  If no column is there, Nothing is 
    ''' returned.
    ''' </summary>
    ''' <param name="intX">X coordinate.</param>
    ''' <param name="intY">Y coordinate.</param>
    ''' <returns />
    Private Function HitTestHeader(intX As Integer, intY As Integer) As DataDisplayColumn
        ' Builds a fresh DisplaySizing so the hit areas match what OnPaint draws. Header cells are
        ' tested at y 0 to RowHeight with no scroll offset, because the header does not scroll.
        ' Both bounds are inclusive, and the first column found in collection order wins.
        Dim dsDisplay As New DisplaySizing(m_ddccColumns, m_intPropColumnSeparatorWidth, m_intPropRowSeparatorHeight, ClientSize.Width, VerticalScroll.Visible)
        Dim rOuter As Rectangle
        Dim intColumnIndex As Integer

        If m_blnShowHeaders Then
            For intColumnIndex = 0 To dsDisplay.Columns.Count - 1
                rOuter = dsDisplay.GetRect(intColumnIndex, 0, m_intPropRowHeight)
                If intY >= rOuter.Top AndAlso intY <= rOuter.Bottom AndAlso intX >= rOuter.Left AndAlso intX <= rOuter.Right Then Return dsDisplay.Columns(intColumnIndex)
            Next intColumnIndex
        End If

        ' Default case: if anything else hit: return nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Determines which row is located at the specified point.  If no row is there, Nothing is 
    ''' returned.
    ''' </summary>
    ''' <param name="intX">X coordinate.</param>
    ''' <param name="intY">Y coordinate.</param>
    ''' <returns />
    Private Function HitTest(intX As Integer, intY As Integer) As Object
        ' Rows are tested in list order from the scrolled top, and both bounds are inclusive, so a
        ' click on the first pixel of a separator selects the row above. With RowHeight 32,
        ' separator 1, headers shown and a scroll position of -66, the first row starts at -34 and
        ' the third row covers y 32 to 64.
        Dim intRowTop As Integer = AutoScrollPosition.Y
        If m_blnShowHeaders Then intRowTop += HeaderHeight
        If m_lstDataList IsNot Nothing Then
            For Each objRow As Object In m_lstDataList
                ' The X coordinate is not checked, because a row spans the full width.
                If intY >= intRowTop AndAlso intY <= intRowTop + m_intPropRowHeight Then Return objRow
                intRowTop += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
            Next objRow
        End If

        ' Default case: if anything else hit: return nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the left button acts. A header hit raises HeaderClicked and leaves the selection
    ''' untouched. Any other click sets the selection to the row under the pointer, or to Nothing
    ''' for space below the last row. It raises SelectedRowChanged even when the row did not change.
    ''' The base call comes last, so MouseClick handlers already see the new selection.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        If (e.Button And MouseButtons.Left) <> 0 Then
            Dim hitHeader As DataDisplayColumn = Me.HitTestHeader(e.X, e.Y)

            If (hitHeader IsNot Nothing) Then
                RaiseEvent HeaderClicked(Me, New HeaderClickedEventArgs(hitHeader))
            Else
                Dim hitRow As Object = Me.HitTest(e.X, e.Y)
                m_objSelectedRow = hitRow
                ScrollToSelected
                RaiseEvent SelectedRowChanged(Me, New SelectedRowChangedEventArgs(m_objSelectedRow))
                Invalidate
            End If
        End If

        MyBase.OnMouseClick(e)
    End Sub

    ''' <summary>
    ''' WM_SETREDRAW with 1 enables redrawing and with 0 disables it. While the thumb is dragged,
    ''' redrawing is switched on just long enough for Refresh to paint synchronously, then switched
    ''' off until the next scroll message. Other scroll types switch it back on and queue a repaint.
    ''' </summary>
    Protected Overrides Sub OnScroll(se As System.Windows.Forms.ScrollEventArgs)
        If se.Type = ScrollEventType.ThumbTrack Then
            SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)
            Refresh
            SendMessage(Me.Handle, WM_SETREDRAW, 0, 0)
        Else
            SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)
            Invalidate
        End If
        MyBase.OnScroll(se)
    End Sub

    Protected Overrides Sub OnSizeChanged(e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        ' Runs after the base call so ClientSize already holds the new size. ResizeRedraw takes
        ' care of the repaint.
        RecalculateWidths
    End Sub

    ''' <summary>
    ''' Draws background for this component, which ensures that the actual display is completely repainted each 
    ''' time, and no flicker is present in the background.
    ''' </summary>
    ''' <param name="e">Event arguments, containing paint details.</param>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' Do NOT call base implementation; we don't want an erase background here.
    End Sub

    ''' <summary>
    ''' Provides the method for painting the component.
    ''' </summary>
    ''' <param name="e">Event arguments, containing paint details.</param>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' The whole frame is composed in an offscreen bitmap in this order: the scrolled rows,
        ' clipped below the header; BackColor below the last row; the fixed header. The bitmap is
        ' then copied to the screen. A new DisplaySizing per paint makes property changes show
        ' without waiting for RecalculateWidths.
        Dim dsDisplay As New DisplaySizing(m_ddccColumns, m_intPropColumnSeparatorWidth, m_intPropRowSeparatorHeight, ClientSize.Width, VerticalScroll.Visible)
        Dim bmpBuffer As Bitmap
        Dim gCanvas As Graphics
        ' intYPos is a row's y in content coordinates, drawn under the scroll translation.
        ' intVirtualYPos is the same row's y on screen. The two always differ by
        ' AutoScrollPosition.Y, which is zero or negative.
        Dim intYPos As Integer = 0
        Dim intVirtualYPos As Integer = AutoScrollPosition.Y
        Dim sgState As Drawing2D.GraphicsContainer
        Dim intGridTop As Integer
        Dim blnAlternate As Boolean = False

        bmpBuffer = New Bitmap(ClientSize.Width, ClientSize.Height, Imaging.PixelFormat.Format32bppArgb)
        Try
            gCanvas = Graphics.FromImage(bmpBuffer)
            Try
                If m_lstDataList IsNot Nothing Then
                    ' The container lets EndContainer undo both the clip and the translation, so
                    ' the background fill and the header are drawn in unscrolled screen
                    ' coordinates.
                    sgState = gCanvas.BeginContainer

                    If m_blnShowHeaders Then
                        intYPos += HeaderHeight
                        intVirtualYPos += HeaderHeight
                        intGridTop = HeaderHeight
                        ' Keeps scrolled rows from drawing over the header band. It is set before
                        ' the translation, so it stays at that screen position.
                        gCanvas.SetClip(New Rectangle(0, HeaderHeight, ClientSize.Width, ItemsHeight))
                    End If

                    ' Shifts all row drawing by the scroll offset. With scroll -66 and header 32,
                    ' the first row is drawn at content y 32 and appears at screen y -34.
                    gCanvas.TranslateTransform(0, AutoScrollPosition.Y)

                    ' Draw the rows.
                    Using cloPen As New Pen(m_cRowSeparatorColor)
                        For Each objRow As Object In m_lstDataList
                            ' Check if within visible range.
                            If intVirtualYPos + m_intPropRowHeight + m_intPropRowSeparatorHeight >= intGridTop Then
                                If intVirtualYPos < ClientSize.Height Then
                                    ' DrawItem advances intYPos by RowHeight through ByRef, so the
                                    ' separator lines drawn next sit directly under the row.
                                    DrawItem(gCanvas, objRow, intYPos, blnAlternate, dsDisplay)

                                    ' Draw row separator.
                                    For intRowSeparatorCounter As Integer = 0 To m_intPropRowSeparatorHeight - 1
                                        ' Draws one horizontal line per pixel of separator height,
                                        ' across ClientWidth.
                                        gCanvas.DrawLine(cloPen, 0, intYPos + intRowSeparatorCounter, ClientWidth, intYPos + intRowSeparatorCounter)
                                    Next

                                    intYPos += m_intPropRowSeparatorHeight
                                    intVirtualYPos += (m_intPropRowHeight + m_intPropRowSeparatorHeight)

                                    blnAlternate = Not blnAlternate

                                    ' Skips the shared advance below, because intYPos has already
                                    ' moved past the row and its separator.
                                    Continue For
                                End If
                            End If

                            ' Rows outside the view are not drawn but still advance both positions
                            ' and flip the alternation. This keeps each row's colour tied to its
                            ' list position, so colours do not shift while scrolling.
                            intYPos += (m_intPropRowHeight + m_intPropRowSeparatorHeight)
                            intVirtualYPos += (m_intPropRowHeight + m_intPropRowSeparatorHeight)

                            blnAlternate = Not blnAlternate
                        Next objRow
                    End Using

                    gCanvas.EndContainer(sgState)
                End If

                ' After the loop, intVirtualYPos is the screen y just below the last row, or the
                ' scroll offset when there is no list. The area from there to the bottom gets
                ' BackColor. The value is clamped at 0 so the rectangle starts inside the bitmap.
                If intVirtualYPos < ClientSize.Height Then
                    If intVirtualYPos < 0 Then intVirtualYPos = 0
                    Using sbBackground As New SolidBrush(BackColor)
                        gCanvas.FillRectangle(sbBackground, New Rectangle(0, intVirtualYPos, ClientWidth, ClientSize.Height - intVirtualYPos))
                    End Using
                End If

                If m_blnShowHeaders Then
                    ' Drawn last and outside the container, so the header ignores scroll and clip
                    ' and covers whatever rows reach the top band.
                    DrawHeader(gCanvas, ClientWidth, dsDisplay)

                    ' Draw separator.
                    Using cloPen As New Pen(m_cHeaderSeparatorColor)
                        For intRowSeparatorCounter As Integer = 0 To m_intPropRowSeparatorHeight - 1
                            ' The separator under the header starts at y = RowHeight and is
                            ' RowSeparatorHeight pixels tall. It fills the gap HeaderHeight leaves
                            ' out.
                            gCanvas.DrawLine(cloPen, 0, m_intPropRowHeight + intRowSeparatorCounter, ClientWidth, m_intPropRowHeight + intRowSeparatorCounter)
                        Next
                    End Using
                End If
            Finally
                gCanvas.Dispose
            End Try

            ' The finished frame is copied once through a Graphics made by CreateGraphics and once
            ' through the Graphics supplied with the paint event.
            Using dr As Graphics = Me.CreateGraphics
                dr.DrawImageUnscaled(bmpBuffer, 0, 0)
            End Using
            e.Graphics.DrawImageUnscaled(bmpBuffer, 0, 0)
        Finally
            bmpBuffer.Dispose
        End Try
    End Sub

    ''' <summary>
    ''' Draws one item using the specified graphics canvas.
    ''' </summary>
    ''' <param name="gCanvas">Canvas to draw on.  This canvas is not disposed.</param>
    ''' <param name="objRow">Data row to draw on the specified canvas.</param>
    ''' <param name="intYPos">Y position.  This value will be incremented by row height on return from this function.</param>
    ''' <param name="blnAlternate">When true, alternative color is used.</param>
    ''' <param name="dsMetrics">Display metrics for this item.</param>
    Private Sub DrawItem(gCanvas As Graphics, objRow As Object, ByRef intYPos As Integer, blnAlternate As Boolean, dsMetrics As DisplaySizing)
        Dim cRowBack As Color
        Dim cRowFore As Color
        Dim intColumnCounter As Integer

        ' Selection, tested by reference identity, takes priority over alternation. Because
        ' OnPaint starts with blnAlternate False, the first list row uses the normal colours and
        ' the second uses the alternate ones.
        If m_objSelectedRow Is objRow Then
            ' Selected row.
            cRowBack = m_cSelectedItemBackColor
            cRowFore = m_cSelectedItemForeColor
        Else
            If blnAlternate Then
                ' Alternate rows.
                cRowBack = m_cRowBackColorAlternate
                cRowFore = m_cRowForeColorAlternate
            Else
                ' Normal rows.
                cRowBack = m_cRowBackColor
                cRowFore = m_cRowForeColor
            End If
        End If

        Using sbItemBack As New SolidBrush(cRowBack)
            Using sbRowFore As New SolidBrush(cRowFore)
                Using sbColumnSep As New SolidBrush(m_cColumnSeparatorColor)
                    Using sbRowSep As New SolidBrush(m_cRowSeparatorColor)
                        ' Cell formats.
                        Using sfLeftAligned As New StringFormat With
                            {
                                .Alignment = StringAlignment.Near,
                                .LineAlignment = StringAlignment.Center,
                                .Trimming = StringTrimming.Character,
                                .FormatFlags = StringFormatFlags.NoWrap
                            }
                            Using sfRightAligned As New StringFormat With
                                {
                                    .Alignment = StringAlignment.Far,
                                    .LineAlignment = StringAlignment.Center,
                                    .Trimming = StringTrimming.Character,
                                    .FormatFlags = StringFormatFlags.NoWrap
                                }
                                Using sfEllipsis As New StringFormat With
                                    {
                                        .Alignment = StringAlignment.Near,
                                        .LineAlignment = StringAlignment.Center,
                                        .Trimming = StringTrimming.EllipsisCharacter,
                                        .FormatFlags = StringFormatFlags.NoWrap
                                    }
                                    ' Background.
                                    gCanvas.FillRectangle(sbItemBack, New Rectangle(0, intYPos, ClientWidth, m_intPropRowHeight))

                                    ' Text.
                                    For intColumnCounter = 0 To If(m_ddccColumns Is Nothing, 0, m_ddccColumns.Count) - 1
                                        ' The collection index serves both for the text and for
                                        ' the DisplaySizing rectangle, because DisplaySizing keeps
                                        ' hidden columns at the same indexes. When Columns is
                                        ' Nothing, the loop bound is -1 and no text is drawn.
                                        If m_ddccColumns(intColumnCounter).Visible Then
                                            Using sfAlignment As New StringFormat
                                                sfAlignment.Alignment = m_ddccColumns(intColumnCounter).Alignment
                                                sfAlignment.LineAlignment = StringAlignment.Center
                                                sfAlignment.Trimming = StringTrimming.Character
                                                sfAlignment.FormatFlags = StringFormatFlags.NoWrap
                                                ' Text uses the control's Font and the column's
                                                ' Alignment, centred vertically. It is clipped to
                                                ' the cell rectangle, and NoWrap with character
                                                ' trimming keeps it on one line, cut at the cell
                                                ' edge.
                                                gCanvas.DrawString(GetDisplayText(objRow, intColumnCounter), Font, sbRowFore, dsMetrics.GetRect(intColumnCounter, intYPos, m_intPropRowHeight), sfAlignment)
                                            End Using
                                        End If
                                    Next intColumnCounter

                                    ' Column separators.
                                    gCanvas.FillRectangle(sbRowSep, New Rectangle(0, intYPos, ClientWidth, m_intPropRowSeparatorHeight))
                                    ' The band filled just above paints the row-separator colour
                                    ' over the top RowSeparatorHeight pixels of the row. This loop
                                    ' then fills the gaps between visible columns for the full row
                                    ' height.
                                    For Each rSeparator As Rectangle In dsMetrics.GetSeparatorList(intYPos, m_intPropRowHeight)
                                        gCanvas.FillRectangle(sbColumnSep, rSeparator)
                                    Next rSeparator

                                    ' Moves the caller's position to the bottom of the row, where
                                    ' OnPaint draws the separator.
                                    intYPos += m_intPropRowHeight
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Sub

    Private Sub DrawHeader(gCanvas As Graphics, intWidth As Integer, dsMetrics As DisplaySizing)
        ' Falls back to the control's Font when no header font has been set.
        Dim ftHeader As Font = If(m_fHeaderFont Is Nothing, Font, m_fHeaderFont)
        Dim intColumnCounter As Integer
        Dim ddcColumn As DataDisplayColumn

        Using sbHeaderBack As New SolidBrush(m_cHeaderBackColor)
            Using sbHeaderFore As New SolidBrush(m_cHeaderForeColor)
                Using sbSeparator As New SolidBrush(m_cColumnSeparatorColor)
                    ' Background.
                    gCanvas.FillRectangle(sbHeaderBack, New Rectangle(0, 0, intWidth, m_intPropRowHeight))

                    ' Text.
                    If m_ddccColumns IsNot Nothing Then
                        Dim rTextDisplay As Rectangle
                        For intColumnCounter = 0 To m_ddccColumns.Count - 1
                            ddcColumn = m_ddccColumns(intColumnCounter)
                            If ddcColumn.Visible Then
                                rTextDisplay = dsMetrics.GetRect(intColumnCounter, 0, m_intPropRowHeight)
                                ' A column with a sort direction gets a square as wide as
                                ' RowHeight at the right end of its cell for the arrow, and its
                                ' caption area shrinks by that amount. For example, a 149-pixel
                                ' cell with RowHeight 32 leaves 117 pixels for the caption.
                                If ddcColumn.SortIndicator IsNot Nothing Then
                                    DrawSortArrow(gCanvas, New Rectangle(rTextDisplay.Right - m_intPropRowHeight, rTextDisplay.Y, m_intPropRowHeight, rTextDisplay.Height),
                                                  sbHeaderFore, ddcColumn.SortIndicator)
                                    rTextDisplay = New Rectangle(rTextDisplay.X, rTextDisplay.Y, rTextDisplay.Width - m_intPropRowHeight, rTextDisplay.Height)
                                End If
                                Using sfAlignment As New StringFormat
                                    sfAlignment.Alignment = m_ddccColumns(intColumnCounter).Alignment
                                    sfAlignment.LineAlignment = StringAlignment.Center
                                    sfAlignment.Trimming = StringTrimming.Character
                                    sfAlignment.FormatFlags = StringFormatFlags.NoWrap
                                    gCanvas.DrawString(m_ddccColumns(intColumnCounter).Caption, ftHeader, sbHeaderFore, rTextDisplay, sfAlignment)
                                End Using
                            End If
                        Next intColumnCounter
                    End If

                    ' Column separators.
                    For Each rSeparator As Rectangle In dsMetrics.GetSeparatorList(0, m_intPropRowHeight)
                        gCanvas.FillRectangle(sbSeparator, rSeparator)
                    Next rSeparator
                End Using
            End Using
        End Using
    End Sub

    Private Sub DrawSortArrow(gCanvas As Graphics, rRect As Rectangle, bBrush As Brush, lstDirection As ComponentModel.ListSortDirection)
        Dim arrpntVertices As Point() = Nothing
        ' The arrow occupies the middle half of the square. For example, a 32x32 square at (220,
        ' 0) gives a 16x16 indicator at (228, 8). The divisions produce Doubles that are rounded
        ' to Integer.
        Dim rIndicatorRect As Rectangle = New Rectangle(rRect.X + rRect.Width / 4, rRect.Y + rRect.Height / 4, rRect.Width / 2, rRect.Height / 2)

        Select Case lstDirection
            Case ComponentModel.ListSortDirection.Ascending
                ' Ascending is an upward triangle, with its base on the bottom edge and its apex
                ' at the top centre. Descending mirrors it.
                arrpntVertices = {
                    New Point(rIndicatorRect.Left, rIndicatorRect.Bottom),
                    New Point(CInt(rIndicatorRect.Left + rIndicatorRect.Width / 2), rIndicatorRect.Top),
                    New Point(rIndicatorRect.Right, rIndicatorRect.Bottom)
                }
            Case ComponentModel.ListSortDirection.Descending
                arrpntVertices = {
                    New Point(rIndicatorRect.Left, rIndicatorRect.Top),
                    New Point(rIndicatorRect.Right, rIndicatorRect.Top),
                    New Point(CInt(rIndicatorRect.Left + rIndicatorRect.Width / 2), rIndicatorRect.Bottom)
                }
        End Select

        ' Any direction other than the two handled leaves the vertices as Nothing, so nothing is
        ' drawn.
        If arrpntVertices IsNot Nothing Then gCanvas.FillPolygon(bBrush, arrpntVertices)
    End Sub

#Region "CreateParams override."

    ''' <summary>
    ''' Read when the window handle is created. It adds the control-parent extended style, removes
    ''' the sunken client edge and adds a plain single-line border.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cpForm As CreateParams = MyBase.CreateParams

            cpForm.ExStyle = cpForm.ExStyle Or Me.WS_EX_CONTROLPARENT
            cpForm.ExStyle = cpForm.ExStyle And Not Me.WS_EX_CLIENTEDGE
            cpForm.Style = cpForm.Style Or Me.WS_BORDER

            Return cpForm
        End Get
    End Property

#End Region

#Region "Selected row scrolling."

    Private Sub ScrollToSelected()
        ' Does nothing when there is no selection. IndexOf matches with Equals and returns the
        ' first match, so if the same object appears twice the view scrolls to the earlier entry.
        If m_objSelectedRow IsNot Nothing Then ScrollToVisible(m_lstDataList.IndexOf(m_objSelectedRow))
    End Sub

    Private Sub ScrollToVisible(intRowIndex As Integer)
        ' The first visible row index is the scroll distance divided by the stride, rounded up.
        ' The last uses the visible row area. For example, with stride 33, scroll -66,
        ' ClientSize.Height 200 and header 32: first = 66/33 = 2, and last = floor((66 + 200 - 32
        ' - 32 + 1 + 1) / 33) = floor(204/33) = 6.
        Dim intFirstVisible As Integer = Math.Ceiling(-AutoScrollPosition.Y / (m_intPropRowHeight + m_intPropRowSeparatorHeight))
        Dim intLastVisible As Integer = Math.Floor((-AutoScrollPosition.Y + ClientSize.Height - HeaderHeight - m_intPropRowHeight + m_intPropRowSeparatorHeight + 1) / (m_intPropRowHeight + m_intPropRowSeparatorHeight))
        Dim intPageHeight As Integer = ClientSize.Height - HeaderHeight
        Dim intStart As Integer = intRowIndex * (m_intPropRowHeight + m_intPropRowSeparatorHeight)
        Dim intEnd As Integer = intStart + m_intPropRowHeight
        ' A row above the view is scrolled so its top meets the top of the row area. A row below
        ' is scrolled so its bottom meets the bottom of the control. Anything in between is left
        ' alone. Continuing the example, row 8 (start 264, end 296) scrolls to 296 - 168 = 128,
        ' and row 1 scrolls to 33. AutoScrollPosition is set with positive values but reads back
        ' negative.
        If intRowIndex < intFirstVisible Then
            AutoScrollPosition = New Point(0, intStart)
        ElseIf intRowIndex > intLastVisible Then
            AutoScrollPosition = New Point(0, intEnd - intPageHeight)
        End If
    End Sub

#End Region

#Region "GetDisplayText"

    ''' <summary>
    ''' Looks up a public property of the row's runtime type by the column's DataMember. An empty
    ''' member, an unknown name or a Nothing value gives an empty string. Otherwise Format is used
    ''' as a composite format string: for example "{0:N2}" with 3.14159 gives "3.14" in the current
    ''' culture. Without Format, ToString is used.
    ''' </summary>
    Private Function GetDisplayText(objData As Object, intIndex As Integer) As String
        Dim strPropName As String = m_ddccColumns(intIndex).DataMember
        Dim objValue As Object = Nothing
        Dim prpField As System.Reflection.PropertyInfo

        If Not String.IsNullOrEmpty(strPropName) Then
            prpField = objData.GetType.GetProperty(strPropName)
            If prpField IsNot Nothing Then objValue = prpField.GetValue(objData, Nothing)
        End If

        If objValue Is Nothing Then Return String.Empty

        If Not String.IsNullOrEmpty(m_ddccColumns(intIndex).Format) Then
            Return String.Format(m_ddccColumns(intIndex).Format, objValue)
        Else
            Return objValue.ToString
        End If
    End Function

#End Region

#End Region

#Region "Classes"

    ''' <summary>
    ''' A snapshot of the column layout built for each paint or header hit test. It holds the column
    ''' objects plus parallel arrays of start, width and visibility, indexed like the collection.
    ''' Unlike RecalculateWidths it writes nothing back to the columns.
    ''' </summary>
    Private Class DisplaySizing

        Private _Columns() As DataDisplayColumn
        Private _Starts() As Integer
        Private _Widths() As Integer
        Private _Visibility() As Boolean
        Private _Count As Integer
        Private _ColumnSepWidth As Integer
        Private _RowSepHeight As Integer

        Public ReadOnly Property Columns As DataDisplayColumn()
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
            Set(value As Integer)
                _ColumnSepWidth = value
            End Set
        End Property

        Public Property RowSepHeight As Integer
            Get
                Return _RowSepHeight
            End Get
            Set(value As Integer)
                _RowSepHeight = value
            End Set
        End Property

        Public ReadOnly Property FullWidth As Integer
            Get
                ' The right edge of the last column in collection order, counted even when that
                ' column is hidden and has width 0.
                Return Starts(Starts.Length - 1) + Widths(Starts.Length - 1)
            End Get
        End Property

        Public Sub New(ddccColumns As DataDisplayColumnCollection, intColumnSepWidth As Integer, intRowSepHeight As Integer, intClientWidth As Integer, blnScrollVisible As Boolean)
            Dim intVisibleColumnCount As Integer
            Dim intColumnStart(), intColumnWidth() As Integer
            Dim blnVisibility() As Boolean
            Dim intAverageColumnWidth, intRelativeColumnCount, intColumnCounter As Integer
            Dim intAvailableWidth As Integer
            Dim intCurrentStart As Integer

            ' With no collection, every array is empty, so GetSeparatorList returns an empty list
            ' and no cell rectangles exist.
            If ddccColumns IsNot Nothing Then
                ReDim intColumnStart(0 To ddccColumns.Count - 1)
                ReDim intColumnWidth(0 To ddccColumns.Count - 1)
                ReDim blnVisibility(0 To ddccColumns.Count - 1)

                If blnScrollVisible Then
                    intAvailableWidth -= SystemInformation.VerticalScrollBarWidth
                End If

                intVisibleColumnCount = 0
                For intColumnCounter = 0 To ddccColumns.Count - 1
                    If ddccColumns(intColumnCounter).Visible Then intVisibleColumnCount += 1
                Next intColumnCounter

                'Initial available width is client width minus all width between columns.
                intAvailableWidth = intClientWidth - (intColumnSepWidth * Math.Max(intVisibleColumnCount - 1, 0))

                For intColumnCounter = 0 To ddccColumns.Count - 1
                    If ddccColumns(intColumnCounter).Visible Then
                        'If column is of fixed width, remove its width from available width.
                        If Not ddccColumns(intColumnCounter).AutoSize Then
                            intColumnWidth(intColumnCounter) = ddccColumns(intColumnCounter).Width
                            intAvailableWidth -= intColumnWidth(intColumnCounter)
                        Else
                            'If column is auto-size, count it in order to calculate average width.
                            intRelativeColumnCount += 1
                        End If
                        blnVisibility(intColumnCounter) = True
                    Else
                        'Ignore and set width = 0 for invisible columns.
                        intColumnWidth(intColumnCounter) = 0
                        blnVisibility(intColumnCounter) = False
                    End If
                Next

                'Calculate average column with.
                If intRelativeColumnCount > 0 Then
                    ' VB's / gives a Double here too, and it is rounded half to even when stored,
                    ' as in RecalculateWidths.
                    intAverageColumnWidth = intAvailableWidth / intRelativeColumnCount
                Else
                    intAverageColumnWidth = 0
                End If

                For intColumnCounter = 0 To ddccColumns.Count - 1
                    If ddccColumns(intColumnCounter).Visible Then
                        'Assign average width to auto-scaled columns.
                        If ddccColumns(intColumnCounter).AutoSize Then
                            intColumnWidth(intColumnCounter) = intAverageColumnWidth
                        End If
                        'Calculate start position.
                        intColumnStart(intColumnCounter) = intCurrentStart
                        'If column is visible, increase start by the column width.
                        intCurrentStart += intColumnWidth(intColumnCounter) + intColumnSepWidth
                    Else
                        'Save start position of an invisible column for pixel context menu positioning.
                        intColumnStart(intColumnCounter) = intCurrentStart
                    End If
                Next

                With Me
                    ' Arrays are indexed like the collection, so GetRect and GetSeparatorList can
                    ' use collection indexes directly.
                    ._Columns = ddccColumns.ToArray
                    ._Starts = intColumnStart
                    ._Widths = intColumnWidth
                    ._Visibility = blnVisibility
                    ._Count = ddccColumns.Count
                    .ColumnSepWidth = intColumnSepWidth
                    .RowSepHeight = intRowSepHeight
                End With
            Else
                With Me
                    ._Columns = New DataDisplayColumn() {}
                    ._Starts = New Integer() {}
                    ._Widths = New Integer() {}
                    ._Visibility = New Boolean() {}
                    ._Count = 0
                    .ColumnSepWidth = intColumnSepWidth
                    .RowSepHeight = intRowSepHeight
                End With
            End If
        End Sub

        Public Function GetRect(intIndex As Integer, intTop As Integer, intHeight As Integer) As Rectangle
            ' Returns the cell rectangle for a column at the caller's top and height. A hidden
            ' column yields width 0 at the position where the next visible column starts.
            Return New Rectangle(Starts(intIndex), intTop, Widths(intIndex), intHeight)
        End Function

        Public Function GetSeparatorList(intTop As Integer, intHeight As Integer) As List(Of Rectangle)
            Dim lstRetValue As New List(Of Rectangle)
            Dim blnFirst As Boolean = True
            Dim intColumnCounter As Integer

            ' Adds one separator in front of each visible column except the first, in the gap
            ' ending at that column's start. Hidden columns are skipped, so they add no extra
            ' separator. Starts 0, 101 and 251 with separator 1 give separators at x 100 and 250.
            For intColumnCounter = 0 To Columns.Length - 1
                If Visibility(intColumnCounter) Then
                    If Not blnFirst Then
                        lstRetValue.Add(New Rectangle(Starts(intColumnCounter) - ColumnSepWidth, intTop, ColumnSepWidth, intHeight))
                    End If
                    blnFirst = False
                End If
            Next intColumnCounter

            Return lstRetValue
        End Function

    End Class

    ''' <summary>
    ''' Carries the new selection, which is Nothing when a click hit no row or the list was
    ''' replaced.
    ''' </summary>
    Public Class SelectedRowChangedEventArgs
        Inherits EventArgs

        Private _SelectedRow As Object

        Public ReadOnly Property SelectedRow As Object
            Get
                Return _SelectedRow
            End Get
        End Property

#Region "Constructors"

        ''' <summary>
        ''' Initialises a new instance of this class.
        ''' </summary>
        ''' <param name="objSelectedRow">Selected row.</param>
        Public Sub New(objSelectedRow As Object)
            MyBase.New

            _SelectedRow = objSelectedRow
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Carries the column whose header cell was clicked.
    ''' </summary>
    Public Class HeaderClickedEventArgs
        Inherits EventArgs

        Private _Column As DataDisplayColumn

        Public ReadOnly Property Column As DataDisplayColumn
            Get
                Return _Column
            End Get
        End Property

        Public Sub New(ddcColumn As DataDisplayColumn)
            MyBase.New

            _Column = ddcColumn
        End Sub

    End Class

#End Region

#Region "MS Windows Calls"

    Private Declare Function LockWindowUpdate Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean
    ''' <summary>
    ''' Window message number for WM_SETREDRAW, which OnScroll sends with wParam 1 or 0.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = 11

    ''' <summary>
    ''' Win32 SendMessage declaration, which OnScroll uses to switch redrawing on and off. Its
    ''' lParam is always passed as zero there.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    End Function

#End Region

End Class
