' Writes rows of the PosKit table to SQL Server through parameterized commands: one insert and six
' Update overloads. Half of the updates open their own connection from g_strConnectionString; the
' others, and the insert, run on a connection the caller supplies and leave it open, so the caller
' decides what a transaction covers. Values arrive as typed arguments (where Nothing becomes
' DBNull for the nullable columns), as a clsDrPosKit row read through the field-name constants, or
' as a list of SqlParameters whose names pick the columns to set. Every method runs inside a
' TraceObject, reports any exception to it, rethrows ThreadAbortException as it is and wraps
' anything else in an ApplicationException carrying the original message and inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKit

	'************************************************************************************************************
	' Name: clsDbPosKit
	'
	' Description: This class is designed to provide a consistent interface to database table "PosKit".
	'************************************************************************************************************

	'****************************************************************************************
	' Constants used for the field names in the table "PosKit"
	'****************************************************************************************


#Region "SQL Insert"

	'****************************************************************************************
	' Inserts a record into the "PosKit" table.
	' This function must be called within a database transaction (MS SQL TransactionScope) for consistency.
	'****************************************************************************************
	Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, _
	 drRow As clsDrPosKit)

		' The Try sits inside this Using, so both catch blocks can report to objPerfTracer before
		' it is disposed at End Using.
		Using objPerfTracer As New TraceObject

			Try
				' The column list and the VALUES list must stay in step with the parameters added
				' below. Adding a column means editing both lists and adding one parameter. A name
				' in the SQL with no matching parameter fails only at run time, when the command
				' executes.
				Dim strSql As String = "INSERT INTO [PosKit] ([PosKitID], [ProductCode], [PosKitDescription], " & _
				 "[PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], " & _
				 "[PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], " & _
				 "[PosKitBackColor], [PosKitSortOrder]) " & _
				 "VALUES (@PosKitID, @ProductCode, @PosKitDescription, @PosKitAltDescription, @PosKitStartDate, " & _
				 "@PosKitEndDate, @PosKitDateDependent, @PosKitCost, @PosKitAllowInterchange, @PosKitIsActive, " & _
				 "@PosKitCreated, @PosKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"

				' The connection must already be open; this method neither opens nor closes it.
				' Passing stTransaction enlists the command in the caller's transaction. SqlClient
				' refuses to run a command on a connection with a pending local transaction unless
				' that transaction is set on the command.
				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' Allows 60 seconds instead of the SqlCommand default of 30 before a timeout
					' is raised.
					cmdCommand.CommandTimeout = 60
					' Row values go in exactly as stored, with no conversion of Nothing to DBNull.
					' The row must already hold DBNull wherever the column is to be NULL.
					cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
					cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
					cmdCommand.Parameters.Add("@PosKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitDescription)
					cmdCommand.Parameters.Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitAltDescription)
					cmdCommand.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitStartDate)
					cmdCommand.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitEndDate)
					cmdCommand.Parameters.Add("@PosKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePosKitDateDependent)
					cmdCommand.Parameters.Add("@PosKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePosKitCost)
					cmdCommand.Parameters.Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitAllowInterchange)
					cmdCommand.Parameters.Add("@PosKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitIsActive)
					cmdCommand.Parameters.Add("@PosKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitCreated)
					cmdCommand.Parameters.Add("@PosKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitModified)
					cmdCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
					cmdCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
					cmdCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

					' The count of inserted rows is not checked; any SQL error, such as a key or
					' constraint violation, arrives as an exception in the general handler below.
					cmdCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				objPerfTracer.Exception(ex)
				' Caught ahead of the general handler so the abort is traced and rethrown with its
				' own type rather than being wrapped.
				Throw
			Catch ex As Exception
				objPerfTracer.Exception(ex)
				' Callers see an ApplicationException for every other failure, including
				' SqlException and timeouts; the original stays reachable through InnerException.
				Throw New ApplicationException("clsDbPosKit.Insert: Error inserting record to table " & _
				 """PosKit"": " & ex.Message, ex)
			End Try

		End Using

	End Sub


#End Region

#Region "SQL Update"

	'****************************************************************************************
	' Updates a record in the database table "PosKit".
	'****************************************************************************************
	Friend Shared Sub Update(guidPosKitID As Guid, strProductCode As String, _
	 strPosKitDescription As String, strPosKitAltDescription As String, dtPosKitStartDate As Date?, _
	 dtPosKitEndDate As Date?, blnPosKitDateDependent As Boolean, decPosKitCost As Decimal, _
	 blnPosKitAllowInterchange As Boolean, blnPosKitIsActive As Boolean, dtPosKitCreated As Date, _
	 dtPosKitModified As Date, strPosKitForeColor As String, strPosKitBackColor As String, _
	 intPosKitSortOrder As Integer?)

		Using objPerfTracer As New TraceObject

			Try
				' Every column except PosKitID is overwritten. A PosKitID with no matching row
				' updates nothing and raises no error, since the affected-row count is ignored.
				Dim strSql As String = _
				 "UPDATE [PosKit] SET " & _
				  "[ProductCode] = @ProductCode, " & _
				  "[PosKitDescription] = @PosKitDescription, " & _
				  "[PosKitAltDescription] = @PosKitAltDescription, " & _
				  "[PosKitStartDate] = @PosKitStartDate, " & _
				  "[PosKitEndDate] = @PosKitEndDate, " & _
				  "[PosKitDateDependent] = @PosKitDateDependent, " & _
				  "[PosKitCost] = @PosKitCost, " & _
				  "[PosKitAllowInterchange] = @PosKitAllowInterchange, " & _
				  "[PosKitIsActive] = @PosKitIsActive, " & _
				  "[PosKitCreated] = @PosKitCreated, " & _
				  "[PosKitModified] = @PosKitModified, " & _
				  "[PosKitForeColor] = @PosKitForeColor, " & _
				  "[PosKitBackColor] = @PosKitBackColor, " & _
				  "[PosKitSortOrder] = @PosKitSortOrder " & _
				 "WHERE [PosKitID] = @PosKitID"

				' The statement runs on a fresh connection opened and disposed within this call,
				' so it is not tied to any SqlTransaction the caller holds.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlCommand(strSql, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
						' Nothing is mapped to DBNull because SqlClient treats a parameter whose
						' Value is Nothing as not supplied and rejects the command.
						If strProductCode Is Nothing Then
							cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
						End If
						' Unlike the product code and colours, the two descriptions are passed
						' without a Nothing check, so callers are expected to supply strings here.
						cmdCommand.Parameters.Add("@PosKitDescription", SqlDbType.NVarChar).Value = strPosKitDescription
						cmdCommand.Parameters.Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = strPosKitAltDescription
						' A Date? without a value stores NULL. For example, dtPosKitEndDate =
						' Nothing leaves the kit with no end date, while a value is boxed as a
						' plain Date.
						If dtPosKitStartDate Is Nothing Then
							cmdCommand.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
						Else
							cmdCommand.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = dtPosKitStartDate
						End If
						If dtPosKitEndDate Is Nothing Then
							cmdCommand.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
						Else
							cmdCommand.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = dtPosKitEndDate
						End If
						' Non-nullable arguments always carry a value, so these columns can never
						' be set to NULL through this overload.
						cmdCommand.Parameters.Add("@PosKitDateDependent", SqlDbType.Bit).Value = blnPosKitDateDependent
						cmdCommand.Parameters.Add("@PosKitCost", SqlDbType.Decimal).Value = decPosKitCost
						cmdCommand.Parameters.Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = blnPosKitAllowInterchange
						cmdCommand.Parameters.Add("@PosKitIsActive", SqlDbType.Bit).Value = blnPosKitIsActive
						cmdCommand.Parameters.Add("@PosKitCreated", SqlDbType.DateTime).Value = dtPosKitCreated
						cmdCommand.Parameters.Add("@PosKitModified", SqlDbType.DateTime).Value = dtPosKitModified
						' SqlDbType.Char is given no size, so the parameter size is taken from the
						' string passed.
						If strPosKitForeColor Is Nothing Then
							cmdCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
						Else
							cmdCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
						End If
						If strPosKitBackColor Is Nothing Then
							cmdCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
						Else
							cmdCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
						End If
						' A sort order of Nothing stores NULL; any Integer, including 0, is
						' written as given.
						If intPosKitSortOrder Is Nothing Then
							cmdCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
						Else
							cmdCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
						End If

						' The number of affected rows is discarded, so success does not prove that
						' a row with guidPosKitID existed.
						cmdCommand.ExecuteNonQuery()
					End Using

					' The explicit Close comes before End Using, which would also close the
					' connection on the way out, including after an exception.
					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				objPerfTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objPerfTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table " & _
				 """PosKit"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Runs the same full-row UPDATE on its own connection, but takes every value, the key
	''' included, from drRow.
	''' </summary>
	Friend Shared Sub Update(drRow As clsDrPosKit)

		Using objPerfTracer As New TraceObject

			Try
				Dim strSql As String = _
				 "UPDATE [PosKit] SET " & _
				  "[ProductCode] = @ProductCode, " & _
				  "[PosKitDescription] = @PosKitDescription, " & _
				  "[PosKitAltDescription] = @PosKitAltDescription, " & _
				  "[PosKitStartDate] = @PosKitStartDate, " & _
				  "[PosKitEndDate] = @PosKitEndDate, " & _
				  "[PosKitDateDependent] = @PosKitDateDependent, " & _
				  "[PosKitCost] = @PosKitCost, " & _
				  "[PosKitAllowInterchange] = @PosKitAllowInterchange, " & _
				  "[PosKitIsActive] = @PosKitIsActive, " & _
				  "[PosKitCreated] = @PosKitCreated, " & _
				  "[PosKitModified] = @PosKitModified, " & _
				  "[PosKitForeColor] = @PosKitForeColor, " & _
				  "[PosKitBackColor] = @PosKitBackColor, " & _
				  "[PosKitSortOrder] = @PosKitSortOrder " & _
				 "WHERE [PosKitID] = @PosKitID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlCommand(strSql, scConnection)
						cmdCommand.CommandTimeout = 60
						' PosKitID is read from the row as well, so the row's key alone decides
						' which record is overwritten.
						cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
						cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
						cmdCommand.Parameters.Add("@PosKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitDescription)
						cmdCommand.Parameters.Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitAltDescription)
						cmdCommand.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitStartDate)
						cmdCommand.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitEndDate)
						cmdCommand.Parameters.Add("@PosKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePosKitDateDependent)
						cmdCommand.Parameters.Add("@PosKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePosKitCost)
						cmdCommand.Parameters.Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitAllowInterchange)
						cmdCommand.Parameters.Add("@PosKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitIsActive)
						cmdCommand.Parameters.Add("@PosKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitCreated)
						cmdCommand.Parameters.Add("@PosKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitModified)
						cmdCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
						cmdCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
						cmdCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

						cmdCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				objPerfTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objPerfTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table " & _
				 """PosKit"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	'****************************************************************************************
	' Updates a record in the database table "PosKit".
	'****************************************************************************************
	Friend Shared Sub Update(guidPosKitID As Guid, ParamArray aspParams() As SqlParameter)

		Using objPerfTracer As New TraceObject

			' Declared outside the Try, but only used inside it.
			Dim strSql As String
			Dim lstSet As New List(Of String)
			Try
				' Builds one SET clause per supplied parameter. For example, @PosKitCost and
				' @PosKitIsActive give "UPDATE [PosKit] SET [PosKitCost] = @PosKitCost,
				' [PosKitIsActive] = @PosKitIsActive WHERE [PosKitID] = @PosKitID". Each parameter
				' name must therefore equal a column name prefixed by @.
				For Each sp As SqlParameter In aspParams
					' Because this throw is inside the Try, the general handler below wraps it
					' again. The caller sees "clsDbPosKit.Update: Error updating record…" with
					' this message appended.
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					' TrimStart removes every leading @. The name then goes into the SQL text as
					' written, so it must be a real column name; only the value travels as a
					' parameter.
					lstSet.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
				Next
				' With no parameters, lstSet is empty and the SQL becomes "UPDATE [PosKit] SET
				' WHERE …". SQL Server rejects this, so an empty call ends in an
				' ApplicationException.
				strSql = "UPDATE [PosKit] SET " & String.Join(", ", lstSet.ToArray) & " WHERE [PosKitID] = @PosKitID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlCommand(strSql, scConnection)
						cmdCommand.CommandTimeout = 60
						' The key parameter is added before the caller's parameters and is not
						' part of the SET list, so the row is only selected by it.
						cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
						' The caller's SqlParameter objects themselves join this command's
						' collection. SqlClient rejects a parameter that already belongs to
						' another command, so each call needs fresh parameter instances.
						cmdCommand.Parameters.AddRange(aspParams)

						cmdCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				objPerfTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objPerfTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table " & _
				 """PosKit"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	'****************************************************************************************
	' Updates a record in the database table "PosKit".
	' This function must be called within a database transaction (MS SQL TransactionScope) for consistency.
	'****************************************************************************************
	Friend Shared Sub Update(scConnection As SqlConnection, guidPosKitID As Guid, _
	 strProductCode As String, strPosKitDescription As String, strPosKitAltDescription As String, _
	 dtPosKitStartDate As Date?, dtPosKitEndDate As Date?, blnPosKitDateDependent As Boolean, _
	 decPosKitCost As Decimal, blnPosKitAllowInterchange As Boolean, blnPosKitIsActive As Boolean, _
	 dtPosKitCreated As Date, dtPosKitModified As Date, strPosKitForeColor As String, _
	 strPosKitBackColor As String, intPosKitSortOrder As Integer?)

		' Same full-row update as the typed overload above, but on the caller's open connection,
		' which is left open afterwards.
		Using objPerfTracer As New TraceObject

			Try
				Dim strSql As String = "UPDATE [PosKit] SET [ProductCode] = @ProductCode, " & _
				 "[PosKitDescription] = @PosKitDescription, [PosKitAltDescription] = @PosKitAltDescription, " & _
				 "[PosKitStartDate] = @PosKitStartDate, [PosKitEndDate] = @PosKitEndDate, " & _
				 "[PosKitDateDependent] = @PosKitDateDependent, [PosKitCost] = @PosKitCost, " & _
				 "[PosKitAllowInterchange] = @PosKitAllowInterchange, [PosKitIsActive] = @PosKitIsActive, " & _
				 "[PosKitCreated] = @PosKitCreated, [PosKitModified] = @PosKitModified, " & _
				 "[PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, " & _
				 "[PosKitSortOrder] = @PosKitSortOrder WHERE [PosKitID] = @PosKitID"

				' No SqlTransaction is attached here. That suits a connection enlisted in an
				' ambient TransactionScope, but a connection carrying a pending local
				' SqlTransaction would make SqlClient refuse to execute.
				Using cmdCommand As New SqlCommand(strSql, scConnection)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
					If strProductCode Is Nothing Then
						cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
					End If
					cmdCommand.Parameters.Add("@PosKitDescription", SqlDbType.NVarChar).Value = strPosKitDescription
					cmdCommand.Parameters.Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = strPosKitAltDescription
					If dtPosKitStartDate Is Nothing Then
						cmdCommand.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
					Else
						cmdCommand.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = dtPosKitStartDate
					End If
					If dtPosKitEndDate Is Nothing Then
						cmdCommand.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
					Else
						cmdCommand.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = dtPosKitEndDate
					End If
					cmdCommand.Parameters.Add("@PosKitDateDependent", SqlDbType.Bit).Value = blnPosKitDateDependent
					cmdCommand.Parameters.Add("@PosKitCost", SqlDbType.Decimal).Value = decPosKitCost
					cmdCommand.Parameters.Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = blnPosKitAllowInterchange
					cmdCommand.Parameters.Add("@PosKitIsActive", SqlDbType.Bit).Value = blnPosKitIsActive
					cmdCommand.Parameters.Add("@PosKitCreated", SqlDbType.DateTime).Value = dtPosKitCreated
					cmdCommand.Parameters.Add("@PosKitModified", SqlDbType.DateTime).Value = dtPosKitModified
					If strPosKitForeColor Is Nothing Then
						cmdCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
					Else
						cmdCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
					End If
					If strPosKitBackColor Is Nothing Then
						cmdCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
					Else
						cmdCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
					End If
					If intPosKitSortOrder Is Nothing Then
						cmdCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
					Else
						cmdCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
					End If

					' The connection is neither closed nor disposed here; its lifetime belongs to
					' the caller, so further statements can share it.
					cmdCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				objPerfTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objPerfTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table " & _
				 """PosKit"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based update on the caller's connection. As with the other row overloads, values, NULLs
	''' included, go through unchanged.
	''' </summary>
	Friend Shared Sub Update(scConnection As SqlConnection, drRow As clsDrPosKit)

		Using objPerfTracer As New TraceObject

			Try
				Dim strSql As String = "UPDATE [PosKit] SET [ProductCode] = @ProductCode, " & _
				 "[PosKitDescription] = @PosKitDescription, [PosKitAltDescription] = @PosKitAltDescription, " & _
				 "[PosKitStartDate] = @PosKitStartDate, [PosKitEndDate] = @PosKitEndDate, " & _
				 "[PosKitDateDependent] = @PosKitDateDependent, [PosKitCost] = @PosKitCost, " & _
				 "[PosKitAllowInterchange] = @PosKitAllowInterchange, [PosKitIsActive] = @PosKitIsActive, " & _
				 "[PosKitCreated] = @PosKitCreated, [PosKitModified] = @PosKitModified, " & _
				 "[PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, " & _
				 "[PosKitSortOrder] = @PosKitSortOrder WHERE [PosKitID] = @PosKitID"

				Using cmdCommand As New SqlCommand(strSql, scConnection)
					cmdCommand.CommandTimeout = 60
					' Key and values all come from drRow, so the stored field values decide both
					' which record changes and what it becomes.
					cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
					cmdCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
					cmdCommand.Parameters.Add("@PosKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitDescription)
					cmdCommand.Parameters.Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitAltDescription)
					cmdCommand.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitStartDate)
					cmdCommand.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitEndDate)
					cmdCommand.Parameters.Add("@PosKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePosKitDateDependent)
					cmdCommand.Parameters.Add("@PosKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePosKitCost)
					cmdCommand.Parameters.Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitAllowInterchange)
					cmdCommand.Parameters.Add("@PosKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitIsActive)
					cmdCommand.Parameters.Add("@PosKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitCreated)
					cmdCommand.Parameters.Add("@PosKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitModified)
					cmdCommand.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)
					cmdCommand.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)
					cmdCommand.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

					' The affected-row count is ignored here too; the caller's connection stays
					' open for the next statement.
					cmdCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				objPerfTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objPerfTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table " & _
				 """PosKit"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	'****************************************************************************************
	' Updates a record in the database table "PosKit".
	' This function must be called within a database transaction (MS SQL TransactionScope) for consistency.
	'****************************************************************************************
	Friend Shared Sub Update(scConnection As SqlConnection, guidPosKitID As Guid, _
	 ParamArray aspParams() As SqlParameter)

		Using objPerfTracer As New TraceObject

			Dim strSql As String
			Dim lstSet As New List(Of String)
			Try
				' Same column-list construction as the own-connection overload: each name minus
				' its @ becomes a column in the SET clause.
				For Each sp As SqlParameter In aspParams
					' A missing @ is reported through the general handler below, wrapped in a
					' second ApplicationException.
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					lstSet.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
				Next
				' An empty parameter list again yields "SET  WHERE", which SQL Server rejects; the
				' failure arrives wrapped in an ApplicationException.
				strSql = "UPDATE [PosKit] SET " & String.Join(", ", lstSet.ToArray) & " WHERE [PosKitID] = @PosKitID"

				Using cmdCommand As New SqlCommand(strSql, scConnection)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
					' Parameters are attached after @PosKitID. Instances already held by another
					' command's collection are rejected by SqlClient.
					cmdCommand.Parameters.AddRange(aspParams)

					cmdCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				objPerfTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objPerfTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table " & _
				 """PosKit"": " & ex.Message, ex)
			End Try

		End Using

	End Sub


#End Region

End Class
