Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPriceBreakQuantity

	#Region " LIKE Method Fill - PosPriceBreakQuantity Table"

	''' <summary>
	''' Reads rows from the [PosPriceBreakQuantity] database table into the given DataSet. Adds 
	''' the table to the given dataset if the assigned table name is not already included.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to fill.</param>
	''' <param name="strOrderBy">The ORDER BY clause, minus the leading "ORDER BY" keywords</param>
	''' <param name="scConnection">An active database connection</param>
	''' <param name="stTransaction">An active database transaction, or Nothing</param>
	''' <param name="aspParams">A list of 0 or more SqlClient.SqlParameter objects to filter by</param>
	''' <remarks>Uses the LIKE SQL operator to filter strings</remarks>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

		Using clsTiming As New modPerformance.TraceObject()
			Try

				' Build the query, including a WHERE clause for each parameter
				Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
				Dim lstrWhereClauses As New System.Collections.Generic.List(Of String)
				For Each spParam As SqlParameter In aspParams
					' The column name is the parameter name with the '@' removed, so
					' "@BreakQuantity" becomes "[BreakQuantity] = @BreakQuantity". The name must
					' therefore match a column exactly.
					If Not spParam.ParameterName.StartsWith("@"c) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Use LIKE for strings, equals for other types
					If TypeOf spParam.Value Is String Then
						' A string value is used as the LIKE pattern, so the caller supplies any %
						' or _ wildcards. Without wildcards this behaves as an equality test under
						' the column's collation.
						lstrWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstrWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstrWhereClauses.Count > 0 Then
					strSql &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If
				' " ORDER BY " is always appended.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create a SqlCommand
				Using cmdExisting As New SqlCommand(strSql, scConnection, stTransaction)
					' This raises the timeout from the SqlCommand default of 30 seconds to 60.
					cmdExisting.CommandTimeout = 60
					' A SqlParameter can belong to only one parameter collection. Each call
					' therefore needs new parameter objects, and the Param functions below create
					' a new one every time.
					cmdExisting.Parameters.AddRange(aspParams)

					' Fill the DataSet
					Using daAdapter As New SqlDataAdapter(cmdExisting)
						' If the DataSet already holds this table, rows are added to it. Existing
						' rows are refreshed by key only when the table defines a primary key.
						daAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' A ThreadAbortException is logged and rethrown as it is, rather than wrapped in
				' an ApplicationException.
				clsTiming.Exception(ex)
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				' The original exception is kept as InnerException, and the message names the
				' table.
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	#End Region

	#Region " Method Fill - PosPriceBreakQuantity Table"

	''' <summary>
	''' Reads rows from the [PosPriceBreakQuantity] database table into the given DataSet. Adds 
	''' the table to the given dataset if the assigned table name is not already included.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to fill.</param>
	''' <param name="scConnection">An active database connection</param>
	''' <param name="stTransaction">An active database transaction, or Nothing</param>
	''' <remarks>Gets a single record with the <b>PriceBreakQuantityID</b> Primary Key.</remarks>
	Friend Shared Sub Fill( _
		ByVal dsDataSet As DataSet, _
		ByVal scConnection As SqlConnection, _
		ByVal stTransaction As SqlTransaction, _
		ByVal guidPriceBreakQuantityID As Guid)

		Using clsTiming As New modPerformance.TraceObject()
			Try

				' Build the SQL SELECT statement
				Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
				Using cmdSelect As New SqlCommand(strSql, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

					' Fill the DataSet
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						daAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTiming.Exception(ex)
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	#End Region

	#Region " Method Delete - PosPriceBreakQuantity Table"

	''' <summary>
	''' Deletes a row from the [PosPriceBreakQuantity] database table, using the <b>PriceBreakQuantityID</b> Primary Key value.
	''' </summary>
	Friend Overloads Shared Sub Delete(ByVal guidPriceBreakQuantityID As Guid)

		Using clsTiming As New modPerformance.TraceObject()
			Try

				' Create the SqlCommand object with hard-coded SQL
				Dim strSql As String = "DELETE FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
				' This overload opens its own connection without a transaction, so the delete
				' takes effect at once. It is not part of any transaction the caller has open.
				Using cnSqlDatabase As New SqlConnection(g_strConnectionString)
					cnSqlDatabase.Open()
					Using cmdDelete As New SqlCommand(strSql, cnSqlDatabase)
						cmdDelete.CommandTimeout = 60
						cmdDelete.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
						cmdDelete.ExecuteNonQuery()
					End Using
					cnSqlDatabase.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTiming.Exception(ex)
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Delete: Error deleting data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Deletes a row from the [PosPriceBreakQuantity] database table, given specific field values.
	''' </summary>
	Friend Overloads Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

		Using clsTiming As New modPerformance.TraceObject()
			Try

				' Create the SqlCommand object, including a WHERE clause for each delete parameter
				Dim strSql As String = "DELETE FROM [PosPriceBreakQuantity]"
				Dim lstrWhereClauses As New System.Collections.Generic.List(Of String)
				Using cnSqlDatabase As New SqlConnection(g_strConnectionString)
					cnSqlDatabase.Open()
					For Each spParam As SqlParameter In aspParams
						If Not spParam.ParameterName.StartsWith("@"c) Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						lstrWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					Next
					If lstrWhereClauses.Count > 0 Then
						strSql &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
					End If
					Using cmdDelete As New SqlCommand(strSql, cnSqlDatabase)
						cmdDelete.CommandTimeout = 60
						cmdDelete.Parameters.AddRange(aspParams)
						cmdDelete.ExecuteNonQuery()
					End Using
					cnSqlDatabase.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTiming.Exception(ex)
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Delete: Error deleting data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Deletes a row from the [PosPriceBreakQuantity] database table, using the <b>PriceBreakQuantityID</b> Primary Key value.
	''' </summary>
	Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid)

		Using clsTiming As New modPerformance.TraceObject()
			Try

				' Create the SqlCommand object with hard-coded SQL
				Dim strSql As String = "DELETE FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
				' The caller's connection must already be open. If it has a pending local
				' transaction, ADO.NET rejects this command because no transaction is set on it.
				' Use the overload that takes stTransaction instead.
				Using cmdDelete As New SqlCommand(strSql, scConnection)
					cmdDelete.CommandTimeout = 60
					cmdDelete.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					cmdDelete.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTiming.Exception(ex)
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Delete: Error deleting data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Deletes a row from the [PosPriceBreakQuantity] database table, given specific field values.
	''' </summary>
	Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

		Using clsTiming As New modPerformance.TraceObject()
			Try

				' Create the SqlCommand object, including a WHERE clause for each delete parameter
				Dim strSql As String = "DELETE FROM [PosPriceBreakQuantity]"
				Dim lstrWhereClauses As New System.Collections.Generic.List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@"c) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstrWhereClauses.Count > 0 Then
					strSql &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If
				Using cmdDelete As New SqlCommand(strSql, scConnection)
					cmdDelete.CommandTimeout = 60
					cmdDelete.Parameters.AddRange(aspParams)
					cmdDelete.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTiming.Exception(ex)
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Delete: Error deleting data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Deletes a row from the [PosPriceBreakQuantity] database table, using the <b>PriceBreakQuantityID</b> Primary Key value.
	''' </summary>
	Friend Overloads Shared Sub Delete( _
		ByVal scConnection As SqlConnection, _
		ByVal stTransaction As SqlTransaction, _
		ByVal guidPriceBreakQuantityID As Guid)

		Using clsTiming As New modPerformance.TraceObject()
			Try

				' Create the SqlCommand object with hard-coded SQL
				Dim strSql As String = "DELETE FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
				' stTransaction may be Nothing. When it is set, it must belong to scConnection.
				Using cmdDelete As New SqlCommand(strSql, scConnection, stTransaction)
					cmdDelete.CommandTimeout = 60
					cmdDelete.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					cmdDelete.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTiming.Exception(ex)
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Delete: Error deleting data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Deletes a row from the [PosPriceBreakQuantity] database table, given specific field values.
	''' </summary>
	Friend Overloads Shared Sub Delete( _
		ByVal scConnection As SqlConnection, _
		ByVal stTransaction As SqlTransaction, _
		ByVal ParamArray aspParams() As SqlParameter)

		Using clsTiming As New modPerformance.TraceObject()
			Try

				' Create the SqlCommand object, including a WHERE clause for each delete parameter
				Dim strSql As String = "DELETE FROM [PosPriceBreakQuantity]"
				Dim lstrWhereClauses As New System.Collections.Generic.List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@"c) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstrWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstrWhereClauses.Count > 0 Then
					strSql &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If
				Using cmdDelete As New SqlCommand(strSql, scConnection, stTransaction)
					cmdDelete.CommandTimeout = 60
					cmdDelete.Parameters.AddRange(aspParams)
					cmdDelete.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTiming.Exception(ex)
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Delete: Error deleting data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	#End Region

	#Region " LookupDataRowFromTable Methods - PosPriceBreakQuantity Table Row"

	''' <summary>
	''' Returns the row from the given PosPriceBreakQuantity table that matches the given parameters, or Nothing if no matching row exists
	''' </summary>
	Friend Overloads Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosPriceBreakQuantity, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreakQuantity

		Using clsTiming As New modPerformance.TraceObject()

			Dim lstrWhereClauses As New System.Collections.Generic.List(Of String)
			Try

				' Filter the table using a DataTable select expression
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@"c) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' String is tested before IsNumeric because IsNumeric("12") is True. Checked
					' later, such a value would be left unquoted and compared as a number.
					If TypeOf spParam.Value Is String Then
						' Single quotes in the value are doubled so they stay inside the quoted
						' literal of the filter expression.
						lstrWhereClauses.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						' CStr gives "True" or "False", which the DataColumn expression syntax
						' accepts as boolean literals.
						lstrWhereClauses.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
					ElseIf TypeOf spParam.Value Is Date Then
						lstrWhereClauses.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						' The invariant culture always writes '.' as the decimal separator. For
						' example, 12.5 gives "BreakQuantity = 12.5" even when the current culture
						' uses a comma.
						lstrWhereClauses.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						lstrWhereClauses.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
					Else
						' A DBNull value ends up here, because it is not numeric, a Guid or any of
						' the other tested types. A value of Nothing fails on GetType instead.
						' Both errors are wrapped by the outer Catch.
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next
				' If no parameters are given, the filter is an empty string and Select returns
				' every row in the table.
				Dim adrResults() As clsDrPosPriceBreakQuantity = dtTable.Select(String.Join(" AND ", lstrWhereClauses.ToArray))
				If adrResults Is Nothing OrElse adrResults.Length = 0 Then
					Return Nothing
				Else
					' Only the first match is returned and any further matches are ignored. The
					' order follows DataTable.Select, which means primary key order if the table
					' has one.
					Return adrResults(0)
				End If

			Catch ex As System.Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.LookupDataRowFromTable: Error filtering data in table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	#End Region

	#Region " LookupDataTableFromTable Methods - PosPriceBreakQuantity Table Rows"

	''' <summary>
	''' Returns the rows from the given PosPriceBreakQuantity table that match the given parameters, or an empty table if no matching row exists
	''' </summary>
	Friend Overloads Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosPriceBreakQuantity, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity

		Using clsTiming As New modPerformance.TraceObject()

			Dim lstrWhereClauses As New System.Collections.Generic.List(Of String)
			Try

				' Filter the table using a DataTable select expression
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@"c) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						lstrWhereClauses.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						lstrWhereClauses.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
					ElseIf TypeOf spParam.Value Is Date Then
						lstrWhereClauses.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						lstrWhereClauses.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						lstrWhereClauses.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next
				Dim adrResults() As clsDrPosPriceBreakQuantity = dtTable.Select(String.Join(" AND ", lstrWhereClauses.ToArray))
				Dim dtNew As New clsDtPosPriceBreakQuantity
				If adrResults IsNot Nothing Then
					For Each drSource As clsDrPosPriceBreakQuantity In adrResults
						' ImportRow copies the row's values and state into dtNew. Changes made to
						' the returned table do not reach dtTable.
						dtNew.ImportRow(drSource)
					Next
				End If
				Return dtNew

			Catch ex As System.Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				clsTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.LookupDataTableFromTable: Error filtering data in table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	#End Region

	#Region " Param functions - PosPriceBreakQuantity Table"

	Friend Shared Function ParamPriceBreakQuantityID(ByVal guidPriceBreakQuantityID As Guid) As SqlParameter
		' An explicit SqlDbType means the type does not depend on inference from Value. The name
		' with its '@' removed must equal the column name used in WHERE clauses and Select
		' filters.
		Return New SqlParameter() With {.ParameterName = "@PriceBreakQuantityID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPriceBreakQuantityID}
	End Function

	Friend Shared Function ParamPriceBreakID(ByVal guidPriceBreakID As Guid) As SqlParameter
		Return New SqlParameter() With {.ParameterName = "@PriceBreakID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPriceBreakID}
	End Function

	Friend Shared Function ParamBreakQuantity(ByVal decBreakQuantity As Decimal) As SqlParameter
		Return New SqlParameter() With {.ParameterName = "@BreakQuantity", .SqlDbType = SqlDbType.Decimal, .Value = decBreakQuantity}
	End Function

	Friend Shared Function ParamPriceEachIncGst(ByVal decPriceEachIncGst As Decimal) As SqlParameter
		Return New SqlParameter() With {.ParameterName = "@PriceEachIncGst", .SqlDbType = SqlDbType.Decimal, .Value = decPriceEachIncGst}
	End Function

	Friend Shared Function ParamActive(ByVal blnActive As Boolean) As SqlParameter
		Return New SqlParameter() With {.ParameterName = "@Active", .SqlDbType = SqlDbType.Bit, .Value = blnActive}
	End Function

	#End Region

	#Region " Nested Class: clsDtPosPriceBreakQuantity"

	''' <summary>
	''' The data table class
	''' </summary>
	Partial Public Class clsDtPosPriceBreakQuantity
		Inherits System.Data.TypedTableBase(Of clsDrPosPriceBreakQuantity)

		''' <summary>Creates a new PosPriceBreakQuantity data table</summary>
		Public Sub New()
			MyBase.New()
			' Fill loads into a table with this name, so the name must stay in step with the Fill
			' methods.
			Me.TableName = "PosPriceBreakQuantity"

			' BeginInit and EndInit delay constraint and expression checks until InitClass has
			' built every column.
			Me.BeginInit()
			InitClass()
			Me.EndInit()
		End Sub

		Friend Sub New(ByVal table As DataTable)
			Me.TableName = table.TableName
			' This assumes the source table belongs to a DataSet, because table.DataSet is read
			' here. Settings are copied only when they differ from the DataSet's; otherwise the
			' new table uses its own defaults.
			If table.CaseSensitive <> table.DataSet.CaseSensitive Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If table.Locale.ToString <> table.DataSet.Locale.ToString Then
				Me.Locale = table.Locale
			End If
			If table.Namespace <> table.DataSet.Namespace Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			' The base constructor restores the columns from serialized data. InitVars must then
			' bind the column fields, or the *Column properties would return Nothing.
			InitVars()
		End Sub

		Public ReadOnly Property PriceBreakQuantityIDColumn() As DataColumn
			Get
				Return m_dcPriceBreakQuantityID
			End Get
		End Property

		Public ReadOnly Property PriceBreakIDColumn() As DataColumn
			Get
				Return m_dcPriceBreakID
			End Get
		End Property

		Public ReadOnly Property BreakQuantityColumn() As DataColumn
			Get
				Return m_dcBreakQuantity
			End Get
		End Property

		Public ReadOnly Property PriceEachIncGstColumn() As DataColumn
			Get
				Return m_dcPriceEachIncGst
			End Get
		End Property

		Public ReadOnly Property ActiveColumn() As DataColumn
			Get
				Return m_dcActive
			End Get
		End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosPriceBreakQuantity
			Get
				' A row that is not a clsDrPosPriceBreakQuantity fails the DirectCast with an
				' InvalidCastException. An out-of-range index fails in Rows.
				Return DirectCast(Me.Rows(index), clsDrPosPriceBreakQuantity)
			End Get
		End Property
		#Region " Public Event: PosPriceBreakQuantityRowChanging"

		Public Event PosPriceBreakQuantityRowChanging As PosPriceBreakQuantityRowChangeEventHandler

		#End Region

	End Class

	#End Region

End Class
