''' <summary>
''' Lets the user choose which product fields appear on a search screen, in what order, and whether
''' each is editable, then writes the choice back to SearchList as "FieldName|1" or "FieldName|0"
''' strings. On load a fixed catalogue of Field objects is built, each owning one drop-down menu
''' item, and the fields named in SearchList are listed with their menu items disabled. Add, delete
''' and move handlers keep the list view and the menu items in step, so a disabled menu item marks a
''' field that is already listed. Every ListViewItem and menu item carries its Field in Tag, which
''' is how the handlers reach the Field. SearchList is filled with defaults on load if it is
''' Nothing, and is otherwise rewritten only when OK is pressed.
''' </summary>
Public Class frmSearchScreenSettingsEditor
    ''' <summary>
    ''' One Field per selectable column, rebuilt on each load so every menu item starts new and
    ''' enabled.
    ''' </summary>
    Private m_lstFields As List(Of Field)
    Public Property SearchList As List(Of String)
    Private Sub frmSearchScreenSettingsEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_lstFields = Field.GetList(ilTypes)
        ' With no list supplied, five default entries are used, and only the price is read-only.
        If Me.SearchList Is Nothing Then
            Me.SearchList = New List(Of String)
            Me.SearchList.Add("ProductCode|1")
            Me.SearchList.Add("Barcode|1")
            Me.SearchList.Add("Description|1")
            Me.SearchList.Add("WeightBased|1")
            Me.SearchList.Add("PricePerUnitIncTax|0")
        End If
        'Build menu items for adding new fields
        For Each oField As Field In m_lstFields
            ' The menu item was created in the Field constructor with Tag pointing back to its
            ' Field, which FieldAdd_Click relies on.
            Dim tsmi As ToolStripMenuItem = oField.MenuItem
            AddHandler tsmi.Click, AddressOf Me.FieldAdd_Click
            tsbAdd.DropDownItems.Add(tsmi)
        Next

        'Check any fields that currently used for search
        If Me.SearchList IsNot Nothing Then
            ' The outer loop follows SearchList, so the list view order matches the saved order.
            ' Entries whose name matches no field are skipped, and each matched entry must have a
            ' flag after the "|".
            For Each Searchline As String In SearchList
                For Each oField As Field In m_lstFields
                    Dim SearchFields As String() = Searchline.Split("|"c)
                    If oField.FieldName = SearchFields(0) Then
                        ' Only "1" means editable. For example, "PricePerUnitIncTax|0" sets
                        ' Editable to False, so the row shows "No".
                        oField.Editable = SearchFields(1) = "1"
                        'Add list view item
                        lvFields.Items.Add(oField.CreateListViewItem)
                        'Disable menu item
                        oField.MenuItem.Enabled = False
                        ' Stops at the first field with a matching name and moves on to the next
                        ' saved entry.
                        Exit For
                    End If
                Next
            Next
        End If

        ' Nothing is selected yet, so this only enables OK when at least one field was loaded and
        ' disables the row buttons.
        UpdateFormState()
    End Sub

    Private Sub FieldAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim oMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' A disabled item marks a field already in the list, so this check stops the same field
        ' being added twice.
        If oMenuItem.Enabled Then
            'Add list view item
            lvFields.Items.Add(CType(oMenuItem.Tag, Field).CreateListViewItem)
            'Disable menu item
            oMenuItem.Enabled = False
        End If
        UpdateFormState()
    End Sub

    ''' <summary>
    ''' Re-enabling the menu item lets the field be added again. Editable is kept on the Field, so a
    ''' re-added field shows its last setting.
    ''' </summary>
    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        If lvFields.SelectedItems.Count > 0 Then
            Dim liSelected As ListViewItem = lvFields.SelectedItems(0)
            'Remove from list view
            lvFields.Items.Remove(liSelected)

            'Reactivate menu item
            CType(liSelected.Tag, Field).MenuItem.Enabled = True
        End If
    End Sub

    Private Sub tsbMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMoveUp.Click
        If lvFields.SelectedItems.Count > 0 Then
            Dim liSelected As ListViewItem = lvFields.SelectedItems(0)
            Dim iIndex As Integer = liSelected.Index
            ' Removing the item and reinserting it one place earlier swaps it with its neighbour.
            ' For example, the item at index 2 is removed and inserted again at index 1.
            If iIndex > 0 Then
                'Remove from list 
                lvFields.Items.Remove(liSelected)

                'Add list view at new location
                lvFields.Items.Insert(iIndex - 1, liSelected)
            End If
        End If
        UpdateFormState()
    End Sub

    Private Sub tsbMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMoveDown.Click
        If lvFields.SelectedItems.Count > 0 Then
            Dim liSelected As ListViewItem = lvFields.SelectedItems(0)
            Dim iIndex As Integer = liSelected.Index
            ' The last row cannot move down. With three rows, index 2 fails this test.
            If iIndex < lvFields.Items.Count - 1 Then
                'Remove from list 
                lvFields.Items.Remove(liSelected)

                'Add list view at new location
                lvFields.Items.Insert(iIndex + 1, liSelected)
            End If
        End If
        UpdateFormState()
    End Sub

    Private Sub tsbEditable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbEditable.Click
        If lvFields.SelectedItems.Count > 0 Then
            Dim liSelected As ListViewItem = lvFields.SelectedItems(0)
            ' The flag lives on the Field, and SubItems(1) is the "Yes"/"No" column added in
            ' CreateListViewItem, so both are updated together.
            CType(liSelected.Tag, Field).Editable = Not CType(liSelected.Tag, Field).Editable
            liSelected.SubItems(1).Text = If(CType(liSelected.Tag, Field).Editable, "Yes", "No")
        End If
        UpdateFormState()
    End Sub

    Private Sub lvFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvFields.SelectedIndexChanged
        UpdateFormState()
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        ' The same list instance is cleared and refilled in list view order, so anyone holding a
        ' reference to it sees the new contents.
        Me.SearchList.Clear()
        For Each Searchline As ListViewItem In lvFields.Items
            Me.SearchList.Add(CType(Searchline.Tag, Field).FieldName + "|" + If(CType(Searchline.Tag, Field).Editable, "1", "0"))
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        ' SearchList keeps whatever Load put in it, including any defaults that were added there.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub UpdateFormState()
        ' At least one field must be listed before the result can be accepted.
        butOk.Enabled = lvFields.Items.Count > 0
        If lvFields.SelectedItems.Count > 0 Then
            Dim liSelected As ListViewItem = lvFields.SelectedItems(0)
            ' With three rows and index 2 selected, Move Down is disabled and Move Up is enabled.
            tsbMoveDown.Enabled = liSelected.Index < lvFields.Items.Count - 1
            tsbMoveUp.Enabled = liSelected.Index > 0
            tsbDelete.Enabled = True
            tsbEditable.Enabled = True
            tsbEditable.Checked = CType(liSelected.Tag, Field).Editable
        Else
            tsbMoveDown.Enabled = False
            tsbMoveUp.Enabled = False
            tsbDelete.Enabled = False
            tsbEditable.Enabled = False
            tsbEditable.Checked = False
        End If

    End Sub


    ''' <summary>
    ''' One searchable column: the caption shown in the menu and list, the value type that picks its
    ''' icon, and the FieldName stored in SearchList.
    ''' </summary>
    Private Class Field
        Public ReadOnly Property Text As String
        Public ReadOnly Property Type As Type
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property MenuItem As ToolStripMenuItem
        ''' <summary>
        ''' Defaults to True, so a field added from the menu shows "Yes" until it is toggled.
        ''' </summary>
        Public Property Editable As Boolean = True
        Public Sub New(ByVal strText As String, ByVal tType As Type, ByVal strFieldName As String, ByVal ilTypes As ImageList)
            _Text = strText
            _Type = tType
            _FieldName = strFieldName
            ' CreateMenuItem reads Text and Type, so those must be assigned before this call.
            _MenuItem = Me.CreateMenuItem(ilTypes)
        End Sub
        Public Function CreateListViewItem() As ListViewItem
            Dim oListViewItem As New ListViewItem(Text)
            oListViewItem.Tag = Me
            'Set the image
            If Type Is GetType(String) Then
                oListViewItem.ImageKey = "String"
            ElseIf Type Is GetType(Integer) OrElse Type Is GetType(Long) Then
                oListViewItem.ImageKey = "Integer"
            ElseIf Type Is GetType(Boolean) Then
                oListViewItem.ImageKey = "Boolean"
            ElseIf Type Is GetType(Decimal) OrElse Type Is GetType(Single) OrElse Type Is GetType(Double) Then
                oListViewItem.ImageKey = "Decimal"
            End If
            oListViewItem.SubItems.Add(If(Me.Editable, "Yes", "No"))
            Return oListViewItem
        End Function
        Private Function CreateMenuItem(ByVal ilTypes As ImageList) As ToolStripMenuItem
            Dim oImage As Image = Nothing
            If Type Is GetType(String) Then
                oImage = ilTypes.Images.Item("String")
            ElseIf Type Is GetType(Integer) OrElse Type Is GetType(Long) Then
                oImage = ilTypes.Images.Item("Integer")
            ElseIf Type Is GetType(Boolean) Then
                oImage = ilTypes.Images.Item("Boolean")
            ElseIf Type Is GetType(Decimal) OrElse Type Is GetType(Single) OrElse Type Is GetType(Double) Then
                oImage = ilTypes.Images.Item("Decimal")
            End If
            ' oImage stays Nothing for types outside the branches above, which gives a menu item
            ' with no icon.
            Dim oMenuItem As New ToolStripMenuItem(Text, oImage)
            oMenuItem.Tag = Me
            Return oMenuItem
        End Function
        ''' <summary>
        ''' The order of this list sets the order of the Add drop-down. Each FieldName here is the
        ''' key matched against SearchList entries.
        ''' </summary>
        Public Shared Function GetList(ByVal ilTypes As ImageList) As List(Of Field)
            Dim lst As New List(Of Field)
            lst.Add(New Field("PLU", GetType(String), "ProductCode", ilTypes))
            lst.Add(New Field("Barcode", GetType(Integer), "Barcode", ilTypes))
            lst.Add(New Field("Description", GetType(String), "Description", ilTypes))
            lst.Add(New Field("Weight Based", GetType(Boolean), "WeightBased", ilTypes))
            lst.Add(New Field("Taxable", GetType(Boolean), "Taxable", ilTypes))
            lst.Add(New Field("Category", GetType(String), "Category", ilTypes))
            lst.Add(New Field("Type", GetType(String), "Type", ilTypes))
            lst.Add(New Field("Location", GetType(String), "Location", ilTypes))
            lst.Add(New Field("Grade", GetType(String), "Grade", ilTypes))
            lst.Add(New Field("Package", GetType(String), "Package", ilTypes))
            lst.Add(New Field("Shelf Size", GetType(Integer), "ShelfSize", ilTypes))
            lst.Add(New Field("Supplier", GetType(String), "SupplierName", ilTypes))
            lst.Add(New Field("Supplier PLU", GetType(String), "SupplierProductCode", ilTypes))
            lst.Add(New Field("Stock", GetType(Decimal), "StockLevel", ilTypes))
            lst.Add(New Field("Price", GetType(Decimal), "PricePerUnitIncTax", ilTypes))
            Return lst
        End Function
    End Class


End Class
