' Reads, deletes and filters rows of the SaleProductRefunds table, and supplies a typed DataTable
' for them. Callers build SqlParameters with the Param and LikeParam functions, whose names are
' "@" plus a column name. FillLikeSort, the parameter-array Delete overloads and the two Lookup
' functions strip the "@" to get each column and join one condition per parameter with AND. Delete
' overloads without a connection open their own from g_strConnectionString; the others run on the
' caller's connection, optionally inside its transaction. Failures are passed to
' TraceObject.Exception and rethrown as an ApplicationException that names the method;
' ThreadAbortException is rethrown unchanged.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Globalization

Partial Public NotInheritable Class clsDbSaleProductRefunds

	''' <summary>
	''' Fill a dataset with a like-sort filter on each column filtered.
	''' </summary>
	''' <param name="dsDataSet">The dataset.</param>
	''' <param name="strOrderBy">The database column to order by.</param>
	''' <param name="scConnection">The database connection.</param>
	''' <param name="stTransaction">The database transaction (optional).</param>
	''' <param name="aspParams">A list of column names and values to look up.</param>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		' The TraceObject covers the whole method, so the catch blocks can log through it before
		' rethrowing.
		Using trace__ As New TraceObject()
			Try
				Dim strSQL As String
				Dim aMatchColumnNames As New List(Of String)

				' The column list is fixed, so every filled table gets these four columns whatever
				' filters are applied.
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				' Each parameter name doubles as the column name: "@SaleID" becomes the condition
				' on [SaleID].
				For Each sp As SqlParameter In aspParams
					' The "@" is required because Trim strips it from both ends to recover the
					' column name, and the same name must match the parameter in the SQL text.
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If
					' Only string values are compared with LIKE, so their wildcards apply;
					' LikeParamRefundReason supplies a contains pattern. Every other type uses
					' plain equality.
					If TypeOf sp.Value Is String Then
						aMatchColumnNames.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						aMatchColumnNames.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next

				' With no parameters there is no WHERE clause, so every row of the table is read.
				If aMatchColumnNames.Count > 0 Then
					' For example, ParamSaleID(5) and LikeParamRefundReason("late") give "WHERE
					' [SaleID] = @SaleID AND [RefundReason] LIKE @RefundReason".
					strSQL &= " WHERE " & Join(aMatchColumnNames.ToArray(), " AND ")
				End If

				' ORDER BY (SELECT NULL) keeps the clause valid when no order is given, without
				' imposing one. strOrderBy is inserted into the SQL text as written.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				' stTransaction may be Nothing, and the command then runs with no transaction. If
				' the connection is closed, SqlDataAdapter.Fill opens it and closes it again
				' afterwards.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The caller's own SqlParameter objects are attached to this command, not
					' copies of them.
					scCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(scCommand)
						' Rows go into the dataset table named "SaleProductRefunds", which Fill
						' creates if it is missing and otherwise adds rows to.
						daDataAdapter.Fill(dsDataSet, "SaleProductRefunds")

					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' A thread abort is logged and rethrown as it is, so it is not wrapped like other
				' failures.
				trace__.Exception(ex)
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				' The original exception is kept as InnerException, and its message is appended
				' for context.
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Fill a dataset.
	''' </summary>
	''' <param name="dsDataSet">The dataset.</param>
	''' <param name="scConnection">The database connection.</param>
	''' <param name="stTransaction">The database transaction (optional).</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleProductRefundID As System.Int32)
		Using trace__ As New TraceObject()
			Try
				Dim strSQL As String

				' This is a single-key read, so at most the rows with this SaleProductRefundID are
				' added to the dataset.
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' AddWithValue infers an Int parameter from the Int32 argument.
					scCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

					Using daDataAdapter As New SqlDataAdapter(scCommand)
						daDataAdapter.Fill(dsDataSet, "SaleProductRefunds")

					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				trace__.Exception(ex)
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)

			End Try
		End Using
	End Sub


	''' <summary>
	''' Delete from the database.
	''' </summary>
	''' <param name="intSaleProductRefundID">Original value of column ID in table SaleProductRefunds.</param>
	Friend Shared Sub Delete(ByVal intSaleProductRefundID As System.Int32)
		' This overload owns its connection, so the delete commits on its own and takes no part in
		' any caller's transaction.
		Using trace__ As New TraceObject()
			Try
				Dim strSQL As String

				strSQL = "DELETE FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

						' An id that matches no row deletes nothing and raises no error. The
						' affected-row count is discarded.
						scCommand.ExecuteNonQuery()
					End Using

					' The explicit Close comes before the Using block disposes the connection
					' anyway.
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				trace__.Exception(ex)
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.Delete: Error deleting data from table ""SaleProductRefunds"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete from the database.
	''' </summary>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
		' This overload opens its own connection and deletes every row whose columns equal all the
		' given values.
		Using trace__ As New TraceObject()
			Try
				Dim strSQL As String
				Dim aMatchColumnNames As New List(Of String)

				strSQL = "DELETE FROM [SaleProductRefunds]"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Parameters are checked only after the connection is open, so a bad name
					' still costs a connection open.
					For Each sp As SqlParameter In aspParams
						If Not sp.ParameterName.StartsWith("@") Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
						End If
						' Every value here, strings included, is compared with "=". A pattern from
						' LikeParamRefundReason is therefore matched literally, brackets and %
						' signs included.
						aMatchColumnNames.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					Next

					' With no parameters the statement has no WHERE clause and deletes every row
					' in the table.
					If aMatchColumnNames.Count > 0 Then
						strSQL &= " WHERE " & Join(aMatchColumnNames.ToArray(), " AND ")
					End If


					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				trace__.Exception(ex)
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.Delete: Error deleting data from table ""SaleProductRefunds"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete from the database.
	''' </summary>
	''' <param name="scConnection">The database connection.</param>
	''' <param name="intSaleProductRefundID">Original value of column ID in table SaleProductRefunds.</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intSaleProductRefundID As System.Int32)
		' The caller's connection must already be open. No transaction is set, so SqlClient
		' rejects the command if that connection has a pending local transaction.
		Using trace__ As New TraceObject()
			Try
				Dim strSQL As String

				strSQL = "DELETE FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

					' The connection is left open for the caller, who owns it.
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				trace__.Exception(ex)
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.Delete: Error deleting data from table ""SaleProductRefunds"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete from the database.
	''' </summary>
	''' <param name="scConnection">The database connection.</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' This overload has the same matching rules as the self-connecting parameter version, but
		' runs on the caller's open connection and leaves it open.
		Using trace__ As New TraceObject()
			Try
				Dim strSQL As String
				Dim aMatchColumnNames As New List(Of String)

				strSQL = "DELETE FROM [SaleProductRefunds]"

				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If
					aMatchColumnNames.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next

				' Passing no parameters still deletes every row of the table on this connection.
				If aMatchColumnNames.Count > 0 Then
					strSQL &= " WHERE " & Join(aMatchColumnNames.ToArray(), " AND ")
				End If


				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				trace__.Exception(ex)
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.Delete: Error deleting data from table ""SaleProductRefunds"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete from the database.
	''' </summary>
	''' <param name="scConnection">The database connection.</param>
	''' <param name="stTransaction">The database transaction.</param>
	''' <param name="intSaleProductRefundID">Original value of column ID in table SaleProductRefunds.</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleProductRefundID As System.Int32)
		' The delete joins stTransaction, so it takes effect only when the caller commits and is
		' undone if the caller rolls back.
		Using trace__ As New TraceObject()
			Try
				Dim strSQL As String

				strSQL = "DELETE FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				trace__.Exception(ex)
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.Delete: Error deleting data from table ""SaleProductRefunds"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete from the database.
	''' </summary>
	''' <param name="scConnection">The database connection.</param>
	''' <param name="stTransaction">The database transaction.</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		' This overload does an equality-matched delete inside the caller's transaction. It
		' deletes all rows when aspParams is empty.
		Using trace__ As New TraceObject()
			Try
				Dim strSQL As String
				Dim aMatchColumnNames As New List(Of String)

				strSQL = "DELETE FROM [SaleProductRefunds]"

				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If
					aMatchColumnNames.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next

				If aMatchColumnNames.Count > 0 Then
					strSQL &= " WHERE " & Join(aMatchColumnNames.ToArray(), " AND ")
				End If


				' stTransaction must belong to scConnection, otherwise SqlClient refuses to run
				' the command.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				trace__.Exception(ex)
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.Delete: Error deleting data from table ""SaleProductRefunds"": " & ex.Message, ex)

			End Try
		End Using
	End Sub


	''' <summary>
	''' Filter a DataTable (but not necessarily a database table) which has the same columns as this table.
	''' </summary>
	''' <param name="dtTable">A datatable with the same columns. For example, a dataset with the same schema.</param>
	''' <param name="aspParams">Columns and values to look up.</param>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtSaleProductRefunds, ByVal ParamArray aspParams() As SqlParameter) As clsDrSaleProductRefunds
		' This builds a DataTable.Select expression, not SQL, so values are written into the text
		' as literals instead of being bound as parameters.
		Using trace__ As New TraceObject()
			Dim aFilterBits As New List(Of String)
			Try
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If
					If TypeOf sp.Value Is String Then
						' Single quotes are doubled so the literal stays intact: O'Neil becomes
						' 'O''Neil'. Column names are written without brackets.
						aFilterBits.Add(sp.ParameterName.Substring(1) & " = '" & CType(sp.Value, String).Replace("'", "''") & "'")
					ElseIf TypeOf sp.Value Is Boolean Then
						' Booleans become True or False, which the Select expression syntax
						' accepts.
						aFilterBits.Add(sp.ParameterName.Substring(1) & " = " & CType(CBool(sp.Value), String))
					ElseIf TypeOf sp.Value Is Date Then
						' Dates are written between # signs in MM/dd/yyyy HH:mm:ss.fffffff form
						' with the invariant culture, so the local culture does not change the
						' month and day order.
						aFilterBits.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sp.Value))
					ElseIf IsNumeric(sp.Value) Then
						aFilterBits.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
					ElseIf TypeOf sp.Value Is Guid Then
						aFilterBits.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString() & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType().ToString() & "' on field [" & sp.ParameterName.Substring(1) & "]")
					End If
				Next

				' With no parameters the expression is empty and Select returns every row.
				Dim adrFound As clsDrSaleProductRefunds() = dtTable.Select(String.Join(" AND ", aFilterBits.ToArray()))
				' A miss returns Nothing rather than throwing, and several matches yield only the
				' first in Select's order.
				If adrFound Is Nothing OrElse adrFound.Length = 0 Then
					Return Nothing
				Else
					Return adrFound(0)
				End If

			Catch ex As System.Threading.ThreadAbortException
				' Unlike the database methods, a thread abort here is rethrown without being
				' logged.
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.LookupDataRowFromTable: Error filtering data in table ""SaleProductRefunds"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Filter a DataTable (but not necessarily a database table) which has the same columns as this table.
	''' </summary>
	''' <param name="dtTable">A datatable with the same columns. For example, a dataset with the same schema.</param>
	''' <param name="aspParams">Columns and values to look up.</param>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtSaleProductRefunds, ByVal ParamArray aspParams() As SqlParameter) As clsDtSaleProductRefunds
		Using trace__ As New TraceObject()
			Dim aFilterBits As New List(Of String)

			Try
				' The result is a separate new table, so callers can change it without touching
				' dtTable.
				Dim dtResultsTable As New clsDtSaleProductRefunds()

				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If
					If TypeOf sp.Value Is String Then
						aFilterBits.Add(sp.ParameterName.Substring(1) & " = '" & CType(sp.Value, String).Replace("'", "''") & "'")
					ElseIf TypeOf sp.Value Is Boolean Then
						aFilterBits.Add(sp.ParameterName.Substring(1) & " = " & CType(CBool(sp.Value), String))
					ElseIf TypeOf sp.Value Is Date Then
						aFilterBits.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sp.Value))
					ElseIf IsNumeric(sp.Value) Then
						aFilterBits.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
					ElseIf TypeOf sp.Value Is Guid Then
						aFilterBits.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString() & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType().ToString() & "' on field [" & sp.ParameterName.Substring(1) & "]")
					End If
				Next

				' The filter rules are the same as in LookupDataRowFromTable.
				Dim adrFound As clsDrSaleProductRefunds() = dtTable.Select(String.Join(" AND ", aFilterBits.ToArray()))
				If adrFound IsNot Nothing Then
					For Each dr As clsDrSaleProductRefunds In adrFound
						' ImportRow copies each row's values and row state into the result. The
						' source rows stay in dtTable.
						dtResultsTable.ImportRow(dr)
					Next
				End If

				' A table is always returned; it is empty when nothing matched.
				Return dtResultsTable

			Catch ex As System.Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				trace__.Exception(ex)
				Throw New ApplicationException("clsDbSaleProductRefunds.LookupDataTableFromTable: Error filtering data in table ""SaleProductRefunds"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Create a SqlParameter for column SaleProductRefundID.
	''' </summary>
	''' <param name="intSaleProductRefundID">Value to place in the SqlParameter</param>
	Friend Shared Function ParamSaleProductRefundID(ByVal intSaleProductRefundID As System.Int32) As SqlParameter
		' The parameter names equal the column names with "@" added, which is the form that the
		' filter-building methods require.
		Return New SqlParameter() With {.ParameterName = "@SaleProductRefundID", .SqlDbType = SqlDbType.Int, .Value = intSaleProductRefundID}
	End Function

	''' <summary>
	''' Create a SqlParameter for column SaleID.
	''' </summary>
	''' <param name="intSaleID">Value to place in the SqlParameter</param>
	Friend Shared Function ParamSaleID(ByVal intSaleID As System.Int32) As SqlParameter
		' Int typing matches the SaleID column, so the value is sent as an integer.
		Return New SqlParameter() With {.ParameterName = "@SaleID", .SqlDbType = SqlDbType.Int, .Value = intSaleID}
	End Function

	''' <summary>
	''' Create a SqlParameter for column SaleProductID.
	''' </summary>
	''' <param name="intSaleProductID">Value to place in the SqlParameter</param>
	Friend Shared Function ParamSaleProductID(ByVal intSaleProductID As System.Int32) As SqlParameter
		' Int typing matches the SaleProductID column, so the value is sent as an integer.
		Return New SqlParameter() With {.ParameterName = "@SaleProductID", .SqlDbType = SqlDbType.Int, .Value = intSaleProductID}
	End Function

	''' <summary>
	''' Create a SqlParameter for column RefundReason.
	''' </summary>
	''' <param name="strRefundReason">Value to place in the SqlParameter</param>
	Friend Shared Function ParamRefundReason(ByVal strRefundReason As System.String) As SqlParameter
		' No Size is set, so the NVarChar length comes from the value. For an exact match in
		' FillLikeSort, this is the form to use, since a string there goes through LIKE.
		Return New SqlParameter() With {.ParameterName = "@RefundReason", .SqlDbType = SqlDbType.NVarChar, .Value = strRefundReason}
	End Function

	''' <summary>
	''' Create a SqlParameter for column RefundReason.
	''' </summary>
	''' <param name="strRefundReason">The value to search for.</param>
	Friend Shared Function LikeParamRefundReason(ByVal strRefundReason As System.String) As SqlParameter
		' Literal '[', '%' and '_' are bracketed so they are not wildcards, then the text is wrapped for a
		' contains match. "10%" becomes "%10[%]%". strRefundReason must not be Nothing.
		Return New SqlParameter() With {.ParameterName = "@RefundReason", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strRefundReason.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Partial Public Class clsDtSaleProductRefunds
		Inherits TypedTableBase(Of clsDbSaleProductRefunds.clsDrSaleProductRefunds)

		''' <summary>
		''' The table name matches the name that Fill and FillLikeSort use, and InitClass runs
		''' between BeginInit and EndInit.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "SaleProductRefunds"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' The source table must belong to a DataSet, because its settings are compared with that
		''' DataSet's. CaseSensitive, Locale and Namespace are copied only where they differ from
		''' it, and columns are not copied here.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			MyBase.New()
			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
				Me.Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' InitVars runs after the base constructor has restored the serialized table.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			InitVars()
		End Sub

		''' <summary>
		''' These properties return the m_dc fields as they are; they are Nothing until those fields
		''' are assigned.
		''' </summary>
		Public ReadOnly Property SaleProductRefundIDColumn() As DataColumn
			Get
				Return Me.m_dcSaleProductRefundID
			End Get
		End Property
		Public ReadOnly Property SaleIDColumn() As DataColumn
			Get
				Return Me.m_dcSaleID
			End Get
		End Property
		Public ReadOnly Property SaleProductIDColumn() As DataColumn
			Get
				Return Me.m_dcSaleProductID
			End Get
		End Property
		Public ReadOnly Property RefundReasonColumn() As DataColumn
			Get
				Return Me.m_dcRefundReason
			End Get
		End Property

		''' <summary>
		''' Count is a shortcut for Rows.Count.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>
		''' The row is cast to the typed row class, and an index out of range throws from Rows.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrSaleProductRefunds
			Get
				Return CType(Me.Rows(index), clsDrSaleProductRefunds)
			End Get
		End Property

		''' <summary>
		''' This event and SaleProductRefundsRowChanged are declared here; nothing in this class
		''' raises them.
		''' </summary>
		Public Event SaleProductRefundsRowChanging As SaleProductRefundsRowChangeEventHandler

		Public Event SaleProductRefundsRowChanged As SaleProductRefundsRowChangeEventHandler

	End Class

End Class
