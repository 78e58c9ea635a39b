' Inserts rows into the SQL Server table [TRANSACTION] using parameterized SqlClient commands.
' InsertAutoKeys and InsertManualKeys each open their own connection from g_strConnectionString
' and take column values from a clsDrTRANSACTION row. Insert runs on a connection the caller
' supplies and takes every column as a separate argument. The two identity-assigning methods run
' SELECT @@Identity after the insert, on the same connection, to learn the new key. All three log
' failures through a TraceObject, then rethrow thread aborts unchanged and wrap every other
' exception in an ApplicationException.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading



Partial Public NotInheritable Class clsDbTRANSACTION
	' The names of the columns in the table.
	' These can be used as column names in 
	' the indexer for clsDrTRANSACTION.

	''' <summary>
	''' Inserts a record into the "TRANSACTION" table in the database.
	''' </summary>
	''' <param name="drRow"><see cref="clsDrTRANSACTION"/> to be inserted. The fldTransactionID column value is ignored.</param>
	' ********************************************************************************
	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbTRANSACTION.clsDrTRANSACTION)
		' Runs two commands on one private connection: first the INSERT without the key column,
		' then SELECT @@Identity. The second result is written back into drRow, so after a
		' successful call the caller's row holds the key the server assigned. The TraceObject is
		' disposed on every exit path, whether the call returns or throws.
		Using ptrace As New TraceObject
			Try
				' fldTransactionID is left out of both lists so the server generates the value.
				' The column list and the VALUES list are matched by position, so both must keep
				' the same 24 entries in the same order. The parameters below are matched by name,
				' so their order does not matter.
				Dim strSQL As String = _
				"INSERT INTO [TRANSACTION] " & _
				 "([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial]) " & _
				"VALUES " & _
				"(@fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionPrice, @fldTransactionCustomer, @fldExternalSerial)"

				' This connection belongs to this call alone and is disposed by End Using even if
				' a command throws.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
						' 5 seconds command timeout
						cmdToExecute.CommandTimeout = 5

						' Each value is read through the row's indexer using the FieldName
						' constants and passed as it is returned. No Size is set on these
						' parameters, so SqlClient infers each length from the value supplied.
						cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
						cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
						cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
						cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
						' SQL datetime only accepts dates from the year 1753 onward and rounds
						' times to about 1/300 second. A DateTime such as DateTime.MinValue fails
						' here, and that failure is then wrapped by the catch below.
						cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
						cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
						cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
						cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
						' Money keeps four decimal places, and the same type is used for tare
						' weight and price further down.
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
						cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
						cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
						cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
						' This is the only Unicode parameter. The VarChar parameters are sent as
						' non-Unicode text.
						cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)

						' The insert must finish before @@Identity is read, because the following
						' query reports the identity that this statement generated.
						cmdToExecute.ExecuteNonQuery()
					End Using

					' @@Identity is tied to the session, so the query has to run on the same open
					' connection as the insert. Running it on a new or closed connection would not
					' return this row's key.
					Using cmdToExecute As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection)
						' 5 seconds command timeout
						cmdToExecute.CommandTimeout = 5

						' @@Identity is a SQL numeric value, so ExecuteScalar returns a Decimal
						' boxed as Object. It is stored in the row without conversion.
						drRow(FieldNamefldTransactionID) = cmdToExecute.ExecuteScalar()
					End Using

					' The connection is closed explicitly on success. End Using still disposes it
					' when an exception skips this line.
					scConnection.Close()
				End Using
			Catch exp As System.Threading.ThreadAbortException
				' Thread aborts are traced and rethrown as they are, so they are not wrapped in an
				' ApplicationException. This clause must stay before the general Exception clause,
				' which would otherwise catch them.
				ptrace.Exception(exp)
				Throw

			Catch exp As Exception
				ptrace.Exception(exp)
				' Every other failure is wrapped with the method name and the original message.
				' Examples include connection errors, the 5-second timeout, and constraint or
				' conversion errors. The original exception is kept as InnerException.
				Throw New ApplicationException("clsDbTRANSACTION.InsertAutoKeys: Error inserting record to table ""TRANSACTION"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts a record into the "TRANSACTION" table on the database.
	''' </summary>
	''' <param name="drRow"><see cref="clsDrTRANSACTION"/> to be inserted.</param>
	' ********************************************************************************
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbTRANSACTION.clsDrTRANSACTION)
		' Inserts a row whose fldTransactionID is taken from drRow rather than generated by the
		' server. It uses its own connection and does not read the key back. It follows the same
		' trace, rethrow and wrap pattern as InsertAutoKeys.
		Using ptrace As New TraceObject
			Try
				' IDENTITY_INSERT is switched on, used, and switched off within one command text.
				' That keeps all three statements in the same session as the insert that needs
				' them.
				Dim strSQL As String = _
				"SET IDENTITY_INSERT [TRANSACTION] ON; INSERT INTO [TRANSACTION] " & _
				 "([fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial]) " & _
				"VALUES " & _
				"(@fldTransactionID, @fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionPrice, @fldTransactionCustomer, @fldExternalSerial); SET IDENTITY_INSERT [TRANSACTION] OFF"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
						' 5 seconds command timeout
						cmdToExecute.CommandTimeout = 5

						' The key comes from the row and must be supplied. If the server rejects
						' it, for example because the value already exists under a unique
						' constraint, the SqlException is wrapped by the catch below.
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
						cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
						cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
						cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
						cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)

						' No SELECT @@Identity follows, because the key was chosen by the caller
						' and is already in drRow.
						cmdToExecute.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using

			Catch exp As System.Threading.ThreadAbortException
				ptrace.Exception(exp)
				Throw

			Catch exp As Exception
				ptrace.Exception(exp)
				' The wrapped message uses the prefix "clsDbTRANSACTION.Insert", the same one the
				' external-connection Insert uses.
				Throw New ApplicationException("clsDbTRANSACTION.Insert: Error inserting record to table ""TRANSACTION"": " & exp.Message, exp)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Inserts a record into the "TRANSACTION" table using an external connection.
	''' </summary>
	' ********************************************************************************
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String, ByVal strfldGradeCode As String, ByVal blnfldTransactionFresh As Boolean, ByVal strfldPackageCode As String, ByVal dtfldTransactionDateTime As DateTime, ByVal intfldTransactionExpiryOffset As Integer, ByVal dtfldTransactionExpiryDate As DateTime, ByVal intfldTransactionPieces As System.Nullable(Of Integer), ByVal decfldTransactionNetWeight As Decimal, ByVal blnfldTransactionExport As Boolean, ByVal shtfldOperatorCode As Short, ByVal blnfldTransactionCarton As Boolean, ByVal lngfldProductEAN As System.Nullable(Of Long), ByVal lngfldTransactionStateID As System.Nullable(Of Long), ByVal blnfldTransactionSold As System.Nullable(Of Boolean), ByVal strfldTransactionPC As String, ByVal lngfldBatchID As System.Nullable(Of Long), ByVal blnfldTrasnactionMark As System.Nullable(Of Boolean), ByVal strfldTrasnactionNote As String, ByVal strfldTransactionSupplier As String, ByVal decfldTransactionTareWeight As System.Nullable(Of Decimal), ByVal decfldTransactionPrice As System.Nullable(Of Decimal), ByVal strfldTransactionCustomer As String, ByVal strfldExternalSerial As String) As Long
		' Inserts one row on the caller's connection and returns the server-assigned
		' fldTransactionID as a Long. The connection is never opened, closed or disposed here, so
		' it must already be open and stays open afterward. Because the identity query uses that
		' same connection, the caller must not run another identity-generating insert on it
		' between the two commands.
		Using ptrace As New TraceObject
			Try
				Dim strSQL As String = _
				"INSERT INTO [TRANSACTION] " & _
				 "([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial]) " & _
				"VALUES " & _
				"(@fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionPrice, @fldTransactionCustomer, @fldExternalSerial)"

				' This holds the new key between the identity query and the Return inside the Try.
				Dim lngNewID As Long

				' Both commands in this method run on scConnection. If it is not open,
				' ExecuteNonQuery throws, and the catch below wraps that error.
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
					' 5 seconds command timeout
					cmdToExecute.CommandTimeout = 5
					' The string arguments up to strfldPackageCode are passed straight through
					' without a null check. A Nothing value here leaves the parameter without a
					' value, and the server then reports it as not supplied. An empty string is
					' sent as an empty varchar.
					cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
					cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
					cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
					cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
					cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
					cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
					cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
					' Each Nullable argument becomes DBNull when it has no value, and otherwise
					' becomes its underlying value. For example, intfldTransactionPieces = Nothing
					' stores NULL, while 12 stores 12.
					If Not intfldTransactionPieces.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
					End If
					cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
					cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
					cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
					cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
					If Not lngfldProductEAN.HasValue Then
						cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
					End If
					If Not lngfldTransactionStateID.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
					End If
					If Not blnfldTransactionSold.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
					End If
					' Optional strings use a Nothing test instead of HasValue. Nothing stores
					' NULL, while "" stores an empty string rather than NULL.
					If (strfldTransactionPC Is Nothing) Then
						cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
					End If
					If Not lngfldBatchID.HasValue Then
						cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
					End If
					If Not blnfldTrasnactionMark.HasValue Then
						cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
					End If
					If (strfldTrasnactionNote Is Nothing) Then
						cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
					End If
					If (strfldTransactionSupplier Is Nothing) Then
						cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
					End If
					If Not decfldTransactionTareWeight.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
					End If
					If Not decfldTransactionPrice.HasValue Then
						cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
					End If
					If (strfldTransactionCustomer Is Nothing) Then
						cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
					End If
					If (strfldExternalSerial Is Nothing) Then
						cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
					End If

					' The insert must complete before the identity query runs on the same session.
					cmdToExecute.ExecuteNonQuery()
				End Using

				' The identity query must run on the same connection as the insert, because
				' @@Identity is scoped to the session.
				Using cmdToExecute As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection)
					' 5 seconds command timeout
					cmdToExecute.CommandTimeout = 5
					' The numeric result arrives as a Decimal and CType converts it to Long. If
					' the scalar is DBNull, CType throws an InvalidCastException, which the catch
					' below wraps.
					lngNewID = CType(cmdToExecute.ExecuteScalar, Long)
				End Using


				' The new key is returned only after both commands have succeeded. Any failure
				' leaves through one of the catch clauses instead.
				Return lngNewID

			Catch exp As System.Threading.ThreadAbortException
				ptrace.Exception(exp)
				' Aborts pass through unwrapped, just as in the two row-based methods.
				Throw

			Catch exp As Exception
				ptrace.Exception(exp)
				' The caller's connection is left open even when an error occurs, so the caller
				' decides whether to keep using it or close it.
				Throw New ApplicationException("clsDbTRANSACTION.Insert: Error inserting record to table ""TRANSACTION"": " & exp.Message, exp)
			End Try
		End Using
	End Function

End Class
