' Inserts rows into the CUSTOMER table on a connection and transaction that the caller supplies,
' through two field-by-field routines and two routines that read a clsDrCUSTOMER row. One routine
' in each pair leaves fldCustomerID to the database and then reads the new key with SELECT
' @@Identity. The other writes a caller-chosen fldCustomerID and reads nothing back. Each routine
' uses a 5-second command timeout and reports failures to a TraceObject. A ThreadAbortException is
' rethrown unchanged, and any other error is rethrown as an ApplicationException that keeps the
' original as its inner exception. Nothing here opens, commits or rolls back the transaction, so
' the caller does all of that.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbCUSTOMER

#Region	"Public Constants"
#End Region	' Public Constants

#Region	"Class clsDrCUSTOMER"
	''' <summary>
	''' Insert a row into the CUSTOMER table
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As Nullable(Of Boolean), ByVal lngfldCustomerPoints As Nullable(Of Long)) As Long
		' The TraceObject lives for the whole call, and the Using block disposes it even when an
		' exception leaves the method. The catch blocks also hand it each exception before
		' rethrowing.
		Using objPerformance As New TraceObject
			' Holds the key read back after the INSERT, and it is only returned if both commands
			' succeed. Any failure leaves the method through a Throw before the Return is reached.
			Dim lngIdentityID As Long

			Try

				' fldCustomerID is left out of the column list so the database supplies it, and
				' the identity query below then reads that value back. The column and parameter
				' lists must stay in the same order and count, so adding a column means editing
				' both lists and adding a parameter.
				Const CommandText As String = "INSERT INTO [CUSTOMER] ([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"
				' Passing stTransaction ties the command to the caller's transaction. Running on
				' scConnection without it would fail whenever that connection has a pending
				' transaction.
				Using objCommand As New SqlCommand(CommandText, scConnection, stTransaction)
					' The timeout is in seconds. A statement that runs longer raises an exception,
					' which the generic catch below wraps.
					objCommand.CommandTimeout = 5
					' Code and Name are bound directly with no Nothing check, unlike every column
					' after them. Callers are therefore expected to always supply these two
					' values.
					objCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
					objCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
					' Each optional string follows the same pattern: Nothing becomes DBNull.Value,
					' so the column is stored as SQL NULL. An empty string is not Nothing, so it
					' is stored as an empty value rather than NULL.
					If strfldCustomerAddress Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
					End If
					If strfldCustomerCity Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
					End If
					If strfldCustomerState Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
					End If
					If strfldCustomerPostcode Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
					End If
					If strfldCustomerTel Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
					End If
					If strfldCustomerFax Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
					End If
					If strfldCustomerEmail Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
					End If
					If strfldCustomerWeb Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
					End If
					If strfldCustomerABN Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
					End If
					If strfldCustomerContact1 Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
					End If
					If strfldCustomerContact2 Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
					End If
					' Nullable parameters are tested with HasValue instead of Is Nothing. For
					' example, a Nullable(Of Boolean) with no value is sent as NULL, and True is
					' sent as bit 1.
					If Not blnfldCustomerActive.HasValue Then
						objCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
					End If
					If Not lngfldCustomerPoints.HasValue Then
						objCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
					End If
					' The INSERT must finish before the identity query runs, because that query
					' reads the key produced by this statement.
					objCommand.ExecuteNonQuery()
				End Using

				' @@Identity returns the last identity value produced on this connection's
				' session. It therefore runs on the same connection and transaction, immediately
				' after the INSERT, with no other statement in between.
				Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					cmdIdentity.CommandTimeout = 5
					' ExecuteScalar returns an Object, which is converted implicitly to Long when
					' it is assigned here.
					lngIdentityID = cmdIdentity.ExecuteScalar
				End Using

			Catch ex As ThreadAbortException
				' The thread abort gets its own catch so that it keeps its type and is not
				' wrapped. The bare Throw rethrows it with its original stack.
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				' Every other failure, including timeouts and constraint violations, is recorded
				' and then wrapped. The wrapper's message prefixes the method name and table, and
				' ex is kept as the inner exception.
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
			End Try

			' The Return sits inside the Using block, so the TraceObject is disposed after the
			' value has been produced.
			Return lngIdentityID
		End Using
	End Function

	''' <summary>
	''' Insert a row into the CUSTOMER table
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldCustomerID As Long, ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As Nullable(Of Boolean), ByVal lngfldCustomerPoints As Nullable(Of Long))
		' This overload writes a caller-chosen key, so it reads nothing back and returns nothing.
		Using objPerformance As New TraceObject
			Try
				' fldCustomerID is included here, unlike the Function overload, and its value
				' comes from lngfldCustomerID.
				Const CommandText As String = "INSERT INTO [CUSTOMER] ([fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"
				Using objCommand As New SqlCommand(CommandText, scConnection, stTransaction)
					objCommand.CommandTimeout = 5
					' The key is a non-nullable Long, so it is always sent as a BigInt value and
					' never as NULL.
					objCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
					' As in the Function overload, Code and Name go in without a Nothing-to-DBNull
					' check.
					objCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
					objCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
					If strfldCustomerAddress Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
					End If
					If strfldCustomerCity Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
					End If
					If strfldCustomerState Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
					End If
					If strfldCustomerPostcode Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
					End If
					If strfldCustomerTel Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
					End If
					If strfldCustomerFax Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
					End If
					If strfldCustomerEmail Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
					End If
					If strfldCustomerWeb Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
					End If
					If strfldCustomerABN Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
					End If
					If strfldCustomerContact1 Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
					End If
					If strfldCustomerContact2 Is Nothing Then
						objCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
					End If
					If Not blnfldCustomerActive.HasValue Then
						objCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
					End If
					If Not lngfldCustomerPoints.HasValue Then
						objCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
					Else
						objCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
					End If
					' This is the only statement the overload runs. The new row exists only within
					' the caller's transaction until the caller commits it.
					objCommand.ExecuteNonQuery()
				End Using

			Catch ex As ThreadAbortException
				' The thread abort is rethrown unwrapped, exactly as in the Function overload.
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				' Other errors are wrapped in an ApplicationException whose message names Insert
				' and the CUSTOMER table.
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Insert a row into the CUSTOMER table using the values in the clsDrCUSTOMER
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER)
		' This routine is the row-based counterpart of the Function overload: it lets the database
		' generate the key and then stores that key back into drRow.
		Using objPerformance As New TraceObject
			Try
				' The column list matches the Function overload, so fldCustomerID is left to the
				' database.
				Const CommandText As String = "INSERT INTO [CUSTOMER] ([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"
				Using objCommand As New SqlCommand(CommandText, scConnection, stTransaction)
					objCommand.CommandTimeout = 5
					' Values are read from drRow by the FieldName constants and bound exactly as
					' the indexer returns them. No Nothing-to-DBNull conversion is done here, so
					' how empty values arrive depends on the row object.
					objCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
					objCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
					' Unlike the field-based overloads, optional columns get no branch here.
					' Whatever value the row holds for the column is sent as it is.
					objCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
					objCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
					objCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
					objCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
					objCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
					objCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
					objCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
					objCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
					objCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
					objCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
					objCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
					' Active and Points are bound as Bit and BigInt from the row's stored values,
					' with no HasValue test.
					objCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
					objCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
					' The INSERT runs first, so that the identity query below can see the key it
					' generated.
					objCommand.ExecuteNonQuery()
				End Using

				' The identity read uses the same connection and transaction as the INSERT, for
				' the same reason as in the Function overload.
				Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					cmdIdentity.CommandTimeout = 5
					' The generated key is written into drRow's fldCustomerID field. The caller's
					' row object is changed, and it carries the new key after the call. If the
					' INSERT or this query fails, the field is not assigned by this method.
					drRow(FieldNamefldCustomerID) = cmdIdentity.ExecuteScalar
				End Using

			Catch ex As ThreadAbortException
				' The thread abort is rethrown unchanged, so it is not turned into an
				' ApplicationException.
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				' The wrapper message names InsertAutoKeys, which lets a logged error be traced to
				' this routine.
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.InsertAutoKeys: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Insert a row into the CUSTOMER table using the values in the clsDrCUSTOMER
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER)
		' This routine is the row-based counterpart of the Sub overload: the key is taken from
		' drRow, and nothing is read back or written into the row.
		Using objPerformance As New TraceObject
			Try
				Const CommandText As String = "INSERT INTO [CUSTOMER] ([fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"
				Using objCommand As New SqlCommand(CommandText, scConnection, stTransaction)
					objCommand.CommandTimeout = 5
					' fldCustomerID comes from the row, and this is the only row-based path that
					' sends it. The row must already hold the key before this routine is called.
					objCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
					objCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
					objCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
					objCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
					objCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
					objCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
					objCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
					objCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
					objCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
					objCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
					objCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
					objCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
					objCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
					objCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
					objCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
					objCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
					' No identity query follows, because the key was supplied by the caller.
					objCommand.ExecuteNonQuery()
				End Using

			Catch ex As ThreadAbortException
				' The thread abort is rethrown unwrapped, exactly as in the other three routines.
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				' Other errors are recorded and wrapped, with the original exception kept as the
				' inner exception.
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region	' Class clsDrCUSTOMER

End Class
