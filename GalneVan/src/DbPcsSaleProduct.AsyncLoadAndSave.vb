Imports System.Data.SqlClient

Partial Public Class DbPcsSaleProduct
   Implements System.ComponentModel.INotifyPropertyChanged

   ''' <summary>
   ''' Totals of rows touched by one save, with each kind of change counted separately.
   ''' </summary>
   Public Structure Changes
      Public Total, Inserted, Updated, Deleted As Integer
      Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
         ' Total is always the sum of the three counts, so 2 inserted, 1 updated and 0 deleted
         ' give 3.
         Total = intInserted + intUpdated + intDeleted
         Inserted = intInserted : Updated = intUpdated : Deleted = intDeleted
      End Sub
   End Structure

   '/// <summary>
   '/// The class provides direct access to the column ordinals returned by the reader object.
   '/// This class is used for optimization purposes to make the code more efficient. Since we rely on the order
   '/// of the column being returned it is important that those do not change over time. The recommendation is that
   '/// you create a new Order object for each DataReader object, particularly if you do not control the select stored 
   '/// procedure that is being called.
   '/// </summary>
   Partial Public NotInheritable Class Ordinals

      ''' <summary>
      ''' Column names are matched without regard to case, because both the reader's names and the
      ''' looked-up names are lowered. A Nothing prefix counts as empty, so "sp_" finds
      ''' "sp_fldsaleid" and Nothing finds "fldsaleid".
      ''' </summary>
      Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
         Dim lstColumns As New List(Of String)
         ' A reader with no columns leaves the list empty, so every ordinal becomes -1.
         For intOrdinal As Integer = 0 To drReader.FieldCount - 1
            lstColumns.Add(drReader.GetName(intOrdinal).ToLower)
         Next

         ' IndexOf gives -1 for a column the result set lacks, and the first position when a name
         ' appears twice. Readers must check for -1 before reading a field.
         Me.FieldfldSaleID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleID").ToLower)
         Me.FieldfldSaleProductID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductID").ToLower)
         Me.FieldfldSaleProductCode = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductCode").ToLower)
         Me.FieldfldSaleProductWeight = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductWeight").ToLower)
         Me.FieldfldSaleProductPrice = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductPrice").ToLower)
         Me.FieldfldSaleProductQuantity = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductQuantity").ToLower)
         Me.FieldfldSaleProductDescription = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductDescription").ToLower)
         Me.FieldfldSaleProductTax = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductTax").ToLower)
         Me.FieldfldSaleProductPriceOrg = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductPriceOrg").ToLower)
         Me.FieldfldSaleProductPricePerUnit = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductPricePerUnit").ToLower)
         Me.FieldfldSaleProductManualWeight = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductManualWeight").ToLower)
         Me.FieldfldSaleProductManualPrice = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductManualPrice").ToLower)
         Me.FieldfldSaleProductWeightBased = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductWeightBased").ToLower)
         Me.FieldfldSaleProductCostPrice = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductCostPrice").ToLower)
         Me.FieldGiftCardID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "GiftCardID").ToLower)
         Me.FieldScannedBarcode = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "ScannedBarcode").ToLower)
         Me.FieldIsWeightCalculated = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "IsWeightCalculated").ToLower)
         Me.FieldParentSaleProductID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "ParentSaleProductID").ToLower)
         Me.FieldPosKitItemID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItemID").ToLower)
         Me.FieldPosKitID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitID").ToLower)
         Me.FieldNotes = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "Notes").ToLower)
         Me.FieldIsSpecial = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "IsSpecial").ToLower)
         Me.FieldPriceBreakPricePerUnitIncTax = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PriceBreakPricePerUnitIncTax").ToLower)
         Me.FieldPriceBreakTaxPerItem = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PriceBreakTaxPerItem").ToLower)
         Me.FieldTaxable = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "Taxable").ToLower)
         Me.FieldProductPLU = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "ProductPLU").ToLower)
         Me.FieldPrinted = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "Printed").ToLower)
         Me.FieldGiftCardCode = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "GiftCardCode").ToLower)
         Me.FieldIsPriceBreak = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "IsPriceBreak").ToLower)
         Me.FieldPosProductOptionID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PosProductOptionID").ToLower)
         Me.FieldIsSurchargeRow = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "IsSurchargeRow").ToLower)
         Me.FieldIsDiscountable = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "IsDiscountable").ToLower)
      End Sub
   End Class

