' Writes one row into the SQL Server Customer table through four shared insert routines. They
' differ in two ways: whether the key column fldCustomerID comes from the caller or from the
' database, and whether values come from a clsDrCustomer row or from individual arguments. Each
' routine builds a fixed parameterised INSERT, binds typed parameters and runs it with a 60-second
' timeout. Every failure except a thread abort is wrapped in an ApplicationException that keeps
' the original as its InnerException. The two routines that leave out the key then run SELECT
' @@Identity on the same connection and transaction: one returns the new key and the other stores
' it back into the row. All routines but InsertManualKeys put their commands in the caller's
' transaction, and opening the connection and committing or rolling back are left to the caller.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCustomer

	' Table-specific constants

	' INSERT methods

	' Insert INSERT method - using field values of clsDrCustomer
	''' <summary>
	''' Insert a database record using field values from the supplied row supplied as clsDrCustomer
	''' No auto-incremented keys are updated
	''' </summary>
	''' <param name="scConnection"></param>
	''' <param name="drRow">row of type clsDrCustomer containing values to write</param>
	''' <remarks></remarks>
	Friend Shared Sub InsertManualKeys(
		ByVal scConnection As SqlConnection,
		ByVal drRow As clsDrCustomer)

		' Inserts the row including its fldCustomerID, reading every value from drRow through the
		' class's field-name constants. Nothing is returned because the key is already known. The
		' command is given no transaction, so the connection must be open and must not have a
		' pending local transaction: SqlClient refuses to run a command with no Transaction on
		' such a connection. The TraceObject lives for the whole call, so both catch blocks can
		' report to it before it is disposed.
		Using objPerformanceTrace As New TraceObject

			' The ThreadAbortException block must stay ahead of the general Exception block,
			' because VB runs the first Catch that matches and the general block would otherwise
			' wrap the abort.
			Try
				Dim strSQL As String
				' Columns and placeholders pair up by position: the nth column gets the nth
				' placeholder. Adding or removing a column means changing both lists and the
				' parameter bindings below.
				strSQL = "INSERT INTO [Customer] (" _
				& "[fldCustomerID]" _
				& ", [fldCustomerCode]" _
				& ", [fldCustomerName]" _
				& ", [fldCustomerAddress]" _
				& ", [fldCustomerCity]" _
				& ", [fldCustomerState]" _
				& ", [fldCustomerPostcode]" _
				& ", [fldCustomerTel]" _
				& ", [fldCustomerFax]" _
				& ", [fldCustomerEmail]" _
				& ", [fldCustomerWeb]" _
				& ", [fldCustomerABN]" _
				& ", [fldCustomerContact1]" _
				& ", [fldCustomerContact2]" _
				& ", [fldCustomerActive]" _
				& ", [fldCustomerPoints]" _
				& ", [IsPosCustomer]" _
				& ", [PosDiscountTypeID]" _
				& ", [PosDiscountReasonID]" _
				& ") VALUES (" _
				& "@fldCustomerID" _
				& ", @fldCustomerCode" _
				& ", @fldCustomerName" _
				& ", @fldCustomerAddress" _
				& ", @fldCustomerCity" _
				& ", @fldCustomerState" _
				& ", @fldCustomerPostcode" _
				& ", @fldCustomerTel" _
				& ", @fldCustomerFax" _
				& ", @fldCustomerEmail" _
				& ", @fldCustomerWeb" _
				& ", @fldCustomerABN" _
				& ", @fldCustomerContact1" _
				& ", @fldCustomerContact2" _
				& ", @fldCustomerActive" _
				& ", @fldCustomerPoints" _
				& ", @IsPosCustomer" _
				& ", @PosDiscountTypeID" _
				& ", @PosDiscountReasonID" _
				& ")"

				' create and setup the command object
				Using cmdInsert As New SqlCommand(strSQL, scConnection)
					' The timeout is in seconds and is raised from the SqlCommand default of 30. A
					' statement still running after 60 seconds throws a SqlException, which is
					' wrapped by the handler below.
					cmdInsert.CommandTimeout = 60

					' define and assign parameter values
					cmdInsert.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
					' Row values are bound exactly as the row indexer returns them, with no DBNull
					' substitution as in the individual-argument overloads. VarChar parameters are
					' added without a size, so SqlClient sizes each one from the value it is
					' given.
					cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
					cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
					cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
					cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
					cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
					cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
					cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
					cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
					cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
					cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
					cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
					cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
					cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
					' Bit and BigInt parameters receive the row value as an Object, and SqlClient
					' converts it to the declared SqlDbType when the command executes. A value
					' that cannot be converted therefore fails at ExecuteNonQuery, not on this
					' line.
					cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
					cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
					cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = drRow(FieldNameIsPosCustomer)
					cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountTypeID)
					cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountReasonID)

					' execute the SQL INSERT statement
					cmdInsert.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' A thread abort is reported to the trace and rethrown unchanged, so it keeps its
				' type for any abort handling further up.
				objPerformanceTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformanceTrace.Exception(ex)
				' Any other failure (connection, constraint, timeout or conversion) is reported
				' and rethrown as an ApplicationException. Its message starts with fixed text
				' followed by the original message, and its InnerException keeps the original
				' exception, such as a SqlException, for callers that need the details.
				Throw New ApplicationException("clsDbCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	' Insert INSERT method - using individual field values
	''' <summary>
	''' Insert a database record using individually-supplied field values
	''' Auto-incremented keys are not updated
	''' </summary>
	''' <param name="scConnection">Database connection</param>
	''' <param name="stTransaction">Database transaction</param>
	''' <param name="strfldCustomerCode"></param>
	''' <param name="strfldCustomerName"></param>
	''' <param name="strfldCustomerAddress"></param>
	''' <param name="strfldCustomerCity"></param>
	''' <param name="strfldCustomerState"></param>
	''' <param name="strfldCustomerPostcode"></param>
	''' <param name="strfldCustomerTel"></param>
	''' <param name="strfldCustomerFax"></param>
	''' <param name="strfldCustomerEmail"></param>
	''' <param name="strfldCustomerWeb"></param>
	''' <param name="strfldCustomerABN"></param>
	''' <param name="strfldCustomerContact1"></param>
	''' <param name="strfldCustomerContact2"></param>
	''' <param name="blnfldCustomerActive"></param>
	''' <param name="lngfldCustomerPoints"></param>
	''' <param name="blnIsPosCustomer"></param>
	''' <param name="lngPosDiscountTypeID"></param>
	''' <param name="lngPosDiscountReasonID"></param>
	''' <remarks></remarks>
	Friend Shared Function Insert(
				ByVal scConnection As SqlConnection,
				ByVal stTransaction As SqlTransaction,
				ByVal strfldCustomerCode As String,
				ByVal strfldCustomerName As String,
				ByVal strfldCustomerAddress As String,
				ByVal strfldCustomerCity As String,
				ByVal strfldCustomerState As String,
				ByVal strfldCustomerPostcode As String,
				ByVal strfldCustomerTel As String,
				ByVal strfldCustomerFax As String,
				ByVal strfldCustomerEmail As String,
				ByVal strfldCustomerWeb As String,
				ByVal strfldCustomerABN As String,
				ByVal strfldCustomerContact1 As String,
				ByVal strfldCustomerContact2 As String,
				ByVal blnfldCustomerActive As Nullable(Of Boolean),
				ByVal lngfldCustomerPoints As Nullable(Of Long),
				ByVal blnIsPosCustomer As Nullable(Of Boolean),
				ByVal lngPosDiscountTypeID As Nullable(Of Long),
				ByVal lngPosDiscountReasonID As Nullable(Of Long)) _
			As Long
		' Inserts a customer without fldCustomerID, leaving the key to the database, and returns
		' the generated key as a Long. Both commands run on the caller's connection and
		' transaction, so the key read afterwards belongs to the same unit of work. The new row is
		' discarded if the caller rolls back. The function never returns a sentinel value on
		' failure; every error leaves as an exception.
		Using objPerformanceTrace As New TraceObject

			Try
				Dim strSQL As String

				' This is the same statement as the one in InsertAutoKeys; keep the two column
				' lists identical if the table changes.
				strSQL = "INSERT INTO [Customer] (" _
				& "[fldCustomerCode]" _
				& ", [fldCustomerName]" _
				& ", [fldCustomerAddress]" _
				& ", [fldCustomerCity]" _
				& ", [fldCustomerState]" _
				& ", [fldCustomerPostcode]" _
				& ", [fldCustomerTel]" _
				& ", [fldCustomerFax]" _
				& ", [fldCustomerEmail]" _
				& ", [fldCustomerWeb]" _
				& ", [fldCustomerABN]" _
				& ", [fldCustomerContact1]" _
				& ", [fldCustomerContact2]" _
				& ", [fldCustomerActive]" _
				& ", [fldCustomerPoints]" _
				& ", [IsPosCustomer]" _
				& ", [PosDiscountTypeID]" _
				& ", [PosDiscountReasonID]" _
				& ") VALUES (" _
				& "@fldCustomerCode" _
				& ", @fldCustomerName" _
				& ", @fldCustomerAddress" _
				& ", @fldCustomerCity" _
				& ", @fldCustomerState" _
				& ", @fldCustomerPostcode" _
				& ", @fldCustomerTel" _
				& ", @fldCustomerFax" _
				& ", @fldCustomerEmail" _
				& ", @fldCustomerWeb" _
				& ", @fldCustomerABN" _
				& ", @fldCustomerContact1" _
				& ", @fldCustomerContact2" _
				& ", @fldCustomerActive" _
				& ", @fldCustomerPoints" _
				& ", @IsPosCustomer" _
				& ", @PosDiscountTypeID" _
				& ", @PosDiscountReasonID" _
				& ")"

				' create and setup the command object
				Using cmdInsert As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdInsert.CommandTimeout = 60

					' define and assign parameter values
					cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
					' Code and name are bound as given, with no DBNull substitution, so callers
					' must pass strings that are not Nothing. SqlClient treats a parameter whose
					' Value is Nothing as not supplied, and the INSERT then fails with a
					' missing-parameter error that is wrapped below.
					cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
					' Each optional string maps Nothing to DBNull, so the column stores NULL. Only
					' Nothing counts as missing: an empty string "" is stored as an empty string,
					' not as NULL.
					If strfldCustomerAddress Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
					End If
					If strfldCustomerCity Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
					End If
					If strfldCustomerState Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
					End If
					If strfldCustomerPostcode Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
					End If
					If strfldCustomerTel Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
					End If
					If strfldCustomerFax Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
					End If
					If strfldCustomerEmail Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
					End If
					If strfldCustomerWeb Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
					End If
					If strfldCustomerABN Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
					End If
					If strfldCustomerContact1 Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
					End If
					If strfldCustomerContact2 Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
					End If
					' For a Nullable argument, Is Nothing is true when HasValue is False. A
					' blnfldCustomerActive of False is still a value and stores bit 0; only an
					' argument with no value stores NULL.
					If blnfldCustomerActive Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
					End If
					' For example, lngfldCustomerPoints = Nothing stores NULL, while
					' lngfldCustomerPoints = 0 stores 0 because zero is a value. When a value is
					' present, the boxed underlying Long is bound.
					If lngfldCustomerPoints Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
					End If
					If blnIsPosCustomer Is Nothing Then
						cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = blnIsPosCustomer
					End If
					' The two discount IDs follow the same rule. Nothing here checks that they
					' refer to existing rows, so any constraint on them is enforced only by the
					' database when the INSERT runs.
					If lngPosDiscountTypeID Is Nothing Then
						cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = lngPosDiscountTypeID
					End If
					If lngPosDiscountReasonID Is Nothing Then
						cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = lngPosDiscountReasonID
					End If

					' execute the SQL INSERT statement
					cmdInsert.ExecuteNonQuery()
				End Using

				' The key is read with a second command on the same connection and transaction
				' after the INSERT has finished. @@Identity gives the last identity value
				' generated on this connection in any scope, so it is the Customer key only if no
				' other statement that generates an identity ran in between.
				Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					cmdIdentity.CommandTimeout = 60
					' ExecuteScalar returns the identity as a numeric value, which CType narrows
					' to Long; for example, 1042 becomes 1042L. If no identity was generated, the
					' result is DBNull and the cast throws InvalidCastException, which is then
					' wrapped. Returning inside the Using blocks disposes this command and then
					' the TraceObject before the caller gets the value.
					Return CType(cmdIdentity.ExecuteScalar(), Long)
				End Using

			Catch ex As System.Threading.ThreadAbortException
				objPerformanceTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformanceTrace.Exception(ex)
				' If the INSERT succeeded but the identity read fails, the exception still
				' propagates and the inserted row stays in the caller's transaction. Nothing is
				' rolled back here; that choice belongs to the caller.
				Throw New ApplicationException("clsDbCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Insert a Customer record, supplying all values (including ID)
	''' </summary>
	''' <param name="scConnection">Database connection</param>
	''' <param name="stTransaction">Database transaction</param>
	Friend Shared Sub Insert(
				ByVal scConnection As SqlConnection,
				ByVal stTransaction As SqlTransaction,
				ByVal lngfldCustomerID As Long,
				ByVal strfldCustomerCode As String,
				ByVal strfldCustomerName As String,
				ByVal strfldCustomerAddress As String,
				ByVal strfldCustomerCity As String,
				ByVal strfldCustomerState As String,
				ByVal strfldCustomerPostcode As String,
				ByVal strfldCustomerTel As String,
				ByVal strfldCustomerFax As String,
				ByVal strfldCustomerEmail As String,
				ByVal strfldCustomerWeb As String,
				ByVal strfldCustomerABN As String,
				ByVal strfldCustomerContact1 As String,
				ByVal strfldCustomerContact2 As String,
				ByVal blnfldCustomerActive As Nullable(Of Boolean),
				ByVal lngfldCustomerPoints As Nullable(Of Long),
				ByVal blnIsPosCustomer As Nullable(Of Boolean),
				ByVal lngPosDiscountTypeID As Nullable(Of Long),
				ByVal lngPosDiscountReasonID As Nullable(Of Long))

		' Works like the key-less overload, but the caller supplies fldCustomerID, so no identity
		' read follows and nothing is returned. lngfldCustomerID is a Long that cannot be Nothing,
		' so a key value is always sent. If the table rejects the value, for example as a
		' duplicate, the error comes back as the wrapped exception.
		Using objPerformanceTrace As New TraceObject
			Try
				Dim strSQL As String

				' The column order matches InsertManualKeys. The two differ only in where the
				' values come from and in whether the command joins a transaction.
				strSQL = "INSERT INTO [Customer] (" _
				& "[fldCustomerID]" _
				& ", [fldCustomerCode]" _
				& ", [fldCustomerName]" _
				& ", [fldCustomerAddress]" _
				& ", [fldCustomerCity]" _
				& ", [fldCustomerState]" _
				& ", [fldCustomerPostcode]" _
				& ", [fldCustomerTel]" _
				& ", [fldCustomerFax]" _
				& ", [fldCustomerEmail]" _
				& ", [fldCustomerWeb]" _
				& ", [fldCustomerABN]" _
				& ", [fldCustomerContact1]" _
				& ", [fldCustomerContact2]" _
				& ", [fldCustomerActive]" _
				& ", [fldCustomerPoints]" _
				& ", [IsPosCustomer]" _
				& ", [PosDiscountTypeID]" _
				& ", [PosDiscountReasonID]" _
				& ") VALUES (" _
				& "@fldCustomerID" _
				& ", @fldCustomerCode" _
				& ", @fldCustomerName" _
				& ", @fldCustomerAddress" _
				& ", @fldCustomerCity" _
				& ", @fldCustomerState" _
				& ", @fldCustomerPostcode" _
				& ", @fldCustomerTel" _
				& ", @fldCustomerFax" _
				& ", @fldCustomerEmail" _
				& ", @fldCustomerWeb" _
				& ", @fldCustomerABN" _
				& ", @fldCustomerContact1" _
				& ", @fldCustomerContact2" _
				& ", @fldCustomerActive" _
				& ", @fldCustomerPoints" _
				& ", @IsPosCustomer" _
				& ", @PosDiscountTypeID" _
				& ", @PosDiscountReasonID" _
				& ")"

				' create and setup the command object
				Using cmdInsert As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdInsert.CommandTimeout = 60

					' define and assign parameter values
					cmdInsert.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
					' As in the key-less overload, code and name are not mapped to DBNull and must
					' not be Nothing.
					cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
					cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
					' The remaining arguments use the same Nothing-to-DBNull mapping as the
					' key-less overload, field for field, so an empty string is still stored as an
					' empty string.
					If strfldCustomerAddress Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
					End If
					If strfldCustomerCity Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
					End If
					If strfldCustomerState Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
					End If
					If strfldCustomerPostcode Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
					End If
					If strfldCustomerTel Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
					End If
					If strfldCustomerFax Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
					End If
					If strfldCustomerEmail Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
					End If
					If strfldCustomerWeb Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
					End If
					If strfldCustomerABN Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
					End If
					If strfldCustomerContact1 Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
					End If
					If strfldCustomerContact2 Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
					End If
					If blnfldCustomerActive Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
					End If
					If lngfldCustomerPoints Is Nothing Then
						cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
					End If
					If blnIsPosCustomer Is Nothing Then
						cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = blnIsPosCustomer
					End If
					If lngPosDiscountTypeID Is Nothing Then
						cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = lngPosDiscountTypeID
					End If
					' PosDiscountReasonID is the last placeholder. A new column needs a binding
					' here plus entries in both SQL lists.
					If lngPosDiscountReasonID Is Nothing Then
						cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = lngPosDiscountReasonID
					End If

					' execute the SQL INSERT statement
					cmdInsert.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				objPerformanceTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformanceTrace.Exception(ex)
				' A failure here, including a rejected key, leaves the transaction state to the
				' caller; nothing is rolled back in this method.
				Throw New ApplicationException("clsDbCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' Insert INSERT method (using fields from row)
	Friend Shared Sub InsertAutoKeys(
				ByVal scConnection As SqlConnection,
				ByVal stTransaction As SqlTransaction,
				ByVal drRow As clsDrCustomer)

		' Inserts from a clsDrCustomer row while letting the database generate fldCustomerID, then
		' writes the generated key back into drRow. The caller therefore reads the key from the
		' row rather than from a return value. Like the individual-argument overloads, it runs in
		' the caller's transaction.
		Using objPerformanceTrace As New TraceObject
			Try
				Dim strSQL As String

				' The key column is left out so the database supplies it. The list otherwise
				' matches the key-less Insert function.
				strSQL = "INSERT INTO [Customer] (" _
				& "[fldCustomerCode]" _
				& ", [fldCustomerName]" _
				& ", [fldCustomerAddress]" _
				& ", [fldCustomerCity]" _
				& ", [fldCustomerState]" _
				& ", [fldCustomerPostcode]" _
				& ", [fldCustomerTel]" _
				& ", [fldCustomerFax]" _
				& ", [fldCustomerEmail]" _
				& ", [fldCustomerWeb]" _
				& ", [fldCustomerABN]" _
				& ", [fldCustomerContact1]" _
				& ", [fldCustomerContact2]" _
				& ", [fldCustomerActive]" _
				& ", [fldCustomerPoints]" _
				& ", [IsPosCustomer]" _
				& ", [PosDiscountTypeID]" _
				& ", [PosDiscountReasonID]" _
				& ") VALUES (" _
				& "@fldCustomerCode" _
				& ", @fldCustomerName" _
				& ", @fldCustomerAddress" _
				& ", @fldCustomerCity" _
				& ", @fldCustomerState" _
				& ", @fldCustomerPostcode" _
				& ", @fldCustomerTel" _
				& ", @fldCustomerFax" _
				& ", @fldCustomerEmail" _
				& ", @fldCustomerWeb" _
				& ", @fldCustomerABN" _
				& ", @fldCustomerContact1" _
				& ", @fldCustomerContact2" _
				& ", @fldCustomerActive" _
				& ", @fldCustomerPoints" _
				& ", @IsPosCustomer" _
				& ", @PosDiscountTypeID" _
				& ", @PosDiscountReasonID" _
				& ")"

				' create and setup the command object
				Using cmdInsert As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdInsert.CommandTimeout = 60

					' define and assign parameter values
					cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
					' Values come straight from the row, as in InsertManualKeys. A field the
					' indexer returns as DBNull stores NULL, while one it returns as Nothing
					' leaves the parameter unsupplied and fails the INSERT.
					cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
					cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
					cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
					cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
					cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
					cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
					cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
					cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
					cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
					cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
					cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
					cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
					cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
					cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
					cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = drRow(FieldNameIsPosCustomer)
					cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountTypeID)
					cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountReasonID)

					' execute the SQL INSERT statement
					cmdInsert.ExecuteNonQuery()
				End Using

				' This is the same @@Identity read as in the Insert function, and it runs only
				' after ExecuteNonQuery has returned. If the INSERT throws, drRow keeps whatever
				' key value it had before.
				Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					cmdIdentity.CommandTimeout = 60
					' The raw ExecuteScalar result is stored without conversion to Long. The row
					' receives the database's numeric value, or DBNull if no identity was
					' produced, and any conversion is left to the row's indexer.
					drRow(FieldNamefldCustomerID) = cmdIdentity.ExecuteScalar()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				objPerformanceTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformanceTrace.Exception(ex)
				' If the identity read fails after a successful INSERT, the row stays inserted in
				' the caller's transaction but drRow's key is left unchanged.
				Throw New ApplicationException("clsDbCustomer.InsertAutoKeys: Error inserting record to table ""Customer"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class
