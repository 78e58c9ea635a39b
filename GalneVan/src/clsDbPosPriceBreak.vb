' Writes single rows into the PosPriceBreak table through six overloaded shared methods, all
' running the same parameterised INSERT of twelve columns. Insert takes each column as a separate
' argument and turns a Nothing optional value into DBNull. InsertManualKeys reads the values from
' a clsDrPosPriceBreak by the field name constants and binds them unchanged. Each form comes in
' three variants: one opens and closes its own connection from g_strConnectionString, one runs on
' a connection the caller has already opened, and one also enlists the command in the caller's
' transaction. Every failure is traced; a thread abort is rethrown unchanged, while any other
' exception is wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPriceBreak


#Region " Constants "

	''' <summary>
	''' Column names double as the keys InsertManualKeys uses to read values from drRow, so renaming
	''' one changes which row value is bound. Each paired FieldType constant matches the SqlDbType
	''' given to that column's parameter in the methods below.
	''' </summary>
	Public Const FieldNamePriceBreakID As String = "PriceBreakID"
	Public Const FieldTypePriceBreakID As SqlDbType = SqlDbType.UniqueIdentifier

	''' <summary>
	''' Name is the only text column typed NVarChar, so it keeps Unicode text; Grade, Package and
	''' AvailableDays are sent as non-Unicode VarChar.
	''' </summary>
	Public Const FieldNameName As String = "Name"
	Public Const FieldTypeName As SqlDbType = SqlDbType.NVarChar

	Public Const FieldNameCategoryID As String = "CategoryID"
	Public Const FieldTypeCategoryID As SqlDbType = SqlDbType.Int

	Public Const FieldNameTypeID As String = "TypeID"
	Public Const FieldTypeTypeID As SqlDbType = SqlDbType.Int

	Public Const FieldNameLocationID As String = "LocationID"
	Public Const FieldTypeLocationID As SqlDbType = SqlDbType.Int

	Public Const FieldNameGrade As String = "Grade"
	Public Const FieldTypeGrade As SqlDbType = SqlDbType.VarChar

	Public Const FieldNamePackage As String = "Package"
	Public Const FieldTypePackage As SqlDbType = SqlDbType.VarChar

	Public Const FieldNameShelfSize As String = "ShelfSize"
	Public Const FieldTypeShelfSize As SqlDbType = SqlDbType.Int

	''' <summary>
	''' StartDate and EndDate map to SQL DateTime, whose range begins at 1753-01-01. An earlier Date
	''' such as Date.MinValue fails when the command runs and surfaces as the wrapped
	''' ApplicationException.
	''' </summary>
	Public Const FieldNameStartDate As String = "StartDate"
	Public Const FieldTypeStartDate As SqlDbType = SqlDbType.DateTime

	Public Const FieldNameEndDate As String = "EndDate"
	Public Const FieldTypeEndDate As SqlDbType = SqlDbType.DateTime

	Public Const FieldNameAvailableDays As String = "AvailableDays"
	Public Const FieldTypeAvailableDays As SqlDbType = SqlDbType.VarChar

	''' <summary>
	''' Active is a Bit column: True is stored as 1 and False as 0.
	''' </summary>
	Public Const FieldNameActive As String = "Active"
	Public Const FieldTypeActive As SqlDbType = SqlDbType.Bit

#End Region


	''' <summary>
	''' Inserts one row on a connection of its own, opened here and disposed before returning, so
	''' the insert stands alone and cannot join a caller's transaction. guidPriceBreakID is bound as
	''' given, so the caller chooses the key.
	''' </summary>
	Friend Shared Sub Insert(guidPriceBreakID As Guid, strName As String, intCategoryID As Integer?, intTypeID As Integer?, intLocationID As Integer?, strGrade As String, strPackage As String, intShelfSize As Integer?, dtStartDate As Date?, dtEndDate As Date?, strAvailableDays As String, blnActive As Boolean)

		' The trace object encloses the whole body so both Catch blocks can log through it, and it
		' is disposed on the success path and the failure path alike.
		Using objTrace As New TraceObject

			Try
				' One constant statement with twelve named placeholders; each placeholder needs a
				' parameter of the same name added below, or execution fails.
				Const strSQL As String =
					"INSERT INTO [PosPriceBreak] " &
					"([PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]) " &
					"VALUES " &
					"(@PriceBreakID, @Name, @CategoryID, @TypeID, @LocationID, @Grade, @Package, @ShelfSize, @StartDate, @EndDate, @AvailableDays, @Active)"

				' The connection lives only for this call and is disposed by Using even when the
				' insert throws.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						' Allows sixty seconds, twice the SqlCommand default of 30, before the
						' insert is abandoned with a timeout exception.
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
						' strName is bound as passed, without the Nothing check applied to the
						' optional columns that follow.
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName

						' A Nullable with no value boxes to Nothing, and a parameter whose Value
						' is Nothing counts as not supplied. Each optional argument is therefore
						' mapped to DBNull.Value explicitly to store SQL NULL: intCategoryID =
						' Nothing writes NULL, while 0 writes 0.
						If intCategoryID Is Nothing Then
							scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
						End If

						If intTypeID Is Nothing Then
							scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = intTypeID
						End If

						If intLocationID Is Nothing Then
							scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = intLocationID
						End If

						' Only Nothing becomes NULL here. An empty string passes the check and is
						' stored as an empty VarChar, so a caller that wants NULL must pass
						' Nothing.
						If strGrade Is Nothing Then
							scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = strGrade
						End If

						If strPackage Is Nothing Then
							scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = strPackage
						End If

						If intShelfSize Is Nothing Then
							scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = intShelfSize
						End If

						' Dates follow the same rule: Nothing becomes NULL, and a value with a
						' time part keeps it, rounded to DateTime's one-three-hundredth-second
						' precision.
						If dtStartDate Is Nothing Then
							scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = dtStartDate
						End If

						If dtEndDate Is Nothing Then
							scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = dtEndDate
						End If

						If strAvailableDays Is Nothing Then
							scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = strAvailableDays
						End If
						' Active is not nullable in this signature, so every row written by Insert
						' gets an explicit 1 or 0.
						scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive


						' The affected-row count is discarded; success is judged only by the
						' absence of an exception.
						scCommand.ExecuteNonQuery()

					End Using
					scConnection.Close()
				End Using
			Catch Ex1 As System.Threading.ThreadAbortException
				objTrace.Exception(Ex1)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Any other failure, such as a connection, conversion, constraint or timeout
				' error, is rethrown as an ApplicationException. Its message carries the table
				' name and the original message, and the original exception is kept as
				' InnerException.
				Throw New ApplicationException("clsDbPosPriceBreak.Insert: Error inserting record to table ""PosPriceBreak"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Inserts the values held in drRow, read by the field name constants, on a connection of its
	''' own. Values reach the parameters exactly as drRow returns them, with no Nothing-to-DBNull
	''' step, so the row must already hold DBNull for any column meant to be NULL.
	''' </summary>
	Friend Shared Sub InsertManualKeys(drRow As clsDrPosPriceBreak)

		Using objTrace As New TraceObject

			Try
				Const strSQL As String =
					"INSERT INTO [PosPriceBreak] " &
					"([PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]) " &
					"VALUES " &
					"(@PriceBreakID, @Name, @CategoryID, @TypeID, @LocationID, @Grade, @Package, @ShelfSize, @StartDate, @EndDate, @AvailableDays, @Active)"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						' Each lookup uses the same constant name as the column list, so drRow
						' must answer to all twelve names. The parameter's SqlDbType decides how
						' the returned object is converted when the command runs.
						scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
						scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow(FieldNameCategoryID)
						scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = drRow(FieldNameTypeID)
						scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = drRow(FieldNameLocationID)
						scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = drRow(FieldNameGrade)
						scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = drRow(FieldNamePackage)
						scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = drRow(FieldNameShelfSize)
						scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = drRow(FieldNameStartDate)
						scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = drRow(FieldNameEndDate)
						scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = drRow(FieldNameAvailableDays)
						scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

						scCommand.ExecuteNonQuery()

					End Using
					scConnection.Close()
				End Using
			Catch Ex1 As System.Threading.ThreadAbortException
				objTrace.Exception(Ex1)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The message prefix is the same text Insert uses, so a log entry from this method
				' reads as an Insert failure.
				Throw New ApplicationException("clsDbPosPriceBreak.Insert: Error inserting record to table ""PosPriceBreak"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Performs the same insert as the first Insert, but on a scConnection supplied by the caller,
	''' which must already be open. This method neither opens nor closes it, so the caller controls
	''' its lifetime and can run several inserts on it. If a local transaction is pending on that
	''' connection, use the overload that takes stTransaction instead.
	''' </summary>
	Friend Shared Sub Insert(scConnection As SqlConnection, guidPriceBreakID As Guid, strName As String, intCategoryID As Integer?, intTypeID As Integer?, intLocationID As Integer?, strGrade As String, strPackage As String, intShelfSize As Integer?, dtStartDate As Date?, dtEndDate As Date?, strAvailableDays As String, blnActive As Boolean)

		Using objTrace As New TraceObject

			Try
				Const strSQL As String =
					"INSERT INTO [PosPriceBreak] " &
					"([PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]) " &
					"VALUES " &
					"(@PriceBreakID, @Name, @CategoryID, @TypeID, @LocationID, @Grade, @Package, @ShelfSize, @StartDate, @EndDate, @AvailableDays, @Active)"

				' Only the command is disposed here; scConnection is left open for the caller.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName

					If intCategoryID Is Nothing Then
						scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
					End If

					If intTypeID Is Nothing Then
						scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = intTypeID
					End If

					If intLocationID Is Nothing Then
						scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = intLocationID
					End If

					If strGrade Is Nothing Then
						scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = strGrade
					End If

					If strPackage Is Nothing Then
						scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = strPackage
					End If

					If intShelfSize Is Nothing Then
						scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = intShelfSize
					End If

					If dtStartDate Is Nothing Then
						scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = dtStartDate
					End If

					If dtEndDate Is Nothing Then
						scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = dtEndDate
					End If

					If strAvailableDays Is Nothing Then
						scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = strAvailableDays
					End If
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive


					' Nothing is rolled back or closed after a failure here; the error reaches the
					' caller wrapped, and the connection stays the caller's to handle.
					scCommand.ExecuteNonQuery()

				End Using
			Catch Ex1 As System.Threading.ThreadAbortException
				objTrace.Exception(Ex1)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.Insert: Error inserting record to table ""PosPriceBreak"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' drRow counterpart of the caller-connection Insert: values come from drRow unchanged, as in
	''' the first InsertManualKeys. scConnection must be open and stays open afterwards.
	''' </summary>
	Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDrPosPriceBreak)

		Using objTrace As New TraceObject

			Try
				Const strSQL As String =
					"INSERT INTO [PosPriceBreak] " &
					"([PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]) " &
					"VALUES " &
					"(@PriceBreakID, @Name, @CategoryID, @TypeID, @LocationID, @Grade, @Package, @ShelfSize, @StartDate, @EndDate, @AvailableDays, @Active)"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
					scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow(FieldNameCategoryID)
					scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = drRow(FieldNameTypeID)
					scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = drRow(FieldNameLocationID)
					scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = drRow(FieldNameGrade)
					scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = drRow(FieldNamePackage)
					scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = drRow(FieldNameShelfSize)
					scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = drRow(FieldNameStartDate)
					scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = drRow(FieldNameEndDate)
					scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = drRow(FieldNameAvailableDays)
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

					scCommand.ExecuteNonQuery()

				End Using
			Catch Ex1 As System.Threading.ThreadAbortException
				objTrace.Exception(Ex1)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.Insert: Error inserting record to table ""PosPriceBreak"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Transaction-aware form: the row becomes permanent only when the caller commits
	''' stTransaction, and a rollback removes it. stTransaction must belong to scConnection.
	''' </summary>
	Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPriceBreakID As Guid, strName As String, intCategoryID As Integer?, intTypeID As Integer?, intLocationID As Integer?, strGrade As String, strPackage As String, intShelfSize As Integer?, dtStartDate As Date?, dtEndDate As Date?, strAvailableDays As String, blnActive As Boolean)

		Using objTrace As New TraceObject

			Try
				Const strSQL As String =
					"INSERT INTO [PosPriceBreak] " &
					"([PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]) " &
					"VALUES " &
					"(@PriceBreakID, @Name, @CategoryID, @TypeID, @LocationID, @Grade, @Package, @ShelfSize, @StartDate, @EndDate, @AvailableDays, @Active)"

				' The transaction must be passed here. SqlClient refuses to run a command on a
				' connection with a pending local transaction unless the command carries that
				' transaction.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName

					If intCategoryID Is Nothing Then
						scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
					End If

					If intTypeID Is Nothing Then
						scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = intTypeID
					End If

					If intLocationID Is Nothing Then
						scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = intLocationID
					End If

					If strGrade Is Nothing Then
						scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = strGrade
					End If

					If strPackage Is Nothing Then
						scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = strPackage
					End If

					If intShelfSize Is Nothing Then
						scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = intShelfSize
					End If

					If dtStartDate Is Nothing Then
						scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = dtStartDate
					End If

					If dtEndDate Is Nothing Then
						scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = dtEndDate
					End If

					If strAvailableDays Is Nothing Then
						scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = strAvailableDays
					End If
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive


					scCommand.ExecuteNonQuery()

				End Using
			Catch Ex1 As System.Threading.ThreadAbortException
				objTrace.Exception(Ex1)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Nothing here rolls back stTransaction; after the wrapped exception, the caller
				' decides whether to roll back or carry on.
				Throw New ApplicationException("clsDbPosPriceBreak.Insert: Error inserting record to table ""PosPriceBreak"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Transactional drRow form: combines the unchanged drRow binding of InsertManualKeys with the
	''' stTransaction enlistment of the third Insert, so the row is committed or undone with the
	''' caller's transaction.
	''' </summary>
	Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrPosPriceBreak)

		Using objTrace As New TraceObject

			Try
				Const strSQL As String =
					"INSERT INTO [PosPriceBreak] " &
					"([PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]) " &
					"VALUES " &
					"(@PriceBreakID, @Name, @CategoryID, @TypeID, @LocationID, @Grade, @Package, @ShelfSize, @StartDate, @EndDate, @AvailableDays, @Active)"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
					scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow(FieldNameCategoryID)
					scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = drRow(FieldNameTypeID)
					scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = drRow(FieldNameLocationID)
					scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = drRow(FieldNameGrade)
					scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = drRow(FieldNamePackage)
					scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = drRow(FieldNameShelfSize)
					scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = drRow(FieldNameStartDate)
					scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = drRow(FieldNameEndDate)
					scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = drRow(FieldNameAvailableDays)
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

					' As in every overload, a single attempt is made; nothing is retried after a
					' timeout or other error.
					scCommand.ExecuteNonQuery()

				End Using
			Catch Ex1 As System.Threading.ThreadAbortException
				objTrace.Exception(Ex1)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.Insert: Error inserting record to table ""PosPriceBreak"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

End Class
