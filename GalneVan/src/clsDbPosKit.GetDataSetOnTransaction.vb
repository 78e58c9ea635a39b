' Reads rows from the PosKit table into the typed clsDsPosKit data set or clsDtPosKit table. Most
' readers run on the caller's connection and transaction, while the two Fill routines open their
' own connection from g_strConnectionString. Every query selects the same fifteen columns. It then
' optionally adds a WHERE clause, built either from one PosKitID or from the names of
' caller-supplied SqlParameters, and optionally an ORDER BY that must first pass
' CheckOrderByClause. Each query method logs any failure to a TraceObject, then rethrows a thread
' abort unchanged or wraps any other error in an ApplicationException.
#Region " Imports "

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Valtatia.Logging

#End Region

Partial Public NotInheritable Class clsDbPosKit

#Region " Methods - Data GET functions "

	''' <summary>
	''' Looks up rows by guidPosKitID into a standalone clsDtPosKit rather than a data set, sorted
	''' by strOrderBy; no matching row gives an empty table, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
											ByVal guidPosKitID As System.Guid) _
							As clsDtPosKit
		' The trace object spans the whole call so both catch blocks can log to it before it is
		' disposed.
		Using objTrace As New TraceObject
			' Assigned only inside the Try; the Return is reached only after a successful fill,
			' because every failure path rethrows.
			Dim dtPosKit As clsDtPosKit

			Try
				' Checked before the SQL is built because strOrderBy is pasted into the statement
				' text rather than bound as a parameter; a Nothing value skips the check.
				CheckOrderByClause(strOrderBy)

				' An empty or Nothing sort falls back to ORDER BY (SELECT NULL), which SQL Server
				' accepts as no particular order, so the statement keeps one form. Example:
				' "[ProductCode] DESC" gives "... WHERE [PosKitID] = @PosKitID ORDER BY
				' [ProductCode] DESC".
				Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] WHERE [PosKitID] = @PosKitID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' When scConnection has a pending local transaction, SqlClient runs the command
				' only if the command is given that same transaction, so the two arguments must
				' belong together.
				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					' CommandTimeout is in seconds.
					cmSQL.CommandTimeout = 60

					' AddWithValue infers a uniqueidentifier parameter from the Guid, so the key
					' never enters the SQL text.
					cmSQL.Parameters.AddWithValue("@PosKitID", guidPosKitID)

					Using daTable As New SqlDataAdapter(cmSQL)

						dtPosKit = New clsDtPosKit

						' Fill opens a closed connection and closes it again afterwards, leaving
						' the caller's connection as it found it.
						daTable.Fill(dtPosKit)

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				' A thread abort is logged and rethrown as is, so the general handler below never
				' wraps it.
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				' Any other failure keeps the original error as InnerException and adds the table
				' name to the message.
				Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dtPosKit

		End Using

	End Function

	''' <summary>
	''' Loads every PosKit row, unfiltered and in no defined order, into a new typed data set.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						' Passing "PosKit" as the source table maps the rows onto the typed set's
						' PosKit table; a different name would produce a separate, untyped table.
						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Unfiltered read of the whole table, sorted by the validated strOrderBy.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection,
								   ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				CheckOrderByClause(strOrderBy)

				Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Filters by equality on each supplied parameter, using the parameter's name without its @ as
	''' the column name; values stay bound as parameters.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String
				' Collects one condition per parameter; they are later joined with AND, so a row
				' must meet every one.
				Dim aslWhere As New List(Of String)

				strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

				' Construct where clause
				For Each spParam As SqlParameter In aspParams
					' A name without a leading @ is rejected because the same name serves as both
					' the column and the placeholder.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Trim strips @ from both ends of the name. Example: @ProductCode with value
					' "K1" adds "[ProductCode] = @ProductCode".
					aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' With no parameters no WHERE is added, so the whole table is returned.
				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					' These are the caller's own SqlParameter objects; one still held by another
					' command's collection makes AddRange throw.
					cmSQL.Parameters.AddRange(aspParams)

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Combines the equality filter of the parameter overload with a validated ORDER BY.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection,
								   ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String
				Dim aslWhere As New List(Of String)

				strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

				' Construct where clause
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				' Add order by clause
				CheckOrderByClause(strOrderBy)
				' ORDER BY goes after the finished WHERE text, as SQL requires; the check just
				' before it still runs before any command reaches the server.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					cmSQL.Parameters.AddRange(aspParams)

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Like the parameter overload, but string values are matched with LIKE, so the caller supplies
	''' any % or _ wildcards; parameters of other types still use equality.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String
				Dim aslWhere As New List(Of String)

				strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

				' Construct where clause
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The test looks at the runtime type of Value, so a DBNull or Nothing value
					' falls to equality. Example: @ProductCode = "AB%" with @PosKitIsActive = True
					' gives "WHERE [ProductCode] LIKE @ProductCode AND [PosKitIsActive] =
					' @PosKitIsActive".
					If TypeOf spParam.Value Is String Then
						aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					cmSQL.Parameters.AddRange(aspParams)

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Applies the LIKE-or-equality filter of GetDataSetLike, then the validated sort.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection,
								   ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String
				Dim aslWhere As New List(Of String)

				strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

				' Construct where clause
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				' Add order by clause
				CheckOrderByClause(strOrderBy)
				' The sort is appended after the WHERE text, as in GetDataSetSort.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					cmSQL.Parameters.AddRange(aspParams)

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Returns a data set holding the rows whose PosKitID matches, or an empty PosKit table when
	''' none does.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal guidPosKitID As System.Guid) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] WHERE [PosKitID] = @PosKitID"

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					cmSQL.Parameters.AddWithValue("@PosKitID", guidPosKitID)

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Runs the same key query as the Guid overload of GetDataSet; only the prefix of the wrapped
	''' error message differs.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal guidPosKitID As System.Guid) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] WHERE [PosKitID] = @PosKitID"

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					cmSQL.Parameters.AddWithValue("@PosKitID", guidPosKitID)

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Uses the same equality filter as the parameter overload of GetDataSet. Nothing here limits
	''' the result to one row, so several matches can come back, or the whole table when no
	''' parameters are passed.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String
				Dim aslWhere As New List(Of String)

				strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

				' Construct where clause
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					cmSQL.Parameters.AddRange(aspParams)

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

	''' <summary>
	''' Builds the same LIKE-or-equality filter as GetDataSetLike, with a GetRecord prefix on the
	''' wrapped error message.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsPosKit

		Using objTrace As New TraceObject

			Dim dsPosKit As clsDsPosKit

			Try
				Dim strSQL As String
				Dim aslWhere As New List(Of String)

				strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

				' Construct where clause
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)

					cmSQL.CommandTimeout = 60

					cmSQL.Parameters.AddRange(aspParams)

					Using daDataSet As New SqlDataAdapter(cmSQL)

						dsPosKit = New clsDsPosKit

						daDataSet.Fill(dsPosKit, "PosKit")

					End Using

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

			Return dsPosKit

		End Using

	End Function