#Region "Shared functions"
#Region "Queries"
   '/// <summary>
   '/// Queries the number of rows in the table.
   '/// </summary>
   '/// <returns>Returns the number of rows in the table. </returns>
   Public Shared Async Function GetCountAsync( _
    ByVal scConnection As SqlConnection, _
    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

      ' Passing Nothing for both filter arguments counts rows without a condition. The command is
      ' disposed when the count returns or throws.
      Using cmdToExecute As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
         ' The scalar result is converted with CInt, so a value beyond the Integer range raises an
         ' OverflowException.
         Return CInt(Await LoadFromScalarAsync(cmdToExecute))
      End Using
   End Function
#End Region

#Region "Loads"
   '/// <summary>
   '/// Load all the properties from DB
   '/// </summary>
   '/// <remarks>Use with caution since this can return a very large number of rows.</remarks>
   Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsSaleProduct))
      ' With no conditions, parameters or order given, every row is read into memory at once.
      Using cmdToExecute As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
         Return Await LoadFromCommandListAsync(cmdToExecute)
      End Using
   End Function

   '/// <summary>
   '/// Returns a DbPcsSaleProduct object from the database based on the primary key(s) fields.
   '/// </summary>
   '/// <param name="scConnection">The connection object used to connect to the database.</param>
   '/// <param name="stTransaction">The transaction object used to process the request. Set it to null if no transactions are used.</param>
   Public Shared Async Function LoadByIDAsync( _
    ByVal lngfldSaleID As Long, _
    ByVal intfldSaleProductID As Integer, _
    ByVal scConnection As SqlConnection, _
    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsSaleProduct)

      ' The key is composite, so both the sale and the line number must match. The sale ID is a
      ' bigint and the line ID an int, which matches the Long and Integer parameters.
      Using cmdToExecute As SqlCommand = CreateSelect( _
       New String() {"[fldSaleID] = @fldSaleID", "[fldSaleProductID] = @fldSaleProductID"}, _
       New SqlParameter() {CreateParam("@fldSaleID", SqlDbType.BigInt, lngfldSaleID), _
                           CreateParam("@fldSaleProductID", SqlDbType.Int, intfldSaleProductID)}, _
       Nothing, scConnection, stTransaction)
         Return Await LoadFromCommandAsync(cmdToExecute)
      End Using
   End Function

#End Region
#End Region

#Region "Instance functions"
   '/// <summary>
   '/// This function saves a the current state of the object to database.
   '/// You should call Save to save the object. Save automatically detects if
   '/// the object was previously saved or not. If it wasn't, then an insert is
   '/// performed. If it was saved before, then the update procedure is called.
   '/// This gives you a single, unified way to save the object without the 
   '/// need to query first if this objects exists in the table.
   '/// </summary>
   '/// <param name="scConnection">The connection object used to connect to the database.</param>
   '/// <param name="stTransaction">The transaction object used to process the request. Set it to null if no transactions are used.</param>
   Public Async Function SaveAsync( _
    ByVal scConnection As SqlConnection, _
    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task

      ' A new record is always inserted, even if it is not dirty. A stored record is updated only
      ' when dirty, and is otherwise left alone without any round trip.
      If Me.m_blnIsNew Then
         Using cmdToExecute As SqlCommand = DbPcsSaleProduct.CreateInsert(scConnection, stTransaction)
            Me.SetParamsInsert(cmdToExecute)
            Await cmdToExecute.ExecuteNonQueryAsync()
            ' The flags are cleared only after the command finishes. If it throws, they keep their
            ' values, so the next call repeats the same insert or update.
            Me.m_blnIsNew = False : Me.m_blnIsDirty = False
         End Using
      ElseIf Me.m_blnIsDirty Then
         Using cmdToExecute As SqlCommand = DbPcsSaleProduct.CreateUpdate(scConnection, stTransaction)
            Me.SetParamsUpdate(cmdToExecute)
            Await cmdToExecute.ExecuteNonQueryAsync()
            ' After an update the record counts as stored and unchanged until a property is
            ' changed again.
            Me.m_blnIsNew = False : Me.m_blnIsDirty = False
         End Using
      End If
   End Function

   '/// <summary>
   '/// Deletes the instance from the database using the primary key(s) as identifier(s)
   '/// </summary>
   Public Async Function DeleteAsync( _
    ByVal scConnection As SqlConnection, _
    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task

      ' A record never saved has no row to remove, so nothing is sent to the server.
      If Not Me.m_blnIsNew Then
         Using cmdToExecute As SqlCommand = DbPcsSaleProduct.CreateDelete(scConnection, stTransaction)
            Me.SetParamsDelete(cmdToExecute)
            Await cmdToExecute.ExecuteNonQueryAsync()
         End Using
      End If
   End Function

#End Region

#Region "Collection functions"
   '/// <summary>
   '/// Saves the new and changed records of the collection to the database
   '/// </summary>
   '/// <param name="scConnection">The connection object used to connect to the database.</param>
   '/// <param name="stTransaction">The transaction object used to process the request. Set it to null if no transactions are used.</param>
   Public Shared Async Function SaveAsync( _
    ByVal lstRecords As List(Of DbPcsSaleProduct), _
    ByVal scConnection As SqlConnection, _
    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsSaleProduct.Changes)

      ' Only new or dirty records go to the bulk merge, in the same order as the list, so
      ' unchanged rows cost nothing. A list with none of them passes an empty array.
      Dim lstToSave As New LinkedList(Of DbPcsSaleProduct)
      ' A Nothing list, or a Nothing element in it, raises a NullReferenceException before
      ' anything is sent.
      For Each objToSave As DbPcsSaleProduct In lstRecords
         If objToSave.m_blnIsNew OrElse objToSave.m_blnIsDirty Then
            lstToSave.AddLast(objToSave)
         End If
      Next

      Return Await DbPcsSaleProduct.BulkMergeAsync(lstToSave.ToArray, True, True, False, scConnection, stTransaction)
   End Function

#End Region

End Class
