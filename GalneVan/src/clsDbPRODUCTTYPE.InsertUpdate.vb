' Writes rows of the PRODUCTTYPE table with parameterized SQL and reads back a single row from it.
' Inserts either let the database assign the key and then copy it into the caller's row, or send a
' key the caller has already set. Update overloads come in three families: one opens its own
' connection from g_strConnectionString, one runs on a connection the caller supplies, and one
' runs on a caller's connection and transaction. Each family accepts explicit values, a whole
' typed row, or a list of SqlParameters that names only the columns to change. Every method traces
' any exception, rethrows thread aborts unchanged and wraps all other failures in an
' ApplicationException.
Partial Public NotInheritable Class clsDbPRODUCTTYPE

#Region " Field Name Constants "


#End Region

#Region " Insert Methods "

	''' <summary>
	''' Inserts a new row in the PRODUCTTYPE table. Automatic key fields are not inserted and 
	''' are populated with the new automatic key value.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal stTransaction As SqlClient.SqlTransaction, _
	  ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)

		' The trace object spans the whole call, so both catch blocks can report an exception to
		' it before rethrowing.
		Using objTrace As New TraceObject

			Try

				' The key column is left out of both lists so the database supplies its value; the
				' matching parameter is read back after the insert.
				Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] (" & _
  "[fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]" & _
 ") VALUES (" & _
  "@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp" & _
 ")"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					' CommandTimeout is in seconds. A statement that runs longer than five seconds
					' raises an exception, which is wrapped by the general catch below.
					scCommand.CommandTimeout = 5

					' Values come straight from the typed row by field-name constant with no
					' conversion or null mapping, so the row must already hold values of the
					' column types.
					scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeDescription)
					scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeActive)
					scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeOrder)
					scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeIsSubOp)

					' No connection is opened here; the caller must pass an open connection, and
					' the transaction that belongs to it or Nothing.
					scCommand.ExecuteNonQuery()
				End Using

				' @@Identity is per session, so this query must run on the same connection and
				' transaction as the insert or it would not see the new key.
				Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					scCommand.CommandTimeout = 5

					' ExecuteScalar returns the first column of the first row, the identity value,
					' which is written into the caller's row so it holds its new key after the
					' call.
					drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeID) = scCommand.ExecuteScalar
				End Using

			Catch ex As Threading.ThreadAbortException

				' Thread aborts are caught separately so they are traced and rethrown as they are,
				' rather than being wrapped like other errors.
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				' The original exception is kept as InnerException, and its message is appended so
				' the table and method appear in logs.
				Throw New ApplicationException("clsDbPRODUCTTYPE.InsertAutoKeys: Error inserting record to table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Inserts a new row in the PRODUCTTYPE table. Automatic key field(s) are inserted using the 
	''' supplied values.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal stTransaction As SqlClient.SqlTransaction, _
	  ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)

		Using objTrace As New TraceObject

			Try

				' Unlike InsertAutoKeys, the key is sent from the row, and nothing is read back
				' because the row already holds its key.
				Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] (" & _
  "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]" & _
 ") VALUES (" & _
  "@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp" & _
 ")"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5

					scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeID)
					scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeDescription)
					scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeActive)
					scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeOrder)
					scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeIsSubOp)

					' No identity query follows, so the row is left exactly as the caller passed
					' it.
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

#End Region

