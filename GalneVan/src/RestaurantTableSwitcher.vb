' Draws a restaurant's tables as a scrollable column or row of buttons, lets the user pick one by
' clicking, and adds a design-time drop-down for choosing the selected table. Changes to the table
' collection arrive through its events and go to AdjustSize, which resets the scroll extent and
' repaints. OnPaint, HitTest and ScrollToVisible each walk Tables in the same order and give a
' slot only to the tables that are shown, so a button's drawn position, its clickable area and its
' scroll target stay in step. A left click runs HitTest, sets SelectedTable, which raises
' SelectedTableChanged, then raises TableClicked and scrolls the choice into view. The editor
' fills a list from the Tables of the instance being edited and returns the picked table.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.Windows.Forms.Design


''' <summary>
''' DefaultEvent makes the designer wire TableClicked when the control is double-clicked.
''' </summary>
<DefaultEvent("TableClicked")> Public Class RestaurantTableSwitcher
    Inherits System.Windows.Forms.ScrollableControl

    ' Delegates
    Public Delegate Sub TableClickedEventHandler(ByVal sender As Object, ByVal e As RestarauntTableEventArgs)
    ''' <summary>
    ''' Both delegates receive a RestarauntTableEventArgs that carries the table involved.
    ''' </summary>
    Public Delegate Sub SelectedTableChangedEventHandler(ByVal sender As Object, ByVal e As RestarauntTableEventArgs)
    ' Events
    Public Event TableClicked As TableClickedEventHandler
    ''' <summary>
    ''' SelectedTableChanged is raised on every assignment to SelectedTable, including a repeat of
    ''' the same table and Nothing.
    ''' </summary>
    Public Event SelectedTableChanged As SelectedTableChangedEventHandler
    ' Private variables
    Private m_cActiveForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    Private m_cActiveBackColor As Color = Color.FromKnownColor(KnownColor.Window)
    ''' <summary>
    ''' The has-sale colours are used for unselected tables whose HasSale is True.
    ''' </summary>
    Private m_cHasSaleForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    Private m_cHasSaleBackColor As Color = Color.FromKnownColor(KnownColor.Window)
    ''' <summary>
    ''' The plain table colours only show when HideTablesWithoutSale is False, because only then are
    ''' tables without a sale drawn.
    ''' </summary>
    Private m_cTableForeColor As Color = Color.FromKnownColor(KnownColor.WindowText)
    Private m_cTableBackColor As Color = Color.FromKnownColor(KnownColor.Window)
    ''' <summary>
    ''' ButtonSize is each button's extent along the orientation axis and the per-button step of the
    ''' scroll extent. At 0 the extent is 0 and HitTest can match no button, because its range is
    ''' empty.
    ''' </summary>
    Private m_intButtonSize As Integer = 25
    ''' <summary>
    ''' Hiding is on by default, so a new switcher shows only tables with a sale.
    ''' </summary>
    Private m_blnHideTablesWithoutSale As Boolean = True
    Private m_rtsoeOrientation As RestaurantTableSwitcherOrientationEnum = RestaurantTableSwitcherOrientationEnum.Vertical
    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive the collection's change events.
    ''' </summary>
    Private WithEvents m_rtcTables As New RestaurantTableCollection
    ''' <summary>
    ''' The selection is held by reference; painting and removal compare it with Is.
    ''' </summary>
    Private m_rtSelectedTable As RestaurantTable
    ' Properties
    <DefaultValue(GetType(Color), "WindowText"), Category("Appearance"), Description("The foreground color to use for the active table.")> Public Property ActiveForeColor() As Color
        Get
            Return (m_cActiveForeColor)
        End Get
        Set(ByVal Value As Color)
            ' Repaints only when the value really changes.
            If Not Object.Equals(m_cActiveForeColor, Value) Then
                m_cActiveForeColor = Value
                Call Me.Invalidate()
            End If
        End Set
    End Property
    <DefaultValue(GetType(Color), "Window"), Category("Appearance"), Description("The text color to use for the active table.")> Public Property ActiveBackColor() As Color
        Get
            Return (m_cActiveBackColor)
        End Get
        Set(ByVal Value As Color)
            If Not Object.Equals(m_cActiveBackColor, Value) Then
                m_cActiveBackColor = Value
                Call Me.Invalidate()
            End If
        End Set
    End Property
    <DefaultValue(GetType(Color), "WindowText"), Category("Appearance"), Description("The foreground color to use for tables with an associated sale.")> Public Property HasSaleForeColor() As Color
        Get
            Return (m_cHasSaleForeColor)
        End Get
        Set(ByVal Value As Color)
            If Not Object.Equals(m_cHasSaleForeColor, Value) Then
                m_cHasSaleForeColor = Value
                Call Me.Invalidate()
            End If
        End Set
    End Property
    <DefaultValue(GetType(Color), "Window"), Category("Appearance"), Description("The text color to use for tables with an associated sale.")> Public Property HasSaleBackColor() As Color
        Get
            Return (m_cHasSaleBackColor)
        End Get
        Set(ByVal Value As Color)
            If Not Object.Equals(m_cHasSaleBackColor, Value) Then
                m_cHasSaleBackColor = Value
                Call Me.Invalidate()
            End If
        End Set
    End Property
    <DefaultValue(GetType(Color), "WindowText"), Category("Appearance"), Description("The foreground color to use for tables without an associated sale.")> Public Property TableForeColor() As Color
        Get
            Return (m_cTableForeColor)
        End Get
        Set(ByVal Value As Color)
            If Not Object.Equals(m_cTableForeColor, Value) Then
                m_cTableForeColor = Value
                Call Me.Invalidate()
            End If
        End Set
    End Property
    <DefaultValue(GetType(Color), "Window"), Category("Appearance"), Description("The text color to use for tables without an associated sale.")> Public Property TableBackColor() As Color
        Get
            Return (m_cTableBackColor)
        End Get
        Set(ByVal Value As Color)
            If Not Object.Equals(m_cTableBackColor, Value) Then
                m_cTableBackColor = Value
                Call Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The default ControlDark matches the constructor, and OnPaint clears its bitmap with this
    ''' colour.
    ''' </summary>
    <DefaultValue(GetType(Color), "ControlDark"), Category("Appearance"), Description("The background color of the component.")> Public Overrides Property BackColor() As Color
        Get
            Return (MyBase.BackColor)
        End Get
        Set(ByVal Value As Color)
            If Not Object.Equals(MyBase.BackColor, Value) Then
                MyBase.BackColor = Value
                Call Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The scroll extent is count times ButtonSize, so it is recomputed before repainting.
    ''' </summary>
    <DefaultValue(25), Category("Appearance"), Description("The width/height of each table button in the list. Actial size depends on Orientation value.")> Public Property ButtonSize() As Integer
        Get
            Return (m_intButtonSize)
        End Get
        Set(ByVal Value As Integer)
            If Not Object.Equals(m_intButtonSize, Value) Then
                m_intButtonSize = Value
                Call Me.AdjustSize()
                Call Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Toggling this changes which tables take a slot, so both the scroll extent and the layout
    ''' change.
    ''' </summary>
    Public Property HideTablesWithoutSale() As Boolean
        Get
            Return (m_blnHideTablesWithoutSale)
        End Get
        Set(ByVal Value As Boolean)
            If Not Object.Equals(m_blnHideTablesWithoutSale, Value) Then
                m_blnHideTablesWithoutSale = Value
                Call Me.AdjustSize()
                Call Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Orientation chooses which axis the scroll extent and the button step lie on.
    ''' </summary>
    <DefaultValue(GetType(RestaurantTableSwitcherOrientationEnum), "Vertical"), Category("Appearance"), Description("The orientation to display the table list.")> Public Property Orientation() As RestaurantTableSwitcherOrientationEnum
        Get
            Return (m_rtsoeOrientation)
        End Get
        Set(ByVal Value As RestaurantTableSwitcherOrientationEnum)
            If Not Object.Equals(m_rtsoeOrientation, Value) Then
                m_rtsoeOrientation = Value
                Call Me.AdjustSize()
                Call Me.Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Content serialization makes the designer write the collection's items. The property is
    ''' read-only, so the instance that the WithEvents handlers listen to is never replaced.
    ''' </summary>
    <Category("Data"), Description("The list of tables available at the restaurant."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> Public ReadOnly Property Tables() As RestaurantTableCollection
        Get
            Return (m_rtcTables)
        End Get
    End Property
    ''' <summary>
    ''' The setter does not check that the table is in Tables. The Editor attribute gives a
    ''' drop-down list in the property grid.
    ''' </summary>
    <Category("Data"), Description("The currently active table."), Editor(GetType(RestaurantTableSwitcherSelectedTableEditor), GetType(UITypeEditor))> Public Property SelectedTable() As RestaurantTable
        Get
            Return (m_rtSelectedTable)
        End Get
        Set(ByVal Value As RestaurantTable)
            m_rtSelectedTable = Value
            RaiseEvent SelectedTableChanged(Me, New RestarauntTableEventArgs(Value))
            Call Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Overloads hides the base Enabled so that a change also repaints. When disabled, every shown
    ''' button is drawn in the Disabled state.
    ''' </summary>
    <DefaultValue(True), Category("Behavior"), Description("Indicates whether the control is enabled.")> Public Overloads Property Enabled() As Boolean
        Get
            Return (MyBase.Enabled)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
            Call Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' In vertical mode a button fills the client width, and in horizontal mode it is ButtonSize
    ''' wide. The final Return covers values outside the enum.
    ''' </summary>
    Private ReadOnly Property ButtonWidth() As Integer
        Get
            Select Case m_rtsoeOrientation
                Case RestaurantTableSwitcherOrientationEnum.Vertical
                    Return (Me.ClientSize.Width)
                Case RestaurantTableSwitcherOrientationEnum.Horizontal
                    Return (m_intButtonSize)
            End Select
            Return (Me.ClientSize.Width)
        End Get
    End Property
    ''' <summary>
    ''' In vertical mode a button is ButtonSize high, and in horizontal mode it fills the client
    ''' height. The final Return covers values outside the enum.
    ''' </summary>
    Private ReadOnly Property ButtonHeight() As Integer
        Get
            Select Case m_rtsoeOrientation
                Case RestaurantTableSwitcherOrientationEnum.Vertical
                    Return (m_intButtonSize)
                Case RestaurantTableSwitcherOrientationEnum.Horizontal
                    Return (Me.ClientSize.Height)
            End Select
            Return (m_intButtonSize)
        End Get
    End Property
    ''' <summary>
    ''' Counts tables with a sale whatever the hiding setting; for example, 5 tables of which 2 have
    ''' a sale gives 2. AdjustSize uses this when hiding is on.
    ''' </summary>
    Public ReadOnly Property NumberOfActiveTables() As Integer
        Get
            Dim NumberOfTables As Integer
            For Each t As RestaurantTable In m_rtcTables
                If t.HasSale Then
                    NumberOfTables += 1
                End If
            Next
            Return NumberOfTables
        End Get
    End Property
    ' Methods and event handlers
    Public Sub New()
        ' The DoubleBuffered property works through the same style flags, so the later SetStyle
        ' calls turn OptimizedDoubleBuffer back on. OnPaint also composes each frame in its own
        ' bitmap.
        Me.DoubleBuffered = False
        ' ResizeRedraw repaints everything on resize, which is needed because buttons stretch to
        ' the client width or height.
        Me.ResizeRedraw = True
        Call Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Call Me.SetStyle(ControlStyles.UserPaint, True)
        Call Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        ' Starts with no scroll extent until tables are added.
        Me.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        ' Set through MyBase so the overridden BackColor setter's Invalidate is not run during
        ' construction.
        MyBase.BackColor = Color.FromKnownColor(KnownColor.ControlDark)
        MyBase.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
    End Sub
    ''' <summary>
    ''' Any change to the set of tables changes the shown count, so the extent is recomputed.
    ''' </summary>
    Private Sub m_rtcTables_CollectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_rtcTables.CollectionChanged
        Call Me.AdjustSize()
        Call Me.Invalidate()
    End Sub
    ''' <summary>
    ''' A change reported for a single item can change whether it is shown, so the extent is
    ''' recomputed here as well.
    ''' </summary>
    Private Sub m_rtcTables_CollectionItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_rtcTables.CollectionItemChanged
        Call Me.AdjustSize()
        Call Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Removing the selected table clears the selection, which raises SelectedTableChanged with
    ''' Nothing.
    ''' </summary>
    Private Sub m_rtcTables_ItemRemoved(ByVal sender As Object, ByVal e As RestaurantTableCollection.RestarauntTableCollectionItemEventArgs) Handles m_rtcTables.ItemRemoved
        If e.Table Is m_rtSelectedTable Then Me.SelectedTable = Nothing
    End Sub
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        ' Only the left button selects; other buttons still reach the base handler below.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' e.X and e.Y are client coordinates; HitTest applies the scroll offset itself.
            Dim rtTable As RestaurantTable = HitTest(e.X, e.Y)
            If rtTable IsNot Nothing Then
                ' The order is SelectedTableChanged, then TableClicked, then scrolling; clicks on
                ' empty space change nothing.
                Me.SelectedTable = rtTable
                RaiseEvent TableClicked(Me, New RestarauntTableEventArgs(rtTable))
                ScrollToActive()
            End If
        End If
        MyBase.OnMouseClick(e)
    End Sub
    ''' <summary>
    ''' Left empty because OnPaint covers the whole client area with its bitmap, which avoids a
    ''' separate background pass.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Don't paint the background
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim intButtonWidth, intButtonHeight As Integer
        Dim intXOffset, intYOffset As Integer
        Dim intX, intY As Integer
        Dim rtCurTable As RestaurantTable
        ' These values are replaced in every branch of the Select below.
        intButtonWidth = Me.ButtonWidth
        intButtonHeight = Me.ButtonHeight
        Select Case m_rtsoeOrientation
            Case RestaurantTableSwitcherOrientationEnum.Vertical
                intButtonWidth = Me.ClientSize.Width
                intButtonHeight = m_intButtonSize
                intXOffset = 0
                intYOffset = m_intButtonSize
            Case RestaurantTableSwitcherOrientationEnum.Horizontal
                intButtonWidth = m_intButtonSize
                intButtonHeight = Me.ClientSize.Height
                intXOffset = m_intButtonSize
                intYOffset = 0
            Case Else
                intButtonWidth = Me.ClientSize.Width
                intButtonHeight = m_intButtonSize
                intXOffset = 0
                intYOffset = m_intButtonSize
        End Select
        ' AutoScrollPosition is zero or negative when scrolled, so starting here shifts every
        ' slot. Scrolled down by 50 with ButtonSize 25, the first button is drawn at y = -50 and
        ' the third at y = 0.
        intX = Me.AutoScrollPosition.X
        intY = Me.AutoScrollPosition.Y
        ' The frame is drawn into a client-sized bitmap and copied to the screen in one call.
        Using bmpDB As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmpDB)
                Call g.Clear(MyBase.BackColor)
                ' Every shown table is rendered, including those scrolled out of view; the bitmap
                ' bounds clip them.
                For Each rtCurTable In Me.Tables
                    ' This filter matches HitTest and ScrollToVisible; the position advances only
                    ' for shown tables.
                    If rtCurTable.HasSale OrElse m_blnHideTablesWithoutSale = False Then
                        ' The disabled state takes precedence over selection and sale status, and
                        ' uses the same colours, Color.Red and 3 that the selected button uses.
                        If Me.Enabled = False Then
                            SimpleButton.RenderButton(g, rtCurTable.Name, Me.Font, New Rectangle(intX, intY, intButtonWidth, intButtonHeight), m_cActiveForeColor, m_cActiveBackColor, Color.Red, 3, SimpleButton.ButtonStateEnum.Disabled)
                        Else
                            ' After that come the selected table, then tables with a sale, then
                            ' plain tables.
                            If rtCurTable Is m_rtSelectedTable Then
                                SimpleButton.RenderButton(g, rtCurTable.Name, Me.Font, New Rectangle(intX, intY, intButtonWidth, intButtonHeight), m_cActiveForeColor, m_cActiveBackColor, Color.Red, 3, SimpleButton.ButtonStateEnum.Normal)
                            Else
                                If rtCurTable.HasSale Then
                                    SimpleButton.RenderButton(g, rtCurTable.Name, Me.Font, New Rectangle(intX, intY, intButtonWidth, intButtonHeight), m_cHasSaleForeColor, m_cHasSaleBackColor, Color.Black, 1, SimpleButton.ButtonStateEnum.Normal)
                                Else
                                    SimpleButton.RenderButton(g, rtCurTable.Name, Me.Font, New Rectangle(intX, intY, intButtonWidth, intButtonHeight), m_cTableForeColor, m_cTableBackColor, Color.Black, 1, SimpleButton.ButtonStateEnum.Normal)
                                End If
                            End If
                        End If
                        ' One of the two offsets is always 0, so buttons advance along a single
                        ' axis.
                        intX += intXOffset
                        intY += intYOffset
                    End If
                Next
            End Using
            ' The composed frame is drawn at the client origin without scaling.
            e.Graphics.DrawImageUnscaled(bmpDB, 0, 0)
        End Using
    End Sub
    ''' <summary>
    ''' The scroll extent is the shown button count times ButtonSize along the orientation axis, and
    ''' zero across it. Example: four tables with a sale, hiding on, vertical, ButtonSize
    ''' 25 gives a height of 100. An empty list gives 0, so there is no scrolling.
    ''' </summary>
    Private Sub AdjustSize()
        ' With hiding on, only tables with a sale count, which matches the paint filter.
        If m_blnHideTablesWithoutSale Then
            Select Case m_rtsoeOrientation
                Case RestaurantTableSwitcherOrientationEnum.Vertical
                    Me.AutoScrollMinSize = New System.Drawing.Size(0, Me.NumberOfActiveTables * m_intButtonSize)
                Case RestaurantTableSwitcherOrientationEnum.Horizontal
                    Me.AutoScrollMinSize = New System.Drawing.Size(Me.NumberOfActiveTables * m_intButtonSize, 0)
                Case Else
                    Me.AutoScrollMinSize = New System.Drawing.Size(0, Me.NumberOfActiveTables * m_intButtonSize)
            End Select
        Else
            Select Case m_rtsoeOrientation
                Case RestaurantTableSwitcherOrientationEnum.Vertical
                    Me.AutoScrollMinSize = New System.Drawing.Size(0, m_rtcTables.Count * m_intButtonSize)
                Case RestaurantTableSwitcherOrientationEnum.Horizontal
                    Me.AutoScrollMinSize = New System.Drawing.Size(m_rtcTables.Count * m_intButtonSize, 0)
                Case Else
                    Me.AutoScrollMinSize = New System.Drawing.Size(0, m_rtcTables.Count * m_intButtonSize)
            End Select
        End If
        ' Repaints after the extent changes.
        Call Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Returns the first shown table whose slot contains the client point, or Nothing past the last
    ''' button. Vertical, ButtonSize 25, not scrolled, y = 60 falls in the third slot (0-24, 25-49,
    ''' 50-74).
    ''' </summary>
    Private Function HitTest(ByVal intX As Integer, ByVal intY As Integer) As RestaurantTable
        Dim intButtonWidth, intButtonHeight As Integer
        Dim intXOffset, intYOffset As Integer
        Dim intPosX, intPosY As Integer
        Dim rtCurTable As RestaurantTable
        intButtonWidth = Me.ButtonWidth
        intButtonHeight = Me.ButtonHeight
        Select Case m_rtsoeOrientation
            Case RestaurantTableSwitcherOrientationEnum.Vertical
                intButtonWidth = Me.ClientSize.Width
                intButtonHeight = m_intButtonSize
                intXOffset = 0
                intYOffset = m_intButtonSize
            Case RestaurantTableSwitcherOrientationEnum.Horizontal
                intButtonWidth = m_intButtonSize
                intButtonHeight = Me.ClientSize.Height
                intXOffset = m_intButtonSize
                intYOffset = 0
            Case Else
                intButtonWidth = Me.ClientSize.Width
                intButtonHeight = m_intButtonSize
                intXOffset = 0
                intYOffset = m_intButtonSize
        End Select
        ' Starting at the scroll position lets the client-space point be compared directly.
        intPosX = Me.AutoScrollPosition.X
        intPosY = Me.AutoScrollPosition.Y
        For Each rtCurTable In Me.Tables
            If rtCurTable.HasSale OrElse m_blnHideTablesWithoutSale = False Then
                ' The ranges are half-open, so a pixel on a boundary belongs to the later button.
                If intX >= intPosX AndAlso intY >= intPosY AndAlso intX < intPosX + Me.ButtonWidth AndAlso intY < intPosY + Me.ButtonHeight Then
                    Return (rtCurTable)
                End If
                intPosX += intXOffset
                intPosY += intYOffset
            End If
        Next
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Does nothing when there is no selection.
    ''' </summary>
    Private Sub ScrollToActive()
        If m_rtSelectedTable IsNot Nothing Then
            Call ScrollToVisible(m_rtSelectedTable)
        End If
    End Sub
    ''' <summary>
    ''' Finds the table's slot in unscrolled content coordinates, starting at 0 unlike OnPaint, then
    ''' scrolls just enough to bring it fully into the visible window, which starts at
    ''' -AutoScrollPosition.
    ''' </summary>
    Private Sub ScrollToVisible(ByVal rtTable As RestaurantTable)
        Dim intOffsetX, intOffsetY As Integer
        Dim intButtonWidth, intButtonHeight As Integer
        Dim intPosX, intPosY As Integer
        Dim rcBoundries As Rectangle = Nothing
        Dim blnFound As Boolean
        Dim rtCurTable As RestaurantTable
        intButtonWidth = Me.ButtonWidth
        intButtonHeight = Me.ButtonHeight
        ' Only the offset along the orientation axis is set; the other stays 0, so slots line up
        ' along one axis.
        Select Case m_rtsoeOrientation
            Case RestaurantTableSwitcherOrientationEnum.Horizontal
                intOffsetX = m_intButtonSize
            Case Else
                intOffsetY = m_intButtonSize
        End Select
        ' The two loops mirror the paint filter. When hiding is on, a table without a sale is
        ' never found and no scrolling happens.
        If Not m_blnHideTablesWithoutSale Then
            For Each rtCurTable In Me.Tables
                If rtCurTable Is rtTable Then
                    rcBoundries = New Rectangle(intPosX, intPosY, intButtonWidth, intButtonHeight) : blnFound = True : Exit For
                End If
                intPosX += intOffsetX
                intPosY += intOffsetY
            Next
        Else
            For Each rtCurTable In Me.Tables
                If rtCurTable.HasSale Then
                    If rtCurTable Is rtTable Then
                        rcBoundries = New Rectangle(intPosX, intPosY, intButtonWidth, intButtonHeight) : blnFound = True : Exit For
                    End If
                    intPosX += intOffsetX
                    intPosY += intOffsetY
                End If
            Next
        End If
        ' If the table is not found, the scroll position is left unchanged.
        If blnFound = True Then
            Select Case m_rtsoeOrientation
                Case RestaurantTableSwitcherOrientationEnum.Vertical
                    ' A slot above the visible top is scrolled so that its top aligns with the top
                    ' of the client area. The setter takes positive values, while the getter
                    ' returns negatives.
                    If rcBoundries.Y < -Me.AutoScrollPosition.Y Then
                        Me.AutoScrollPosition = New Point(0, rcBoundries.Y)
                    Else
                        ' If the slot is already fully visible, nothing moves. ButtonSize 25,
                        ' client height 60, not scrolled, third slot at y = 50: its bottom is 75 >
                        ' 60, so the position becomes 15 and the slot's bottom meets the client's
                        ' bottom.
                        If rcBoundries.Y + rcBoundries.Height <= -Me.AutoScrollPosition.Y + Me.ClientSize.Height Then Return
                        Me.AutoScrollPosition = New Point(0, rcBoundries.Y + rcBoundries.Height - Me.ClientSize.Height)
                    End If
                Case RestaurantTableSwitcherOrientationEnum.Horizontal
                    ' This is the horizontal counterpart: align the slot's left edge, or scroll so
                    ' its right edge meets the client's right edge.
                    If rcBoundries.X < -Me.AutoScrollPosition.X Then
                        Me.AutoScrollPosition = New Point(rcBoundries.X, 0)
                    Else
                        If rcBoundries.X + rcBoundries.Width <= -Me.AutoScrollPosition.X + Me.ClientSize.Width Then Return
                        Me.AutoScrollPosition = New Point(rcBoundries.X + rcBoundries.Width - Me.ClientSize.Width, 0)
                    End If
                Case Else
                    ' Orientation values outside the enum scroll vertically, as elsewhere in the
                    ' class.
                    If rcBoundries.Y < -Me.AutoScrollPosition.Y Then
                        Me.AutoScrollPosition = New Point(0, rcBoundries.Y)
                    Else
                        If rcBoundries.Y + rcBoundries.Height <= -Me.AutoScrollPosition.Y + Me.ClientSize.Height Then Return
                        Me.AutoScrollPosition = New Point(0, rcBoundries.Y + rcBoundries.Height - Me.ClientSize.Height)
                    End If
            End Select
        End If
    End Sub
    ' Nested types
    Public Enum RestaurantTableSwitcherOrientationEnum
        ''' <summary>
        ''' Vertical is 0, so it is the value a new switcher starts with and the one the fallback
        ''' branches copy.
        ''' </summary>
        Vertical = 0
        Horizontal = 1
    End Enum
    ''' <summary>
    ''' Table is Nothing when SelectedTableChanged reports a cleared selection.
    ''' </summary>
    Public Class RestarauntTableEventArgs
        Inherits EventArgs
        Private m_rtTable As RestaurantTable
        Public ReadOnly Property Table() As RestaurantTable
            Get
                Return (m_rtTable)
            End Get
        End Property
        Public Sub New(ByVal tTable As RestaurantTable)
            MyBase.New()
            m_rtTable = tTable
        End Sub
    End Class

