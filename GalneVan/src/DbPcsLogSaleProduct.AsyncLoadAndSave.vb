' Async database access for log-sale-product records over SqlClient: loading one record by key,
' loading all, counting, saving one or many, and deleting. Column positions in a reader are
' resolved by name into Ordinals fields. The single-record save chooses insert or update from the
' new and dirty flags and clears both once the command has run. The list save keeps only changed
' records and passes them to a bulk merge, returning counts as a Changes value. Every method works
' on a connection and optional transaction supplied by the caller and builds its commands through
' shared helpers such as CreateSelect and CreateInsert.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient
Imports Valtatia

Partial Public Class DbPcsLogSaleProduct
	Implements ComponentModel.INotifyPropertyChanged

	Partial Public NotInheritable Class Ordinals

		''' <summary>Looks up the column positions of all fields in the given reader</summary>
		''' <param name="drReader">SqlDataReader: the reader to look up the columns in</param>
		''' <param name="strFieldPrefix">String: optional prefix of the column names. Default: Nothing</param>
		Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
			' Column names are lowercased, and so is each prefixed name looked up below, so
			' matching ignores case; a reader column "LOGSALESID" still matches "LogSalesID".
			Dim lstNames As New List(Of String)
			For intIndex As Integer = 0 To drReader.FieldCount - 1
				lstNames.Add(drReader.GetName(intIndex).ToLower())
			Next
			' A prefix of Nothing is treated as empty. IndexOf gives -1 when the column is absent
			' and the first position when a name occurs twice. With prefix "lsp_" this looks for
			' "lsp_logsalesproductsid".
			FieldLogSalesProductsID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "LogSalesProductsID").ToLower())
			FieldLogSalesID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "LogSalesID").ToLower())
			FieldLogSalesProductsTimestamp = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "LogSalesProductsTimestamp").ToLower())
			FieldLogSalesProductsStatus = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "LogSalesProductsStatus").ToLower())
			FieldfldSaleID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleID").ToLower())
			FieldfldSaleProductID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductID").ToLower())
			FieldfldSaleProductCode = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductCode").ToLower())
			FieldfldSaleProductWeight = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductWeight").ToLower())
			FieldfldSaleProductPrice = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductPrice").ToLower())
			FieldfldSaleProductQuantity = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductQuantity").ToLower())
			FieldfldSaleProductDescription = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductDescription").ToLower())
			FieldfldSaleProductTax = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductTax").ToLower())
			FieldfldSaleProductPriceOrg = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductPriceOrg").ToLower())
			FieldfldSaleProductPricePerUnit = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductPricePerUnit").ToLower())
			FieldfldSaleProductManualWeight = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductManualWeight").ToLower())
			FieldfldSaleProductManualPrice = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductManualPrice").ToLower())
			FieldfldSaleProductWeightBased = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductWeightBased").ToLower())
			FieldfldSaleProductCostPrice = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleProductCostPrice").ToLower())
			FieldGiftCardID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "GiftCardID").ToLower())
			FieldScannedBarcode = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ScannedBarcode").ToLower())
			FieldIsWeightCalculated = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "IsWeightCalculated").ToLower())
			FieldParentSaleProductID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ParentSaleProductID").ToLower())
			FieldPosKitItemID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitItemID").ToLower())
			FieldPosKitID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosKitID").ToLower())
			FieldNotes = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "Notes").ToLower())
			FieldIsSpecial = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "IsSpecial").ToLower())
			FieldPriceBreakPricePerUnitIncTax = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PriceBreakPricePerUnitIncTax").ToLower())
			FieldPriceBreakTaxPerItem = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PriceBreakTaxPerItem").ToLower())
			FieldTaxable = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "Taxable").ToLower())
			FieldProductPLU = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ProductPLU").ToLower())
			FieldPrinted = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "Printed").ToLower())
			FieldGiftCardCode = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "GiftCardCode").ToLower())
			FieldIsPriceBreak = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "IsPriceBreak").ToLower())
			FieldPosProductOptionID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosProductOptionID").ToLower())
			FieldIsSurchargeRow = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "IsSurchargeRow").ToLower())
			FieldIsDiscountable = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "IsDiscountable").ToLower())
		End Sub
	End Class

	''' <summary>
	''' Holds the inserted, updated and deleted counts from a save, with their sum in Total.
	''' </summary>
	Public Structure Changes
		Public Total As Integer
		Public Inserted As Integer
		Public Updated As Integer
		Public Deleted As Integer
		Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
			' Total is computed only here, so with 2 inserted, 3 updated and 1 deleted it is 6.
			' The fields are public, and a later change to one of them leaves Total unchanged.
			Total = intInserted + intUpdated + intDeleted
			Inserted = intInserted
			Updated = intUpdated
			Deleted = intDeleted
		End Sub
	End Structure


	''' <summary>Loads a single record by primary key (All Fields)</summary>
	''' <param name="gLogSalesProductsID">Guid: Match field LogSalesProductsID</param>
	''' <returns>DbPcsLogSaleProduct, ot Nothing if not found</returns>
	''' <remarks>Loads a record from database</remarks>
	Public Shared Async Function LoadByIDAsync(ByVal gLogSalesProductsID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsLogSaleProduct)
		' The key reaches the query as a uniqueidentifier parameter rather than as text in the
		' SQL, and the command is disposed after loading even if loading throws.
		Using cmd As SqlCommand = CreateSelect({"[LogSalesProductsID] = @LogSalesProductsID"}, {CreateParam("@LogSalesProductsID", SqlDbType.UniqueIdentifier, gLogSalesProductsID)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(cmd)
		End Using
	End Function

	''' <summary>Gets the count of PCS Log Sales Products records</summary>
	''' <returns>Integer</returns>
	Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		Using cmd As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			' The scalar result is converted to Integer with CType, which throws if the value
			' cannot be converted.
			Return CType(Await LoadFromScalarAsync(cmd), Integer)
		End Using
	End Function

	''' <summary>Saves the current object to database, by either inserting a new, or updating existing database record</summary>
	Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
		' The new flag takes priority over the dirty flag, and a record that is neither new nor
		' dirty causes no database call.
		If m_blnIsNew Then
			Using cmdInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(cmdInsert)
				Await cmdInsert.ExecuteNonQueryAsync()
				' Flags are cleared only after ExecuteNonQueryAsync completes. If it throws, they
				' stay set, so calling again repeats the same insert.
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			' This update branch runs only for records already stored (not new) that have changes.
			Using cmdUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(cmdUpdate)
				Await cmdUpdate.ExecuteNonQueryAsync()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Function

	''' <summary>Delete current record from database</summary>
	Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
		' A record that is still new has never been written, so nothing is sent. After a delete
		' the flags are left as they were, so a later SaveAsync on this object takes the update
		' path when it is dirty.
		If Not m_blnIsNew Then
			Using cmdDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(cmdDelete)
				Await cmdDelete.ExecuteNonQueryAsync()
			End Using
		End If
	End Function

	''' <summary>Select all Pcs Log Sales Products records</summary>
	''' <returns>List(Of DbPcsLogSaleProduct)</returns>
	Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsLogSaleProduct))
		Using cmd As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(cmd)
		End Using
	End Function

	''' <summary>Saves all records to database (in bulk), by either inserting a new, or updating existing database record</summary>
	''' <remarks>Only saves records that have been changed (IsDirty=False and IsNew=False are ignored)</remarks>
	Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsLogSaleProduct), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

		' Changed records are collected in input order and then copied to an array for the merge.
		Dim llRecordsToSave As New LinkedList(Of DbPcsLogSaleProduct)
		For Each oRecord As DbPcsLogSaleProduct In lstRecords
			' A record is kept if it is new or dirty. For example, from three records where one is
			' new, one is dirty and one is unchanged, two are passed on.
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then ' Only add records that have changed.
				llRecordsToSave.AddLast(oRecord)
			End If
		Next

		' Unlike the single-record SaveAsync, this method does not clear any record's flags
		' itself. ConfigureAwait(False) lets the rest of the method continue without returning to
		' the caller's synchronization context.
		Return Await BulkMergeAsync(llRecordsToSave.ToArray(), True, True, False, scConnection, stTransaction).ConfigureAwait(False)

	End Function


End Class