#Region " Update Methods "

	''' <summary>
	''' Updates the PRODUCTTYPE table using the data supplied.
	''' </summary>
	Friend Shared Sub Update(ByVal intfldProductTypeID As Integer, _
	  ByVal strfldProductTypeDescription As String, _
	  ByVal blnfldProductTypeActive As Boolean, _
	  ByVal intfldProductTypeOrder As System.Nullable(Of Integer), _
	  ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean))

		Using objTrace As New TraceObject

			Try

				' All four non-key columns are overwritten. If no row has the given ID, the
				' statement affects zero rows, and because the count is discarded no error is
				' raised.
				Dim strSQL As String = "UPDATE [PRODUCTTYPE] SET " & _
  "[fldProductTypeDescription] = @fldProductTypeDescription, " & _
  "[fldProductTypeActive] = @fldProductTypeActive, " & _
  "[fldProductTypeOrder] = @fldProductTypeOrder, " & _
  "[fldProductTypeIsSubOp] = @fldProductTypeIsSubOp " & _
 "WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				' This overload owns its connection: it opens and closes one per call, so the
				' update is not part of any transaction the caller may hold.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5

						scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
						' Only the two Nullable arguments below are mapped to DBNull; description
						' and Active are bound as passed.
						scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
						scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
						' A missing Nullable value becomes SQL NULL. For example, Order = Nothing
						' stores NULL, while Order = 3 stores 3.
						If intfldProductTypeOrder Is Nothing Then
							scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
						End If
						If blnfldProductTypeIsSubOp Is Nothing Then
							scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
						End If

						' The affected-row count is not checked, so a missing ID passes silently.
						scCommand.ExecuteNonQuery()
					End Using

					' Closing explicitly releases the connection as soon as the command finishes;
					' the Using would also dispose it on any exception.
					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Updates the PRODUCTTYPE table using the data contained in the data row supplied.
	''' </summary>
	Friend Shared Sub Update(ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)

		Using objTrace As New TraceObject

			Try

				Dim strSQL As String = "UPDATE [PRODUCTTYPE] SET " & _
  "[fldProductTypeDescription] = @fldProductTypeDescription, " & _
  "[fldProductTypeActive] = @fldProductTypeActive, " & _
  "[fldProductTypeOrder] = @fldProductTypeOrder, " & _
  "[fldProductTypeIsSubOp] = @fldProductTypeIsSubOp " & _
 "WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5

						' The key is taken from the row itself and selects the record to
						' overwrite; the other four columns are copied as-is.
						scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeID)
						scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeDescription)
						scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeActive)
						scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeOrder)
						scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeIsSubOp)

						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Updates the PRODUCTTYPE table using name-value pair list.
	''' </summary>
	Friend Shared Sub Update(ByVal intfldProductTypeID As Integer, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using objTrace As New TraceObject

			Dim strSQL As String
			' Holds one "[column] = @column" assignment per caller parameter, in the order the
			' parameters were given.
			Dim slFields As New List(Of String)

			Try

				' Column names are derived from parameter names. For example,
				' "@fldProductTypeOrder" yields "[fldProductTypeOrder] = @fldProductTypeOrder",
				' and two parameters are joined with ", ".
				For Each spParam As SqlClient.SqlParameter In aspParams
					' The leading "@" is required because the column name is made by stripping it.
					' This ApplicationException is caught below and wrapped again.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					slFields.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				' With an empty parameter list, the SET clause is empty and the statement fails at
				' execution, surfacing as the wrapped ApplicationException.
				strSQL = "UPDATE [PRODUCTTYPE] SET " & String.Join(", ", slFields.ToArray) & " WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5

						' The key is bound separately, so the caller's list should hold only the
						' columns to change.
						scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

						' The caller's own SqlParameter objects are attached, so their declared
						' types and values are used exactly as given.
						scCommand.Parameters.AddRange(aspParams)

						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

#End Region

#Region " Update Methods - With Connection "

	''' <summary>
	''' Updates the PRODUCTTYPE table using the data supplied and an existing SqlClient.SqlConnection object.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
	  ByVal intfldProductTypeID As Integer, _
	  ByVal strfldProductTypeDescription As String, _
	  ByVal blnfldProductTypeActive As Boolean, _
	  ByVal intfldProductTypeOrder As System.Nullable(Of Integer), _
	  ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean))

		Using objTrace As New TraceObject

			Try

				Dim strSQL As String = "UPDATE [PRODUCTTYPE] SET " & _
  "[fldProductTypeDescription] = @fldProductTypeDescription, " & _
  "[fldProductTypeActive] = @fldProductTypeActive, " & _
  "[fldProductTypeOrder] = @fldProductTypeOrder, " & _
  "[fldProductTypeIsSubOp] = @fldProductTypeIsSubOp " & _
 "WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				' The caller's connection is used as given; it must already be open and is neither
				' opened nor closed here. The command carries no transaction, so use the
				' transaction overloads when the connection has one pending.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5

					scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
					scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
					scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
					' The same Nullable-to-DBNull mapping applies as in the overload that opens
					' its own connection.
					If intfldProductTypeOrder Is Nothing Then
						scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
					End If
					If blnfldProductTypeIsSubOp Is Nothing Then
						scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
					End If

					' The connection stays open after this, for the caller to reuse or close.
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Updates the PRODUCTTYPE table using the data contained in the data row supplied and an existing 
	''' SqlClient.SqlConnection object.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)

		Using objTrace As New TraceObject

			Try

				Dim strSQL As String = "UPDATE [PRODUCTTYPE] SET " & _
  "[fldProductTypeDescription] = @fldProductTypeDescription, " & _
  "[fldProductTypeActive] = @fldProductTypeActive, " & _
  "[fldProductTypeOrder] = @fldProductTypeOrder, " & _
  "[fldProductTypeIsSubOp] = @fldProductTypeIsSubOp " & _
 "WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5

					' Row values are bound directly, so a null column in the row must already hold
					' DBNull to be stored as NULL.
					scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeID)
					scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeDescription)
					scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeActive)
					scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeOrder)
					scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeIsSubOp)

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Updates the PRODUCTTYPE table using name-value pair list and an existing SqlClient.SqlConnection object.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal intfldProductTypeID As Integer, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using objTrace As New TraceObject

			Dim strSQL As String
			Dim slFields As New List(Of String)

			Try

				' The same name-to-column derivation applies; a name without "@" aborts before any
				' SQL is sent.
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					slFields.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				strSQL = "UPDATE [PRODUCTTYPE] SET " & String.Join(", ", slFields.ToArray) & " WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5

					scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

					' Parameters are appended after the key parameter, matching the names used in
					' the generated SET list.
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

