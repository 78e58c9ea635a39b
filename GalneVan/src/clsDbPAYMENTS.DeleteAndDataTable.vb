' Provides data access for the PAYMENTS table. It includes a typed DataTable, Delete overloads
' that run parameterized DELETE statements, lookups that filter an already loaded typed table in
' memory, SqlParameter factories, and queries that map descriptions to IDs. Callers build
' parameters with the Param helpers, whose names are '@' plus the column name. Delete turns each
' parameter into "[column] = @column", and the lookups turn each into a DataTable.Select filter
' term. Overloads without a connection open and close their own from g_strConnectionString; the
' others use the caller's connection and, optionally, its transaction. In the Delete, lookup and
' query methods, failures other than thread aborts are logged through TraceObject and rethrown as
' ApplicationException with the original as InnerException.
Option Strict On

Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPAYMENTS

#Region "Fields"

#End Region

#Region "Methods"

	Partial Public Class clsDtPAYMENTS
		Inherits System.Data.TypedTableBase(Of clsDrPAYMENTS)

		''' <summary>
		''' Builds an empty PAYMENTS table, running InitClass between BeginInit and EndInit so the
		''' column setup happens inside the table's initialization bracket.
		''' </summary>
		Public Sub New()
			Me.TableName = "PAYMENTS"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies CaseSensitive, Locale and Namespace only when they differ from the source table's
		''' DataSet, and otherwise leaves them inherited. table.DataSet is dereferenced, so the
		''' source table must belong to a DataSet or a NullReferenceException results. Columns and
		''' rows are not copied here.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			' Locales are compared by culture name, so two CultureInfo instances for the same
			' culture count as equal.
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
				Me.Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' Serialization constructor: the base restores the table from info, and InitVars then runs
		''' on the restored table.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
				ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub

		''' <summary>
		''' The column accessors return the column objects held in the m_dc fields, which callers
		''' can use instead of string column names.
		''' </summary>
		Public ReadOnly Property fldPaymentIDColumn() As DataColumn
			Get
				Return m_dcfldPaymentID
			End Get
		End Property

		Public ReadOnly Property fldPaymentDescriptionColumn() As DataColumn
			Get
				Return m_dcfldPaymentDescription
			End Get
		End Property

		Public ReadOnly Property fldPaymentActiveColumn() As DataColumn
			Get
				Return m_dcfldPaymentActive
			End Get
		End Property

		Public ReadOnly Property fldPaymentProcessColumn() As DataColumn
			Get
				Return m_dcfldPaymentProcess
			End Get
		End Property

		''' <summary>
		''' Declared as a property, so callers get Rows.Count directly rather than a LINQ Count over
		''' the enumerable base.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>
		''' Typed indexer over Rows. An index outside 0 to Count - 1 makes Rows throw
		''' IndexOutOfRangeException, and a row that is not a clsDrPAYMENTS fails the DirectCast.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPAYMENTS
			Get
				Return DirectCast(Me.Rows(index), clsDrPAYMENTS)
			End Get
		End Property

	End Class

	''' <summary>
	''' Deletes by ID on a connection of its own; the Using blocks close it even on error. No
	''' matching row is not an error. The 5-second CommandTimeout makes a blocked delete fail
	''' quickly as the wrapped ApplicationException.
	''' </summary>
	Friend Shared Sub Delete(ByVal lngfldPaymentID As Long)

		Using objLog As New modPerformance.TraceObject

			Try

				Const strSQL As String = _
						"DELETE FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				' Thread aborts are logged and rethrown unchanged, so callers see the abort itself
				' rather than an ApplicationException.
				objLog.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				' Any other failure is wrapped with the method name, keeping the original as
				' InnerException.
				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPAYMENTS.Delete: Error deleting data from table ""PAYMENTS"": " & _
						ex.Message, ex)

			End Try

		End Using

	End Sub

	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

		Using objLog As New modPerformance.TraceObject

			Try

				Dim spParam As SqlParameter

				Dim strSQL As String = _
						"DELETE FROM [PAYMENTS]"
				Dim strWhereClause As New List(Of String)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Build SQL WHERE clause
					For Each spParam In aspParams
						' The leading '@' is required because the column name is derived by
						' stripping it. The exception thrown here is caught below and wrapped
						' again.
						If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException( _
								"Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						' Trim strips '@' from both ends, so "@fldPaymentActive" becomes
						' [fldPaymentActive], while the placeholder keeps the full name so it
						' binds to the same parameter.
						strWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
										   spParam.ParameterName)
					Next
					If (strWhereClause.Count > 0) Then
						strSQL &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
					End If

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						' The caller's SqlParameter objects themselves are attached, supplying the
						' type and value for each placeholder.
						scCommand.Parameters.AddRange(aspParams)
						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objLog.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPAYMENTS.Delete: Error deleting data from table ""PAYMENTS"": " & _
						ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Deletes by ID on a caller-supplied connection that must already be open; it is neither
	''' opened nor closed here, so the caller controls its lifetime. If that connection has a
	''' pending local transaction, use the transaction overload, because SqlCommand then requires
	''' its Transaction to be set.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
				ByVal lngfldPaymentID As Long)

		Using objLog As New modPerformance.TraceObject

			Try

				Const strSQL As String = _
						"DELETE FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					scCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objLog.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPAYMENTS.Delete: Error deleting data from table ""PAYMENTS"": " & _
						ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Parameter-driven delete on the caller's open connection; the WHERE clause is built as in the
	''' first parameter overload, including deleting every row when no parameters are given.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
				ByVal ParamArray aspParams() As SqlParameter)

		Using objLog As New modPerformance.TraceObject

			Try

				Dim spParam As SqlParameter

				Dim strSQL As String = _
						"DELETE FROM [PAYMENTS]"
				Dim strWhereClause As New List(Of String)

				' Build SQL WHERE clause
				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException( _
							"Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					strWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
									   spParam.ParameterName)
				Next
				If (strWhereClause.Count > 0) Then
					strSQL &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)
					scCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objLog.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPAYMENTS.Delete: Error deleting data from table ""PAYMENTS"": " & _
						ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Enlists the command in the caller's transaction, which must belong to scConnection, so the
	''' delete commits or rolls back with the caller's other work.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
				ByVal stTransaction As SqlTransaction, _
				ByVal lngfldPaymentID As Long)

		Using objLog As New modPerformance.TraceObject

			Try

				Const strSQL As String = _
						"DELETE FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					scCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objLog.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPAYMENTS.Delete: Error deleting data from table ""PAYMENTS"": " & _
						ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Parameter-driven delete inside the caller's transaction; the rows stay until the caller
	''' commits and return on rollback.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
				ByVal stTransaction As SqlTransaction, _
				ByVal ParamArray aspParams() As SqlParameter)

		Using objLog As New modPerformance.TraceObject

			Try

				Dim spParam As SqlParameter

				Dim strSQL As String = _
						"DELETE FROM [PAYMENTS]"
				Dim strWhereClause As New List(Of String)

				' Build SQL WHERE clause
				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException( _
							"Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					strWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & _
									   spParam.ParameterName)
				Next
				If (strWhereClause.Count > 0) Then
					strSQL &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)
					scCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objLog.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPAYMENTS.Delete: Error deleting data from table ""PAYMENTS"": " & _
						ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Finds the first row in an already loaded table that matches all parameters, without querying
	''' the database. Each parameter becomes a DataTable.Select filter term with its value written
	''' into the expression text rather than bound. No parameters give an empty filter, so the
	''' result is the table's first row, or Nothing if the table is empty.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable( _
				ByVal dtTable As clsDtPAYMENTS, _
				ByVal ParamArray aspParams() As SqlParameter) As clsDrPAYMENTS

		Using objLog As New modPerformance.TraceObject

			Dim strWhere As New List(Of String)

			Try

				Dim spParam As SqlParameter

				' Build SQL WHERE clause
				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then Throw _
							New ApplicationException( _
							"Parameter name missing leading '@'. Parameter: " & _
							spParam.ParameterName)
					' Strings are quoted and embedded quotes doubled, so O'Brien becomes
					' fldPaymentDescription = 'O''Brien' and the literal cannot end early.
					If (TypeOf spParam.Value Is String) Then
						strWhere.Add(spParam.ParameterName.Substring(1) & " = '" & _
									 CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf (TypeOf spParam.Value Is Boolean) Then
						' CStr of a Boolean yields True or False, which the filter parser reads as
						' Boolean literals.
						strWhere.Add(spParam.ParameterName.Substring(1) & " = " & _
									 CStr(CBool(spParam.Value)))
					ElseIf (TypeOf spParam.Value Is Date) Then
						strWhere.Add(String.Format( _
								System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
								spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf (IsNumeric(spParam.Value)) Then
						' Numbers are formatted with the invariant culture so the decimal
						' separator is always '.', for example 1234.5 rather than 1234,5 under a
						' comma culture.
						strWhere.Add(String.Format( _
								System.Globalization.CultureInfo.InvariantCulture.NumberFormat, _
								spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf (TypeOf spParam.Value Is Guid) Then
						strWhere.Add(spParam.ParameterName.Substring(1) & " = '" & _
									 spParam.Value.ToString & "'")
					Else
						' Any other type is rejected, including the DBNull that
						' ParamfldPaymentProcess(Nothing) produces, so a null value cannot be
						' matched here.
						Throw New ApplicationException( _
								"Cannot select by data type '" & _
								spParam.Value.GetType.ToString & "' on field [" & _
								spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				Dim adrFilteredRows As clsDrPAYMENTS() = _
						DirectCast(dtTable.Select(String.Join(" AND ", strWhere.ToArray)), clsDrPAYMENTS())
				If (adrFilteredRows Is Nothing) OrElse _
						(adrFilteredRows.Length = 0) Then Return Nothing
				' Only the first match is returned, in whatever order the unsorted Select yields.
				Return adrFilteredRows(0)

			Catch exThreadAbort As System.Threading.ThreadAbortException

				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPAYMENTS.LookupDataRowFromTable: Error filtering data in table ""PAYMENTS"": " & _
						ex.Message, ex)

			End Try

		End Using

	End Function

	''' <summary>
	''' Like LookupDataRowFromTable, but copies every matching row into a new table. The result is
	''' never Nothing: it is empty when nothing matches.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable( _
				ByVal dtTable As clsDtPAYMENTS, _
				ByVal ParamArray aspParams() As SqlParameter) As clsDtPAYMENTS

		Using objLog As New modPerformance.TraceObject

			Dim strWhere As New List(Of String)
			Dim spParam As SqlParameter
			Dim adrFilteredRows As clsDrPAYMENTS()
			Dim drRow As clsDrPAYMENTS
			Dim dtReturnTable As clsDtPAYMENTS

			Try

				dtReturnTable = New clsDtPAYMENTS

				' Build SQL WHERE clause
				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then Throw _
							New ApplicationException( _
							"Parameter name missing leading '@'. Parameter: " & _
							spParam.ParameterName)
					If (TypeOf spParam.Value Is String) Then
						strWhere.Add(spParam.ParameterName.Substring(1) & " = '" & _
									 CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf (TypeOf spParam.Value Is Boolean) Then
						strWhere.Add(spParam.ParameterName.Substring(1) & " = " & _
									 CStr(CBool(spParam.Value)))
					ElseIf (TypeOf spParam.Value Is Date) Then
						strWhere.Add(String.Format( _
								System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
								spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf (IsNumeric(spParam.Value)) Then
						strWhere.Add(String.Format( _
								System.Globalization.CultureInfo.InvariantCulture.NumberFormat, _
								spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf (TypeOf spParam.Value Is Guid) Then
						strWhere.Add(spParam.ParameterName.Substring(1) & " = '" & _
									 spParam.Value.ToString & "'")
					Else
						Throw New ApplicationException( _
								"Cannot select by data type '" & _
								spParam.Value.GetType.ToString & "' on field [" & _
								spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				adrFilteredRows = DirectCast(dtTable.Select(String.Join(" AND ", strWhere.ToArray)), clsDrPAYMENTS())
				If (adrFilteredRows IsNot Nothing) Then
					For Each drRow In adrFilteredRows
						' ImportRow copies values and row state into the new table, so the
						' originals stay in dtTable.
						dtReturnTable.ImportRow(drRow)
					Next
				End If

			Catch exThreadAbort As System.Threading.ThreadAbortException

				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPAYMENTS.LookupDataTableFromTable: Error filtering data in table ""PAYMENTS"": " & _
						ex.Message, ex)

			End Try

			' Reached only when the Try completes, since every catch rethrows.
			Return dtReturnTable

		End Using

	End Function

	''' <summary>
	''' Each factory sets SqlDbType explicitly and names the parameter '@' plus the column name,
	''' which Delete and the lookups rely on to derive the column.
	''' </summary>
	Friend Shared Function ParamfldPaymentID(ByVal lngfldPaymentID As Long) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@fldPaymentID", _
				.SqlDbType = SqlDbType.BigInt, .Value = lngfldPaymentID}
	End Function
	Friend Shared Function ParamfldPaymentDescription(ByVal strfldPaymentDescription As String) As SqlParameter
		Return New SqlParameter _
				With {.ParameterName = "@fldPaymentDescription", .SqlDbType = SqlDbType.VarChar, _
						.Value = strfldPaymentDescription}
	End Function
	''' <summary>
	''' Builds a "contains" pattern for LIKE by wrapping the value in % and escaping each literal %
	''' as [%], so "10%" becomes "%10[%]%". The Delete methods compare with '=', so there the
	''' pattern is matched literally. The input must not be Nothing, since Replace is called on it.
	''' </summary>
	Friend Shared Function LikeParamfldPaymentDescription(ByVal strfldPaymentDescription As String) As SqlParameter
		Return New SqlParameter _
				With {.ParameterName = "@fldPaymentDescription", .SqlDbType = SqlDbType.VarChar, _
						.Value = ("%" & strfldPaymentDescription.Replace("%", "[%]") & "%")}
	End Function
	Friend Shared Function ParamfldPaymentActive(ByVal blnfldPaymentActive As Boolean) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@fldPaymentActive", _
				.SqlDbType = SqlDbType.Bit, .Value = blnfldPaymentActive}
	End Function
	Friend Shared Function ParamfldPaymentProcess(ByVal strfldPaymentProcess As String) As SqlParameter
		Dim param As New SqlParameter
		param.ParameterName = "@fldPaymentProcess"
		param.SqlDbType = SqlDbType.VarChar
		' Nothing becomes DBNull so SQL NULL is sent. Under the default ANSI_NULLS setting, an '='
		' comparison with NULL matches no rows.
		If (strfldPaymentProcess Is Nothing) Then
			param.Value = DBNull.Value
		Else
			param.Value = strfldPaymentProcess
		End If
		Return param
	End Function
	''' <summary>
	''' Same escaping as LikeParamfldPaymentDescription; "a%b" becomes "%a[%]b%", and Nothing input
	''' fails at Replace.
	''' </summary>
	Friend Shared Function LikeParamfldPaymentProcess(ByVal strfldPaymentProcess As String) As SqlParameter
		Return New SqlParameter _
				With {.ParameterName = "@fldPaymentProcess", .SqlDbType = SqlDbType.VarChar, _
					  .Value = ("%" & strfldPaymentProcess.Replace("%", "[%]") & "%")}
	End Function
    ''' <summary>
    ''' Returns the ID of the active payment whose description matches case-insensitively, with
    ''' UPPER applied to both sides, so "cash" finds "Cash". The result is -1 when nothing matches.
    ''' ExecuteScalar reads only the first column of the first row, so with several matches only one
    ''' ID is returned. No CommandTimeout is set here, so the SqlCommand default applies.
    ''' </summary>
    Friend Shared Function GetPaymentID(ByVal strPayment As String) As Long

        Using objLog As New modPerformance.TraceObject

            Try

                Const strSQL As String = _
                        "SELECT [fldPaymentID] FROM [Payments] WHERE [fldPaymentActive] = 1 AND UPPER([fldPaymentDescription]) = UPPER(@fldPaymentDescription)"

                Dim lngFlavourID As Long = -1

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.Parameters.AddWithValue("@fldPaymentDescription", strPayment)
                        Dim lngID As Object = scCommand.ExecuteScalar
                        ' ExecuteScalar gives Nothing for an empty result and DBNull for a NULL
                        ' value; both leave the -1 in place.
                        If ((lngID IsNot Nothing) AndAlso (TypeOf lngID Is DBNull = False)) Then _
                                lngFlavourID = CLng(lngID)
                    End Using
                    scConnection.Close()
                End Using

                Return lngFlavourID

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objLog.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                objLog.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbPayments.GetPaymentID: Error retrieving data from table ""Payments"": " & _
                        ex.Message, ex)

            End Try

        End Using

    End Function

	''' <summary>
	''' Loads an ID-to-description map on a connection of its own. With blnIncludeInactive True, the
	''' default, every row is read; with False, only active ones. Fill reads the whole result into a
	''' temporary table before mapping.
	''' </summary>
	Friend Shared Function GetPaymentsDictionary(Optional ByVal blnIncludeInactive As Boolean = True) As Dictionary(Of Long, String)

		Using objLog As New modPerformance.TraceObject

			Dim dctOut As New Dictionary(Of Long, String)

			Try

				Dim strSQL As String
				If (blnIncludeInactive = True) Then
					strSQL = _
						"SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments]"
				Else
					strSQL = _
						"SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments] WHERE [fldPaymentActive] = 1"
				End If

				Using dtPayments As New DataTable("Payments")
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()

						Using scCommand As New SqlCommand(strSQL, scConnection)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								sdaAdapter.Fill(dtPayments)
							End Using
						End Using

						scConnection.Close()

					End Using

					For Each drPayments As DataRow In dtPayments.Rows
						' Dictionary.Add throws on a repeated ID and CStr throws on a NULL
						' description. Either way the caller gets the wrapped exception, never a
						' partial dictionary.
						dctOut.Add(CLng(drPayments(FieldNamefldPaymentID)), _
								CStr(drPayments(FieldNamefldPaymentDescription)))
					Next
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objLog.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPayments.GetPaymentsDictionary: Error retrieving data from table ""Payments"": " & _
						ex.Message, ex)

			End Try

			Return dctOut

		End Using

	End Function

	''' <summary>
	''' Builds the same map through the caller's connection and transaction, so it sees uncommitted
	''' changes made in that transaction. The connection is not closed here.
	''' </summary>
	Friend Shared Function GetPaymentsDictionary( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        Optional ByVal blnIncludeInactive As Boolean = True) As Dictionary(Of Long, String)

		Using objLog As New modPerformance.TraceObject

			Dim dctOut As New Dictionary(Of Long, String)

			Try

				Dim strSQL As String
				If (blnIncludeInactive = True) Then
					strSQL = _
						"SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments]"
				Else
					strSQL = _
						"SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments] WHERE [fldPaymentActive] = 1"
				End If

				Using dtPayments As New DataTable("Payments")

					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							sdaAdapter.Fill(dtPayments)
						End Using
					End Using

					For Each drPayments As DataRow In dtPayments.Rows
						dctOut.Add(CLng(drPayments(FieldNamefldPaymentID)), _
								CStr(drPayments(FieldNamefldPaymentDescription)))
					Next
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objLog.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objLog.Exception(ex)
				Throw New ApplicationException( _
						"clsDbPayments.GetPaymentsDictionary: Error retrieving data from table ""Payments"": " & _
						ex.Message, ex)

			End Try

			Return dctOut

		End Using

	End Function

#End Region

End Class
