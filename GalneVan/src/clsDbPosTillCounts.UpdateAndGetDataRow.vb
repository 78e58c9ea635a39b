Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTillCounts

#Region "Field name constants"
#End Region

#Region "Methods - Update"
	''' <summary>
	''' Updates an existing record in the table.
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts".
	''' </remarks>
	Friend Shared Sub Update(
		ByVal intTillCountID As Integer,
		ByVal lngfldSalesShiftID As Long,
		ByVal intDenominationID As Integer,
		ByVal intCount As Integer,
		ByVal decValue As Decimal,
		ByVal decTotalValue As Decimal)

		Using objLog As New TraceObject
			Try
				' Square brackets quote each name, so columns called Count and Value are parsed as
				' column names and not as SQL words.
				Dim cSQL As String = "UPDATE [PosTillCounts] SET " _
				 & "[fldSalesShiftID] = @fldSalesShiftID, " _
				 & "[DenominationID] = @DenominationID, " _
				 & "[Count] = @Count, " _
				 & "[Value] = @Value, " _
				 & "[TotalValue] = @TotalValue " _
				 & "WHERE [TillCountID] = @TillCountID"

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(cSQL, objConnection)
						' Sixty seconds rather than the 30-second default. A timeout raises
						' SqlException, which is wrapped below.
						objCommand.CommandTimeout = 60
						objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID
						objCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
						objCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
						objCommand.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
						objCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
						objCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue

						' An ID that matches no record updates zero rows, and this raises no error
						' because the affected row count is not checked.
						Call objCommand.ExecuteNonQuery()
					End Using

					objConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				' Thread aborts are caught before the general handler, so they are passed on
				' unchanged instead of being wrapped in ApplicationException.
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				' Every other failure, including timeouts and the '@' check, is rethrown as
				' ApplicationException with the method and table in the message. The original
				' exception is kept as InnerException.
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates an existing record in the table. 
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts". 
	''' </remarks>
	Friend Shared Sub Update(
		ByVal drRow As clsDrPosTillCounts)

		Using objLog As New TraceObject
			Try
				Dim cSQL As String = "UPDATE [PosTillCounts] SET " _
				 & "[fldSalesShiftID] = @fldSalesShiftID, " _
				 & "[DenominationID] = @DenominationID, " _
				 & "[Count] = @Count, " _
				 & "[Value] = @Value, " _
				 & "[TotalValue] = @TotalValue " _
				 & "WHERE [TillCountID] = @TillCountID"

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(cSQL, objConnection)
						objCommand.CommandTimeout = 60
						' Values are read by column name, so the FieldName constants must match
						' the columns of clsDtPosTillCounts. A DBNull in the row is sent as SQL
						' NULL.
						objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = drRow(FieldNameTillCountID)
						objCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
						objCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
						objCommand.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
						objCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
						objCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)

						Call objCommand.ExecuteNonQuery()
					End Using

					objConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates an existing record in the table.
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts", using the given parameter as the field values.
	''' </remarks>
	Friend Shared Sub Update(
		ByVal intTillCountID As Integer,
		ByVal ParamArray aspParams() As SqlParameter)

		' Only the columns named by aspParams are written, and all other columns of the record
		' keep their stored values.
		Using objLog As New TraceObject
			Dim cSQL As String
			Dim aSet As New List(Of String)

			Try
				For Each objParam As SqlParameter In aspParams
					' This check runs inside the Try, so a badly named parameter surfaces as the
					' wrapped ApplicationException from the general catch.
					If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' The column name is the parameter name without its leading '@'. For example,
					' @Count and @TotalValue give "UPDATE [PosTillCounts] SET [Count] = @Count,
					' [TotalValue] = @TotalValue WHERE [TillCountID] = @TillCountID".
					aSet.Add("[" & objParam.ParameterName.TrimStart("@"c) & "] = " & objParam.ParameterName)
				Next
				' aspParams must hold at least one parameter, or the SET list is empty and the
				' statement fails at the server. None may be named @TillCountID, because that name
				' is added below for the WHERE clause.
				cSQL = "UPDATE [PosTillCounts] SET " & String.Join(", ", aSet.ToArray) & " WHERE [TillCountID] = @TillCountID"

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(cSQL, objConnection)
						objCommand.CommandTimeout = 60
						objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID

						' A SqlParameter can belong to only one parameter collection, so the
						' caller must pass parameters that are not attached to another command.
						objCommand.Parameters.AddRange(aspParams)

						Call objCommand.ExecuteNonQuery()
					End Using

					objConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates an existing record in the table.
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts".
	''' </remarks>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal intTillCountID As Integer,
		ByVal lngfldSalesShiftID As Long,
		ByVal intDenominationID As Integer,
		ByVal intCount As Integer,
		ByVal decValue As Decimal,
		ByVal decTotalValue As Decimal)

		Using objLog As New TraceObject
			Try
				Dim cSQL As String = "UPDATE [PosTillCounts] SET " _
				 & "[fldSalesShiftID] = @fldSalesShiftID, " _
				 & "[DenominationID] = @DenominationID, " _
				 & "[Count] = @Count, " _
				 & "[Value] = @Value, " _
				 & "[TotalValue] = @TotalValue " _
				 & "WHERE [TillCountID] = @TillCountID"

				' The caller owns scConnection, which must already be open. It is neither closed
				' nor disposed here, so several calls can share it.
				Using objCommand As New SqlCommand(cSQL, scConnection)
					objCommand.CommandTimeout = 60
					objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID
					objCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
					objCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
					objCommand.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
					objCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
					objCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue

					Call objCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates an existing record in the table. 
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts". 
	''' </remarks>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal drRow As clsDrPosTillCounts)

		Using objLog As New TraceObject
			Try
				Dim cSQL As String = "UPDATE [PosTillCounts] SET " _
				 & "[fldSalesShiftID] = @fldSalesShiftID, " _
				 & "[DenominationID] = @DenominationID, " _
				 & "[Count] = @Count, " _
				 & "[Value] = @Value, " _
				 & "[TotalValue] = @TotalValue " _
				 & "WHERE [TillCountID] = @TillCountID"

				' The caller's open connection is used as is, and it stays open after the update.
				Using objCommand As New SqlCommand(cSQL, scConnection)
					objCommand.CommandTimeout = 60
					objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = drRow(FieldNameTillCountID)
					objCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
					objCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
					objCommand.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
					objCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
					objCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)

					Call objCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates an existing record in the table.
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts", using the given parameter as the field values.
	''' </remarks>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal intTillCountID As Integer,
		ByVal ParamArray aspParams() As SqlParameter)

		Using objLog As New TraceObject
			Dim cSQL As String
			Dim aSet As New List(Of String)

			Try
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' As in the overload without a connection, the column name is the parameter
					' name without its '@'.
					aSet.Add("[" & objParam.ParameterName.TrimStart("@"c) & "] = " & objParam.ParameterName)
				Next
				cSQL = "UPDATE [PosTillCounts] SET " & String.Join(", ", aSet.ToArray) & " WHERE [TillCountID] = @TillCountID"

				' As in the other overloads with a connection, the caller opens and closes
				' scConnection.
				Using objCommand As New SqlCommand(cSQL, scConnection)
					objCommand.CommandTimeout = 60
					objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID

					objCommand.Parameters.AddRange(aspParams)

					Call objCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates an existing record in the table.
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts".
	''' </remarks>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal intTillCountID As Integer,
		ByVal lngfldSalesShiftID As Long,
		ByVal intDenominationID As Integer,
		ByVal intCount As Integer,
		ByVal decValue As Decimal,
		ByVal decTotalValue As Decimal)

		Using objLog As New TraceObject
			Try
				Dim cSQL As String = "UPDATE [PosTillCounts] SET " _
				 & "[fldSalesShiftID] = @fldSalesShiftID, " _
				 & "[DenominationID] = @DenominationID, " _
				 & "[Count] = @Count, " _
				 & "[Value] = @Value, " _
				 & "[TotalValue] = @TotalValue " _
				 & "WHERE [TillCountID] = @TillCountID"

				' The command is enlisted in stTransaction because SqlCommand refuses to run on a
				' connection with a pending local transaction unless it is enlisted. Commit and
				' rollback stay with the caller.
				Using objCommand As New SqlCommand(cSQL, scConnection, stTransaction)
					objCommand.CommandTimeout = 60
					objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID
					objCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
					objCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
					objCommand.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
					objCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
					objCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue

					Call objCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates an existing record in the table. 
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts". 
	''' </remarks>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal drRow As clsDrPosTillCounts)

		Using objLog As New TraceObject
			Try
				Dim cSQL As String = "UPDATE [PosTillCounts] SET " _
				 & "[fldSalesShiftID] = @fldSalesShiftID, " _
				 & "[DenominationID] = @DenominationID, " _
				 & "[Count] = @Count, " _
				 & "[Value] = @Value, " _
				 & "[TotalValue] = @TotalValue " _
				 & "WHERE [TillCountID] = @TillCountID"

				' Enlisting in stTransaction lets this row update commit or roll back together
				' with the caller's other work.
				Using objCommand As New SqlCommand(cSQL, scConnection, stTransaction)
					objCommand.CommandTimeout = 60
					objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = drRow(FieldNameTillCountID)
					objCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
					objCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
					objCommand.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
					objCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
					objCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)

					Call objCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates an existing record in the table.
	''' </summary>
	''' <remarks>
	''' Updates an existing record in table "PosTillCounts", using the given parameter as the field values.
	''' </remarks>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal intTillCountID As Integer,
		ByVal ParamArray aspParams() As SqlParameter)

		Using objLog As New TraceObject
			Dim cSQL As String
			Dim aSet As New List(Of String)

			Try
				For Each objParam As SqlParameter In aspParams
					' A name without '@' cannot be mapped to a column, so it is rejected before
					' any SQL is built.
					If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					aSet.Add("[" & objParam.ParameterName.TrimStart("@"c) & "] = " & objParam.ParameterName)
				Next
				cSQL = "UPDATE [PosTillCounts] SET " & String.Join(", ", aSet.ToArray) & " WHERE [TillCountID] = @TillCountID"

				' The statement joins the caller's transaction, so the partial update takes effect
				' only if that transaction commits.
				Using objCommand As New SqlCommand(cSQL, scConnection, stTransaction)
					objCommand.CommandTimeout = 60
					objCommand.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID

					objCommand.Parameters.AddRange(aspParams)

					Call objCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.Update: Error updating record in table ""PosTillCounts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