#End Region

#Region " Update Methods - With Connection & Transaction "

	''' <summary>
	''' Updates the PRODUCTTYPE table using the data supplied, an existing SqlClient.SqlConnection object 
	''' and an existing SqlClient.SqlTransaction object.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
	  ByVal stTransaction As SqlClient.SqlTransaction, _
	  ByVal intfldProductTypeID As Integer, _
	  ByVal strfldProductTypeDescription As String, _
	  ByVal blnfldProductTypeActive As Boolean, _
	  ByVal intfldProductTypeOrder As System.Nullable(Of Integer), _
	  ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean))

		Using objTrace As New TraceObject

			Try

				Dim strSQL As String = "UPDATE [PRODUCTTYPE] SET " & _
  "[fldProductTypeDescription] = @fldProductTypeDescription, " & _
  "[fldProductTypeActive] = @fldProductTypeActive, " & _
  "[fldProductTypeOrder] = @fldProductTypeOrder, " & _
  "[fldProductTypeIsSubOp] = @fldProductTypeIsSubOp " & _
 "WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				' Binding the caller's transaction makes this update commit or roll back with the
				' rest of the caller's work.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5

					scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
					scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
					scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
					' A missing Order or IsSubOp is written as NULL rather than being left
					' unchanged.
					If intfldProductTypeOrder Is Nothing Then
						scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
					End If
					If blnfldProductTypeIsSubOp Is Nothing Then
						scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
					End If

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Updates the PRODUCTTYPE table using the data contained in the data row supplied, an existing 
	''' SqlClient.SqlConnection object and an existing SqlClient.SqlTransaction object.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
	  ByVal stTransaction As SqlClient.SqlTransaction, _
	  ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)

		Using objTrace As New TraceObject

			Try

				Dim strSQL As String = "UPDATE [PRODUCTTYPE] SET " & _
  "[fldProductTypeDescription] = @fldProductTypeDescription, " & _
  "[fldProductTypeActive] = @fldProductTypeActive, " & _
  "[fldProductTypeOrder] = @fldProductTypeOrder, " & _
  "[fldProductTypeIsSubOp] = @fldProductTypeIsSubOp " & _
 "WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5

					' The key and all four columns come from the row; the change is visible only
					' inside the caller's transaction until it commits.
					scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeID)
					scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeDescription)
					scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeActive)
					scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeOrder)
					scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(clsDbPRODUCTTYPE.FieldNamefldProductTypeIsSubOp)

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Updates the PRODUCTTYPE table using name-value pair list, an existing SqlClient.SqlConnection object 
	''' and an existing SqlClient.SqlTransaction object.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
	  ByVal stTransaction As SqlClient.SqlTransaction, _
	   ByVal intfldProductTypeID As Integer, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using objTrace As New TraceObject

			Dim strSQL As String
			Dim slFields As New List(Of String)

			Try

				' Each parameter must start with "@"; otherwise nothing is executed and the
				' transaction is left for the caller to roll back.
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					slFields.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				strSQL = "UPDATE [PRODUCTTYPE] SET " & String.Join(", ", slFields.ToArray) & " WHERE " & _
  "[fldProductTypeID] = @fldProductTypeID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5

					' The key parameter is added first; the caller's parameters follow it in the
					' same collection.
					scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.Update: Error updating record in table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

		End Using
	End Sub


#End Region

#Region " Select Methods "

	''' <summary>
	''' Returns a SINGLE ROW, populated with data from the PRODUCTTYPE table.
	''' </summary>
	Friend Shared Function GetDataRow() As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE

		Using objTrace As New TraceObject

			' Starts as Nothing, so an empty table makes the function return Nothing rather than
			' raising an error.
			Dim drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE = Nothing

			Try

				' The query has no WHERE or ORDER BY, so it reads the whole table and the server
				' decides which row comes first.
				Dim strSQL As String = "SELECT " & _
  "[fldProductTypeID], " & _
  "[fldProductTypeDescription], " & _
  "[fldProductTypeActive], " & _
  "[fldProductTypeOrder], " & _
  "[fldProductTypeIsSubOp] " & _
 "FROM [PRODUCTTYPE]"

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5

						Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
							Using dtTable As New clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
								' Fill loads every row into the typed table, although only the
								' first is returned.
								daAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									' The cast works because Fill creates rows of the typed
									' table's own row class.
									drRow = CType(dtTable.Rows(0), clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)
								End If
							End Using
						End Using
					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException

				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
			End Try

			' Reached only when no exception occurred, and returns either the first row or
			' Nothing.
			Return drRow

		End Using
	End Function

#End Region

End Class
