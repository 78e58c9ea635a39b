' Writes single rows into the GiftCard table with parameterized INSERT statements, run in one of
' three ways: on a connection the method opens and closes itself from g_strConnectionString, on an
' open connection the caller supplies, or on that connection inside the caller's SqlTransaction.
' One kind of overload leaves GiftCardID out so the database assigns it, then reads @@Identity on
' the same connection and returns it, or for the datarow form writes it back into the
' clsDrGiftCard. Another kind sends an explicit GiftCardID and reads nothing back. Every method
' runs inside a TraceObject and rethrows ThreadAbortException unchanged while wrapping any other
' failure in an ApplicationException. The FieldType constants are not read by these commands,
' which write each SqlDbType out directly, so editing a constant does not change what is sent.
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbGiftCard

#Region " Constants"

	''' <summary>
	''' Field Name - GiftCardID
	''' </summary>
	Public Const FieldNameGiftCardID As String = "GiftCardID"
	''' <summary>
	''' Field Type - GiftCardID
	''' </summary>
	Public Const FieldTypeGiftCardID As SqlDbType = SqlDbType.Int
	''' <summary>
	''' Field Name - Code
	''' </summary>
	Public Const FieldNameCode As String = "Code"
	''' <summary>
	''' Field Type - Code
	''' </summary>
	Public Const FieldTypeCode As SqlDbType = SqlDbType.VarChar
	''' <summary>
	''' Field Name - Created
	''' </summary>
	Public Const FieldNameCreated As String = "Created"
	''' <summary>
	''' Field Type - Created
	''' </summary>
	Public Const FieldTypeCreated As SqlDbType = SqlDbType.DateTime2
	''' <summary>
	''' Field Name - Activated
	''' </summary>
	Public Const FieldNameActivated As String = "Activated"
	''' <summary>
	''' Field Type - Activated
	''' </summary>
	Public Const FieldTypeActivated As SqlDbType = SqlDbType.DateTime2
	''' <summary>
	''' Field Name - InitialValue
	''' </summary>
	Public Const FieldNameInitialValue As String = "InitialValue"
	''' <summary>
	''' Field Type - InitialValue
	''' </summary>
	Public Const FieldTypeInitialValue As SqlDbType = SqlDbType.Decimal
	''' <summary>
	''' Field Name - CurrentValue
	''' </summary>
	Public Const FieldNameCurrentValue As String = "CurrentValue"
	''' <summary>
	''' Field Type - CurrentValue
	''' </summary>
	Public Const FieldTypeCurrentValue As SqlDbType = SqlDbType.Decimal
	''' <summary>
	''' Field Name - Active
	''' </summary>
	Public Const FieldNameActive As String = "Active"
	''' <summary>
	''' Field Type - Active
	''' </summary>
	Public Const FieldTypeActive As SqlDbType = SqlDbType.Bit

#End Region