#End Region

#Region " Methods - Data FILL functions "

	''' <summary>
	''' Fills the caller's data set on a connection of its own, outside any caller transaction. Rows
	''' are added to any PosKit table already in dsDataSet; if that table has a primary key, rows
	''' with matching keys are refreshed rather than duplicated.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

				Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)

					' Opened explicitly and closed below; the Using still releases the connection
					' if Fill throws before Close runs.
					scConnection.Open()

					Using cmSQL As New SqlCommand(strSQL, scConnection)

						cmSQL.CommandTimeout = 60

						Using daTable As New SqlDataAdapter(cmSQL)

							daTable.Fill(dsDataSet, "PosKit")

						End Using

					End Using

					scConnection.Close()

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Does the same as Fill, but sorts by strOrderBy after checking it with CheckOrderByClause.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

		Using objTrace As New TraceObject

			Try
				CheckOrderByClause(strOrderBy)

				Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using cmSQL As New SqlCommand(strSQL, scConnection)

						cmSQL.CommandTimeout = 60

						Using daTable As New SqlDataAdapter(cmSQL)

							daTable.Fill(dsDataSet, "PosKit")

						End Using

					End Using

					scConnection.Close()

				End Using

			Catch exThreadAbort As Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#Region " Methods - Helpers "

	' Allows only column names, brackets, commas, periods and sort keywords in an ORDER BY clause
	Private Shared Sub CheckOrderByClause(ByVal strOrderBy As String)

		' A Nothing value passes because callers then sort by (SELECT NULL); an empty string is
		' still tested against g_strOrderByListPattern.
		If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			' Every caller makes this check inside its Try, so the ArgumentException reaches them
			' wrapped in an ApplicationException.
			Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy, "strOrderBy")
		End If

	End Sub

#End Region

End Class
