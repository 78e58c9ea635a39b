' Writes rows of the Calendar table through parameterised SQL. Inserts either let the server
' assign CalendarID and read it back, or take a CalendarID from the caller; updates find the row
' by CalendarID. Each operation has variants that take separate values or a clsDrCalendar row,
' whose columns are looked up with the FieldName constants below. The first variants open and
' close their own connection from g_strConnectionString; the later inserts run on a connection the
' caller has already opened, optionally inside the caller's SqlTransaction, and never close it.
' Every method traces a failure through a TraceObject and rethrows it, wrapping all but thread
' aborts in ApplicationException with the original kept as inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCalendar

	''' <summary>
	''' Column names in the Calendar table; the FieldName constants also serve as keys into
	''' clsDrCalendar rows, as in drRow(FieldNameCalendarDate).
	''' </summary>
	Public Const FieldNameCalendarID As String = "CalendarID"
	''' <summary>
	''' Each FieldType constant gives the SqlDbType paired with the column name above it, matching
	''' the types that the commands below bind to their parameters.
	''' </summary>
	Public Const FieldTypeCalendarID As SqlDbType = SqlDbType.Int

	Public Const FieldNameCalendarDate As String = "CalendarDate"
	Public Const FieldTypeCalendarDate As SqlDbType = SqlDbType.Date

	Public Const FieldNameName As String = "Name"
	Public Const FieldTypeName As SqlDbType = SqlDbType.NVarChar

	Public Const FieldNameIsPublicHoliday As String = "IsPublicHoliday"
	Public Const FieldTypeIsPublicHoliday As SqlDbType = SqlDbType.Bit