#Region " Insert"

	'      --== WARNING ==--
	' clsDbGiftCard.Insert(strCode, dtCreated, dtActivated, decInitialValue, decCurrentValue, blnActive) ' insert a new row without key values
	Friend Shared Function Insert(
			ByVal strCode As String, _
			ByVal dtCreated As DateTime, _
			ByVal dtActivated As DateTime?, _
			ByVal decInitialValue As Decimal?, _
			ByVal decCurrentValue As Decimal?, _
			ByVal blnActive As Boolean _
			) As Integer

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			' Everything that can fail sits inside this Try, from opening the connection to
			' converting the identity, so each error passes through the handlers below and is
			' traced before it leaves the method.
			Try

				Dim strSQL As String
				' Holds the key read back after the insert and is returned only after both
				' commands and the connection are finished.
				Dim newIdentity As Integer

				' GiftCardID is left out of the column list so the database supplies it. SqlClient
				' matches the @ names here to Parameters.Add by name, not by position, so the
				' order of the Add calls below need not follow the column order.
				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				' Each call gets its own connection. Using disposes it, which also closes it when
				' an exception skips the explicit Close further down.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Inserts the new row
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						' Raises the command timeout to 60 seconds from the SqlClient default of
						' 30.
						sqlCommand.CommandTimeout = 60

						sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = strCode
						' dtCreated is a non-nullable DateTime, so Created always receives a
						' value. A DateTime2 parameter can carry any .NET DateTime, including
						' DateTime.MinValue, without the range limit of the older datetime type.
						sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = dtCreated
						' A parameter whose Value is Nothing counts as not supplied, and the
						' statement then fails. A missing Activated is therefore sent as
						' DBNull.Value, which the server stores as NULL. The two decimal values
						' below use the same mapping.
						If dtActivated Is Nothing Then
							sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = DBNull.Value
						Else
							' When the nullable has a value, boxing it to Object passes the
							' underlying DateTime to the parameter.
							sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = dtActivated
						End If
						If decInitialValue Is Nothing Then
							sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = DBNull.Value
						Else
							' For example, decInitialValue = 25.50 is sent as the decimal 25.50,
							' while Nothing has already taken the DBNull branch above.
							sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = decInitialValue
						End If
						If decCurrentValue Is Nothing Then
							sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = DBNull.Value
						Else
							sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = decCurrentValue
						End If
						' A Boolean sent as bit stores True as 1 and False as 0.
						sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

						' The affected-row count is ignored. A failed insert shows up only as an
						' exception from this call.
						sqlCommand.ExecuteNonQuery()

					End Using

					' Gets the new identity value
					Using sqlCommand As New SqlCommand("SELECT @@Identity", sqlConnection)
						sqlCommand.CommandTimeout = 60
						' @@Identity returns the last identity value generated in this
						' connection's session, so it must run on the same open connection right
						' after the insert. SQL Server returns it as a decimal, and CInt turns 42D
						' into 42. If no identity was generated, the result is DBNull, CInt
						' throws, and the caller receives the wrapped ApplicationException.
						newIdentity = CInt(sqlCommand.ExecuteScalar)
					End Using

					sqlConnection.Close()

				End Using

				' The connection is already disposed at this point. The TraceObject is disposed as
				' the method returns.
				Return newIdentity
			Catch ex As Threading.ThreadAbortException
				' A thread abort is traced and then rethrown with a bare Throw, which keeps the
				' original exception and its stack instead of wrapping it as other errors are
				' wrapped.
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				objTO.Exception(ex)
				' Any other failure is replaced by an ApplicationException: connection, SQL and
				' conversion errors alike. Its message names the method and table and adds the
				' original message, and InnerException keeps the original. Callers catching
				' SqlException directly will therefore not see it at the top level.
				Throw New ApplicationException("clsDbGiftCard.Insert: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	'      --== WARNING ==--
	' clsDbGiftCard.Insert(intGiftCardID, strCode, dtCreated, dtActivated, decInitialValue, decCurrentValue, blnActive) ' insert row with manual keys

	Friend Shared Sub Insert(
			ByVal intGiftCardID As Int32, _
			ByVal strCode As String, _
			ByVal dtCreated As DateTime, _
			ByVal dtActivated As DateTime?, _
			ByVal decInitialValue As Decimal?, _
			ByVal decCurrentValue As Decimal?, _
			ByVal blnActive As Boolean _
			)

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String

				' GiftCardID is in the column list here, so the caller chooses the key. Nothing is
				' returned because the caller already knows it.
				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@GiftCardID, @Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Inserts the new row
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60

						' The server decides whether this key is accepted. Any rejection, such as
						' a key conflict, arrives as the wrapped ApplicationException below.
						sqlCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
						sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = strCode
						sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = dtCreated
						If dtActivated Is Nothing Then
							sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = DBNull.Value
						Else
							sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = dtActivated
						End If
						If decInitialValue Is Nothing Then
							sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = DBNull.Value
						Else
							sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = decInitialValue
						End If
						If decCurrentValue Is Nothing Then
							sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = DBNull.Value
						Else
							sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = decCurrentValue
						End If
						sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

						' Unlike the auto-key overload, nothing is read back after the insert, so
						' there is no @@Identity query.
						sqlCommand.ExecuteNonQuery()

					End Using

					' Using disposes the connection even if this Close is skipped by an exception.
					sqlConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				objTO.Exception(ex)
				' The message prefix matches the auto-key overload, so the inner exception and
				' stack trace show which overload failed.
				Throw New ApplicationException("clsDbGiftCard.Insert: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	'      --== WARNING ==--
	' clsDbGiftCard.InsertAutoKeys(drGiftCard) ' insert row with a datarow without key values

	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrGiftCard)

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String

				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Inserts the new row
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60

						' Each value is read from the row through its FieldName constant and
						' assigned as is. There is no Nothing-to-DBNull mapping here, so the row's
						' indexer decides what is sent for an empty column.
						sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = drRow(FieldNameCode)
						sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = drRow(FieldNameCreated)
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = drRow(FieldNameActivated)
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = drRow(FieldNameInitialValue)
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = drRow(FieldNameCurrentValue)
						sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

						' The same INSERT as the loose-value overload, fed from the row instead of
						' from parameters.
						sqlCommand.ExecuteNonQuery()

					End Using

					' Gets the new identity value
					Using sqlCommand As New SqlCommand("SELECT @@Identity", sqlConnection)
						sqlCommand.CommandTimeout = 60
						' The identity is read on the same connection and stored in the row's
						' GiftCardID as the raw scalar, without CInt. After a successful call the
						' caller finds the new key in drRow. If the insert throws, this line never
						' runs and the row keeps whatever GiftCardID it had.
						drRow(FieldNameGiftCardID) = sqlCommand.ExecuteScalar
					End Using

					sqlConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				objTO.Exception(ex)
				' The message is prefixed with InsertAutoKeys, so log entries from this variant
				' can be told apart from the loose-value overloads.
				Throw New ApplicationException("clsDbGiftCard.InsertAutoKeys: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	'      --== WARNING ==--
	' clsDbGiftCard.InsertManualKeys(drGiftCard) ' insert row with a datarow with manual keys

	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrGiftCard)

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String

				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@GiftCardID, @Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Inserts the new row
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60

						' The key also comes from drRow, so the row must already hold the
						' GiftCardID to insert. This method only reads the row and never writes to
						' it.
						sqlCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
						sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = drRow(FieldNameCode)
						sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = drRow(FieldNameCreated)
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = drRow(FieldNameActivated)
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = drRow(FieldNameInitialValue)
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = drRow(FieldNameCurrentValue)
						sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

						' No identity is read afterwards, because the key was supplied.
						sqlCommand.ExecuteNonQuery()

					End Using

					sqlConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				' Thread aborts are traced and rethrown unchanged, as in the other variants.
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				objTO.Exception(ex)
				Throw New ApplicationException("clsDbGiftCard.Insert: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	'      --== WARNING ==--
	' clsDbGiftCard.Insert(scConnection, strCode, dtCreated, dtActivated, decInitialValue, decCurrentValue, blnActive) ' insert a new row without key values
	Friend Shared Function Insert(
			ByVal scConnection As SqlConnection, _
			ByVal strCode As String, _
			ByVal dtCreated As DateTime, _
			ByVal dtActivated As DateTime?, _
			ByVal decInitialValue As Decimal?, _
			ByVal decCurrentValue As Decimal?, _
			ByVal blnActive As Boolean _
			) As Integer

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String
				Dim newIdentity As Integer

				' The statement matches the self-connecting overload, but it runs on scConnection,
				' which the caller must already have opened. This method neither opens nor closes
				' it, so the connection stays open for the caller's further work.
				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				' Inserts the new row
				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60

					sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = strCode
					sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = dtCreated
					If dtActivated Is Nothing Then
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = dtActivated
					End If
					If decInitialValue Is Nothing Then
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = decInitialValue
					End If
					If decCurrentValue Is Nothing Then
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = decCurrentValue
					End If
					sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

					' If the caller has begun a local transaction on scConnection, SqlClient
					' refuses to run a command that carries no transaction. Such callers need the
					' overload that takes a SqlTransaction.
					sqlCommand.ExecuteNonQuery()

				End Using

				' Gets the new identity value
				Using sqlCommand As New SqlCommand("SELECT @@Identity", scConnection)
					sqlCommand.CommandTimeout = 60
					' This runs on the caller's connection because @@Identity belongs to the
					' session. The same CInt conversion applies, and the same DBNull failure as in
					' the self-connecting overload.
					newIdentity = CInt(sqlCommand.ExecuteScalar)
				End Using

				' There is no Close here, because the caller owns the connection.
				Return newIdentity
			Catch ex As Threading.ThreadAbortException
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				' Failures are traced and wrapped. The caller's connection is left in whatever
				' state the failure produced, and the caller must close it.
				objTO.Exception(ex)
				Throw New ApplicationException("clsDbGiftCard.Insert: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	'      --== WARNING ==--
	' clsDbGiftCard.Insert(scConnection, intGiftCardID, strCode, dtCreated, dtActivated, decInitialValue, decCurrentValue, blnActive) ' insert row with manual keys

	Friend Shared Sub Insert(
			ByVal scConnection As SqlConnection, _
			ByVal intGiftCardID As Int32, _
			ByVal strCode As String, _
			ByVal dtCreated As DateTime, _
			ByVal dtActivated As DateTime?, _
			ByVal decInitialValue As Decimal?, _
			ByVal decCurrentValue As Decimal?, _
			ByVal blnActive As Boolean _
			)

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String

				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@GiftCardID, @Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				' Inserts the new row
				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60

					' Because the caller's connection is used, any session settings the caller
					' applied to it, such as IDENTITY_INSERT for GiftCard, are in effect for this
					' insert.
					sqlCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
					sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = strCode
					sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = dtCreated
					If dtActivated Is Nothing Then
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = dtActivated
					End If
					If decInitialValue Is Nothing Then
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = decInitialValue
					End If
					If decCurrentValue Is Nothing Then
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = decCurrentValue
					End If
					sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

					' The connection stays open after this call and remains the caller's
					' responsibility.
					sqlCommand.ExecuteNonQuery()

				End Using


			Catch ex As Threading.ThreadAbortException
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				' Wrapped like the other overloads, with the original error kept as
				' InnerException.
				objTO.Exception(ex)
				Throw New ApplicationException("clsDbGiftCard.Insert: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	'      --== WARNING ==--
	' clsDbGiftCard.InsertAutoKeys(scConnection, drGiftCard) ' insert row with a datarow without key values

	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrGiftCard)

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String

				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				' Inserts the new row
				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60

					' Row values pass through unchanged, as in the self-connecting datarow
					' variant.
					sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = drRow(FieldNameCode)
					sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = drRow(FieldNameCreated)
					sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = drRow(FieldNameActivated)
					sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = drRow(FieldNameInitialValue)
					sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = drRow(FieldNameCurrentValue)
					sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

					sqlCommand.ExecuteNonQuery()

				End Using

				' Gets the new identity value
				Using sqlCommand As New SqlCommand("SELECT @@Identity", scConnection)
					sqlCommand.CommandTimeout = 60
					' The new identity is written into drRow on the caller's connection. Any
					' identity the caller generated earlier in this session is superseded by this
					' insert's value.
					drRow(FieldNameGiftCardID) = sqlCommand.ExecuteScalar
				End Using

			Catch ex As Threading.ThreadAbortException
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				objTO.Exception(ex)
				Throw New ApplicationException("clsDbGiftCard.InsertAutoKeys: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	'      --== WARNING ==--
	' clsDbGiftCard.InsertManualKeys(scConnection, drGiftCard) ' insert row with a datarow with manual keys

	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrGiftCard)

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String

				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@GiftCardID, @Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				' Inserts the new row
				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60

					' The key and all columns come from drRow. The caller's open connection is
					' used and left open.
					sqlCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
					sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = drRow(FieldNameCode)
					sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = drRow(FieldNameCreated)
					sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = drRow(FieldNameActivated)
					sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = drRow(FieldNameInitialValue)
					sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = drRow(FieldNameCurrentValue)
					sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

					' Nothing is written back to the row.
					sqlCommand.ExecuteNonQuery()

				End Using


			Catch ex As Threading.ThreadAbortException
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				objTO.Exception(ex)
				Throw New ApplicationException("clsDbGiftCard.Insert: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	'      --== WARNING ==--
	' clsDbGiftCard.Insert(scConnection, stTransaction, strCode, dtCreated, dtActivated, decInitialValue, decCurrentValue, blnActive) ' insert a new row without key values
	Friend Shared Function Insert(
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal strCode As String, _
			ByVal dtCreated As DateTime, _
			ByVal dtActivated As DateTime?, _
			ByVal decInitialValue As Decimal?, _
			ByVal decCurrentValue As Decimal?, _
			ByVal blnActive As Boolean _
			) As Integer

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String
				Dim newIdentity As Integer

				' The same insert, but both commands below are created with stTransaction, so the
				' row and the identity read belong to the caller's transaction. If the caller
				' later rolls back, the row is removed even though this method has already
				' returned its key.
				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				' Inserts the new row
				Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = strCode
					sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = dtCreated
					If dtActivated Is Nothing Then
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = dtActivated
					End If
					If decInitialValue Is Nothing Then
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = decInitialValue
					End If
					If decCurrentValue Is Nothing Then
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = decCurrentValue
					End If
					sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

					' stTransaction must belong to scConnection. Commit and rollback are left
					' entirely to the caller.
					sqlCommand.ExecuteNonQuery()

				End Using

				' Gets the new identity value
				Using sqlCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					' The identity query carries the same transaction. On a connection with a
					' pending local transaction, a command without it would be refused.
					newIdentity = CInt(sqlCommand.ExecuteScalar)
				End Using

				Return newIdentity
			Catch ex As Threading.ThreadAbortException
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				' The exception is wrapped and passed to the caller without rolling back, so the
				' caller decides what happens to the transaction.
				objTO.Exception(ex)
				Throw New ApplicationException("clsDbGiftCard.Insert: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	'      --== WARNING ==--
	' clsDbGiftCard.Insert(scConnection, stTransaction, intGiftCardID, strCode, dtCreated, dtActivated, decInitialValue, decCurrentValue, blnActive) ' insert row with manual keys

	Friend Shared Sub Insert(
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal intGiftCardID As Int32, _
			ByVal strCode As String, _
			ByVal dtCreated As DateTime, _
			ByVal dtActivated As DateTime?, _
			ByVal decInitialValue As Decimal?, _
			ByVal decCurrentValue As Decimal?, _
			ByVal blnActive As Boolean _
			)

		' Starts tracing (for debugging purposes)
		Using objTO As New TraceObject

			Try

				Dim strSQL As String

				strSQL = "" _
				 & "INSERT INTO [GiftCard] " _
				 & "([GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active])" _
				 & " VALUES " _
				 & "(@GiftCardID, @Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active)"

				' Inserts the new row
				Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					' The explicit key is inserted inside the caller's transaction. Session
					' settings applied to scConnection, such as IDENTITY_INSERT, are in effect
					' here.
					sqlCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
					sqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = strCode
					sqlCommand.Parameters.Add("@Created", SqlDbType.DateTime2).Value = dtCreated
					If dtActivated Is Nothing Then
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@Activated", SqlDbType.DateTime2).Value = dtActivated
					End If
					If decInitialValue Is Nothing Then
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal).Value = decInitialValue
					End If
					If decCurrentValue Is Nothing Then
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqlCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal).Value = decCurrentValue
					End If
					sqlCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

					' Depending on their isolation level, other sessions see the row only once the
					' caller commits stTransaction.
					sqlCommand.ExecuteNonQuery()

				End Using


			Catch ex As Threading.ThreadAbortException
				objTO.Exception(ex)
				Throw
			Catch ex As Exception
				objTO.Exception(ex)
				' Like the other variants, this leaves the transaction open after an error. The
				' caller must roll it back or continue with it.
				Throw New ApplicationException("clsDbGiftCard.Insert: Error inserting record to table ""GiftCard"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

#End Region

End Class
