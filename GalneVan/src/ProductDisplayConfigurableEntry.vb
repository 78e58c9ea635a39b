' A user control that wraps the embedded product display pdcDisplay and adds a row of text boxes
' in pnlEditors, one per display column, placed under each column's horizontal span. Nearly all
' appearance and data properties pass straight through to pdcDisplay. The column collection's
' ItemAdded, ItemRemoved, ItemUpdated and ItemChanged events create, dispose or reposition editors
' so that editor i always belongs to column i, and RowLayoutChanged re-applies every column's
' geometry. An optional ActiveTextboxManager has each editor enrolled, and focus given to the
' display is passed on to its active text box. Row and header events from the display are raised
' again with this control as sender.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Public Class ProductDisplayConfigurableEntry

#Region "Events"
	''' <summary>
	''' Raised again from pdcDisplay's matching event with this control as sender; the event args
	''' object is passed on unchanged.
	''' </summary>
	Public Event SelectedRowChanged(ByVal sender As Object, ByVal e As ProductDisplayConfigurable.SelectedRowChangedEventArgs)
	Public Event HeaderClicked(ByVal sender As Object, ByVal e As ProductDisplayConfigurable.HeaderClickedEventArgs)
#End Region

#Region "Private Variables"
	''' <summary>
	''' The same collection object as pdcDisplay.Columns, assigned in the constructor. It is
	''' declared WithEvents so the collection's item events drive the creation and layout of the
	''' editor text boxes.
	''' </summary>
	Private WithEvents m_pdccColumns As ProductDisplayColumnCollection

	''' <summary>
	''' Editor text boxes in column order, so index i edits column i. Only the column collection
	''' handlers below add or remove entries.
	''' </summary>
	Private m_lstEditorControls As New List(Of TextBox)
	''' <summary>
	''' May be Nothing. The ActiveTextboxManager setter and the column handlers test for Nothing
	''' before they enroll text boxes with it.
	''' </summary>
	Private m_atmManager As ActiveTextboxManager
#End Region

#Region "Properties"
	''' <summary>
	''' Content serialization makes the designer write the column items into this existing
	''' collection rather than assign a new one. That is why the property is read-only.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
	MergableProperty(False)> _
	Public ReadOnly Property Columns() As ProductDisplayColumnCollection
		Get
			Return m_pdccColumns
		End Get
	End Property

	''' <summary>
	''' This and the appearance and data properties that follow keep no state of their own; they
	''' read and write pdcDisplay. Their DefaultValue attributes only affect the designer.
	''' </summary>
	<Category("Appearance"), Description("The width of the column separator."), DefaultValue(1)> _
	Public Property ColumnSeparatorWidth() As Integer
		Get
			Return pdcDisplay.ColumnSeparatorWidth
		End Get
		Set(ByVal value As Integer)
			pdcDisplay.ColumnSeparatorWidth = value
		End Set
	End Property

	<Category("Appearance"), Description("The height of the row separator."), DefaultValue(1)> _
	Public Property RowSeparatorHeight() As Integer
		Get
			Return pdcDisplay.RowSeparatorHeight
		End Get
		Set(ByVal value As Integer)
			pdcDisplay.RowSeparatorHeight = value
		End Set
	End Property

	<Category("Appearance"), Description("The height of each product row."), DefaultValue(32)> _
	Public Property RowHeight() As Integer
		Get
			Return pdcDisplay.RowHeight
		End Get
		Set(ByVal value As Integer)
			pdcDisplay.RowHeight = value
		End Set
	End Property

	<Category("Data"), Description("The DataTable object to display buttons from."), DefaultValue(GetType(DataTable), Nothing)> _
	Public Property ProductList() As ProductCollection
		Get
			Return pdcDisplay.ProductList
		End Get
		Set(ByVal value As ProductCollection)
			pdcDisplay.ProductList = value
		End Set
	End Property

	<Category("Appearance"), Description("The color to use for separating rows."), DefaultValue(GetType(Color), "FF808080")> _
	Public Property HeaderSeparatorColor() As Color
		Get
			Return pdcDisplay.HeaderSeparatorColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.HeaderSeparatorColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The color to use for separating rows."), DefaultValue(GetType(Color), "Silver")> _
	Public Property RowSeparatorColor() As Color
		Get
			Return pdcDisplay.RowSeparatorColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.RowSeparatorColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The color to use for separating columns."), DefaultValue(GetType(Color), "Silver")> _
	Public Property ColumnSeparatorColor() As Color
		Get
			Return pdcDisplay.ColumnSeparatorColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.ColumnSeparatorColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The background color of the component."), DefaultValue(GetType(Color), "ControlDark")> _
	Public Overrides Property BackColor() As System.Drawing.Color
		Get
			Return pdcDisplay.BackColor
		End Get
		Set(ByVal value As System.Drawing.Color)
			pdcDisplay.BackColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The foreground color of this component, which is used to display text."), DefaultValue(GetType(Color), "WindowText")> _
	Public Overrides Property ForeColor() As System.Drawing.Color
		Get
			Return pdcDisplay.ForeColor
		End Get
		Set(ByVal value As System.Drawing.Color)
			pdcDisplay.ForeColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The background color to use for selected item."), DefaultValue(GetType(Color), "Highlight")> _
	Public Property SelectedItemBackColor() As Color
		Get
			Return pdcDisplay.SelectedItemBackColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.SelectedItemBackColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The text color to use for selected item."), DefaultValue(GetType(Color), "HighlightText")> _
	Public Property SelectedItemForeColor() As Color
		Get
			Return pdcDisplay.SelectedItemForeColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.SelectedItemForeColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The font to use for column headers.")> _
	Public Property HeaderFont() As Font
		Get
			Return pdcDisplay.HeaderFont
		End Get
		Set(ByVal value As Font)
			pdcDisplay.HeaderFont = value
		End Set
	End Property

	<Category("Appearance"), Description("The background color to use for column headers."), DefaultValue(GetType(Color), "Window")> _
	Public Property HeaderBackColor() As Color
		Get
			Return pdcDisplay.HeaderBackColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.HeaderBackColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The text color to use for column headers."), DefaultValue(GetType(Color), "WindowText")> _
	Public Property HeaderForeColor() As Color
		Get
			Return pdcDisplay.HeaderForeColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.HeaderForeColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The background color to use for product rows."), DefaultValue(GetType(Color), "White")> _
	Public Property RowBackColor() As Color
		Get
			Return pdcDisplay.RowBackColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.RowBackColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The text color to use for product rows."), DefaultValue(GetType(Color), "Black")> _
	Public Property RowForeColor() As Color
		Get
			Return pdcDisplay.RowForeColor
		End Get
		Set(ByVal value As Color)
			pdcDisplay.RowForeColor = value
		End Set
	End Property

	<Category("Appearance"), Description("The background color to use for alternate product rows."), DefaultValue(GetType(Color), "FFE0E0E0")> _
	Public Property RowBackColorAlternate() As Color
		Get
			Return pdcDisplay.RowBackColorAlternate
		End Get
		Set(ByVal value As Color)
			pdcDisplay.RowBackColorAlternate = value
		End Set
	End Property

	<Category("Appearance"), Description("The text color to use for alternate product rows."), DefaultValue(GetType(Color), "Black")> _
	Public Property RowForeColorAlternate() As Color
		Get
			Return pdcDisplay.RowForeColorAlternate
		End Get
		Set(ByVal value As Color)
			pdcDisplay.RowForeColorAlternate = value
		End Set
	End Property

	<Category("Appearance"), Description("When true, column headers will be shown."), DefaultValue(False)> _
	Public Property ShowHeaders() As Boolean
		Get
			Return pdcDisplay.ShowHeaders
		End Get
		Set(ByVal value As Boolean)
			pdcDisplay.ShowHeaders = value
		End Set
	End Property

	''' <summary>
	''' Hidden from the property grid and never serialized, because the selection is runtime state
	''' held by pdcDisplay.
	''' </summary>
	<Browsable(False), _
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property SelectedProduct() As Product
		Get
			Return pdcDisplay.SelectedProduct
		End Get
		Set(ByVal value As Product)
			pdcDisplay.SelectedProduct = value
		End Set
	End Property

	<DefaultValue(GetType(ActiveTextboxManager), Nothing)> _
	Public Property ActiveTextboxManager() As ActiveTextboxManager
		Get
			Return m_atmManager
		End Get
		Set(ByVal value As ActiveTextboxManager)
			m_atmManager = value
			' Enrolls every existing editor, skipping any already enrolled, so a manager can be
			' assigned before or after columns are added. The first editor then becomes active.
			' Assigning Nothing only drops the reference and leaves earlier enrollments in place.
			If m_atmManager IsNot Nothing Then
				For Each tbText As TextBox In m_lstEditorControls
					If Not m_atmManager.EnrolledTextboxes.Contains(tbText) Then m_atmManager.EnrolledTextboxes.Add(tbText)
				Next
				If m_lstEditorControls.Count > 0 Then m_atmManager.ActiveTextbox = m_lstEditorControls(0)
			End If
		End Set
	End Property

	''' <summary>
	''' Default property, so ctl(i) reads or writes the text of column i's editor. An index outside
	''' the editor list makes List(Of T) throw ArgumentOutOfRangeException.
	''' </summary>
	<Browsable(False)> _
	Default Public Property EntryValue(ByVal intIndex As Integer) As String
		Get
			Return m_lstEditorControls(intIndex).Text
		End Get
		Set(ByVal value As String)
			m_lstEditorControls(intIndex).Text = value
		End Set
	End Property