#Region " Insert Methods "

	Friend Shared Function Insert(ByVal dtCalendarDate As Date, _
																ByVal strName As String, _
																ByVal blnIsPublicHoliday As Boolean _
																) As Integer
		' tmTrace lives for the whole call so that both catch blocks can log through it before
		' rethrowing.
		Using tmTrace As New TraceObject

			Try

				Dim lngIdentity As Integer

				' Columns and parameters are matched by name; CalendarID is left out so that the
				' server assigns it.
				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarDate, @Name, @IsPublicHoliday)"

				' The connection stays open across both commands because @@Identity reports the
				' last identity generated in this session, and a second connection would not see
				' it.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strStatement, scConnection)

						' Sixty seconds, instead of the SqlCommand default of thirty.
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
						' NVarChar is bound without a size, so SqlClient derives the parameter
						' length from the string passed in.
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
						scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

						' The affected-row count is discarded; success is judged only by the
						' absence of an exception.
						scCommand.ExecuteNonQuery()

					End Using

					' Do Identity column
					Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

						scCommand.CommandTimeout = 60

						' Assigning the Object from ExecuteScalar to an Integer relies on implicit
						' conversion. A DBNull result, which @@Identity gives when the session has
						' generated no identity, would fail here and be wrapped by the catch
						' below.
						lngIdentity = scCommand.ExecuteScalar

					End Using

					' Close hands the connection back to the pool on success; on the exception
					' path, where this line is skipped, the enclosing Using disposes it instead.
					scConnection.Close()

				End Using

				Return lngIdentity

			Catch exThreadAbortException As Threading.ThreadAbortException

				' Thread aborts are logged and rethrown unchanged, so callers still see the abort
				' itself rather than a wrapper.
				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				' Any other failure, including connection, SQL or conversion errors, is logged and
				' rethrown as ApplicationException naming the method and table, with the original
				' kept as InnerException.
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Function

	''' <summary>
	''' Inserts with a CalendarID chosen by the caller and returns nothing, since the key is already
	''' known; any server rejection of the row surfaces as the wrapped ApplicationException.
	''' </summary>
	Friend Shared Sub Insert(ByVal intCalendarID As Integer, _
																ByVal dtCalendarDate As Date, _
																ByVal strName As String, _
																ByVal blnIsPublicHoliday As Boolean _
																)
		Using tmTrace As New TraceObject

			Try

				' All four columns are supplied, so this statement depends on the server accepting
				' an explicit CalendarID.
				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarID], [CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarID, @CalendarDate, @Name, @IsPublicHoliday)"

				' Each call uses its own connection with no transaction, so the row is committed
				' as soon as ExecuteNonQuery completes.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strStatement, scConnection)

						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
						scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
						scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

						scCommand.ExecuteNonQuery()

					End Using

					scConnection.Close()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Does the same insert as the auto-key Insert function, but reads the three values from drRow
	''' by column name. Instead of returning the identity, it writes it back into drRow under
	''' CalendarID, so the caller's row object carries its new key.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrCalendar)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarDate, @Name, @IsPublicHoliday)"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strStatement, scConnection)

						scCommand.CommandTimeout = 60

						' Values are taken from the row as they are, so the row's stored values
						' and their types decide what is bound to each parameter.
						scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow(FieldNameCalendarDate)
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
						scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow(FieldNameIsPublicHoliday)

						scCommand.ExecuteNonQuery()

					End Using

					' Do Identity column
					Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

						scCommand.CommandTimeout = 60

						' The raw ExecuteScalar result is stored in the row without the Integer
						' conversion that the Insert function above applies.
						drRow(FieldNameCalendarID) = scCommand.ExecuteScalar

					End Using

					scConnection.Close()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.InsertAutoKeys: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Writes drRow as it stands, including its CalendarID, so the caller must set that column
	''' before the call; nothing is read back.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrCalendar)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarID], [CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarID, @CalendarDate, @Name, @IsPublicHoliday)"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strStatement, scConnection)

						scCommand.CommandTimeout = 60

						' CalendarID comes from the row here, whereas the auto-key variant leaves
						' it for the server to fill.
						scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = drRow(FieldNameCalendarID)
						scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow(FieldNameCalendarDate)
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
						scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow(FieldNameIsPublicHoliday)

						scCommand.ExecuteNonQuery()

					End Using

					scConnection.Close()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

#Region " Overload: (Optional) SQL Transaction "

	''' <summary>
	''' Auto-key insert on a connection the caller owns, which must already be open. The method
	''' neither opens nor closes it, so several calls can share one connection and its session.
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, _
																ByVal dtCalendarDate As Date, _
																ByVal strName As String, _
																ByVal blnIsPublicHoliday As Boolean _
																) As Integer
		Using tmTrace As New TraceObject

			Try

				Dim lngIdentity As Integer

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarDate, @Name, @IsPublicHoliday)"

				' Without a transaction argument the command has none, so this overload only works
				' while no SqlTransaction is pending on scConnection; SqlClient rejects a command
				' that lacks the connection's pending transaction.
				Using scCommand As New SqlCommand(strStatement, scConnection)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

					scCommand.ExecuteNonQuery()

				End Using

				' Do Identity column
				Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

					scCommand.CommandTimeout = 60

					' Runs on the same caller connection as the insert, so @@Identity reflects
					' that insert unless another statement in the session generated an identity in
					' between.
					lngIdentity = scCommand.ExecuteScalar

				End Using

				Return lngIdentity

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Function

	''' <summary>
	''' Manual-key insert on the caller's open connection; as with the other connection overloads,
	''' opening, closing and disposing the connection remain the caller's job.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
																ByVal intCalendarID As Integer, _
																ByVal dtCalendarDate As Date, _
																ByVal strName As String, _
																ByVal blnIsPublicHoliday As Boolean _
																)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarID], [CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarID, @CalendarDate, @Name, @IsPublicHoliday)"

				' The caller's connection is used as it is; if it is closed, ExecuteNonQuery
				' throws, and the catch below wraps that failure.
				Using scCommand As New SqlCommand(strStatement, scConnection)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
					scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

					scCommand.ExecuteNonQuery()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based auto-key insert on the caller's connection; the new identity is written into
	''' drRow's CalendarID column before the method returns.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, _
																ByVal drRow As clsDrCalendar)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarDate, @Name, @IsPublicHoliday)"

				Using scCommand As New SqlCommand(strStatement, scConnection)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow(FieldNameCalendarDate)
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
					scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow(FieldNameIsPublicHoliday)

					scCommand.ExecuteNonQuery()

				End Using

				' Do Identity column
				Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

					scCommand.CommandTimeout = 60

					' drRow is changed only after both commands succeed; if the insert fails, the
					' row keeps its previous CalendarID.
					drRow(FieldNameCalendarID) = scCommand.ExecuteScalar

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.InsertAutoKeys: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based manual-key insert on the caller's connection, binding CalendarID from drRow
	''' together with the other three columns.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
																ByVal drRow As clsDrCalendar)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarID], [CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarID, @CalendarDate, @Name, @IsPublicHoliday)"

				Using scCommand As New SqlCommand(strStatement, scConnection)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = drRow(FieldNameCalendarID)
					scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow(FieldNameCalendarDate)
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
					scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow(FieldNameIsPublicHoliday)

					scCommand.ExecuteNonQuery()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

#Region " Overload: SQL Transaction "

	''' <summary>
	''' Transactional auto-key insert. Both commands are enlisted in stTransaction, so the row and
	''' the identity read stay inside that transaction, and the insert is undone if the caller rolls
	''' back. Committing or rolling back is left to the caller.
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
																ByVal dtCalendarDate As Date, _
																ByVal strName As String, _
																ByVal blnIsPublicHoliday As Boolean _
																) As Integer
		Using tmTrace As New TraceObject

			Try

				Dim lngIdentity As Integer

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarDate, @Name, @IsPublicHoliday)"

				' stTransaction must belong to scConnection; SqlClient refuses a command whose
				' transaction comes from another connection.
				Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

					scCommand.ExecuteNonQuery()

				End Using

				' Do Identity column
				Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					' The identity is read inside the same transaction; if the caller later rolls
					' back, the returned key refers to no stored row.
					lngIdentity = scCommand.ExecuteScalar

				End Using

				Return lngIdentity

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Function

	''' <summary>
	''' Transactional manual-key insert. The method does not roll back on failure; after the wrapped
	''' exception, the caller decides what happens to stTransaction.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
																ByVal intCalendarID As Integer, _
																ByVal dtCalendarDate As Date, _
																ByVal strName As String, _
																ByVal blnIsPublicHoliday As Boolean _
																)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarID], [CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarID, @CalendarDate, @Name, @IsPublicHoliday)"

				Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
					scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

					scCommand.ExecuteNonQuery()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Transactional row-based auto-key insert. drRow receives the new CalendarID as soon as the
	''' identity is read, so if the caller later rolls back, the row still holds a key that was
	''' never committed.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
																ByVal drRow As clsDrCalendar)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarDate, @Name, @IsPublicHoliday)"

				Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow(FieldNameCalendarDate)
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
					scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow(FieldNameIsPublicHoliday)

					scCommand.ExecuteNonQuery()

				End Using

				' Do Identity column
				Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					drRow(FieldNameCalendarID) = scCommand.ExecuteScalar

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.InsertAutoKeys: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Transactional row-based insert that takes the CalendarID already set in drRow and reads
	''' nothing back.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
																ByVal drRow As clsDrCalendar)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"INSERT INTO [Calendar] " & _
						"([CalendarID], [CalendarDate], [Name], [IsPublicHoliday]) " & _
						"VALUES (@CalendarID, @CalendarDate, @Name, @IsPublicHoliday)"

				Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = drRow(FieldNameCalendarID)
					scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow(FieldNameCalendarDate)
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
					scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow(FieldNameIsPublicHoliday)

					scCommand.ExecuteNonQuery()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Insert: Error inserting record to table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

#End Region

#End Region

#End Region

#Region " Update Methods "

	''' <summary>
	''' Overwrites the three data columns of the row whose CalendarID matches; CalendarID itself is
	''' used only to find the row and is never changed.
	''' </summary>
	Friend Shared Sub Update(ByVal intCalendarID As Integer, _
													ByVal dtCalendarDate As Date, _
													ByVal strName As String, _
													ByVal blnIsPublicHoliday As Boolean _
													)
		Using tmTrace As New TraceObject

			Try

				' If no row has the given CalendarID, the statement affects zero rows; because the
				' count is ignored, the call still returns normally.
				Dim strStatement As String = "" & _
						"UPDATE [Calendar] SET " & _
						"[CalendarDate] = @CalendarDate, [Name] = @Name, [IsPublicHoliday] = @IsPublicHoliday " & _
						"WHERE [CalendarID] = @CalendarID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strStatement, scConnection)

						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
						scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
						scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

						scCommand.ExecuteNonQuery()

					End Using

					scConnection.Close()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based update: the CalendarID from drRow selects the database row, and the other three
	''' columns of drRow replace its values. It runs on its own connection with no transaction,
	''' unlike the insert overloads that accept one.
	''' </summary>
	Friend Shared Sub Update(ByVal drRow As clsDrCalendar)
		Using tmTrace As New TraceObject

			Try

				Dim strStatement As String = "" & _
						"UPDATE [Calendar] SET " & _
						"[CalendarDate] = @CalendarDate, [Name] = @Name, [IsPublicHoliday] = @IsPublicHoliday " & _
						"WHERE [CalendarID] = @CalendarID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strStatement, scConnection)

						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = drRow(FieldNameCalendarID)
						scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow(FieldNameCalendarDate)
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
						scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow(FieldNameIsPublicHoliday)

						scCommand.ExecuteNonQuery()

					End Using

					scConnection.Close()

				End Using

			Catch exThreadAbortException As Threading.ThreadAbortException

				tmTrace.Exception(exThreadAbortException)
				Throw

			Catch exException As Exception

				tmTrace.Exception(exException)
				' The message is the same as in the value-based Update, so the text alone does not
				' tell the two overloads apart; the stack trace of the inner exception does.
				Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & exException.Message, exException)

			End Try

		End Using

	End Sub

#End Region

End Class
