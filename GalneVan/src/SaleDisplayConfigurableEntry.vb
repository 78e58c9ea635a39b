Imports System.ComponentModel

''' <summary>
''' Double-clicking the control in the designer creates a SelectedRowChanged handler.
''' </summary>
<DefaultEvent("SelectedRowChanged")> _
Public Class SaleDisplayConfigurableEntry

#Region "Events"
    ''' <summary>
    ''' Dispatched when the selected row is changed within the display.
    ''' </summary>
    ''' <param name="sender">The sender of the event.</param>
    Public Event SelectedRowChanged(ByVal sender As Object, ByVal e As SaleDisplayConfigurable.SelectedRowChangedEventArgs)

    ''' <summary>
    ''' Dispatched when any of the entry textboxes changes.
    ''' </summary>
    ''' <param name="sender">The sender of the event.</param>
    Public Event EntryChanged(ByVal sender As Object, ByVal e As EntryChangedEventArgs)
#End Region

#Region "Private Properties"
    ''' <summary>
    ''' The column events keep m_lstEditorControls in step with this collection.
    ''' </summary>
    Private WithEvents m_sdccColumns As SaleDisplayColumnCollection
    ''' <summary>
    ''' Entry boxes are kept in column order: the box at index i belongs to the column at index i of
    ''' m_sdccColumns. Every lookup between a column and its box relies on the two lists matching in
    ''' count and order.
    ''' </summary>
    Private m_lstEditorControls As New List(Of TextBox)
#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets a reference to the SaleDisplayColumnCollection.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
   <MergableProperty(False)> _
   Public ReadOnly Property Columns As SaleDisplayColumnCollection
        Get
            ' This is the inner display's own collection. Adding to it creates an entry box
            ' through m_sdccColumns_ItemAdded.
            Return m_sdccColumns
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the width of the column separator. 
    ''' </summary>
    ''' <value>Standard value = 1</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(1)> _
    <Category("Appearance")> _
    <Description("The width of the column separator.")> _
    Public Property ColumnSeparatorWidth As Integer
        Set(ByVal value As Integer)
            ' This and the other appearance and data properties only forward to sdcDisplay.
            ' Nothing is stored in this control, so the inner display always holds the real
            ' values.
            sdcDisplay.ColumnSeparatorWidth = value
        End Set
        Get
            Return sdcDisplay.ColumnSeparatorWidth
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the height of the row separator. 
    ''' Includes notes if displayed.
    ''' </summary>
    ''' <value>Standard value = 1</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(1)> _
    <Category("Appearance")> _
    <Description("The height of the row separator.")> _
    Public Property RowSeparatorHeight As Integer
        Set(ByVal value As Integer)
            sdcDisplay.RowSeparatorHeight = value
        End Set
        Get
            Return sdcDisplay.RowSeparatorHeight
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the height of each row.
    ''' </summary>
    ''' <value>Standard value = 32</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(32)> _
    <Category("Appearance")> _
    <Description("The height of each sale line row.")> _
    Public Property RowHeight As Integer
        Set(ByVal value As Integer)
            sdcDisplay.RowHeight = value
        End Set
        Get
            Return sdcDisplay.RowHeight
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the width of the indent used for notes.
    ''' </summary>
    ''' <value>Standard value = 8</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(8)> _
    <Category("Appearance")> _
    <Description("The width of the description indent for item notes.")> _
    Public Property NotesIndent As Integer
        Set(ByVal value As Integer)
            sdcDisplay.NotesIndent = value
        End Set
        Get
            Return sdcDisplay.NotesIndent
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the width of the indent used for subitems.
    ''' </summary>
    ''' <value>Standard value = 16</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(16)> _
    <Category("Appearance")> _
    <Description("The width of the description indent for child items.")> _
    Public Property SubItemIndent As Integer
        Set(ByVal value As Integer)
            sdcDisplay.SubItemIndent = value
        End Set
        Get
            Return sdcDisplay.SubItemIndent
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the datatable that holds the items to display.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(DataTable), Nothing)>
    <Category("Data")> _
    <Description("The DataTable object to display buttons from.")> _
    Public Property SaleLinesTable As dsSaleEntry.dtSaleLinesDataTable
        Get
            Return sdcDisplay.SaleLinesTable
        End Get
        Set(ByVal value As dsSaleEntry.dtSaleLinesDataTable)
            sdcDisplay.SaleLinesTable = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor of the header row (splitter).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "FF808080")> _
    <Category("Appearance")> _
    <Description("The color to use for separating rows.")> _
    Public Property HeaderSeparatorColor As Color
        Get
            Return sdcDisplay.HeaderSeparatorColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.HeaderSeparatorColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor of the row separators.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "Silver")> _
    <Category("Appearance")> _
    <Description("The color to use for separating rows.")> _
    Public Property RowSeparatorColor As Color
        Get
            Return sdcDisplay.RowSeparatorColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.RowSeparatorColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor of the column separators.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "Silver")> _
    <Category("Appearance")> _
    <Description("The color to use for separating columns.")> _
    Public Property ColumnSeparatorColor As Color
        Get
            Return sdcDisplay.ColumnSeparatorColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.ColumnSeparatorColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor of the cell entries (textboxes).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "ControlDark")> _
    <Category("Appearance")> _
    <Description("The background color of the component.")> _
    Public Overrides Property BackColor As Color
        Get
            ' Returns the inner display's background color rather than the UserControl's own.
            Return sdcDisplay.BackColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the forecolor of the cell entries (textboxes).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "WindowText")> _
    <Category("Appearance")> _
    <Description("The foreground color of this component, which is used to display text.")> _
    Public Overrides Property ForeColor As Color
        Get
            Return sdcDisplay.ForeColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor of the selected item.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "Window")> _
    <Category("Appearance")> _
    <Description("The background color to use for selected item.")> _
    Public Property SelectedItemBackColor As Color
        Get
            Return sdcDisplay.SelectedItemBackColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.SelectedItemBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the forecolor of the selected item.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "WindowText")> _
    <Category("Appearance")> _
    <Description("The text color to use for selected item.")> _
    Public Property SelectedItemForeColor As Color
        Get
            Return sdcDisplay.SelectedItemForeColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.SelectedItemForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor of items related to the selected item.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "LightGray")> _
  <Category("Appearance")> _
  <Description("The background color to use for items related to the selected item.")> _
  Public Property SelectedRelatedItemsBackColor As Color
        Get
            Return sdcDisplay.SelectedRelatedItemsBackColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.SelectedRelatedItemsBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the forecolor of items related to the selected item.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "WindowText")> _
    <Category("Appearance")> _
    <Description("The text color to use for items related to the selected item.")> _
    Public Property SelectedRelatedItemsForeColor As Color
        Get
            Return sdcDisplay.SelectedRelatedItemsForeColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.SelectedRelatedItemsForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the font to use for column headers.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Appearance")> _
    <Description("The font to use for column headers.")> _
    Public Property HeaderFont As Font
        Get
            Return sdcDisplay.HeaderFont
        End Get
        Set(ByVal value As Font)
            sdcDisplay.HeaderFont = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor used for headers.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "Window")> _
    <Category("Appearance")> _
    <Description("The background color to use for column headers.")> _
    Public Property HeaderBackColor As Color
        Get
            Return sdcDisplay.HeaderBackColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.HeaderBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the forecolor used for headers.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "WindowText")> _
    <Category("Appearance")> _
    <Description("The text color to use for column headers.")> _
    Public Property HeaderForeColor As Color
        Get
            Return sdcDisplay.HeaderForeColor

        End Get
        Set(ByVal value As Color)
            sdcDisplay.HeaderForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor used for the sale line/item rows.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "White")> _
    <Category("Appearance")> _
    <Description("The background color to use for sale line rows.")> _
    Public Property RowBackColor As Color
        Get
            Return sdcDisplay.RowBackColor
        End Get
        Set(ByVal value As Color)
            sdcDisplay.RowBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the forecolor used for the sale line item cell entries.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "Black")> _
    <Category("Appearance")> _
    <Description("The text color to use for sale line rows.")> _
    Public Property RowForeColor As Color
        Get
            Return sdcDisplay.RowForeColor

        End Get
        Set(ByVal value As Color)
            sdcDisplay.RowForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the backcolor used for alternate sale line rows (so a row alternating pattern can be established).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "FFE0E0E0")> _
   <Category("Appearance")> _
   <Description("The background color to use for alternate sale line rows.")> _
   Public Property RowBackColorAlternate As Color
        Get
            Return sdcDisplay.RowBackColorAlternate
        End Get
        Set(ByVal value As Color)
            sdcDisplay.RowBackColorAlternate = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the forecolor used for alternate sale line rows (so a row alternating pattern can be established).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(GetType(Color), "Black")> _
 <Category("Appearance")> _
    <Description("The text color to use for alternate sale line rows.")> _
    Public Property RowForeColorAlternate As Color
        Get
            Return sdcDisplay.RowForeColorAlternate

        End Get
        Set(ByVal value As Color)
            sdcDisplay.RowForeColorAlternate = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the headers should be shown by default.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue(False)> _
    <Category("Appearance")> _
    <Description("When true, column headers will be shown.")> _
    Public Property ShowHeaders As Boolean
        Get
            Return sdcDisplay.ShowHeaders
        End Get
        Set(ByVal value As Boolean)
            sdcDisplay.ShowHeaders = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether parent and child nodes are selected together.
    ''' </summary>
    ''' <value>Standard value = True</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Appearance")> _
    <Description("When True, parent and child items will be shown as selected together.")> _
  <DefaultValue(True)> _
    Public Property GroupSelection As Boolean
        Set(ByVal value As Boolean)
            sdcDisplay.GroupSelection = value
        End Set
        Get
            Return sdcDisplay.GroupSelection
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the selected row in the Sale display.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Property SelectedRow As dsSaleEntry.dtSaleLinesRow
        Set(ByVal value As dsSaleEntry.dtSaleLinesRow)
            sdcDisplay.SelectedRow = value
        End Set
        Get
            ' Selection lives in sdcDisplay. Setting it here is the same as selecting the row in
            ' the display.
            Return sdcDisplay.SelectedRow
        End Get
    End Property

  ''' <summary>
    ''' Gets the root row of the selected row.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Browsable(False)> _
    Public ReadOnly Property SelectedRootRow() As dsSaleEntry.dtSaleLinesRow
        Get
            Return sdcDisplay.SelectedRootRow
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the column that is requesting input if in blocking mode. If a startposition is supplied while the column is not visible then the editing box for the column is established irregardless of column's visibility. 
    ''' Set to 0 to revert to non blocking mode. If the supplied value is not desirable, then the request is revoked and null/nothing is returned.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Browsable(False)> _
    Public Property ActiveInputColumn As SaleDisplayColumn
        Set(ByVal value As SaleDisplayColumn)
            ' Find the right editor
            Dim intIndex As Integer = m_sdccColumns.IndexOf(value)
            ' A column that is not in the collection gives an index below zero. The request is
            ' then dropped, and the active textbox stays as it was.
            If intIndex < 0 OrElse Not m_lstEditorControls(intIndex).Enabled OrElse m_lstEditorControls(intIndex).ReadOnly Then Exit Property

            ' Save
            atmManager.ActiveTextbox = m_lstEditorControls(intIndex)
            ' Selecting the existing text means the next key typed replaces it.
            m_lstEditorControls(intIndex).SelectAll()

        End Set
        Get
            ' Get the current textbox
            Dim txtCurrent As TextBox = atmManager.ActiveTextbox

            ' Confirm we know this textbox
            If txtCurrent Is Nothing OrElse Not m_lstEditorControls.Contains(txtCurrent) Then Return Nothing

            ' Look up the corresponding column
            Return m_sdccColumns(m_lstEditorControls.IndexOf(txtCurrent))

        End Get
    End Property

    ''' <summary>
    ''' Gets the entry value of the cell entry box for the indicated row and column.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Default Public Property Item(ByVal sdcColumn As SaleDisplayColumn) As String
        Get
            Dim index As Integer = m_sdccColumns.IndexOf(sdcColumn)
            If index >= 0 Then
                ' Reads the text in the column's entry box. A column not in the collection gives
                ' an empty string instead of an error.
                Return m_lstEditorControls(index).Text
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            Dim index As Integer = m_sdccColumns.IndexOf(sdcColumn)
            ' A column not in the collection is ignored. Setting the text raises TextChanged,
            ' which raises EntryChanged.
            If index >= 0 Then m_lstEditorControls(index).Text = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the keypad control that the manager should listen to.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("Behaviour"), Description("Gets or sets the keypad control the manager should listen to."), DefaultValue(GetType(KeyInputBase), Nothing), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property KeyInputControl As KeyInputBase
        Set(ByVal value As KeyInputBase)
            ' Keypad input goes to atmManager, which passes it to whichever enrolled box is
            ' active.
            atmManager.KeyInputControl = value
        End Set
        Get
            Return atmManager.KeyInputControl
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the font to use when displaying this component.
    ''' </summary>
    ''' <value>The font to use, or null to indicate that the ambient font should be used.</value>
    ''' <returns>The font that is used by this component for its text.  If the font property has not been set, this property will return the ambient font.</returns>
    ''' <remarks>Note that the properties SelectedRow and SelectedRootRow may no longer be the same after changing the font, as the row height may change and thus a different row may be at the same position.</remarks>
    Public Overrides Property Font As Font
        Get
            ' Returns this control's own font. The copies held by the inner display and the boxes
            ' are not read back.
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            ' The font is pushed to the display, the panel and every existing box, not left to
            ' ambient inheritance. sdcDisplay's new font also reaches txtSizing, whose resize then
            ' sets the box and panel heights.
            MyBase.Font = value
            sdcDisplay.Font = value
            pnlEditors.Font = value
            For Each txtBox In m_lstEditorControls
                txtBox.Font = value
            Next
        End Set
    End Property
#End Region

    ''' <summary>
    ''' m_sdccColumns is declared WithEvents, so assigning it here attaches the ItemAdded,
    ''' ItemRemoved, ItemUpdated and ItemChanged handlers. Columns added before this point would get
    ''' no entry box.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Set m_sdccColumns
        m_sdccColumns = sdcDisplay.Columns

    End Sub

    Public Sub SelectAll()
        ' With no active textbox there is nothing to select.
        If atmManager.ActiveTextbox Is Nothing Then Exit Sub
        atmManager.ActiveTextbox.SelectAll()
    End Sub


#Region "Event Handlers"
    ''' <summary>
    ''' txtSizing is hidden and never given a font of its own, so it follows sdcDisplay's font. Its
    ''' height is the height a single-line textbox needs for that font. When a font change resizes
    ''' it, the editor panel and every entry box take that height.
    ''' </summary>
    Private Sub txtSizing_Resize(sender As Object, e As EventArgs) Handles txtSizing.Resize

        pnlEditors.Height = txtSizing.Height

        For Each txtbox As TextBox In m_lstEditorControls
            ' The boxes take this control's font so that their height matches txtSizing.
            txtbox.Font = MyBase.Font
            txtbox.Height = txtSizing.Height
        Next

    End Sub

    ''' <summary>
    ''' This can run during InitializeComponent, before New has copied the column collection, so the
    ''' collection is fetched here if it is still missing.
    ''' </summary>
    Private Sub sdcDisplay_RowLayoutChanged(sender As Object, e As EventArgs) Handles sdcDisplay.RowLayoutChanged
        ' Set m_sdccColumns
        If m_sdccColumns Is Nothing Then m_sdccColumns = sdcDisplay.Columns

        ' Update all textboxes
        For intIndex = 0 To m_sdccColumns.Count - 1
            ' Only columns that already have a box are updated. A column without one is skipped
            ' instead of raising an index error.
            If intIndex < m_lstEditorControls.Count Then
                With m_lstEditorControls(intIndex)
                    .Location = New Point(m_sdccColumns(intIndex).StartPosition, 0)
                    ' Each box covers its column plus the separator to its right. A column
                    ' starting at 100 with width 80 and a 1 pixel separator gives a box from x =
                    ' 100 that is 81 wide.
                    .Size = New Size(m_sdccColumns(intIndex).ActualWidth + sdcDisplay.ColumnSeparatorWidth, txtSizing.Height)
                    .TextAlign = GetAlign(m_sdccColumns(intIndex).Alignment)
                    .ReadOnly = Not m_sdccColumns(intIndex).Editable 'Actually just shows the cursor
                    ' A box is enabled only when its column is both editable and visible.
                    ' ActiveInputColumn refuses disabled or read-only boxes, so a hidden or
                    ' non-editable column can never become the active input.
                    .Enabled = m_sdccColumns(intIndex).Editable AndAlso m_sdccColumns(intIndex).Visible
                    .Visible = m_sdccColumns(intIndex).Visible
                End With
            End If
        Next
      ' With no boxes the panel keeps its designer height.
      If m_lstEditorControls.Count > 0 Then pnlEditors.Height = txtSizing.Height
    End Sub

    ''' <summary>
    ''' Re-raised with this control as the sender. The display's event arguments are passed on
    ''' unchanged.
    ''' </summary>
    Private Sub sdcDisplay_SelectedRowChanged(sender As Object, e As SaleDisplayConfigurable.SelectedRowChangedEventArgs) Handles sdcDisplay.SelectedRowChanged
        RaiseEvent SelectedRowChanged(Me, e)
    End Sub

    Private Sub m_sdccColumns_ItemAdded(sender As Object, e As SaleDisplayColumnCollection.SaleDisplayColumnCollectionItemEventArgs) Handles m_sdccColumns.ItemAdded
        ' Create the textbox
        Dim txtNew As New TextBox
        ' Every entry box shares this handler, which finds the column by the box's position in the
        ' list.
        AddHandler txtNew.TextChanged, AddressOf Textbox_TextChanged
        ' This is the control's current font, so a box added after a font change still matches the
        ' others.
        txtNew.Font = Font
        txtNew.Margin = New Padding(0)

        ' Set its location and properties
        With txtNew
            .Location = New Point(e.Column.StartPosition, 0)
            .Size = New Size(e.Column.ActualWidth + sdcDisplay.ColumnSeparatorWidth, txtSizing.Height)
            .TextAlign = GetAlign(e.Column.Alignment)
            .ReadOnly = Not e.Column.Editable 'Actually just shows the cursor
            .Enabled = e.Column.Editable AndAlso e.Column.Visible
            .Visible = e.Column.Visible
        End With

        ' Add to the list
        pnlEditors.Controls.Add(txtNew)
        ' The box is inserted at the column's index, so the two lists stay in step wherever the
        ' column arrives in the collection.
        m_lstEditorControls.Insert(e.Index, txtNew)
        ' Enrolling lets atmManager make this box the active textbox and route keypad input to it.
        atmManager.EnrolledTextboxes.Add(txtNew)

    End Sub

    ''' <summary>
    ''' The box at the removed column's index is dropped from the panel, the list and the manager.
    ''' This keeps later indexes aligned with the columns.
    ''' </summary>
    Private Sub m_sdccColumns_ItemRemoved(sender As Object, e As SaleDisplayColumnCollection.SaleDisplayColumnCollectionItemEventArgs) Handles m_sdccColumns.ItemRemoved
        ' Remove the textbox
        Dim txtBox As TextBox = m_lstEditorControls(e.Index)

        pnlEditors.Controls.Remove(txtBox)
        m_lstEditorControls.Remove(txtBox)
        atmManager.EnrolledTextboxes.Remove(txtBox)
        ' With the handler detached, the removed box can no longer raise EntryChanged, even if its
        ' text is set later.
        RemoveHandler txtBox.TextChanged, AddressOf Textbox_TextChanged
        txtBox.Dispose()

    End Sub

    ''' <summary>
    ''' Refreshes the box's position, size, alignment and state for a column that changed in place.
    ''' Its text is kept.
    ''' </summary>
    Private Sub m_sdccColumns_ItemUpdated(sender As Object, e As SaleDisplayColumnCollection.SaleDisplayColumnCollectionItemUpdatedEventArgs) Handles m_sdccColumns.ItemUpdated
        ' Get the textbox
        Dim txtBox As TextBox = m_lstEditorControls(e.Index)

        ' Set its location and properties
        With txtBox
            .Location = New Point(e.Column.StartPosition, 0)
            .Size = New Size(e.Column.ActualWidth + sdcDisplay.ColumnSeparatorWidth, txtSizing.Height)
            .TextAlign = GetAlign(e.Column.Alignment)
            .ReadOnly = Not e.Column.Editable 'Actually just shows the cursor
            .Enabled = e.Column.Editable AndAlso e.Column.Visible
            .Visible = e.Column.Visible
        End With
    End Sub

    ''' <summary>
    ''' The column at this index was replaced. The existing box is reused for the new column and
    ''' keeps its text.
    ''' </summary>
    Private Sub m_sdccColumns_ItemChanged(sender As Object, e As SaleDisplayColumnCollection.SaleDisplayColumnCollectionItemChangedEventArgs) Handles m_sdccColumns.ItemChanged
        ' Get the textbox
        Dim txtBox As TextBox = m_lstEditorControls(e.Index)

        ' Set its location and properties
        With txtBox
            .Location = New Point(e.NewColumn.StartPosition, 0)
            .Size = New Size(e.NewColumn.ActualWidth + sdcDisplay.ColumnSeparatorWidth, txtSizing.Height)
            .TextAlign = GetAlign(e.NewColumn.Alignment)
            .ReadOnly = Not e.NewColumn.Editable 'Actually just shows the cursor
            .Enabled = e.NewColumn.Editable AndAlso e.NewColumn.Visible
            .Visible = e.NewColumn.Visible
        End With
    End Sub

    Private Sub Textbox_TextChanged(sender As Object, e As EventArgs)
        Dim txt As TextBox = sender
        ' Text changes from boxes that are no longer in the list are ignored.
        If txt Is Nothing OrElse Not m_lstEditorControls.Contains(txt) Then Exit Sub
        ' The column is looked up by the box's current index, so the event reports the column now
        ' at that position.
        RaiseEvent EntryChanged(Me, New EntryChangedEventArgs(txt.Text, m_sdccColumns(m_lstEditorControls.IndexOf(txt))))
    End Sub
#End Region

    ''' <summary>
    ''' Maps the column's text alignment to a textbox alignment so that typed values line up with
    ''' the cells above them.
    ''' </summary>
    Private Function GetAlign(ByVal saAlignment As StringAlignment) As HorizontalAlignment
        ' Translate the alignment
        Select Case saAlignment
            Case StringAlignment.Near
                Return HorizontalAlignment.Left
            Case StringAlignment.Center
                Return HorizontalAlignment.Center
            Case StringAlignment.Far
                Return HorizontalAlignment.Right
            ' Any value outside the three named alignments falls back to left alignment.
            Case Else
                Return HorizontalAlignment.Left
        End Select
    End Function

    ''' <summary>
    ''' Carries the text of an entry box after a change, together with the column at that box's
    ''' index.
    ''' </summary>
    Public Class EntryChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property NewValue As String

        Public ReadOnly Property Column As SaleDisplayColumn

        ''' <summary>
        ''' Both values are fixed when the event is raised. Later edits to the box do not change
        ''' NewValue.
        ''' </summary>
        Public Sub New(ByVal strNewValue As String, ByVal sdcColumn As SaleDisplayColumn)
            _NewValue = strNewValue
            _Column = sdcColumn
        End Sub
    End Class
End Class
