' Reads rows of the PosSpecials table, with its four columns SpecialID, SpecialName, SpecialTotal
' and SpecialEnabled, into new typed dataset, table or row objects. The methods form three groups:
' dataset loaders that run without a transaction, single-row loaders that enlist in the caller's
' transaction, and table loaders that enlist in the caller's transaction. Filters come from a Guid
' or from SqlParameter objects whose names double as column names, matched by equality or, for
' string values, by LIKE, with an optional ORDER BY. Each method runs inside a TraceObject scope
' and reports failures to it. Failures other than a thread abort are rethrown as
' ApplicationException wrapping the original. The caller owns the connection and transaction;
' nothing here commits, rolls back or disposes them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSpecials

#Region "Get lists"

	' Returns a dataset full of data.
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidSpecialID As Guid) As clsDsPosSpecials
		' Loads every row whose SpecialID equals the given Guid into a new typed dataset, under
		' the table name "PosSpecials". The command carries no transaction, so use it only on a
		' connection with no pending local transaction, because SqlClient rejects such a command
		' there. If the connection is closed, Fill opens it for the query and closes it again; an
		' open connection is left open.
		Using trcObject As New modPerformance.TraceObject()
			Try
				Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"
				Using scmCommand As New SqlCommand(strSql, scConnection)
					' Sixty seconds, double SqlClient's default of 30, applies to this single
					' query; every method here uses the same value.
					scmCommand.CommandTimeout = 60
					' AddWithValue infers the parameter type from the Guid, so the value is sent
					' as uniqueidentifier and compared directly against the key column.
					scmCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						' Assigning to the function name sets the return value; the dataset
						' reaches the caller only if Fill completes, since any failure leaves
						' through the Catch blocks.
						GetRecord = New clsDsPosSpecials()
						' An ID with no matching row yields a dataset whose table holds no rows,
						' not Nothing.
						sdaAdapter.Fill(GetRecord, "PosSpecials")
					End Using
				End Using
			Catch threadEx As Threading.ThreadAbortException
				' This catch comes before the general one so that an abort is passed on with its
				' own type instead of being wrapped; the runtime would re-raise an abort at the
				' end of a catch block anyway.
				trcObject.Exception(threadEx)
				Throw
			Catch ex As Exception
				trcObject.Exception(ex)
				' Any other failure is reported to the trace object and rethrown as
				' ApplicationException whose message carries the original text and whose
				' InnerException keeps the original exception and its stack.
				Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecials
		Using trcObject As New modPerformance.TraceObject()
			Try
				' Create the DataSet
				Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
				' Collects one condition per parameter, in the caller's array order, so the WHERE
				' conditions follow that order.
				Dim alstrWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					' The check runs before any SQL is sent, because a name without '@' would
					' yield a clause that refers to no parameter. Because it is thrown inside the
					' Try, the caller receives it wrapped again by the general catch.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Trim removes '@' from both ends, so "@SpecialName" becomes the bracketed
					' column "[SpecialName]", and the parameter name itself is reused as the
					' placeholder.
					alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				' Skipping an empty list avoids a bare " WHERE " with no condition; joining with "
				' AND " means every supplied condition must hold at once.
				If alstrWhere.Count > 0 Then
					strSql &= " WHERE " & Join(alstrWhere.ToArray(), " AND ")
				End If
				Using scmCommand As New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60
					' The caller's parameter objects are attached to this command as given, so the
					' placeholders built above bind to exactly their values and types.
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						GetRecord = New clsDsPosSpecials()
						sdaAdapter.Fill(GetRecord, "PosSpecials")
					End Using
				End Using
			Catch threadEx As Threading.ThreadAbortException
				trcObject.Exception(threadEx)
				Throw
			Catch ex As Exception
				trcObject.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' Works like the ParamArray GetRecord, except that a parameter whose Value is a String is
	''' compared with LIKE instead of =. No wildcards are added here; the caller puts them in the
	''' value, so "Lunch%" matches names starting with "Lunch", while a value without wildcards acts
	''' as an exact match.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecials
		Using trcObject As New modPerformance.TraceObject()
			Try
				' Create the DataSet
				Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
				Dim alstrWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The test looks at the runtime type of Value, so a Boolean, number, Guid or
					' DBNull takes the equality branch even when the column holds text. Under the
					' default ANSI_NULLS setting, a DBNull compared with = matches no row.
					If TypeOf spParam.Value Is String Then
						alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				If alstrWhere.Count > 0 Then
					strSql &= " WHERE " & Join(alstrWhere.ToArray(), " AND ")
				End If
				Using scmCommand As New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						GetRecordLike = New clsDsPosSpecials()
						sdaAdapter.Fill(GetRecordLike, "PosSpecials")
					End Using
				End Using
			Catch threadEx As Threading.ThreadAbortException
				trcObject.Exception(threadEx)
				Throw
			Catch ex As Exception
				trcObject.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
			End Try
		End Using
	End Function

    ' Returns a single data row.
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPosSpecials
        ' Loads the whole table through the caller's transaction and returns only its first row,
        ' or Nothing when the table is empty. With no ORDER BY, the first row is whichever one the
        ' server returns first.
        Using trcObject As New modPerformance.TraceObject()
            ' Starts as Nothing so the empty case needs no separate branch; the value is returned
            ' after the Try block.
            Dim drRow As clsDrPosSpecials = Nothing
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                ' Passing the transaction enlists the command in it, so the read sees that
                ' transaction's own uncommitted changes. This is required when the connection has
                ' a pending local transaction; Nothing is accepted when it has none.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        ' The typed table exists only inside this block; what leaves the method is
                        ' the reference to its first row.
                        Using dtTable As New clsDtPosSpecials()
                            sdaAdapter.Fill(dtTable)
                            ' Rows.Count is checked first because Rows(0) on an empty table throws
                            ' instead of returning Nothing.
                            If dtTable.Rows.Count > 0 Then drRow = dtTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function
    ''' <summary>
    ''' Uses the same equality filter as the ParamArray GetRecord, but the query runs in the
    ''' caller's transaction and only the first matching row comes back. With no parameters it
    ''' behaves like the overload above.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSpecials
        Using trcObject As New modPerformance.TraceObject()
            Dim drRow As clsDrPosSpecials = Nothing
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                Dim alstrWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtTable As New clsDtPosSpecials()
                            sdaAdapter.Fill(dtTable)
                            ' When several rows match, the rest are discarded; when none match,
                            ' Nothing is returned, so callers must test the result before using
                            ' it.
                            If dtTable.Rows.Count > 0 Then drRow = dtTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function
    ''' <summary>
    ''' Transactional single-row lookup using the LIKE rule of GetRecordLike: String values are
    ''' matched with LIKE and other values with =. A pattern such as "%Tea%" can match many rows, of
    ''' which only the first one returned by the server is kept.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSpecials
        Using trcObject As New modPerformance.TraceObject()
            Dim drRow As clsDrPosSpecials = Nothing
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                Dim alstrWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtTable As New clsDtPosSpecials()
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then drRow = dtTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function

    ' Returns a single data row for the associated record.
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialID As Guid) As clsDbPosSpecials.clsDrPosSpecials
        ' Reads the row with the given SpecialID inside the caller's transaction, so rows inserted
        ' or changed earlier in that transaction are visible. Returns Nothing when the ID is
        ' absent.
        Using trcObject As New modPerformance.TraceObject()
            Dim drRow As clsDrPosSpecials = Nothing
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtTable As New clsDtPosSpecials()
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then drRow = dtTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function

    ' Returns a DataTable full of data.
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosSpecials
        ' Loads every row of the table into a new typed table through the caller's transaction. An
        ' empty table yields an empty clsDtPosSpecials, not Nothing.
        Using trcObject As New modPerformance.TraceObject()
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTable = New clsDtPosSpecials()
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Loads the whole table sorted by strOrderBy, which is appended to the SQL as given. It must
    ''' therefore be a valid ORDER BY list for these columns, such as "[SpecialName] DESC,
    ''' [SpecialTotal]". Unlike the other methods, the sort text comes first in the signature, ahead
    ''' of the connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosSpecials
        Using trcObject As New modPerformance.TraceObject()
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTableSort = New clsDtPosSpecials()
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
        Using trcObject As New modPerformance.TraceObject()
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                Dim alstrWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTable = New clsDtPosSpecials()
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
        Using trcObject As New modPerformance.TraceObject()
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                Dim alstrWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If
                ' ORDER BY is appended after the WHERE clause because T-SQL requires that order;
                ' building it before the loop would put ORDER BY ahead of WHERE and the statement
                ' would fail.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTableSort = New clsDtPosSpecials()
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Transactional table load using the LIKE rule: String values are matched by pattern, other
    ''' values by equality, and all conditions are joined with AND.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
        Using trcObject As New modPerformance.TraceObject()
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                Dim alstrWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTableLike = New clsDtPosSpecials()
                        sdaAdapter.Fill(GetDataTableLike)
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same as GetDataTableLike with the sort step of GetDataTableSort added last, after WHERE. An
    ''' empty strOrderBy again falls back to (SELECT NULL).
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecials
        Using trcObject As New modPerformance.TraceObject()
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                Dim alstrWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray(), " AND ")
                End If
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTableLikeSort = New clsDtPosSpecials()
                        sdaAdapter.Fill(GetDataTableLikeSort)
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Returns a DataTable full of data for the associated record.
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialID As Guid) As clsDtPosSpecials
        ' Loads the rows with the given SpecialID into a typed table through the caller's
        ' transaction. Unlike the matching GetDataRow overload, it returns an empty table rather
        ' than Nothing when no row matches, so callers check Rows.Count.
        Using trcObject As New modPerformance.TraceObject()
            Try
                ' Create the DataTable
                Dim strSql As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTable = New clsDtPosSpecials()
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcObject.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
