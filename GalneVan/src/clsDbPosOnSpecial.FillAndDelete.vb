' Reads and deletes rows of the PosOnSpecial table through ADO.NET, and filters PosOnSpecial rows
' already held in memory. The Fill family builds one SELECT over seven columns and turns each
' SqlParameter into a WHERE test on the column its name names without the '@'. A SqlDataAdapter
' then loads the result into the DataSet table "PosOnSpecial", and the Delete family builds the
' same kind of WHERE for a DELETE. The Param helpers make the SqlParameter objects these methods
' expect, so Fill(ds, cn, tx, ParamProductCode(code)) filters by product code, while the two
' Lookup functions turn the same parameters into DataTable.Select filter syntax instead of SQL.
' Each Fill, Delete and Lookup method wraps failures other than a thread abort in an
' ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosOnSpecial

    ''' <summary>
    ''' Shared data access for the PosOnSpecial table. This overload loads every row, sorted.
    ''' strOrderBy goes into the statement text unchanged, so it must be a valid
    ''' ORDER BY list such as "[DateStart] DESC, [ProductCode]".
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)
        ' The trace object is disposed by the Using block however the method exits, and each catch
        ' hands the exception to it before rethrowing.
        Using clsTrace As New modPerformance.TraceObject()
            Try
                ' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), a constant that
                ' SQL Server accepts as a sort expression, so the statement stays valid but the
                ' row order is not defined.
                Dim strSQL As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], " & _
                                       "[PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Passing stTransaction enlists the command in the caller's transaction, and the
                ' caller owns both objects. SqlDataAdapter.Fill opens a closed connection itself
                ' and closes it again afterwards, but a connection that has a transaction is
                ' already open.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, and every command in this class allows 60.
                    cmdCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        ' Rows go into the DataSet table named "PosOnSpecial", which is created on
                        ' first use. When it already exists the new rows are added to it, or
                        ' merged with matching rows if the table has a primary key.
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is passed on unwrapped so callers see the abort itself. This
                ' catch must stay ahead of the general one, which would otherwise match it too.
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Any other failure, such as an invalid strOrderBy, is rewrapped with the table
                ' name and keeps the original exception as InnerException.
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: " & _
                                     "Error retrieving data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String, pParam As SqlParameter, lstWheres As New Generic.List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each pParam In aspParams
                    ' SqlClient placeholders start with '@', and the same name serves both as the
                    ' placeholder and, once trimmed, as the column name, so a name without it
                    ' cannot be used.
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & pParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends. For example, @ProductCode and @Enabled give
                    ' "[ProductCode] = @ProductCode" and "[Enabled] = @Enabled", which are joined
                    ' below into "WHERE [ProductCode] = @ProductCode AND [Enabled] = @Enabled".
                    lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                ' The WHERE keyword is added only when at least one test exists, so an empty
                ' parameter list still yields a valid statement.
                If lstWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWheres.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached directly. A SqlParameter can
                    ' belong to only one parameter collection, so build fresh ones for each call,
                    ' for example with ParamID, rather than reusing an array.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' This also catches the ApplicationException raised above for a badly named
                ' parameter, so that message arrives nested inside the "Error retrieving data"
                ' one.
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: " & _
                                     "Error retrieving data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the filtering of Fill with the sort of the other FillSort. The WHERE tests are
    ''' built first and ORDER BY is appended after them, which is the order SQL requires.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String, pParam As SqlParameter, lstWheres As New Generic.List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & pParam.ParameterName)
                    End If
                    lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                If lstWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWheres.ToArray, " AND ")
                ' strOrderBy is added to the statement text as given, so it must be a valid ORDER
                ' BY list. Empty or Nothing falls back to (SELECT NULL), as in the overload
                ' without filters.
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: " & _
                                     "Error retrieving data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Works like Fill, except that a parameter whose Value is a String is compared with LIKE, so
    ''' its pattern characters take effect. Values of other types, including DBNull, still use '='.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String, pParam As SqlParameter, lstWheres As New Generic.List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & pParam.ParameterName)
                    End If
                    ' The test is on the runtime type of Value, not on SqlDbType. For example,
                    ' LikeParamProductCode("AB") sets Value to "%AB%", which gives [ProductCode]
                    ' LIKE @ProductCode and matches any code containing AB. ParamProductCode("AB")
                    ' would also use LIKE, but it behaves like an equality test unless the value
                    ' itself holds %, _ or [.
                    If TypeOf pParam.Value Is String Then
                        lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                ' Tests are only ever joined with AND, so OR conditions cannot be expressed
                ' through these parameters.
                If lstWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWheres.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: " & _
                                     "Error retrieving data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same WHERE rules as FillLike, followed by the ORDER BY handling of FillSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String, pParam As SqlParameter, lstWheres As New Generic.List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & pParam.ParameterName)
                    End If
                    ' String values give LIKE tests here and everything else gives '=', exactly as
                    ' in FillLike.
                    If TypeOf pParam.Value Is String Then
                        lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                If lstWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWheres.ToArray, " AND ")
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: " & _
                                     "Error retrieving data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows whose [ID] equals intID into the "PosOnSpecial" table of dsDataSet. When
    ''' nothing matches, no rows are added.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal intID As Integer)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID"
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Integer, which gives an int
                    ' parameter.
                    cmdCommand.Parameters.AddWithValue("@ID", intID)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: " & _
                                     "Error retrieving data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by ID on a connection of its own, opened from modGlobals.g_strConnectionString with
    ''' no transaction. The delete is therefore committed at once and cannot be rolled back by a
    ''' caller's transaction.
    ''' </summary>
    Friend Shared Sub Delete(intID As Integer)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "DELETE FROM [PosOnSpecial] WHERE [ID] = @ID"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddWithValue("@ID", intID)

                        ' The row count returned by ExecuteNonQuery is discarded, so a missing ID
                        ' raises no error and the caller cannot tell whether a row was removed.
                        cmdCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Delete: " & _
                                     "Error deleting data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes every row that matches all the given parameters, on its own connection. With no
    ''' parameters no WHERE clause is added, so the statement removes every row in the table.
    ''' </summary>
    Friend Shared Sub Delete(ParamArray aspParams() As SqlParameter)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String, pParam As SqlParameter, lstWheres As New Generic.List(Of String)
                strSQL = "DELETE FROM [PosOnSpecial]"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    ' The connection is opened before the parameter names are checked. If a check
                    ' throws, the Using block still closes it.
                    scConnection.Open()
                    For Each pParam In aspParams
                        If Not pParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                           "Parameter: " & pParam.ParameterName)
                        End If
                        ' Uses the same translation as Fill: @Enabled gives "[Enabled] = @Enabled"
                        ' whatever its value.
                        lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    Next
                    If lstWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWheres.ToArray, " AND ")

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        cmdCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Delete: " & _
                                     "Error deleting data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the caller's connection, which must already be open because ExecuteNonQuery does not
    ''' open it. No transaction is attached, so if a local transaction is pending on that connection
    ''' SqlClient refuses to run the command, and the overload taking stTransaction is needed
    ''' instead.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, intID As Integer)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "DELETE FROM [PosOnSpecial] WHERE [ID] = @ID"
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@ID", intID)

                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Delete: " & _
                                     "Error deleting data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This is the caller-connection form of the parameter delete. The same open-connection and
    ''' transaction rules apply, and no parameters still means every row is deleted.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String, pParam As SqlParameter, lstWheres As New Generic.List(Of String)
                strSQL = "DELETE FROM [PosOnSpecial]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & pParam.ParameterName)
                    End If
                    lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                If lstWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWheres.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Delete: " & _
                                     "Error deleting data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs inside the caller's transaction, so the delete only becomes permanent when the caller
    ''' commits and is undone on rollback.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, intID As Integer)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "DELETE FROM [PosOnSpecial] WHERE [ID] = @ID"
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@ID", intID)

                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Delete: " & _
                                     "Error deleting data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the WHERE as in Fill and joins the command to stTransaction. An empty parameter list
    ''' deletes every row within that transaction.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using clsTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String, pParam As SqlParameter, lstWheres As New Generic.List(Of String)
                strSQL = "DELETE FROM [PosOnSpecial]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & pParam.ParameterName)
                    End If
                    lstWheres.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                If lstWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWheres.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Delete: " & _
                                     "Error deleting data from table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Searches rows already loaded in dtTable instead of the database, so no connection is used.
    ''' Each parameter becomes a DataTable.Select filter term, and the first matching row is
    ''' returned, or Nothing when none matches. "First" follows the order Select returns, because no
    ''' sort is passed.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosOnSpecial, ParamArray aspParams() As SqlParameter) As clsDrPosOnSpecial
        Using clsTrace As New modPerformance.TraceObject()
            Dim lstWheres As New Generic.List(Of String)
            Try
                Dim pParam As SqlParameter
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & pParam.ParameterName)
                    ElseIf TypeOf pParam.Value Is String Then
                        ' Filter-expression syntax differs from SQL: the column is named without
                        ' brackets, Substring(1) drops only the first character, and the value is
                        ' written inline. Strings are quoted with each ' doubled, so "O'Brien"
                        ' becomes ProductCode = 'O''Brien'.
                        lstWheres.Add(pParam.ParameterName.Substring(1) & " = '" & _
                                      CStr(pParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf pParam.Value Is Boolean Then
                        ' Concatenating a Boolean yields True or False, which the filter language
                        ' reads as boolean literals, for example Enabled = False.
                        lstWheres.Add(pParam.ParameterName.Substring(1) & " = " & CBool(pParam.Value))
                    ElseIf TypeOf pParam.Value Is DateTime Then
                        ' Filter expressions take dates between # signs in month/day/year order.
                        ' The invariant culture keeps '/' and ':' as the separators whatever the
                        ' machine's locale.
                        lstWheres.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
                                                    pParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pParam.Value))
                    ElseIf IsNumeric(pParam.Value) Then
                        ' Invariant formatting keeps '.' as the decimal separator, so a Decimal of
                        ' 12.5 gives PriceIncTax = 12.5 even under a comma-decimal locale.
                        lstWheres.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, _
                                                    pParam.ParameterName.Substring(1) & " = {0}", pParam.Value))
                    ElseIf TypeOf pParam.Value Is Guid Then
                        ' A Guid is written as its string form inside quotes.
                        lstWheres.Add(pParam.ParameterName.Substring(1) & " = '" & pParam.Value.ToString() & "'")
                    Else
                        ' Any other type fails here, including DBNull, so a parameter made by
                        ' ParamDateStart(Nothing) cannot be used for a lookup. The exception is
                        ' caught below and wrapped with the method name.
                        Throw New ApplicationException("Cannot select by data type '" & _
                                                       pParam.Value.GetType().ToString & "' on field " & _
                                                       "[" & pParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                Dim adrRows() As clsDrPosOnSpecial
                ' Without parameters the joined filter is empty, which Select treats as no filter,
                ' so the first row of the whole table comes back.
                adrRows = DirectCast(dtTable.Select(String.Join(" AND ", lstWheres.ToArray)), clsDrPosOnSpecial())
                If adrRows Is Nothing OrElse adrRows.Length = 0 Then Return Nothing
                Return adrRows(0)
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is rethrown here without being traced or wrapped.
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.LookupDataRowFromTable: " & _
                                     "Error filtering data in table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same filter translation as LookupDataRowFromTable but returns all matches copied
    ''' into a new clsDtPosOnSpecial. dtTable itself is not changed, and an empty table comes back
    ''' when nothing matches.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosOnSpecial, ParamArray aspParams() As SqlParameter) As clsDtPosOnSpecial
        Using clsTrace As New modPerformance.TraceObject()
            Dim lstWheres As New Generic.List(Of String)
            Dim pParam As SqlParameter, adrRows() As clsDrPosOnSpecial, drRow As clsDrPosOnSpecial, dtResultTable As clsDtPosOnSpecial
            Try
                dtResultTable = New clsDtPosOnSpecial()
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & pParam.ParameterName)
                    ElseIf TypeOf pParam.Value Is String Then
                        lstWheres.Add(pParam.ParameterName.Substring(1) & " = '" & _
                                      CStr(pParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf pParam.Value Is Boolean Then
                        lstWheres.Add(pParam.ParameterName.Substring(1) & " = " & CBool(pParam.Value))
                    ElseIf TypeOf pParam.Value Is DateTime Then
                        lstWheres.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
                                                    pParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pParam.Value))
                    ElseIf IsNumeric(pParam.Value) Then
                        lstWheres.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, _
                                                    pParam.ParameterName.Substring(1) & " = {0}", pParam.Value))
                    ElseIf TypeOf pParam.Value Is Guid Then
                        lstWheres.Add(pParam.ParameterName.Substring(1) & " = '" & pParam.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & _
                                                       pParam.Value.GetType().ToString & "' on field " & _
                                                       "[" & pParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' An empty parameter list selects every row, so the result becomes a copy of the
                ' whole table.
                adrRows = DirectCast(dtTable.Select(String.Join(" AND ", lstWheres.ToArray)), clsDrPosOnSpecial())
                If adrRows IsNot Nothing Then
                    For Each drRow In adrRows
                        ' ImportRow copies the row's values and row state into the result table,
                        ' so edits to the returned rows do not reach dtTable.
                        dtResultTable.ImportRow(drRow)
                    Next
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.LookupDataTableFromTable: " & _
                                     "Error filtering data in table ""PosOnSpecial"": " & _
                                     ex.Message, ex)
            End Try
            ' Reached only when no exception escaped, since every catch above rethrows.
            Return dtResultTable
        End Using
    End Function

    ''' <summary>
    ''' Builds the ID parameter that Fill, Delete and the lookups accept, typed explicitly as int
    ''' rather than inferred.
    ''' </summary>
    Friend Shared Function ParamID(ByVal intID As Integer) As SqlParameter
        Dim pParam As New SqlParameter()
        pParam.ParameterName = "@ID"
        pParam.SqlDbType = SqlDbType.Int
        ' The value is a boxed Integer, so FillLike compares it with '=' and the lookups take
        ' their numeric branch.
        pParam.Value = intID
        Return pParam
    End Function

    Friend Shared Function ParamProductCode(ByVal strProductCode As String) As SqlParameter
        Dim pParam As New SqlParameter()
        pParam.ParameterName = "@ProductCode"
        ' VarChar sends the value as a non-Unicode string.
        pParam.SqlDbType = SqlDbType.VarChar
        ' A String value makes FillLike and FillLikeSort use LIKE, and makes the lookups quote it.
        pParam.Value = strProductCode
        Return pParam
    End Function

    ''' <summary>
    ''' Wraps the code for a contains match and escapes %, _ and [ with brackets so each is taken
    ''' literally: "10%" becomes "%10[%]%". strProductCode must not be Nothing, because Replace
    ''' is called on it.
    ''' </summary>
    Friend Shared Function LikeParamProductCode(ByVal strProductCode As String) As SqlParameter
        Dim pParam As New SqlParameter()
        pParam.ParameterName = "@ProductCode"
        pParam.SqlDbType = SqlDbType.VarChar
        ' '[' is replaced first, because doing it after the other two would re-escape the brackets
        ' they add and turn [%] into [[]%].
        pParam.Value = "%" & strProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return pParam
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull.Value, so the parameter is sent as SQL NULL. The SQL filters then
    ''' test [DateStart] = NULL, which matches no row under the default ANSI_NULLS setting, and the
    ''' in-memory lookups reject DBNull outright.
    ''' </summary>
    Friend Shared Function ParamDateStart(ByVal dtDateStart As DateTime?) As SqlParameter
        Dim pParam As New SqlParameter()
        pParam.ParameterName = "@DateStart"
        ' SqlDbType.Date carries only the calendar date, so any time of day in the value is
        ' dropped when it is sent.
        pParam.SqlDbType = SqlDbType.Date
        If dtDateStart Is Nothing Then
            pParam.Value = DBNull.Value
        Else
            pParam.Value = dtDateStart
        End If
        Return pParam
    End Function

    ''' <summary>
    ''' Follows the same NULL and date-only rules as ParamDateStart, for the DateEnd column.
    ''' </summary>
    Friend Shared Function ParamDateEnd(ByVal dtDateEnd As DateTime?) As SqlParameter
        Dim pParam As New SqlParameter()
        pParam.ParameterName = "@DateEnd"
        pParam.SqlDbType = SqlDbType.Date
        If dtDateEnd Is Nothing Then
            pParam.Value = DBNull.Value
        Else
            pParam.Value = dtDateEnd
        End If
        Return pParam
    End Function

End Class