#End Region

#Region "Constructor"
	''' <summary>
	''' Handlers attach when the WithEvents field is assigned. Any column already in the collection
	''' at this point raises no ItemAdded here and so gets no editor, which is why later handlers
	''' guard their index against the editor count.
	''' </summary>
	Public Sub New()
		InitializeComponent()

		m_pdccColumns = pdcDisplay.Columns
	End Sub
#End Region

#Region "Public Methods"
	''' <summary>
	''' Finds the column's position in the collection and activates the editor at that same
	''' position. A column not in the collection is ignored. This relies on a manager having been
	''' assigned.
	''' </summary>
	Public Sub SetActiveColumn(ByVal pdcColumn As ProductDisplayColumn)
		If m_pdccColumns.Contains(pdcColumn) Then
			m_atmManager.ActiveTextbox = m_lstEditorControls(m_pdccColumns.IndexOf(pdcColumn))
		End If
	End Sub

	''' <summary>
	''' Clears only the text; the editors, their layout and their manager enrollment stay as they
	''' are.
	''' </summary>
	Public Sub ClearEntries()
		For Each tbEditor As TextBox In m_lstEditorControls
			tbEditor.Text = String.Empty
		Next
	End Sub
#End Region

#Region "Control Events"
	''' <summary>
	''' Passes focus from the display to the manager's active text box, so typing after a click on
	''' the display lands in the entry row.
	''' </summary>
	Private Sub pdcDisplay_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pdcDisplay.GotFocus
		If m_atmManager IsNot Nothing AndAlso m_atmManager.ActiveTextbox IsNot Nothing Then m_atmManager.ActiveTextbox.Focus()
	End Sub

	Private Sub pdcDisplay_SelectedRowChanged(ByVal sender As Object, ByVal e As ProductDisplayConfigurable.SelectedRowChangedEventArgs) Handles pdcDisplay.SelectedRowChanged
		RaiseEvent SelectedRowChanged(Me, e)
	End Sub

	Private Sub pdcDisplay_HeaderClicked(ByVal sender As Object, ByVal e As ProductDisplayConfigurable.HeaderClickedEventArgs) Handles pdcDisplay.HeaderClicked
		RaiseEvent HeaderClicked(Me, e)
	End Sub

	''' <summary>
	''' Runs after pdcDisplay recomputes its layout. It repositions each editor from its column's
	''' current StartPosition and ActualWidth, and the loop stops at whichever is shorter, the
	''' column count or the editor count.
	''' </summary>
	Private Sub pdcDisplay_RowLayoutChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pdcDisplay.RowLayoutChanged
		Dim tbEntry As TextBox

		For intIndex As Integer = 0 To m_pdccColumns.Count - 1
			If intIndex < m_lstEditorControls.Count Then
				tbEntry = m_lstEditorControls(intIndex)

				tbEntry.Location = New Point(m_pdccColumns(intIndex).StartPosition, 0)
				' The width covers the column plus the separator plus one pixel. For example,
				' ActualWidth 100 with ColumnSeparatorWidth 1 gives 102. The height keeps the text
				' box's own value.
				tbEntry.Size = New Size(m_pdccColumns(intIndex).ActualWidth + pdcDisplay.ColumnSeparatorWidth + 1, tbEntry.Height)
				tbEntry.TextAlign = GetAlign(m_pdccColumns(intIndex).Alignment)
				tbEntry.ReadOnly = Not m_pdccColumns(intIndex).Editable
				' A non-editable column's editor is both read-only and disabled, and a hidden
				' column's editor is hidden and disabled as well.
				tbEntry.Enabled = m_pdccColumns(intIndex).Editable AndAlso m_pdccColumns(intIndex).Visible
				tbEntry.Visible = m_pdccColumns(intIndex).Visible

			End If
		Next

		' The panel takes the height of the first editor, whose height the text box sets itself,
		' since the layout code never changes it.
		If m_lstEditorControls.Count > 0 Then pnlEditors.Height = m_lstEditorControls(0).Height
	End Sub

	''' <summary>
	''' Builds an editor from the new column's settings. It is inserted at e.Index rather than
	''' appended, so a column inserted in the middle keeps list order equal to collection order.
	''' </summary>
	Private Sub m_pdccColumns_ItemAdded(ByVal sender As Object, ByVal e As ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemEventArgs) Handles m_pdccColumns.ItemAdded
		Dim tbEntry As New TextBox()

		tbEntry.Margin = New Padding(0)
		tbEntry.Location = New Point(e.Column.StartPosition, 0)
		tbEntry.Size = New Size(e.Column.ActualWidth + pdcDisplay.ColumnSeparatorWidth + 1, tbEntry.Height)
		tbEntry.TextAlign = GetAlign(e.Column.Alignment)
		tbEntry.ReadOnly = Not e.Column.Editable
		tbEntry.Enabled = e.Column.Editable AndAlso e.Column.Visible
		tbEntry.Visible = e.Column.Visible

		pnlEditors.Controls.Add(tbEntry)
		m_lstEditorControls.Insert(e.Index, tbEntry)
		If m_atmManager IsNot Nothing Then
			If Not m_atmManager.EnrolledTextboxes.Contains(tbEntry) Then
				m_atmManager.EnrolledTextboxes.Add(tbEntry)
			End If
			' Only the very first editor ever created becomes active automatically; later
			' additions leave the current active box alone.
			If m_lstEditorControls.Count = 1 Then m_atmManager.ActiveTextbox = tbEntry
		End If

	End Sub

	''' <summary>
	''' Removes the editor at the removed column's index from the panel, the list and the manager,
	''' then disposes it. The index guard skips columns that never had an editor.
	''' </summary>
	Private Sub m_pdccColumns_ItemRemoved(ByVal sender As Object, ByVal e As ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemEventArgs) Handles m_pdccColumns.ItemRemoved
		If e.Index < m_lstEditorControls.Count Then
			Dim tbEntry As TextBox
			tbEntry = m_lstEditorControls(e.Index)

			pnlEditors.Controls.Remove(tbEntry)
			m_lstEditorControls.Remove(tbEntry)
			If m_atmManager IsNot Nothing AndAlso m_atmManager.EnrolledTextboxes.Contains(tbEntry) Then
				m_atmManager.EnrolledTextboxes.Remove(tbEntry)
			End If
			tbEntry.Dispose()
		End If
	End Sub

	''' <summary>
	''' Reuses the existing editor for an updated column and copies over its new position, width,
	''' alignment, editable and visible state. The editor's text is kept.
	''' </summary>
	Private Sub m_pdccColumns_ItemUpdated(ByVal sender As Object, ByVal e As ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemUpdatedEventArgs) Handles m_pdccColumns.ItemUpdated
		If e.Index < m_lstEditorControls.Count Then
			Dim tbEntry As TextBox
			tbEntry = m_lstEditorControls(e.Index)

			tbEntry.Location = New Point(e.Column.StartPosition, 0)
			tbEntry.Size = New Size(e.Column.ActualWidth + pdcDisplay.ColumnSeparatorWidth + 1, tbEntry.Height)
			tbEntry.TextAlign = GetAlign(e.Column.Alignment)
			tbEntry.ReadOnly = Not e.Column.Editable
			tbEntry.Enabled = e.Column.Editable AndAlso e.Column.Visible
			tbEntry.Visible = e.Column.Visible
		End If
	End Sub

	''' <summary>
	''' Handles the case where a different column object replaces the one at e.Index. The same
	''' editor is kept, including its text, and is laid out from e.NewColumn.
	''' </summary>
	Private Sub m_pdccColumns_ItemChanged(ByVal sender As Object, ByVal e As ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemChangedEventArgs) Handles m_pdccColumns.ItemChanged
		If e.Index < m_lstEditorControls.Count Then
			Dim tbEntry As TextBox
			tbEntry = m_lstEditorControls(e.Index)

			tbEntry.Location = New Point(e.NewColumn.StartPosition, 0)
			tbEntry.Size = New Size(e.NewColumn.ActualWidth + pdcDisplay.ColumnSeparatorWidth + 1, tbEntry.Height)
			tbEntry.TextAlign = GetAlign(e.NewColumn.Alignment)
			tbEntry.ReadOnly = Not e.NewColumn.Editable
			tbEntry.Enabled = e.NewColumn.Editable AndAlso e.NewColumn.Visible
			tbEntry.Visible = e.NewColumn.Visible
		End If
	End Sub
#End Region

#Region "Private Methods"
	''' <summary>
	''' Maps a column's StringAlignment to TextBox alignment: Near becomes Left, Center becomes
	''' Center and Far becomes Right. Any other value falls back to Left.
	''' </summary>
	Private Function GetAlign(ByVal saAlignment As StringAlignment) As HorizontalAlignment
		Select Case saAlignment
			Case StringAlignment.Near : Return HorizontalAlignment.Left
			Case StringAlignment.Center : Return HorizontalAlignment.Center
			Case StringAlignment.Far : Return HorizontalAlignment.Right
			Case Else : Return HorizontalAlignment.Left
		End Select
	End Function
#End Region

End Class
