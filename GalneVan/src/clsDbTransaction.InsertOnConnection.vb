' Writes one row into the Transaction table over a caller-supplied SqlConnection, in three
' variants. Insert takes every column as a separate argument with an explicit key.
' InsertManualKeys reads the same columns plus the key from a clsDrTransaction row. InsertAutoKeys
' leaves the key to the server and then reads the generated identity back into the row. Each
' method builds one parameterised SQL text, binds one parameter per column with a fixed SqlDbType,
' runs it with a 60-second timeout, and wraps failures in an ApplicationException after reporting
' them to a modPerformance.TraceObject. The connection is used as given: it must already be open,
' and no SqlTransaction is attached to the commands.
Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbTransaction
    'Table Name:     Transaction

#Region "DB Field Names & Const"

#End Region

#Region "Insert"

	''' <summary>
	''' Inserts a row with a caller-chosen fldTransactionID. Nullable arguments and the optional
	''' strings become SQL NULL when they hold no value. The non-nullable values and the product,
	''' grade and package codes are bound exactly as given.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long, ByVal strfldProductCode As String, ByVal strfldGradeCode As String, ByVal blnfldTransactionFresh As Boolean, ByVal strfldPackageCode As String, ByVal dtfldTransactionDateTime As Date, ByVal intfldTransactionExpiryOffset As Integer, ByVal dtfldTransactionExpiryDate As Date, ByVal intfldTransactionPieces As Integer?, ByVal decfldTransactionNetWeight As Decimal, ByVal blnfldTransactionExport As Boolean, ByVal shtfldOperatorCode As Short, ByVal blnfldTransactionCarton As Boolean, ByVal lngfldProductEAN As Long?, ByVal lngfldTransactionStateID As Long?, ByVal blnfldTransactionSold As Boolean?, ByVal strfldTransactionPC As String, ByVal lngfldBatchID As Long?, ByVal blnfldTrasnactionMark As Boolean?, ByVal strfldTrasnactionNote As String, ByVal strfldTransactionSupplier As String, ByVal decfldTransactionPrice As Decimal?, ByVal strfldTransactionCustomer As String, ByVal decfldTransactionTareWeight As Decimal?, ByVal strfldExternalSerial As String, ByVal blnfldIsProcessed As Boolean?, ByVal decfldTransactionActualWeight As Decimal?)
		' The TraceObject lives for the whole call, and its Exception method receives any failure
		' before it is rethrown. Using disposes it on every exit path, normal or not.
		Using objFlow As New modPerformance.TraceObject
			Try
				' IDENTITY_INSERT is a session setting, and SQL Server allows it ON for only one
				' table per session at a time, so leaving it ON would affect later inserts on this
				' same connection.
				Dim strSQL As String

				'Insert command
				strSQL = "SET IDENTITY_INSERT [Transaction] ON; INSERT INTO [Transaction] ([fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight]) " _
							 & "VALUES (@fldTransactionID, @fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionPrice, @fldTransactionCustomer, @fldTransactionTareWeight, @fldExternalSerial, @fldIsProcessed, @fldTransactionActualWeight); SET IDENTITY_INSERT [Transaction] OFF"
				' The command is bound to scConnection only. Because no Transaction is set, the
				' connection must not have a pending local SqlTransaction, or SqlClient refuses to
				' run the command.
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
					' CommandTimeout is in seconds, so 60 replaces the SqlClient default of 30 for
					' this insert.
					cmdToExecute.CommandTimeout = 60

					' The caller supplies the key. fldTransactionID is an identity column, so the
					' batch turns IDENTITY_INSERT on for the insert and off after it.
					cmdToExecute.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID

					' Every @name in the VALUES list needs a matching Parameters.Add with the same
					' name, or the batch fails at execution with an undeclared variable. These
					' three codes are bound without a Nothing check, unlike the optional strings
					' further down, which are mapped to DBNull.Value.
					cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode

					cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode

					cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh

					cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode

					' SqlDbType.DateTime has a narrower range than .NET Date, so an argument left
					' at the default Date value is outside it and fails when the command runs.
					cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime

					' The offset and the expiry date are stored side by side as supplied; this
					' method does not derive either one from the other or from the transaction
					' time.
					cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset

					cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate

					' Nullable arguments follow one pattern: no value binds DBNull.Value, and a
					' value binds the boxed underlying number. For example, Pieces = Nothing
					' stores NULL and Pieces = 12 stores 12.
					If Not intfldTransactionPieces.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
					End If

					' Net weight is a non-nullable Decimal sent as Money, which keeps four decimal
					' places. Price and tare weight also use Money, while actual weight further
					' down is sent as Decimal.
					cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight

					cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport

					' Short maps to SmallInt, so the operator code covers the Int16 range from
					' -32768 to 32767.
					cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode

					cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton

					If Not lngfldProductEAN.HasValue Then
						cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
					End If

					If Not lngfldTransactionStateID.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
					End If

					If Not blnfldTransactionSold.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
					End If

					' String arguments are tested with Is Nothing only, so an empty String is
					' bound as an empty value and only Nothing becomes NULL.
					If strfldTransactionPC Is Nothing Then
						cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
					End If

					If Not lngfldBatchID.HasValue Then
						cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
					End If

					If Not blnfldTrasnactionMark.HasValue Then
						cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
					End If

					If strfldTrasnactionNote Is Nothing Then
						cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
					End If

					If strfldTransactionSupplier Is Nothing Then
						cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
					End If

					If Not decfldTransactionPrice.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
					End If

					If strfldTransactionCustomer Is Nothing Then
						cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
					End If

					If Not decfldTransactionTareWeight.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
					End If

					' ExternalSerial is the only text parameter typed NVarChar, so it carries
					' Unicode text; the other strings are sent as VarChar.
					If strfldExternalSerial Is Nothing Then
						cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
					End If

					If Not blnfldIsProcessed.HasValue Then
						cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = blnfldIsProcessed
					End If

					' Actual weight is bound as SqlDbType.Decimal with no Precision or Scale set,
					' so SqlClient takes them from the value being sent.
					If Not decfldTransactionActualWeight.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = decfldTransactionActualWeight
					End If

					' Runs the whole batch in one round trip. The affected-row count it returns is
					' discarded, so success is signalled only by the absence of an exception.
					cmdToExecute.ExecuteNonQuery()
				End Using


			Catch exp As Threading.ThreadAbortException
				' Catching the abort before the general handler keeps it out of that handler, so
				' it is reported and rethrown as itself instead of being wrapped.
				objFlow.Exception(exp)
				Throw
			Catch exp As Exception
				objFlow.Exception(exp)
				' Any other failure, whether from SQL Server, parameter conversion or the
				' connection state, is reported and then wrapped in an ApplicationException. Its
				' message puts the method and table name before the original text, and the
				' original is kept as InnerException.
				Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts the values held in drRow and lets the identity column generate fldTransactionID,
	''' then stores the new key back into drRow so the caller sees it after the call. Values are
	''' read through drRow's indexer by FieldName constants and bound as returned, with none of the
	''' HasValue or Nothing mapping done in Insert.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbTransaction.clsDrTransaction)
		Using objFlow As New modPerformance.TraceObject
			Try
				' fldTransactionID is absent from both the column list and the VALUES list, and
				' IDENTITY_INSERT is not touched, so the server assigns the next identity value.
				Dim strSQL As String

				'Insert command
				strSQL = "INSERT INTO [Transaction] ([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight]) " _
							 & "VALUES (@fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionPrice, @fldTransactionCustomer, @fldTransactionTareWeight, @fldExternalSerial, @fldIsProcessed, @fldTransactionActualWeight)"
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdToExecute.CommandTimeout = 60

					' Each parameter keeps the same name and SqlDbType as in Insert. The value
					' from drRow is converted to that type only when the command runs, so a value
					' of an incompatible type fails at ExecuteNonQuery rather than here.
					cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)

					cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)

					cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)

					cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)

					cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)

					cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)

					cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)

					cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)

					cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)

					cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)

					cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)

					cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)

					cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)

					cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)

					cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)

					cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)

					cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)

					cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)

					cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)

					cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)

					cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)

					cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)

					cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)

					cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)

					cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldIsProcessed)

					cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = drRow(FieldNamefldTransactionActualWeight)

					' Must run before the identity query and on the same connection, because
					' @@Identity reports the last identity value generated in this connection's
					' session; another connection would not see this insert's key.
					cmdToExecute.ExecuteNonQuery()
				End Using

				'Query identity command
				strSQL = "SELECT @@Identity"
				' This is a second, separate command on scConnection. Both commands run inside the
				' one Try, so a failure in either one is wrapped the same way.
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdToExecute.CommandTimeout = 60

					' @@Identity is typed numeric in SQL Server, so ExecuteScalar returns a
					' Decimal boxed as Object, for example 1045D after the server assigns key
					' 1045. How drRow stores it depends on its indexer for fldTransactionID.
					drRow(FieldNamefldTransactionID) = cmdToExecute.ExecuteScalar()
				End Using

			Catch exp As Threading.ThreadAbortException
				' As in Insert, the abort is reported and rethrown unwrapped.
				objFlow.Exception(exp)
				Throw
			Catch exp As Exception
				objFlow.Exception(exp)
				' The wrapped message names InsertAutoKeys, so a failure in either the insert or
				' the identity query is reported under this method.
				Throw New ApplicationException("clsDbTransaction.InsertAutoKeys: Error inserting record to table ""Transaction"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts the values in drRow, including its own fldTransactionID, using the same
	''' IDENTITY_INSERT batch as Insert. It is the row-based counterpart of Insert: values come from
	''' the drRow indexer and are bound without null mapping, and drRow is not modified.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbTransaction.clsDrTransaction)
		Using objFlow As New modPerformance.TraceObject
			Try
				Dim strSQL As String

				'Insert command
				strSQL = "SET IDENTITY_INSERT [Transaction] ON; INSERT INTO [Transaction] ([fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight]) " _
							 & "VALUES (@fldTransactionID, @fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionPrice, @fldTransactionCustomer, @fldTransactionTareWeight, @fldExternalSerial, @fldIsProcessed, @fldTransactionActualWeight); SET IDENTITY_INSERT [Transaction] OFF"
				' The batch is sent as one command, so the ON, the insert and the OFF all reach
				' SQL Server in this connection's session together.
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdToExecute.CommandTimeout = 60

					' The key is taken from the row rather than generated, so drRow must already
					' hold the fldTransactionID to be inserted.
					cmdToExecute.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionID)

					cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)

					cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)

					cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)

					cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)

					cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)

					cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)

					cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)

					cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)

					cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)

					cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)

					cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)

					cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)

					cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)

					cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)

					cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)

					cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)

					cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)

					cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)

					cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)

					cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)

					cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)

					cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)

					cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)

					cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)

					cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldIsProcessed)

					cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = drRow(FieldNamefldTransactionActualWeight)

					' No identity is read back after this insert, because the row already carries
					' its key.
					cmdToExecute.ExecuteNonQuery()
				End Using


			Catch exp As Threading.ThreadAbortException
				objFlow.Exception(exp)
				Throw
			Catch exp As Exception
				objFlow.Exception(exp)
				' Failures are wrapped with the same message prefix that Insert uses, with the
				' original exception kept as InnerException.
				Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

#End Region

End Class
