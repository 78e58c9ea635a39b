' Reads and writes rows of the TRANSACTIONSTATE table (ID, description, active flag) through
' parameterised SQL run with SqlClient. The Update overloads come in three shapes: fixed
' description-and-active values, values read from a typed row, or a free list of SqlParameter
' objects whose names become the SET columns. Each shape has a version that opens its own
' connection from g_strConnectionString, one that uses a caller's open connection, and one that
' also enlists a caller's transaction. The read methods fill a clsDtTRANSACTIONSTATE through a
' SqlDataAdapter and return either the whole table or only its first row. Every method wraps
' failures in an ApplicationException, except thread aborts, which pass through unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbTRANSACTIONSTATE

    ''' <summary>
    ''' Updates only the columns named by the given parameters on the record whose key is
    ''' lngfldTransactionStateID. It opens and closes its own connection, so the update is never
    ''' part of a caller's transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldTransactionStateID As Long, ParamArray aspParams() As SqlParameter)
        Using t As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFields As New List(Of String)
                For Each spCurr As SqlParameter In aspParams
                    ' Each parameter name doubles as a column name, so the leading '@' is
                    ' required. It is checked before any SQL is built or any connection is opened.
                    If Not spCurr.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    ' Builds one SET item per parameter. For example, a parameter named
                    ' @fldTransactionStateActive yields "[fldTransactionStateActive] =
                    ' @fldTransactionStateActive", so parameter names must match real column
                    ' names.
                    lstFields.Add("[" & spCurr.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                Next
                ' At least one parameter is needed. With none, the SET list is empty and the
                ' server rejects the statement, which reaches the caller as the wrapped
                ' ApplicationException below.
                strSQL = "UPDATE [TRANSACTIONSTATE] SET " & String.Join(", ", lstFields.ToArray) &
                    " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdUpdate As New SqlClient.SqlCommand(strSQL, cn)
                        ' CommandTimeout is in seconds. A statement still running after 5 seconds
                        ' raises a SqlException, which the general Catch wraps.
                        cmdUpdate.CommandTimeout = 5
                        ' The key parameter is added separately from aspParams, so callers must
                        ' not include @fldTransactionStateID among the SET parameters, or the
                        ' command would carry that name twice.
                        cmdUpdate.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                        ' The caller's parameters are attached unchanged, keeping their own types
                        ' and values. If no row has the given ID, the statement affects nothing
                        ' and no error is raised.
                        cmdUpdate.Parameters.AddRange(aspParams)
                        cmdUpdate.ExecuteNonQuery()
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A ThreadAbortException is passed to the trace object and then rethrown as is, so
                ' the abort is not hidden inside an ApplicationException.
                t.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure, including a bad parameter name or a SQL error, is rethrown
                ' as an ApplicationException. The message names the table, and the original
                ' exception is kept as the inner exception.
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites both the description and the active flag for one ID through a connection the
    ''' caller owns. The connection must already be open, because this method neither opens nor
    ''' closes it.
    ''' </summary>
    Friend Shared Sub Update( _
            scConnection As SqlClient.SqlConnection,
            lngfldTransactionStateID As Long, _
            strfldTransactionStateDescription As String, _
            blnfldTransactionStateActive As Boolean _
            )
        Using t As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "UPDATE [TRANSACTIONSTATE] SET" & _
                        " [fldTransactionStateDescription] = @fldTransactionStateDescription" & _
                        ", [fldTransactionStateActive] = @fldTransactionStateActive" & _
                    " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' No transaction is passed, so this overload cannot be used while the connection
                ' has a pending SqlTransaction. The transaction overloads further down cover that
                ' case.
                Using cmdUpdate As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdUpdate.CommandTimeout = 5
                    cmdUpdate.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    ' The description goes in as VarChar with no size set, so SqlClient infers the
                    ' length from the string value.
                    cmdUpdate.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
                    cmdUpdate.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same statement as the overload above, but all three values, including the key, come from the
    ''' typed row. The row's current ID therefore decides which record is overwritten.
    ''' </summary>
    Friend Shared Sub Update( _
            scConnection As SqlClient.SqlConnection, _
            drRow As clsDrTRANSACTIONSTATE _
            )
        Using t As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "UPDATE [TRANSACTIONSTATE] SET" & _
                        " [fldTransactionStateDescription] = @fldTransactionStateDescription" & _
                        ", [fldTransactionStateActive] = @fldTransactionStateActive" & _
                    " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using cmdUpdate As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdUpdate.CommandTimeout = 5
                    ' Values are read from the row by the column-name constants. A DBNull held in
                    ' the row is sent as SQL NULL.
                    cmdUpdate.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
                    cmdUpdate.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
                    cmdUpdate.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update as in the first overload, but run on the caller's open connection without
    ''' opening or closing it. The same rules apply: '@'-prefixed names that match columns, and at
    ''' least one parameter.
    ''' </summary>
    Friend Shared Sub Update( _
            scConnection As SqlClient.SqlConnection, _
            lngfldTransactionStateID As Long, _
            ParamArray aspParams() As SqlParameter _
            )
        Using t As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFields As New List(Of String)
                For Each spCurr As SqlParameter In aspParams
                    If Not spCurr.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    lstFields.Add("[" & spCurr.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                Next
                strSQL = "UPDATE [TRANSACTIONSTATE] SET " & String.Join(", ", lstFields.ToArray) &
                    " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' Uses the caller's connection without a transaction, so it cannot run while that
                ' connection has an open SqlTransaction.
                Using cmdUpdate As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdUpdate.CommandTimeout = 5
                    cmdUpdate.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    cmdUpdate.Parameters.AddRange(aspParams)
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full update of description and active flag, run inside the caller's transaction. The change
    ''' commits or rolls back together with the caller's other work on that transaction.
    ''' </summary>
    Friend Shared Sub Update( _
            scConnection As SqlClient.SqlConnection,
            stTransaction As SqlClient.SqlTransaction,
            lngfldTransactionStateID As Long, _
            strfldTransactionStateDescription As String, _
            blnfldTransactionStateActive As Boolean _
            )
        Using t As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "UPDATE [TRANSACTIONSTATE] SET" & _
                        " [fldTransactionStateDescription] = @fldTransactionStateDescription" & _
                        ", [fldTransactionStateActive] = @fldTransactionStateActive" & _
                    " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' SqlClient requires a command on a connection with a pending transaction to be
                ' enlisted in it, which is why the transaction is passed here.
                Using cmdUpdate As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdUpdate.CommandTimeout = 5
                    cmdUpdate.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    cmdUpdate.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
                    cmdUpdate.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full update taken from the typed row, run on the caller's connection and within the caller's
    ''' transaction. The row's own ID selects the record to change.
    ''' </summary>
    Friend Shared Sub Update( _
            scConnection As SqlClient.SqlConnection,
            stTransaction As SqlClient.SqlTransaction, _
            drRow As clsDrTRANSACTIONSTATE _
            )
        Using t As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "UPDATE [TRANSACTIONSTATE] SET" & _
                        " [fldTransactionStateDescription] = @fldTransactionStateDescription" & _
                        ", [fldTransactionStateActive] = @fldTransactionStateActive" & _
                    " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using cmdUpdate As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdUpdate.CommandTimeout = 5
                    ' All three values come from the row, so the ID column must hold the key of
                    ' the record to be overwritten.
                    cmdUpdate.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
                    cmdUpdate.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
                    cmdUpdate.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update( _
            scConnection As SqlClient.SqlConnection,
            stTransaction As SqlClient.SqlTransaction, _
            lngfldTransactionStateID As Long, _
            ParamArray aspParams() As SqlParameter _
            )
        Using t As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFields As New List(Of String)
                For Each spCurr As SqlParameter In aspParams
                    If Not spCurr.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    lstFields.Add("[" & spCurr.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                Next
                strSQL = "UPDATE [TRANSACTIONSTATE] SET " & String.Join(", ", lstFields.ToArray) &
                    " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' The command is bound to both the connection and the transaction, so the update
                ' sees, and is undone with, the caller's uncommitted work.
                Using cmdUpdate As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdUpdate.CommandTimeout = 5
                    cmdUpdate.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    cmdUpdate.Parameters.AddRange(aspParams)
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first row of the whole table, or Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrTRANSACTIONSTATE
        Using t As New TraceObject
            ' Set before the Try so that an empty result still returns Nothing rather than an
            ' unassigned value.
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                ' There is no WHERE or ORDER BY, so which row comes back first is up to the
                ' server.
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
                     " FROM [TRANSACTIONSTATE]"
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cn)
                        cmdSelect.CommandTimeout = 5
                        Using da As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dt As New clsDtTRANSACTIONSTATE
                                da.Fill(dt)
                                ' Only the first filled row is returned; any further rows are
                                ' discarded along with the table.
                                If dt.Rows.Count > 0 Then
                                    GetDataRow = CType(dt.Rows(0), clsDrTRANSACTIONSTATE)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row matching all the given parameters as equality tests, or Nothing if no
    ''' row matches. With no parameters it behaves like the parameterless overload.
    ''' </summary>
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrTRANSACTIONSTATE
        Using t As New TraceObject
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                Dim lstFields As New List(Of String)
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
                     " FROM [TRANSACTIONSTATE]"

                For Each spCurr As SqlParameter In aspParams
                    If Not spCurr.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    ' For example, @fldTransactionStateActive = True and @fldTransactionStateID =
                    ' 3 give "WHERE [fldTransactionStateActive] = @fldTransactionStateActive AND
                    ' [fldTransactionStateID] = @fldTransactionStateID".
                    lstFields.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                Next
                ' The WHERE clause is added only when there are conditions, so an empty parameter
                ' list reads the whole table.
                If lstFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cn)
                        cmdSelect.CommandTimeout = 5
                        ' The caller's parameters supply the values for the placeholders built
                        ' above. Their names and the placeholders match by construction.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dt As New clsDtTRANSACTIONSTATE
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    GetDataRow = CType(dt.Rows(0), clsDrTRANSACTIONSTATE)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Like the filtered GetDataRow, but any parameter whose value is a String is compared with
    ''' LIKE, so the caller supplies the wildcards. For example, "Pend%" matches descriptions
    ''' starting with "Pend", while a value with no wildcard acts as an exact match.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrTRANSACTIONSTATE
        Using t As New TraceObject
            GetDataRowLike = Nothing
            Try
                Dim strSQL As String
                Dim lstFields As New List(Of String)
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
                     " FROM [TRANSACTIONSTATE]"

                For Each spCurr As SqlParameter In aspParams
                    If Not spCurr.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    ' The choice depends on the value's runtime type, not the parameter's
                    ' SqlDbType. A Boolean or Long value still gets "=", and a Nothing value is
                    ' not a String, so it also gets "=".
                    If TypeOf (spCurr.Value) Is String Then
                        lstFields.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurr.ParameterName)
                    Else
                        lstFields.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                    End If
                Next
                If lstFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cn)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dt As New clsDtTRANSACTIONSTATE
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    GetDataRowLike = CType(dt.Rows(0), clsDrTRANSACTIONSTATE)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up one record by primary key and returns it, or Nothing when no record has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(lngfldTransactionStateID As Long) As clsDrTRANSACTIONSTATE
        Using t As New TraceObject
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
                     " FROM [TRANSACTIONSTATE]" & _
                     " WHERE [fldTransactionStateID] = @fldTransactionStateID"
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cn)
                        cmdSelect.CommandTimeout = 5
                        ' AddWithValue infers the parameter type from the Long argument, which
                        ' maps to BigInt, the same type the Update methods use for the key.
                        cmdSelect.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using da As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dt As New clsDtTRANSACTIONSTATE
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    GetDataRow = CType(dt.Rows(0), clsDrTRANSACTIONSTATE)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns every row of the table in a new typed table, which is empty when the table has no
    ''' rows. The returned table is not disposed here, so it belongs to the caller.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtTRANSACTIONSTATE
        Using t As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
                     " FROM [TRANSACTIONSTATE]"
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cn)
                        cmdSelect.CommandTimeout = 5
                        Using da As New SqlClient.SqlDataAdapter(cmdSelect)
                            ' The table is created inside the adapter's Using but assigned to the
                            ' function result, so it outlives the adapter.
                            GetDataTable = New clsDtTRANSACTIONSTATE
                            da.Fill(GetDataTable)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row ordered by the given ORDER BY text. Because that text cannot be a SQL
    ''' parameter, it is checked against g_strOrderByListPattern before use.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtTRANSACTIONSTATE
        Using t As New TraceObject
            Try
                Dim strSQL As String
                ' strOrderBy is pasted into the SQL text, so only a comma-separated list of column
                ' names, each plain or bracketed, optionally dotted and followed by ASC or DESC, is
                ' allowed. "[fldTransactionStateDescription] DESC, fldTransactionStateID" passes.
                ' Anything with a quote, semicolon, dash or further word is rejected before a
                ' connection is opened.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' The validated text is appended directly after ORDER BY, with no brackets or
                ' quoting added here.
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" & _
                     " FROM [TRANSACTIONSTATE]" &
                     " ORDER BY " & strOrderBy
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cn)
                        cmdSelect.CommandTimeout = 5
                        Using da As New SqlClient.SqlDataAdapter(cmdSelect)
                            ' As in GetDataTable, the filled table is handed to the caller
                            ' undisposed.
                            GetDataTableSort = New clsDtTRANSACTIONSTATE
                            da.Fill(GetDataTableSort)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                ' Failures here are reported with the GetDataTable name in the message. This
                ' includes the ApplicationException thrown above for a rejected sort order, which
                ' arrives wrapped inside this one.
                t.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
