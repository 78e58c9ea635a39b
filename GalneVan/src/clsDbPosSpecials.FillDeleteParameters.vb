' Reads rows of the PosSpecials table into a DataSet, deletes them, and filters rows already
' loaded into the typed clsDtPosSpecials table. The SQL methods build their WHERE clause from a
' list of SqlParameter objects supplied by the caller. Each column name is the parameter name
' minus its "@", and the same objects are then bound to the command, so the Param factory
' functions below are the intended way to build those lists. Overloads that receive a connection
' and transaction run inside the caller's unit of work, while Delete overloads without a
' connection open and close their own from g_strConnectionString. Each database and lookup method
' runs under a TraceObject, reports failures to it and rethrows them wrapped in an
' ApplicationException that keeps the original as InnerException.
Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Threading

Partial Public NotInheritable Class clsDbPosSpecials

#Region "Shared Subs"
	Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String ' Holds the SQL that will be executed.
				Dim pmParam As SqlParameter   ' Holds an individual parameter.
				Dim lstParams As New List(Of String) ' Holds the parameters in the WHERE clause.

				' Start the SQL command.
				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				' Add each parameter.
				For Each pmParam In aspParams
					' The name check runs while the text is still being built, so a malformed list
					' fails before anything is sent to the server.
					If pmParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
					End If
					If TypeOf pmParam.Value Is String Then
						' Trim strips "@" from both ends, so "@SpecialName" becomes the column
						' reference [SpecialName]; the parameter name must match a real column or
						' the server rejects the statement. A value from ParamSpecialName also
						' lands here, so any % or _ it contains acts as a LIKE wildcard.
						lstParams.Add("[" & pmParam.ParameterName.Trim("@"c) & "] LIKE " & pmParam.ParameterName)
					Else
						lstParams.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				End If

				' Perform the select.
				Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					' The same parameter objects that shaped the text are bound here, so names in
					' the text and in the collection always agree. A SqlParameter can belong to
					' only one parameter collection, so pass freshly built parameters on each
					' call.
					cmdCommand.Parameters.AddRange(aspParams)
					Using adpAdapter As New SqlDataAdapter(cmdCommand)
						' Fill adds the result rows to the existing "PosSpecials" table of
						' dsDataSet, or creates that table if absent, so rows from several calls
						' end up in the same table.
						adpAdapter.Fill(dsDataSet, "PosSpecials")
					End Using
				End Using
			Catch exThread As ThreadAbortException
				' The abort is traced but rethrown unchanged, so it is not hidden inside an
				' ApplicationException.
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				' Any other failure, including the missing-"@" check above, is traced and rethrown
				' wrapped, with the original message appended and the original exception kept as
				' InnerException.
				Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Works like FillLike but adds an ORDER BY clause. strOrderBy is inserted as SQL text, not as
	''' a parameter, so it must be a valid ORDER BY list such as "[SpecialName] ASC".
	''' </summary>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		' Builds the same SELECT and WHERE clause as FillLike, with String values again compared
		' through LIKE, before the sort is appended.
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String ' Holds the SQL that will be executed.
				Dim pmParam As SqlParameter   ' Holds an individual parameter.
				Dim lstParams As New List(Of String) ' Holds the parameters in the WHERE clause.

				' Start the SQL command.
				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				' Add each parameter.
				For Each pmParam In aspParams
					If pmParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
					End If
					If TypeOf pmParam.Value Is String Then
						lstParams.Add("[" & pmParam.ParameterName.Trim("@"c) & "] LIKE " & pmParam.ParameterName)
					Else
						lstParams.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
					End If
				Next
				' After this, " ORDER BY " is always appended. An empty or Nothing strOrderBy
				' becomes "ORDER BY (SELECT NULL)", which keeps the statement valid without
				' imposing any row order.
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				End If

				' Add the ORDER BY clause.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Perform the select.
				Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					Using adpAdapter As New SqlDataAdapter(cmdCommand)
						adpAdapter.Fill(dsDataSet, "PosSpecials")
					End Using
				End Using
			Catch exThread As ThreadAbortException
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads the row whose SpecialID equals guidSpecialID into the "PosSpecials" table of
	''' dsDataSet, within the caller's connection and transaction; when no row matches, nothing is
	''' added.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, guidSpecialID As Guid)
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String =("SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]" & " WHERE [SpecialID] = @SpecialID")
				Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid, so the value is sent as a
					' uniqueidentifier.
					cmdCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
					Using adpAdapter As New SqlDataAdapter(cmdCommand)
						adpAdapter.Fill(dsDataSet, "PosSpecials")
					End Using
				End Using
			Catch exThread As ThreadAbortException
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Deletes the row with this SpecialID on a connection of its own, opened from
	''' g_strConnectionString and closed before returning. The delete therefore commits by itself
	''' and cannot join a caller's transaction.
	''' </summary>
	Friend Shared Sub Delete(guidSpecialID As Guid)
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String = ("DELETE FROM [PosSpecials] WHERE [SpecialID] = @SpecialID")
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, cnConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
						cmdCommand.ExecuteNonQuery()
					End Using
					cnConnection.Close()
				End Using
			Catch exThread As ThreadAbortException
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.Delete: Error deleting data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Deletes every row matching all parameters, on its own connection. Unlike FillLike, every
	''' parameter is compared with "=", strings included, so a value built by LikeParamSpecialName
	''' is matched literally, % signs and all. With no parameters no WHERE clause is added, and
	''' every row in PosSpecials is deleted.
	''' </summary>
	Friend Shared Sub Delete(ParamArray aspParams() As SqlParameter)
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String ' Holds the SQL that will be executed.
				Dim pmParam As SqlParameter   ' Holds an individual parameter.
				Dim lstParams As New List(Of String) ' Holds the parameters in the WHERE clause.

				' Start the SQL command.
				strSQL = "DELETE FROM [PosSpecials]"

				' Add each parameter.
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()
					For Each pmParam In aspParams
						If pmParam.ParameterName.StartsWith("@") = False Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
						End If
						' Uses the same name-to-column mapping as FillLike: "@SpecialID" becomes
						' "[SpecialID] = @SpecialID".
						lstParams.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
					Next
					If lstParams.Count > 0 Then
						strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
					End If

					' Perform the delete.
					Using cmdCommand As New SqlCommand(strSQL, cnConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddRange(aspParams)
						cmdCommand.ExecuteNonQuery()
					End Using
					cnConnection.Close()
				End Using
			Catch exThread As ThreadAbortException
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.Delete: Error deleting data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs the delete on the caller's connection, which must already be open. No transaction is
	''' attached, so if that connection has a pending local transaction the provider refuses the
	''' command; the overload that takes stTransaction covers that case.
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection, guidSpecialID As Guid)
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String = ("DELETE FROM [PosSpecials] WHERE [SpecialID] = @SpecialID")
				Using cmdCommand As New SqlCommand(strSQL, scConnection)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch exThread As ThreadAbortException
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.Delete: Error deleting data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Parameter-list delete on the caller's open connection without a transaction. "=" is used for
	''' every value, and an empty list removes all rows.
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String ' Holds the SQL that will be executed.
				Dim pmParam As SqlParameter   ' Holds an individual parameter.
				Dim lstParams As New List(Of String) ' Holds the parameters in the WHERE clause.

				' Start the SQL command.
				strSQL = "DELETE FROM [PosSpecials]"

				' Add each parameter.
				For Each pmParam In aspParams
					If pmParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
					End If
					lstParams.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				End If

				' Perform the delete.
				Using cmdCommand As New SqlCommand(strSQL, scConnection)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch exThread As ThreadAbortException
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.Delete: Error deleting data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Single-row delete enlisted in the caller's transaction, so it is committed or rolled back
	''' together with the caller's other work.
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, guidSpecialID As Guid)
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String = ("DELETE FROM [PosSpecials] WHERE [SpecialID] = @SpecialID")
				Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch exThread As ThreadAbortException
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.Delete: Error deleting data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Parameter-list delete inside the caller's transaction. As in the other list overloads, every
	''' value is compared with "=", and an empty list leaves the statement without a WHERE clause,
	''' deleting every row.
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		Using tmrTrace As New TraceObject
			Try
				Dim strSQL As String ' Holds the SQL that will be executed.
				Dim pmParam As SqlParameter   ' Holds an individual parameter.
				Dim lstParams As New List(Of String) ' Holds the parameters in the WHERE clause.

				' Start the SQL command.
				strSQL = "DELETE FROM [PosSpecials]"

				' Add each parameter.
				For Each pmParam In aspParams
					If pmParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
					End If
					lstParams.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				End If

				' Perform the delete.
				Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch exThread As ThreadAbortException
				tmrTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.Delete: Error deleting data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Searches rows already held in dtTable, without a database round trip, and returns the first
	''' row that matches all parameters, or Nothing when none does. Each parameter becomes a
	''' DataTable.Select filter expression, and the pieces are joined with AND. An empty list yields
	''' an empty filter, which Select treats as matching every row.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(dtTable As clsDtPosSpecials, ParamArray aspParams() As SqlParameter) As clsDrPosSpecials
		Using tmrTrace As New TraceObject
			Dim strConditions As New List(Of String) ' A list of the WHERE conditions to be used with the DataTable.Select method.
			Dim mdrSelectResults() As clsDrPosSpecials ' Stores the results of the Select call. 

			Try
				' Convert the parameters into WHERE conditions.
				For Each pmParameter As SqlParameter In aspParams
					If pmParameter.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParameter.ParameterName)
					End If
					' String is tested first, so a string such as "12" is compared as text rather
					' than as a number. Here "=" is used, so % and _ are not wildcards.
					If TypeOf pmParameter.Value Is String Then
						' The column name is the parameter name minus its first character, written
						' without brackets, so it must be a plain identifier. Single quotes are
						' doubled so the value cannot end the literal early: Chef's Pick becomes
						' SpecialName = 'Chef''s Pick'.
						strConditions.Add((pmParameter.ParameterName.Substring(1) & " = '" & CStr(pmParameter.Value).Replace("'", "''")) & "'")
					ElseIf TypeOf pmParameter.Value Is Boolean Then
						' Boolean is checked before the numeric branch, and concatenation renders
						' it as True or False, giving for example "SpecialEnabled = True".
						strConditions.Add((pmParameter.ParameterName.Substring(1) & " = ") & CBool(pmParameter.Value))
					ElseIf TypeOf pmParameter.Value Is DateTime Then
						' Dates are written with the invariant culture as a # literal: month
						' first, 24-hour clock and seven fractional digits. This makes the
						' expression independent of the current culture.
						strConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, pmParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pmParameter.Value))
					ElseIf IsNumeric(pmParameter.Value) Then
						' Invariant number formatting keeps "." as the decimal separator whatever
						' the current culture, so 12.5 becomes "SpecialTotal = 12.5" rather than
						' "12,5".
						strConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, pmParameter.ParameterName.Substring(1) & " = {0}", pmParameter.Value))
					ElseIf TypeOf pmParameter.Value Is Guid Then
						' A Guid is compared through its ToString text inside single quotes.
						strConditions.Add(pmParameter.ParameterName.Substring(1) & " = '" & pmParameter.Value.ToString & "'")
					Else
						' A value of any other type, DBNull included, stops the search with an
						' exception naming the type and the field.
						Throw New ApplicationException("Cannot select by data type '" & pmParameter.Value.GetType.ToString & "' on field [" & pmParameter.ParameterName.Substring(1) & "]")
					End If
				Next

				' Filter the DataTable.
				mdrSelectResults = CType(dtTable.Select(String.Join(" AND ", strConditions.ToArray)), clsDrPosSpecials())

				' Check the record.
				If mdrSelectResults Is Nothing OrElse mdrSelectResults.Length = 0 Then
					Return Nothing
				Else
					' Only the first match is returned, and further matches are ignored.
					Return mdrSelectResults(0)
				End If
			Catch thrException As ThreadAbortException
				' Don't trace thread interruption as the application is shutting down and does not care.
				Throw
			Catch exException As Exception
				tmrTrace.Exception(exException)
				Throw New ApplicationException("clsDbPosSpecials.LookupDataRowFromTable: Error filtering data in table ""PosSpecials"": " & exException.Message, exException)
			End Try
		End Using
	End Function

	''' <summary>
	''' Filters dtTable with the same expression rules as LookupDataRowFromTable, but copies every
	''' matching row into a new clsDtPosSpecials and returns that table. The result is never
	''' Nothing: with no matches it is an empty table, and with no parameters it holds a copy of
	''' every row. dtTable itself is left unchanged.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(dtTable As clsDtPosSpecials, ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
		Using tmrTrace As New TraceObject
			Dim strConditions As New List(Of String) ' A list of the WHERE conditions to be used with the DataTable.Select method.
			Dim mdrSelectResults() As clsDrPosSpecials ' Stores the results of the Select call. 
			Dim mdrSelectRow As clsDrPosSpecials  ' Points to the current row as it is coped to the results table.
			Dim mtResults As clsDtPosSpecials ' Points to the results table.

			Try
				' Create a new instance of the results table.
				mtResults = New clsDtPosSpecials

				' Convert the parameters into WHERE conditions.
				For Each pmParameter As SqlParameter In aspParams
					If pmParameter.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParameter.ParameterName)
					End If
					If TypeOf pmParameter.Value Is String Then
						strConditions.Add((pmParameter.ParameterName.Substring(1) & " = '" & CStr(pmParameter.Value).Replace("'", "''")) & "'")
					ElseIf TypeOf pmParameter.Value Is Boolean Then
						strConditions.Add((pmParameter.ParameterName.Substring(1) & " = ") & CBool(pmParameter.Value))
					ElseIf TypeOf pmParameter.Value Is DateTime Then
						strConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, pmParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pmParameter.Value))
					ElseIf IsNumeric(pmParameter.Value) Then
						strConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, pmParameter.ParameterName.Substring(1) & " = {0}", pmParameter.Value))
					ElseIf TypeOf pmParameter.Value Is Guid Then
						strConditions.Add(pmParameter.ParameterName.Substring(1) & " = '" & pmParameter.Value.ToString & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & pmParameter.Value.GetType.ToString & "' on field [" & pmParameter.ParameterName.Substring(1) & "]")
					End If
				Next

				' Filter the DataTable.
				mdrSelectResults = CType(dtTable.Select(String.Join(" AND ", strConditions.ToArray)), clsDrPosSpecials())

				' Check the record.
				If mdrSelectResults Is Nothing = False Then
					' ImportRow copies each row's values and row state into mtResults, so editing
					' the returned rows does not change the rows in dtTable.
					For Each mdrSelectRow In mdrSelectResults
						' Copy the row to the results datatable.
						mtResults.ImportRow(mdrSelectRow)
					Next
				End If
			Catch thrException As ThreadAbortException
				' Don't trace thread interruption as the application is shutting down and does not care.
				Throw
			Catch exException As Exception
				tmrTrace.Exception(exException)
				Throw New ApplicationException("clsDbPosSpecials.LookupDataTableFromTable: Error filtering data in table ""PosSpecials"": " & exException.Message, exException)
			End Try

			' Reached only when no exception occurred, since every failure leaves through the
			' rethrows above.
			Return mtResults
		End Using
	End Function

	Friend Shared Function ParamSpecialID(guidSpecialID As Guid) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@SpecialID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidSpecialID}
	End Function

	Friend Shared Function ParamSpecialName(strSpecialName As String) As SqlParameter
		' The value is passed as given. With FillLike it is still matched through LIKE, while
		' Delete and the lookup methods compare it exactly.
		Return New SqlParameter With {.ParameterName = "@SpecialName", .SqlDbType = SqlDbType.VarChar, .Value = strSpecialName}
	End Function

	Friend Shared Function LikeParamSpecialName(strSpecialName As String) As SqlParameter
		' Escapes LIKE's special characters by wrapping each in brackets, then surrounds the text
		' with % for a contains match. "[" is replaced first so the brackets added for % and _ are
		' not escaped again: "50%_off" becomes "%50[%][_]off%". strSpecialName must not be
		' Nothing, since Replace is called on it.
		Return New SqlParameter With {.ParameterName = "@SpecialName", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strSpecialName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Friend Shared Function ParamSpecialTotal(decSpecialTotal As Decimal) As SqlParameter
		' Sent as SQL money, which keeps four decimal places.
		Return New SqlParameter With {.ParameterName = "@SpecialTotal", .SqlDbType = SqlDbType.Money, .Value = decSpecialTotal}
	End Function

	Friend Shared Function ParamSpecialEnabled(blnSpecialEnabled As Boolean) As SqlParameter
		' Sent as bit, so in FillLike it is compared with "=" rather than LIKE.
		Return New SqlParameter With {.ParameterName = "@SpecialEnabled", .SqlDbType = SqlDbType.Bit, .Value = blnSpecialEnabled}
	End Function

#End Region

#Region "clsDtPosSpecials class"
	Partial Public Class clsDtPosSpecials
		Inherits TypedTableBase(Of clsDrPosSpecials)

		''' <summary>
		''' References to the table's four columns, returned unchanged by the read-only Column
		''' properties below.
		''' </summary>
		Private m_dcSpecialID As DataColumn
		Private m_dcSpecialName As DataColumn
		Private m_dcSpecialTotal As DataColumn
		Private m_dcSpecialEnabled As DataColumn

#Region "Constructors"
		''' <summary>
		''' Names the table "PosSpecials", the same name the Fill methods load into, and builds its
		''' schema between BeginInit and EndInit.
		''' </summary>
		Public Sub New()
			MyBase.New()
			TableName = "PosSpecials"
			BeginInit()
			InitClass()
			EndInit()
		End Sub

		''' <summary>
		''' Copies settings from an existing table, taking case sensitivity, locale and namespace
		''' only when they differ from the owning DataSet's, so values inherited from the DataSet
		''' stay inherited. table must belong to a DataSet, since table.DataSet is read. InitClass
		''' is not called here, so this constructor creates no columns.
		''' </summary>
		Friend Sub New(table As DataTable)
			MyBase.New()
			TableName = table.TableName
			If table.CaseSensitive <> table.DataSet.CaseSensitive Then
				CaseSensitive = table.CaseSensitive
			End If
			If table.Locale.ToString <> table.DataSet.Locale.ToString Then
				Locale = table.Locale
			End If
			If table.Namespace <> table.DataSet.Namespace Then
				Me.Namespace = table.Namespace
			End If
			Prefix = table.Prefix
			MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' The base restores the table from info first, then InitVars runs so the column fields can
		''' be set from the restored columns.
		''' </summary>
		Protected Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
			InitVars()
		End Sub
#End Region
#Region "Properties"
		Public ReadOnly Property SpecialIDColumn As DataColumn
			Get
				Return m_dcSpecialID
			End Get
		End Property

		Public ReadOnly Property SpecialNameColumn As DataColumn
			Get
				Return m_dcSpecialName
			End Get
		End Property

		Public ReadOnly Property SpecialTotalColumn As DataColumn
			Get
				Return m_dcSpecialTotal
			End Get
		End Property

		Public ReadOnly Property SpecialEnabledColumn As DataColumn
			Get
				Return m_dcSpecialEnabled
			End Get
		End Property

		''' <summary>
		''' Same as Rows.Count, the number of rows currently in the table.
		''' </summary>
		Public ReadOnly Property Count As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Returns the row at index, cast to the typed row class. An index outside 0 to Count - 1
		''' throws from the Rows collection.
		''' </summary>
		Default Public ReadOnly Property Item(index As Integer) As clsDrPosSpecials
			Get
				Return CType(Rows(index), clsDrPosSpecials)
			End Get
		End Property

#End Region
#Region "Events"
		Public Event PosSpecialsRowChanging As PosSpecialsRowChangeEventHandler
#End Region
	End Class
#End Region

End Class
