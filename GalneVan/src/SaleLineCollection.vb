' Keeps the lines of one sale as a tree. Each SaleLine sits in a bindable list here, and its
' SubItems is another collection of the same class, so most methods recurse down through the tree.
' Add, AddRange and the two delete methods hook or unhook each line's PropertyChanged and raise
' events so listeners can react and recalculate. Deleted lines are parked in a separate list until
' the next save or clear. Load rebuilds the tree from SalesProducts rows, keyed by sale ID and
' line Index and linked through ParentIndex. Save first deletes the parked rows across the whole
' tree, empties the parked lists, then inserts new lines and updates dirty ones, marking each
' saved line clean.
Imports System.Data.SqlClient
Imports Valtatia.Serial.MarshalConverter
Imports System.Text
Imports System.Xml.Linq

Public Class SaleLineCollection
    Implements IEnumerable(Of SaleLine)
    Implements System.ComponentModel.IListSource


    ''' <summary>
    ''' ItemAdded is raised once per line, so AddRange raises it once for every item it adds, while
    ''' the recalculation event below fires only once for the whole batch.
    ''' </summary>
    Public Event ItemAdded(sender As Object, e As SaleLineAddedEventArgs)
    Public Event ItemUpdated(sender As Object, e As SaleLineUpdatedEventArgs)
    ''' <summary>
    ''' ItemDeleting fires before the line leaves the list and ItemDeleted fires after; both carry
    ''' the position the line had before removal.
    ''' </summary>
    Public Event ItemDeleting(sender As Object, e As SaleLineDeleteEventArgs)
    Public Event ItemDeleted(sender As Object, e As SaleLineDeleteEventArgs)
    Public Event ListCleared(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' Raised after every add, every delete attempt and every property change of a hooked line, so
    ''' listeners can recompute totals without tracking which operation caused it.
    ''' </summary>
    Public Event RecalculateNeeded(sender As Object, e As System.EventArgs)

    ''' <summary>
    ''' Holds the live lines at this level only; child lines live in each line's own SubItems
    ''' collection. GetList hands this same list to data binding, so rows added or removed through a
    ''' bound grid go straight into it and skip the handler wiring, events and deletion tracking
    ''' done by Add and Delete.
    ''' </summary>
    Private WithEvents m_lstItems As New System.ComponentModel.BindingList(Of SaleLine) With {.AllowNew = True,
                                                                                             .AllowRemove = True,
                                                                                             .AllowEdit = True,
                                                                                             .RaiseListChangedEvents = True}
    ''' <summary>
    ''' Lines removed by Delete or DeleteAt wait here so that Save can issue a DELETE for each one;
    ''' AcceptChanges, ClearDeletedCascade and Clear empty it.
    ''' </summary>
    Private m_lstDeletedItems As New List(Of SaleLine)

    ''' <summary>
    ''' Changes made to sale line properties are not automatically persisted to the database,
    ''' therefore they are stored as "dirty" once they are changed. This function gets called
    ''' once a save operation is successful and converts the dirty lines to the state of
    ''' the sale line version currently in the database.
    ''' </summary>
    Public Sub AcceptChanges()
        ' Only this collection's parked deletions are dropped here, and AcceptChanges is called
        ' only on the lines directly in this list.
        m_lstDeletedItems.Clear()
        For Each sl As SaleLine In m_lstItems
            sl.AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' Walks the tree depth first and renumbers every line's Index as it goes, parents before their
    ''' children. The counter is passed ByRef so the recursive calls keep counting from where the
    ''' parent left off. Starting from 0 with lines A (one child C) and B, the result is A=1, C=2,
    ''' B=3, and the counter ends at 3.
    ''' </summary>
    Public Function GetFlatList(ByRef intCurrentIndex As Integer) As List(Of SaleLine)
        Dim lstReturn As New List(Of SaleLine)

        For Each slLine As SaleLine In m_lstItems
            ' The counter is bumped before it is assigned, so numbering starts at one more than
            ' the value passed in.
            intCurrentIndex += 1
            slLine.Index = intCurrentIndex

            lstReturn.Add(slLine)

            ' Recursion shares the same counter variable, so the children's numbers sit between
            ' their parent's number and the next sibling's.
            If slLine.SubItems.Count > 0 Then
                lstReturn.AddRange(slLine.SubItems.GetFlatList(intCurrentIndex))
            End If
        Next

        Return lstReturn
    End Function

    ''' <summary>
    ''' Produces one container element holding one element per line at this level; whether child
    ''' lines appear depends on what SaleLine.SerializeToXml writes.
    ''' </summary>
    Public Function SerializeToXml(strContainerName As String, strElementName As String) As XElement
        Dim xeReturn As New XElement(strContainerName)
        For Each sl As SaleLine In Me
            xeReturn.Add(sl.SerializeToXml(strElementName))
        Next
        Return xeReturn
    End Function

    ''' <summary>
    ''' Indexes the live list only; a negative or too large index throws from the underlying list.
    ''' </summary>
    Default Public ReadOnly Property Item(intIndex As Integer) As SaleLine
        Get
            Return m_lstItems(intIndex)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return m_lstItems.Count
        End Get
    End Property

    ''' <summary>
    ''' False tells binding that GetList returns the rows themselves rather than a list of further
    ''' lists.
    ''' </summary>
    ReadOnly Property ContainsListCollection() As Boolean Implements System.ComponentModel.IListSource.ContainsListCollection
        Get
            Return False
        End Get
    End Property

    Public Sub Add(ByVal slLine As SaleLine)
        m_lstItems.Add(slLine)
        ' Hooking PropertyChanged is what turns edits on the line into ItemUpdated and
        ' RecalculateNeeded events; Delete, DeleteAt and Clear unhook it again.
        AddHandler slLine.PropertyChanged, AddressOf SaleItem_PropertyChanged

        RaiseEvent ItemAdded(Me, New SaleLineAddedEventArgs(slLine)) : RaiseEvent RecalculateNeeded(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Each line is hooked and announced as it is added, but RecalculateNeeded is raised once after
    ''' the loop, so an empty input still raises it once.
    ''' </summary>
    Public Sub AddRange(ByVal items As IEnumerable(Of SaleLine))
        For Each itm As SaleLine In items
            m_lstItems.Add(itm)
            AddHandler itm.PropertyChanged, AddressOf SaleItem_PropertyChanged

            RaiseEvent ItemAdded(Me, New SaleLineAddedEventArgs(itm))
        Next

        RaiseEvent RecalculateNeeded(Me, New EventArgs)
    End Sub

    Public Sub Delete(ByVal slLine As SaleLine)
        ' The position is taken before removal so both delete events report where the line was. A
        ' line not in this list gives -1 here; ItemDeleting and RecalculateNeeded are still
        ' raised, but nothing is parked and ItemDeleted is not raised.
        Dim iIndex As Integer = m_lstItems.IndexOf(slLine)
        RaiseEvent ItemDeleting(Me, New SaleLineDeleteEventArgs(slLine, iIndex))

        If m_lstItems.Remove(slLine) Then
            ' Parking the line makes the next Save delete its row; the line keeps its SubItems, so
            ' their own parked deletions stay reachable through GetLinesToDelete.
            m_lstDeletedItems.Add(slLine)
            RemoveHandler slLine.PropertyChanged, AddressOf SaleItem_PropertyChanged

            RaiseEvent ItemDeleted(Me, New SaleLineDeleteEventArgs(slLine, iIndex))
        End If

        RaiseEvent RecalculateNeeded(Me, New EventArgs)


    End Sub

    Public Sub DeleteAt(intIndex As Integer)
        ' An index out of range throws here, before any event is raised or anything is changed.
        Dim slLine As SaleLine = m_lstItems(intIndex)

        RaiseEvent ItemDeleting(Me, New SaleLineDeleteEventArgs(slLine, intIndex))

        m_lstItems.Remove(slLine)
        m_lstDeletedItems.Add(slLine)
        RemoveHandler slLine.PropertyChanged, AddressOf SaleItem_PropertyChanged

        RaiseEvent ItemDeleted(Me, New SaleLineDeleteEventArgs(slLine, intIndex)) : RaiseEvent RecalculateNeeded(Me, New EventArgs)
    End Sub

    Public Function GetDeletedItems() As SaleLine()
        ' Returns a copy as an array, so callers cannot change the parked list through the result;
        ' only this level's parked lines are included.
        Return m_lstDeletedItems.ToArray()
    End Function

    ''' <summary>
    ''' Non-generic enumeration simply forwards to the typed iterator at the end of the class.
    ''' </summary>
    Private Function GetEnumeratorObject() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    ''' <summary>
    ''' Return the sale lines as an IList so that the collection can be bound to a grid.
    ''' </summary>
    Function GetList() As System.Collections.IList Implements System.ComponentModel.IListSource.GetList
        Return m_lstItems
    End Function

    Private Sub SaleItem_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        ' The sender passed on is the SaleLine that changed, not this collection, together with
        ' the changed property's name.
        RaiseEvent ItemUpdated(Me, New SaleLineUpdatedEventArgs(sender, e.PropertyName)) : RaiseEvent RecalculateNeeded(Me, EventArgs.Empty)


    End Sub

#Region "Database Functionality"
    ''' <summary>
    ''' Each command builder attaches the transaction only when one is supplied, so the same code
    ''' works both inside and outside a caller's transaction. Parameters are declared here with
    ''' types only, and the caller fills in their values.
    ''' </summary>
    Private Function CreateSaleItemSelect(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim sbSQL As New System.Text.StringBuilder()

        ' The select reads every column for one sale; SaleLine builds itself from the reader, so
        ' the columns read there must be present in this list.
        sbSQL.Append("SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [IsPriceBreak], [IsSurchargeRow], [IsDiscountable]" & vbCrLf)
        sbSQL.Append("FROM [SalesProducts]" & vbCrLf)
        sbSQL.Append("WHERE [fldSaleID] = @fldSaleID")
        Dim cmdReturn As SqlCommand

        If stTransaction IsNot Nothing Then
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection, stTransaction)
        Else
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection)
        End If

        cmdReturn.Parameters.Add("@fldSaleID", SqlDbType.BigInt)

        Return cmdReturn
    End Function

    ''' <summary>
    ''' The insert writes the row's key pair, fldSaleID and fldSaleProductID, from the sale ID and
    ''' the line's Index, with every other column taken from the line in Save.
    ''' </summary>
    Private Function CreateSaleItemInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim sbSQL As New System.Text.StringBuilder()

        sbSQL.Append("INSERT INTO [SalesProducts] ([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [IsPriceBreak], [IsSurchargeRow]) VALUES (@fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, @fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, @fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, @fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, @GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, @PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @IsPriceBreak, @IsSurchargeRow);")

        Dim cmdReturn As SqlCommand

        If stTransaction IsNot Nothing Then
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection, stTransaction)
        Else
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection)
        End If

        cmdReturn.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        cmdReturn.Parameters.Add("@fldSaleProductID", SqlDbType.Int)
        cmdReturn.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar)
        cmdReturn.Parameters.Add("@fldSaleProductWeight", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductPrice", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int)
        cmdReturn.Parameters.Add("@fldSaleProductDescription", SqlDbType.NVarChar)
        cmdReturn.Parameters.Add("@fldSaleProductTax", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit)
        cmdReturn.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit)
        cmdReturn.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit)
        cmdReturn.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@GiftCardID", SqlDbType.Int)
        cmdReturn.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar)

        '///Changes for Scale integration
        cmdReturn.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit)

        '///Changes for Component Items, Setting Parent information
        cmdReturn.Parameters.Add("@ParentSaleProductID", SqlDbType.Int)

        '///Changes made to add the KitItemID
        cmdReturn.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier)

        '///Changes made to add the KitID
        cmdReturn.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier)

        '///Changes made for notes
        cmdReturn.Parameters.Add("@Notes", SqlDbType.NVarChar)

        cmdReturn.Parameters.Add("@IsSpecial", SqlDbType.Int)

        cmdReturn.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@Taxable", SqlDbType.Bit)

        cmdReturn.Parameters.Add("@ProductPLU", SqlDbType.VarChar)

        cmdReturn.Parameters.Add("@Printed", SqlDbType.Bit)

        cmdReturn.Parameters.Add("@IsPriceBreak", SqlDbType.Bit)
        cmdReturn.Parameters.Add("@IsSurchargeRow", SqlDbType.Bit)

        Return cmdReturn
    End Function

    ''' <summary>
    ''' The WHERE clause finds the row by sale ID and line Index, so a line whose Index changed
    ''' after loading will point at a different row.
    ''' </summary>
    Private Function CreateSaleItemUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim sbSQL As New StringBuilder()

        sbSQL.Append("UPDATE [SalesProducts] SET [fldSaleProductID] = @fldSaleProductID, [fldSaleProductCode] = @fldSaleProductCode, [fldSaleProductWeight] = @fldSaleProductWeight, [fldSaleProductPrice] = @fldSaleProductPrice, [fldSaleProductQuantity] = @fldSaleProductQuantity, [fldSaleProductDescription] = @fldSaleProductDescription, [fldSaleProductTax] = @fldSaleProductTax, [fldSaleProductPriceOrg] = @fldSaleProductPriceOrg, [fldSaleProductPricePerUnit] = @fldSaleProductPricePerUnit, [fldSaleProductManualWeight] = @fldSaleProductManualWeight, [fldSaleProductManualPrice] = @fldSaleProductManualPrice, [fldSaleProductWeightBased] = @fldSaleProductWeightBased, [fldSaleProductCostPrice] = @fldSaleProductCostPrice, [GiftCardID] = @GiftCardID, [ScannedBarcode] = @ScannedBarcode, [IsWeightCalculated] = @IsWeightCalculated, [ParentSaleProductID] = @ParentSaleProductID, [PosKitItemID] = @PosKitItemID, [PosKitID] = @PosKitID, [Notes] = @Notes, [IsSpecial] = @IsSpecial, [PriceBreakPricePerUnitIncTax] = @PriceBreakPricePerUnitIncTax, [PriceBreakTaxPerItem] = @PriceBreakTaxPerItem, [Taxable] = @Taxable, [ProductPLU] = @ProductPLU, [Printed] = @Printed, [IsPriceBreak] = @IsPriceBreak, [IsSurchargeRow] = @IsSurchargeRow WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID;")

        Dim cmdReturn As SqlCommand

        If stTransaction IsNot Nothing Then
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection, stTransaction)
        Else
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection)
        End If

        cmdReturn.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        cmdReturn.Parameters.Add("@fldSaleProductID", SqlDbType.Int)
        cmdReturn.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar)
        cmdReturn.Parameters.Add("@fldSaleProductWeight", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductPrice", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int)
        cmdReturn.Parameters.Add("@fldSaleProductDescription", SqlDbType.NVarChar)
        cmdReturn.Parameters.Add("@fldSaleProductTax", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit)
        cmdReturn.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit)
        cmdReturn.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit)
        cmdReturn.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@GiftCardID", SqlDbType.Int)
        cmdReturn.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar)
        '///Changes for Scale integration
        cmdReturn.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit)

        '///Changes for Component Items, Setting Parent information
        cmdReturn.Parameters.Add("@ParentSaleProductID", SqlDbType.Int)

        '///Changes made to add the KitItemID
        cmdReturn.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier)

        '///Changes made to add the KitID
        cmdReturn.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier)

        '///Changes made for notes
        cmdReturn.Parameters.Add("@Notes", SqlDbType.NVarChar)

        cmdReturn.Parameters.Add("@IsSpecial", SqlDbType.Int)

        cmdReturn.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Decimal)
        cmdReturn.Parameters.Add("@Taxable", SqlDbType.Bit)

        cmdReturn.Parameters.Add("@ProductPLU", SqlDbType.VarChar)

        cmdReturn.Parameters.Add("@Printed", SqlDbType.Bit)

        cmdReturn.Parameters.Add("@IsPriceBreak", SqlDbType.Bit)
        cmdReturn.Parameters.Add("@IsSurchargeRow", SqlDbType.Bit)
        Return cmdReturn
    End Function

    ''' <summary>
    ''' Removes a single line's row by its sale ID and Index; Save reuses one instance of this
    ''' command for every parked line, changing only the Index.
    ''' </summary>
    Private Function CreateSaleItemDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim sbSQL As New System.Text.StringBuilder

        sbSQL.Append("DELETE FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID;")
        Dim cmdReturn As SqlCommand

        If stTransaction IsNot Nothing Then
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection, stTransaction)
        Else
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection)
        End If

        cmdReturn.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        cmdReturn.Parameters.Add("@fldSaleProductID", SqlDbType.Int)

        Return cmdReturn
    End Function

    ''' <summary>
    ''' Only the sale ID is used by the statement, so every stored line of the sale is removed
    ''' whatever its parent.
    ''' </summary>
    Private Function CreateSaleItemDeleteAll(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim sbSQL As New System.Text.StringBuilder

        sbSQL.Append("DELETE FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID;")
        Dim cmdReturn As SqlCommand

        If stTransaction IsNot Nothing Then
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection, stTransaction)
        Else
            cmdReturn = New SqlCommand(sbSQL.ToString, scConnection)
        End If

        cmdReturn.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        ' This parameter is not referenced by the SQL text, so its DBNull value has no effect on
        ' which rows are deleted.
        cmdReturn.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = DBNull.Value

        Return cmdReturn
    End Function

    ''' <summary>
    ''' Replaces whatever this collection holds with the stored lines of one sale. Rows are read
    ''' flat, then grouped into a tree by ParentIndex, and only top-level lines are added here;
    ''' child lines go into their parents' SubItems.
    ''' </summary>
    Public Sub Load(ByVal lngSaleID As Int64, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        Dim dctNewSaleLines As New Dictionary(Of Integer, SaleLine)
        Dim lstItems As New List(Of SaleLine)
        Dim lstTopLevelItems As New List(Of SaleLine)

        ' Clear runs first, so the previous lines are unhooked and any deletions not yet saved are
        ' dropped rather than written.
        Clear()
        Using cmdSelect As SqlCommand = CreateSaleItemSelect(scConnection, stTransaction)
            cmdSelect.Parameters("@fldSaleID").Value = lngSaleID

            Using sdrReader As SqlDataReader = cmdSelect.ExecuteReader
                While sdrReader.Read()
                    Dim slNewLine As New SaleLine(sdrReader)
                    ' A line fresh from the database is marked clean so that Save neither inserts
                    ' it again nor updates it until something changes.
                    slNewLine.AcceptChanges()

                    lstItems.Add(slNewLine)
                End While
            End Using
        End Using

        'Sort the items by sub items
        For Each sl As SaleLine In lstItems
            ' Every line, at any depth, is indexed by Index, so grandchildren can find a parent
            ' that is itself a child. Two rows with the same Index make Add throw, and the
            ' collection is left empty because Clear already ran.
            dctNewSaleLines.Add(sl.Index, sl)

            'Top level items are considered top level if they do not have a parent index, or that parent index is zero
            If sl.ParentIndex Is Nothing OrElse sl.ParentIndex = 0 Then
                lstTopLevelItems.Add(sl)
            End If
        Next

        For Each sl As SaleLine In lstItems
            ' Children are attached in the order the rows came back, and the SELECT has no ORDER
            ' BY. A ParentIndex with no matching row makes the dictionary lookup throw.
            If sl.ParentIndex IsNot Nothing AndAlso sl.ParentIndex > 0 Then
                dctNewSaleLines(sl.ParentIndex).SubItems.Add(sl)
            End If
        Next

        ' Top-level lines are added last through Add, which hooks them and raises ItemAdded and
        ' RecalculateNeeded for each one.
        For Each sl As SaleLine In lstTopLevelItems
            Add(sl)
        Next
    End Sub

    ''' <summary>
    ''' Writes pending changes for one sale. Deletes run first, then inserts and updates, all on the
    ''' given connection and, when supplied, inside the given transaction. The caller is expected to
    ''' have opened the connection.
    ''' </summary>
    Public Sub Save(ByVal lngSaleID As Int64, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        Dim cmdInsert As SqlCommand = Nothing
        Dim cmdUpdate As SqlCommand = Nothing

        'Get all the deleted items, include sub items of deleted items, as well as items on other SaleLine objects (for example the DailyReceipt items in
        'POSDailyReceipt.vb) that were deleted.
        Dim lstDeleted As List(Of SaleLine) = GetLinesToDelete()

        ' The count covers deleted sub items and deleted lines inside nested collections. The
        ' statements below run for every line in that list.
        If lstDeleted.Count > 0 Then
            'Delete all items in the deleted items collection
            Using cmdDelete As SqlCommand = CreateSaleItemDelete(scConnection, stTransaction)
                ' The sale ID is set once, since only the Index differs between the rows being
                ' deleted.
                cmdDelete.Parameters("@fldSaleID").Value = lngSaleID

                For Each slDeleted As SaleLine In lstDeleted
                    ' Rows are deleted by the Index each line carries now, so renumbering with
                    ' GetFlatList before saving changes which rows these statements hit.
                    cmdDelete.Parameters("@fldSaleProductID").Value = slDeleted.Index
                    cmdDelete.ExecuteNonQuery()
                Next
            End Using
        End If

        'Clear out the deleted item collections
        ClearDeletedCascade()
        'Save all dirty and new items
        Try
        ' GetLinesToSave lists parents before their children. The insert and update commands are
        ' created only when a line first needs them, and the Finally block disposes whichever ones
        ' were created.
        For Each sl As SaleLine In GetLinesToSave
            If sl.IsNew Then
                If cmdInsert Is Nothing Then
                    cmdInsert = CreateSaleItemInsert(scConnection, stTransaction)
                End If
                cmdInsert.Parameters("@fldSaleID").Value = lngSaleID
                ' The line's Index becomes the stored product ID, which later updates and deletes
                ' use to find the row again.
                cmdInsert.Parameters("@fldSaleProductID").Value = sl.Index
                cmdInsert.Parameters("@fldSaleProductCode").Value = sl.Barcode
                cmdInsert.Parameters("@fldSaleProductWeight").Value = sl.Weight
                cmdInsert.Parameters("@fldSaleProductPrice").Value = sl.LineTotalExTax
                cmdInsert.Parameters("@fldSaleProductQuantity").Value = sl.Quantity
                cmdInsert.Parameters("@fldSaleProductDescription").Value = sl.Description
                cmdInsert.Parameters("@fldSaleProductTax").Value = sl.LineTotalTax
                cmdInsert.Parameters("@fldSaleProductPriceOrg").Value = sl.OrigPricePerItemExTax
                cmdInsert.Parameters("@fldSaleProductPricePerUnit").Value = sl.PricePerUnitIncTax
                cmdInsert.Parameters("@fldSaleProductManualWeight").Value = sl.ManualWeight
                cmdInsert.Parameters("@fldSaleProductManualPrice").Value = sl.ManualPrice
                cmdInsert.Parameters("@fldSaleProductWeightBased").Value = sl.WeightBased
                cmdInsert.Parameters("@fldSaleProductCostPrice").Value = sl.CostPrice
                ' Optional values with no value are stored as NULL, while ScannedBarcode and Notes
                ' are stored as empty strings when they are Nothing.
                cmdInsert.Parameters("@GiftCardID").Value = If(sl.GiftCardID IsNot Nothing, sl.GiftCardID, DBNull.Value)
                cmdInsert.Parameters("@ScannedBarcode").Value = If(sl.ScannedBarcode, String.Empty)
                '///Changes for Scale Integration
                cmdInsert.Parameters("@IsWeightCalculated").Value = sl.IsWeightCalculated

                '///Changes for Component Items, Setting Parent Information
                cmdInsert.Parameters("@ParentSaleProductID").Value = If(sl.ParentIndex IsNot Nothing AndAlso sl.ParentIndex > 0, sl.ParentIndex, DBNull.Value)

                cmdInsert.Parameters("@PosKitItemID").Value = If(sl.PosKitItemID IsNot Nothing, sl.PosKitItemID, DBNull.Value)
                cmdInsert.Parameters("@PosKitID").Value = If(sl.PosKitID IsNot Nothing, sl.PosKitID, DBNull.Value)

                cmdInsert.Parameters("@Notes").Value = If(sl.Notes, String.Empty)
                cmdInsert.Parameters("@IsSpecial").Value = sl.IsSpecial
                cmdInsert.Parameters("@PriceBreakPricePerUnitIncTax").Value = If(sl.BreakPricePerUnitIncTax IsNot Nothing, sl.BreakPricePerUnitIncTax, DBNull.Value)
                cmdInsert.Parameters("@PriceBreakTaxPerItem").Value = If(sl.BreakPricePerItemTax IsNot Nothing, sl.BreakPricePerItemTax, DBNull.Value)
                cmdInsert.Parameters("@Taxable").Value = sl.Taxable

                cmdInsert.Parameters("@ProductPLU").Value = sl.ProductCode

                cmdInsert.Parameters("@Printed").Value = sl.Printed

                cmdInsert.Parameters("@IsPriceBreak").Value = sl.IsPriceBreak
                cmdInsert.Parameters("@IsSurchargeRow").Value = sl.IsSurchargeRow

                cmdInsert.ExecuteNonQuery()
                ' Marking the line clean right after its own statement means that if a later
                ' statement throws, the lines already written are not written again on a retry.
                sl.AcceptChanges()
            ElseIf sl.IsDirty Then
                If cmdUpdate Is Nothing Then
                    cmdUpdate = CreateSaleItemUpdate(scConnection, stTransaction)
                End If
                cmdUpdate.Parameters("@fldSaleID").Value = lngSaleID
                cmdUpdate.Parameters("@fldSaleProductID").Value = sl.Index
                cmdUpdate.Parameters("@fldSaleProductCode").Value = sl.Barcode
                cmdUpdate.Parameters("@fldSaleProductWeight").Value = sl.Weight
                cmdUpdate.Parameters("@fldSaleProductPrice").Value = sl.LineTotalExTax
                cmdUpdate.Parameters("@fldSaleProductQuantity").Value = sl.Quantity
                cmdUpdate.Parameters("@fldSaleProductDescription").Value = sl.Description
                cmdUpdate.Parameters("@fldSaleProductTax").Value = sl.LineTotalTax
                cmdUpdate.Parameters("@fldSaleProductPriceOrg").Value = sl.OrigPricePerItemExTax
                cmdUpdate.Parameters("@fldSaleProductPricePerUnit").Value = sl.PricePerUnitIncTax
                cmdUpdate.Parameters("@fldSaleProductManualWeight").Value = sl.ManualWeight
                cmdUpdate.Parameters("@fldSaleProductManualPrice").Value = sl.ManualPrice
                cmdUpdate.Parameters("@fldSaleProductWeightBased").Value = sl.WeightBased
                cmdUpdate.Parameters("@fldSaleProductCostPrice").Value = sl.CostPrice
                cmdUpdate.Parameters("@GiftCardID").Value = If(sl.GiftCardID IsNot Nothing, sl.GiftCardID, DBNull.Value)
                cmdUpdate.Parameters("@ScannedBarcode").Value = If(sl.ScannedBarcode, String.Empty)
                '///Changes for Scale Integration
                cmdUpdate.Parameters("@IsWeightCalculated").Value = sl.IsWeightCalculated

                '///Changes for Component Items, Setting Parent Information
                cmdUpdate.Parameters("@ParentSaleProductID").Value = If(sl.ParentIndex IsNot Nothing AndAlso sl.ParentIndex > 0, sl.ParentIndex, DBNull.Value)

                cmdUpdate.Parameters("@PosKitItemID").Value = If(sl.PosKitItemID IsNot Nothing, sl.PosKitItemID, DBNull.Value)
                cmdUpdate.Parameters("@PosKitID").Value = If(sl.PosKitID IsNot Nothing, sl.PosKitID, DBNull.Value)

                cmdUpdate.Parameters("@Notes").Value = If(sl.Notes, String.Empty)
                cmdUpdate.Parameters("@IsSpecial").Value = sl.IsSpecial
                cmdUpdate.Parameters("@PriceBreakPricePerUnitIncTax").Value = If(sl.BreakPricePerUnitIncTax IsNot Nothing, sl.BreakPricePerUnitIncTax, DBNull.Value)
                cmdUpdate.Parameters("@PriceBreakTaxPerItem").Value = If(sl.BreakPricePerItemTax IsNot Nothing, sl.BreakPricePerItemTax, DBNull.Value)
                cmdUpdate.Parameters("@Taxable").Value = sl.Taxable

                cmdUpdate.Parameters("@ProductPLU").Value = sl.ProductCode

                cmdUpdate.Parameters("@Printed").Value = sl.Printed

                cmdUpdate.Parameters("@IsPriceBreak").Value = sl.IsPriceBreak
                cmdUpdate.Parameters("@IsSurchargeRow").Value = sl.IsSurchargeRow

                cmdUpdate.ExecuteNonQuery()
                sl.AcceptChanges()
            End If
        Next
        Finally
        If cmdInsert IsNot Nothing Then cmdInsert.Dispose()
        If cmdUpdate IsNot Nothing Then cmdUpdate.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Collects new or dirty lines depth first across the whole tree, each parent ahead of its own
    ''' children. Children of a clean parent are still checked.
    ''' </summary>
    Private Function GetLinesToSave() As List(Of SaleLine)
        Dim lstReturn As New List(Of SaleLine)

        For Each sl As SaleLine In m_lstItems
            If sl.IsNew OrElse sl.IsDirty Then
                lstReturn.Add(sl)
            End If

            lstReturn.AddRange(sl.SubItems.GetLinesToSave())
        Next

        Return lstReturn
    End Function

    ''' <summary>
    ''' Get all deleted items that are stored in any collection
    ''' </summary>
    Private Function GetLinesToDelete() As List(Of SaleLine)
        Dim lstReturn As New List(Of SaleLine)

        For Each sl As SaleLine In m_lstDeletedItems
            lstReturn.Add(sl)

            lstReturn.AddRange(sl.SubItems.GetLinesToDelete())
        Next

        For Each sl As SaleLine In m_lstItems
            lstReturn.AddRange(sl.SubItems.GetLinesToDelete())
        Next

        Return lstReturn
    End Function

    ''' <summary>
    ''' Empties the parked lists of this level and every level below, following both deleted and
    ''' live lines so that each list GetLinesToDelete read from is reached. Save calls it after the
    ''' deletes and before any insert or update.
    ''' </summary>
    Private Sub ClearDeletedCascade()
        For Each sl As SaleLine In m_lstDeletedItems
            sl.SubItems.ClearDeletedCascade()
        Next

        For Each sl As SaleLine In m_lstItems
            sl.SubItems.ClearDeletedCascade()
        Next

        m_lstDeletedItems.Clear()
    End Sub

    ''' <summary>
    ''' Runs immediately against the database and does not touch the lines held in memory or their
    ''' parked deletions.
    ''' </summary>
    Public Sub DeleteAll(ByVal lngSaleID As Int64, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        Using cmdDelete As SqlCommand = CreateSaleItemDeleteAll(scConnection, stTransaction)
            cmdDelete.Parameters("@fldSaleID").Value = lngSaleID

            cmdDelete.ExecuteNonQuery()
        End Using
    End Sub
    Public Sub Clear()
        ' Sub-collections are cleared recursively, so the whole tree is unhooked, and their own
        ' ListCleared events fire before this one.
        For Each sl As SaleLine In Me
            RemoveHandler sl.PropertyChanged, AddressOf SaleItem_PropertyChanged
            sl.SubItems.Clear()
        Next

        m_lstDeletedItems.Clear()
        ' Lines are dropped without ItemDeleted events and without being parked, so a later Save
        ' will not delete their stored rows.
        m_lstItems.Clear()

        RaiseEvent ListCleared(Me, EventArgs.Empty)
    End Sub
#End Region

    ''' <summary>
    ''' Yields the live lines at this level only; changing this list while a loop over it is running
    ''' makes the underlying list throw.
    ''' </summary>
    Public Iterator Function GetEnumerator() As IEnumerator(Of SaleLine) Implements IEnumerable(Of SaleLine).GetEnumerator
        For Each sl As SaleLine In m_lstItems
            Yield sl
        Next
    End Function
End Class
