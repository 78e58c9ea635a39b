' Stages rows in a session-local #Source temp table and reads DbPcsTransaction rows back from SQL
' commands. Either create method builds #Source on the caller's connection and transaction, and
' DropSourceTempTableAsync must run before the next create on that connection, because both use
' the same name. The loaders turn reader rows into DbPcsTransaction objects. GetSelectFieldList
' builds the column list for SELECT statements.
Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class DbPcsTransaction
	Implements INotifyPropertyChanged

	''' <summary>
	''' The merge variant mirrors the transaction columns. __RecordIndex__ numbers inserted rows
	''' from 0 in insert order, and __MODIFIED__ is NOT NULL, so every insert must supply it.
	''' </summary>
	Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Using cmCommand As New SqlCommand("CREATE TABLE [#Source] ([fldTransactionID] BIGINT, [fldProductCode] VARCHAR(MAX), [fldGradeCode] VARCHAR(MAX), [fldTransactionFresh] BIT, [fldPackageCode] VARCHAR(MAX), [fldTransactionDateTime] DATETIME, [fldTransactionExpiryOffset] INT, [fldTransactionExpiryDate] DATETIME, [fldTransactionPieces] INT, [fldTransactionNetWeight] MONEY, [fldTransactionExport] BIT, [fldOperatorCode] SMALLINT, [fldTransactionCarton] BIT, [fldProductEAN] BIGINT, [fldTransactionStateID] BIGINT, [fldTransactionSold] BIT, [fldTransactionPC] VARCHAR(MAX), [fldBatchID] BIGINT, [fldTrasnactionMark] BIT, [fldTrasnactionNote] VARCHAR(MAX), [fldTransactionSupplier] VARCHAR(MAX), [fldTransactionTareWeight] MONEY, [fldTransactionCustomer] VARCHAR(MAX), [fldTransactionPrice] SMALLMONEY, [fldExternalSerial] NVARCHAR(MAX), [fldIsProcessed] BIT, [fldTransactionActualWeight] DECIMAL(29,9), [fldTransactionSubOp] BIT, [NonTraceableNote] VARCHAR(MAX), [StockQty] DECIMAL(29,9), [StockConsumed] DECIMAL(29,9), [fldTransactionOrderID] INT, [fldKillNumber] BIGINT, [fldTemperature] DECIMAL(29,9), [ProcessorID] BIGINT, [ExternalBatchId] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)", scConnection, stTransaction)
			cmCommand.CommandTimeout = SQLTIMEOUT
			Await cmCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	''' <summary>
	''' The delete variant holds only the IDs of the rows to remove.
	''' </summary>
	Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Using cmCommand As New SqlCommand("CREATE TABLE [#Source] ([fldTransactionID] BIGINT)", scConnection, stTransaction)
			cmCommand.CommandTimeout = SQLTIMEOUT
			Await cmCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Using cmCommand As New SqlCommand("DROP TABLE [#Source]", scConnection, stTransaction)
			cmCommand.CommandTimeout = SQLTIMEOUT
			Await cmCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	''' <summary>
	''' ExecuteScalarAsync gives the first column of the first row, Nothing when there are no rows,
	''' or DBNull when that value is NULL.
	''' </summary>
	Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
		Return Await scCommand.ExecuteScalarAsync()
	End Function

	Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsTransaction)
		Dim transaction As DbPcsTransaction = Nothing

		' Reads at most one row. Any further rows are ignored, and the result stays Nothing when
		' the query returns nothing.
		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				If Await drReader.ReadAsync Then
					transaction = New DbPcsTransaction(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return transaction
	End Function

	Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsTransaction))
		Dim transactions As New List(Of DbPcsTransaction)

		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				' Each row becomes one object in reader order. An empty result gives an empty
				' list, not Nothing.
				While Await drReader.ReadAsync
					transactions.Add(New DbPcsTransaction(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return transactions
	End Function

	Public Shared Iterator Function GetSelectFieldList(strTableAlias As String, Optional strPrefix As String = Nothing) As IEnumerable(Of String)
		If String.IsNullOrEmpty(strPrefix) Then
			For Each strField As String In EscapedSelectFields
				Yield String.Format("{0}.{1}", strTableAlias, strField)
			Next
		Else
			For Each strField As String In EscapedSelectFields
				' Substring drops the field's first character, so a bracketed name such as
				' [fldBatchID] with alias t and prefix p_ becomes t.[fldBatchID] AS
				' [p_fldBatchID].
				Yield String.Format("{0}.{1} AS [{2}{3}", strTableAlias, strField, strPrefix, strField.Substring(1, strField.Length - 1))
			Next
		End If
	End Function
End Class