#Region "Methods - GetDataRow"
	''' <summary>
	''' Used to retrieve a data row from the table. This function may return Nothing. 
	''' </summary>
	''' <remarks>
	''' This retrieves the value of all fields from the table and returns the first record (if any). 
	''' The return value is a data row object containing the field values of that record. 
	''' </remarks>
	Friend Shared Function GetDataRow() As clsDrPosTillCounts
		Using objLog As New TraceObject
			Dim drRow As clsDrPosTillCounts = Nothing

			Try
				' There is no WHERE and no ORDER BY, so any record may come back first, and
				' Nothing is returned for an empty table.
				Dim cSQL As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(cSQL, objConnection)
						objCommand.CommandTimeout = 60

						Using objAdapter As New SqlDataAdapter(objCommand)
							Using objDataTable As New clsDtPosTillCounts
								Call objAdapter.Fill(objDataTable)

								If objDataTable.Rows.Count > 0 Then
									' The row is taken from the filled table, so it has the typed
									' accessors of clsDrPosTillCounts.
									drRow = DirectCast(objDataTable.Rows(0), clsDrPosTillCounts)
								End If
							End Using
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using
	End Function

	''' <summary>
	''' Used to retrieve a data row from the table. This function may return Nothing. 
	''' </summary>
	''' <remarks>
	''' This method executes a query on the database, based on the field values passed to it. 
	''' This retrieves the value of all fields from the table, for the matching record (if any). 
	''' The return value is a data row object containing the field values of the matching record. 
	''' </remarks>
	Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCounts
		Using objLog As New TraceObject
			Dim drRow As clsDrPosTillCounts = Nothing

			Try
				Dim cSQL As String
				Dim aWhere As New List(Of String)

				cSQL = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' Each parameter becomes one equality test, joined with AND. For example,
					' @fldSalesShiftID and @DenominationID give "WHERE [fldSalesShiftID] =
					' @fldSalesShiftID AND [DenominationID] = @DenominationID".
					aWhere.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next
				' With no parameters there is no WHERE clause, and the result is the first row of
				' the whole table, as in the parameterless overload.
				If aWhere.Count > 0 Then cSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(cSQL, objConnection)
						objCommand.CommandTimeout = 60

						objCommand.Parameters.AddRange(aspParams)

						Using objAdapter As New SqlDataAdapter(objCommand)
							Using objDataTable As New clsDtPosTillCounts
								Call objAdapter.Fill(objDataTable)

								If objDataTable.Rows.Count > 0 Then
									' When several records match, only the first is returned. The
									' query has no ORDER BY, so the database does not guarantee
									' which row comes first.
									drRow = DirectCast(objDataTable.Rows(0), clsDrPosTillCounts)
								End If
							End Using
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using
	End Function

	''' <summary>
	''' Used to retrieve a data row from the table. This function may return Nothing. 
	''' </summary>
	''' <remarks>
	''' This method executes a query on the database, based on the field values passed to it. 
	''' String values are matched with LIKE, all other values by equality. 
	''' The return value is a data row object containing the field values of the matching record. 
	''' </remarks>
	Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCounts
		Using objLog As New TraceObject
			Dim drRow As clsDrPosTillCounts = Nothing

			Try
				Dim cSQL As String
				Dim aWhere As New List(Of String)

				cSQL = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' The choice depends on the runtime type of Value, not on SqlDbType. String
					' values use LIKE, so the caller's % and _ wildcards apply. A value of Nothing
					' or DBNull is not a String and is compared with equality.
					If TypeOf objParam.Value Is String Then
						aWhere.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						aWhere.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next
				If aWhere.Count > 0 Then cSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(cSQL, objConnection)
						objCommand.CommandTimeout = 60

						objCommand.Parameters.AddRange(aspParams)

						Using objAdapter As New SqlDataAdapter(objCommand)
							Using objDataTable As New clsDtPosTillCounts
								Call objAdapter.Fill(objDataTable)

								If objDataTable.Rows.Count > 0 Then
									drRow = DirectCast(objDataTable.Rows(0), clsDrPosTillCounts)
								End If
							End Using
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using
	End Function

	''' <summary>
	''' Used to retrieve a data row from the table. This function may return Nothing. 
	''' </summary>
	''' <remarks>
	''' This method executes a query on the database, using the primary key field to find the matching record. 
	''' This retrieves the value of all fields from the table, for the matching record (if any). 
	''' The return value is a data row object containing the field values of the matching record (or Nothing if none found). 
	''' </remarks>
	Friend Shared Function GetDataRow(ByVal intTillCountID As Integer) As clsDrPosTillCounts
		Using objLog As New TraceObject
			Dim drRow As clsDrPosTillCounts = Nothing

			Try
				Dim cSQL As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " _
				 & "FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(cSQL, objConnection)
						objCommand.CommandTimeout = 60

						' An Integer value makes AddWithValue infer SqlDbType.Int, which matches
						' the key column type used in the Update overloads.
						objCommand.Parameters.AddWithValue("@TillCountID", intTillCountID)

						Using objAdapter As New SqlDataAdapter(objCommand)
							Using objDataTable As New clsDtPosTillCounts
								Call objAdapter.Fill(objDataTable)

								If objDataTable.Rows.Count > 0 Then
									drRow = DirectCast(objDataTable.Rows(0), clsDrPosTillCounts)
								End If
							End Using
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				objLog.Exception(ex)
				Throw
			Catch ex As Exception
				objLog.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
			End Try

			' The result is Nothing when no record has this key, so callers must check for it
			' before reading fields.
			Return drRow
		End Using
	End Function
#End Region

End Class