End Class

''' <summary>
''' A property-grid drop-down that lists the tables of the instance being edited and returns the one
''' clicked.
''' </summary>
Public Class RestaurantTableSwitcherSelectedTableEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' Kept in a field so the list's Click handler can close the drop-down.
    ''' </summary>
    Private m_wfesService As IWindowsFormsEditorService

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' DropDown style shows an arrow button that opens EditValue's list.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return (UITypeEditorEditStyle.DropDown)
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' Without the editor service, the value is returned unchanged.
        m_wfesService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If m_wfesService IsNot Nothing Then
            ' Only Nothing or a RestaurantTable is edited; other values pass through untouched.
            If value Is Nothing OrElse TypeOf (value) Is RestaurantTable Then
                If TypeOf (context.Instance) Is RestaurantTableSwitcher Then
                    Dim rtsSwitcher As RestaurantTableSwitcher = CType(context.Instance, RestaurantTableSwitcher)
                    Dim rtSelectedTable As RestaurantTable = CType(value, RestaurantTable)
                    Using lb As New ListBox
                        For Each rtTable As RestaurantTable In rtsSwitcher.Tables
                            lb.Items.Add(rtTable)
                        Next
                        ' DropDownControl blocks until the drop-down closes, and a click on the
                        ' list closes it.
                        AddHandler lb.Click, AddressOf lbList_Click
                        m_wfesService.DropDownControl(lb)
                        ' The handler is detached before the list is disposed at End Using.
                        RemoveHandler lb.Click, AddressOf lbList_Click
                        ' Closing without a selection keeps the original value.
                        If lb.SelectedItem IsNot Nothing Then
                            value = lb.SelectedItem
                        End If
                    End Using
                ElseIf TypeOf (context.Instance) Is RestaurantTableInterface Then
                    ' The same flow for a RestaurantTableInterface instance, reading its Tables.
                    Dim rtsSwitcher As RestaurantTableInterface = CType(context.Instance, RestaurantTableInterface)
                    Dim rtSelectedTable As RestaurantTable = CType(value, RestaurantTable)
                    Using lb As New ListBox
                        For Each rtTable As RestaurantTable In rtsSwitcher.Tables
                            lb.Items.Add(rtTable)
                        Next
                        AddHandler lb.Click, AddressOf lbList_Click
                        m_wfesService.DropDownControl(lb)
                        RemoveHandler lb.Click, AddressOf lbList_Click
                        If lb.SelectedItem IsNot Nothing Then
                            value = lb.SelectedItem
                        End If
                    End Using
                End If
            End If
        End If
        ' Returns either the picked table or the value passed in.
        Return (value)
    End Function

    ''' <summary>
    ''' Closing the drop-down lets the blocked DropDownControl call in EditValue return.
    ''' </summary>
    Private Sub lbList_Click(ByVal sender As Object, ByVal e As EventArgs)
        m_wfesService.CloseDropDown()
    End Sub

End Class
