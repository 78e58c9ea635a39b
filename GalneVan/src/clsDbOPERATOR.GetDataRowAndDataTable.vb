' Reads and updates rows of the OPERATOR table through ADO.NET SqlClient, and hands results back
' either as the typed table clsDtOPERATOR or as its first row cast to clsDrOPERATOR. The one
' write, Update, runs on the caller's open connection and transaction. Every read opens its own
' connection from g_strConnectionString, fills a new typed table through a SqlDataAdapter and
' closes again. The parameter-array overloads turn each SqlParameter name into a column filter
' joined with AND, using LIKE in the Like variants when the value is a string, and the Sort
' variants append a caller's ORDER BY list only after it matches g_strOrderByListPattern. Each
' method runs inside a trace object that is handed any caught exception; thread aborts are
' rethrown unchanged, and anything else is rethrown as an ApplicationException naming the method
' and table, with the original kept as InnerException.
Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbOPERATOR

#Region "INSERT, UPDATE, DELETE and Select methods"

    ''' <summary>
    ''' Update the record in the database from a data row.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection: The connection to the SQL server.</param>
    ''' <param name="stTransaction">SqlTransaction: The transaction object. </param>
    ''' <param name="shtfldOperatorCode">Code of the operator to update.</param>
    ''' <param name="aspParams">Array of SqlParameters: The columns and data that is to be updated</param>
    ''' <remarks></remarks>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal shtfldOperatorCode As Short, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' The trace object lives for the whole call, including the final steps after the Try. It
        ' is handed each caught exception before that exception leaves the method.
        Using trace As New modPerformance.TraceObject
            Dim strSqlUpdate As String                                ' Update SQL to perform update using data row
            ' Holds one "[column] = @name" clause per parameter, and these clauses become the SET
            ' list.
            Dim lstrSqlSet As New List(Of String)

            Try
                ' Each parameter both names the column to change and carries its new value. The
                ' parameter name without its "@" must therefore be an exact column name of
                ' OPERATOR; an unknown name reaches the server and fails there.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' A name without "@" cannot serve as a SQL variable, so it is refused before
                    ' any SQL is built. This throw sits inside the Try, so the generic handler
                    ' below wraps it again. The caller then sees "clsDbOPERATOR.Update: Error
                    ' updating record..." followed by this message.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Option Strict Off lets the one-letter string "@" stand in for a Char here.
                    ' TrimStart removes only leading "@" characters, so "@fldOperatorName" gives
                    ' "[fldOperatorName] = @fldOperatorName".
                    lstrSqlSet.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"}) & "] = " & spParam.ParameterName)
                Next
                ' With two parameters, @fldOperatorName and @fldOperatorActive, the text becomes
                ' "UPDATE [OPERATOR] SET [fldOperatorName] = @fldOperatorName, [fldOperatorActive]
                ' = @fldOperatorActive WHERE [fldOperatorCode] = @fldOperatorCode". With no
                ' parameters the SET list is empty, the server rejects the statement, and the
                ' failure comes back as an ApplicationException.
                strSqlUpdate = _
                "UPDATE [OPERATOR] SET " & _
                 String.Join(", ", lstrSqlSet.ToArray) & _
                   " WHERE [fldOperatorCode] = @fldOperatorCode"

                ' The command is bound to the caller's connection and transaction. The connection
                ' must therefore already be open and the transaction must belong to it. Committing
                ' or rolling back is left to the caller, because this method neither opens nor
                ' closes anything.
                Using lscCommand As New SqlClient.SqlCommand(strSqlUpdate, scConnection, stTransaction)
                    ' A statement that runs longer than five seconds ends in a timeout
                    ' SqlException, which is wrapped like any other error.
                    lscCommand.CommandTimeout = 5
                    ' The key parameter is typed explicitly as SmallInt to match the Short
                    ' argument. Because it is always added here, callers must not also pass a
                    ' parameter named @fldOperatorCode. Otherwise the command would declare the
                    ' same name twice and the server would reject it.
                    lscCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    ' The caller's parameter objects join this command's collection. A
                    ' SqlParameter can belong to only one collection at a time, so each call needs
                    ' freshly built parameters.
                    lscCommand.Parameters.AddRange(aspParams)

                    ' The affected-row count is ignored, so a code that matches no row completes
                    ' without any error.
                    lscCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are logged but rethrown as they are rather than wrapped, so the
                ' abort keeps its own type for the runtime and the caller.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other failure is rethrown as an ApplicationException that starts with the
                ' method and table name, including the missing-"@" check above, timeouts and
                ' server errors. The InnerException keeps the original error.
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieve all records as a strongly-typed data row from database.
    ''' </summary>
    ''' <returns>clsDrOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow() As clsDrOPERATOR
        ' Returns the first row of the whole table, with no filter, or Nothing when the table is
        ' empty.
        Using trace As New modPerformance.TraceObject
            ' Stays Nothing unless the query returns at least one row, which is how callers learn
            ' there was nothing to read.
            Dim drOPERATOR As clsDrOPERATOR = Nothing           ' data row to return
            Dim sqlSelect As String                             ' Select statement with parameters
            Try
                ' Every read in this file selects the same ten columns. A column added to the
                ' table must be added to each of these lists before any read returns it.
                sqlSelect = _
                   "SELECT " & _
                   "[fldOperatorCode], " & _
                   "[fldOperatorName], " & _
                   "[fldOperatorPassword], " & _
                   "[fldOperatorMaster], " & _
                   "[fldOperatorActive], " & _
                   "[fldOperatorDomainUser], " & _
                   "[fldOperatorMSAGraderCode], " & _
                   "[fldOperatorDomainIdentifier], " & _
                   "[OperatorPreviledge], " & _
                   "[fldOperatorTimeoutMinutes] " & _
                   "FROM [OPERATOR]"

                ' Each read opens its own connection from the global connection string, so it runs
                ' outside any transaction a caller may hold open for Update.
                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(sqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            Using stOPERATOR As New clsDtOPERATOR

                                ' Fill runs the SELECT and loads every returned row into the typed
                                ' table, even though only the first row is kept.
                                sqlDataAdapter.Fill(stOPERATOR)

                                ' if record doesn't exists, returns null
                                If stOPERATOR.Rows.Count > 0 Then
                                    ' The SELECT has no ORDER BY, so when the table holds several
                                    ' rows, which one comes first is not fixed. The cast relies on
                                    ' clsDtOPERATOR creating its rows as clsDrOPERATOR; if it did
                                    ' not, the resulting InvalidCastException would be wrapped
                                    ' like other errors.
                                    drOPERATOR = CType(stOPERATOR.Rows(0), clsDrOPERATOR)
                                End If
                            End Using
                        End Using
                    End Using
                    ' If an exception occurs, this Close is skipped, but leaving the Using block
                    ' still closes and disposes the connection.
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            ' Reached only on success; Nothing here means the query returned no rows.
            Return drOPERATOR
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records as a strongly-typed data row from database.
    ''' </summary>
    ''' <returns>clsDrOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrOPERATOR
        ' Returns the first row that matches every supplied parameter, or Nothing when none
        ' matches. With no parameters it reads the whole table, like the parameterless overload.
        Using trace As New modPerformance.TraceObject
            Dim drOPERATOR As clsDrOPERATOR = Nothing           ' data row to return
            Dim sqlSelect As String                                     ' Select statement with parameters
            Try
                Dim lstrFieldList As New List(Of String)
                sqlSelect = _
                   "SELECT " & _
                   "[fldOperatorCode], " & _
                   "[fldOperatorName], " & _
                   "[fldOperatorPassword], " & _
                   "[fldOperatorMaster], " & _
                   "[fldOperatorActive], " & _
                   "[fldOperatorDomainUser], " & _
                   "[fldOperatorMSAGraderCode], " & _
                   "[fldOperatorDomainIdentifier], " & _
                   "[OperatorPreviledge], " & _
                   "[fldOperatorTimeoutMinutes] " & _
                   "FROM [OPERATOR]"

                ' Each parameter name without its "@" is taken as a column name and compared with
                ' the parameter's value, so the names must match columns of OPERATOR.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips "@" from both ends, unlike the TrimStart in Update. For a normal
                    ' name such as "@fldOperatorActive", both give "[fldOperatorActive] =
                    ' @fldOperatorActive". A DBNull value never matches, because "= NULL" is not
                    ' true under the ANSI_NULLS ON setting that SqlClient connections use by
                    ' default.
                    lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters no WHERE is added and every row is read. Two parameters,
                ' @fldOperatorActive and @fldOperatorMaster, give "... FROM [OPERATOR] WHERE
                ' [fldOperatorActive] = @fldOperatorActive AND [fldOperatorMaster] =
                ' @fldOperatorMaster".
                If lstrFieldList.Count > 0 Then
                    sqlSelect &= " WHERE " & Join(lstrFieldList.ToArray, " AND ")
                End If

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(sqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        ' The parameter objects named in the WHERE clause are attached here, so
                        ' every name in the SQL has a value. As in Update, they cannot join
                        ' another command's collection afterwards.
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            Using stOPERATOR As New clsDtOPERATOR

                                sqlDataAdapter.Fill(stOPERATOR)

                                ' if record doesn't exists, returns null
                                If stOPERATOR.Rows.Count > 0 Then
                                    ' When several rows match, only one is returned and the rest
                                    ' are dropped; with no ORDER BY, which one is not fixed.
                                    drOPERATOR = CType(stOPERATOR.Rows(0), clsDrOPERATOR)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return drOPERATOR
        End Using
    End Function

    ''' <summary>
    ''' Retrieve records from database using 'LIKE' where appropriate.
    ''' </summary>
    ''' <returns>clsDrOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrOPERATOR
        ' Follows the same flow as the parameter-array GetDataRow, except that a string value is
        ' compared with LIKE and so may carry wildcards.
        Using trace As New modPerformance.TraceObject
            Dim drOPERATOR As clsDrOPERATOR = Nothing           ' data row to return
            Dim sqlSelect As String                             ' Select statement with parameters
            Try
                Dim lstrFieldList As New List(Of String)
                sqlSelect = _
                   "SELECT " & _
                   "[fldOperatorCode], " & _
                   "[fldOperatorName], " & _
                   "[fldOperatorPassword], " & _
                   "[fldOperatorMaster], " & _
                   "[fldOperatorActive], " & _
                   "[fldOperatorDomainUser], " & _
                   "[fldOperatorMSAGraderCode], " & _
                   "[fldOperatorDomainIdentifier], " & _
                   "[OperatorPreviledge], " & _
                   "[fldOperatorTimeoutMinutes] " & _
                   "FROM [OPERATOR]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A string gets LIKE, while numbers, booleans, DBNull or an unset
                    ' Value get "=".
                    If TypeOf spParam.Value Is String Then
                        ' The caller supplies any wildcards in the value; for example, "Sm%" for
                        ' @fldOperatorName matches names starting with "Sm". The characters "_"
                        ' and "[" in a value are also read as pattern characters, so they must be
                        ' escaped to be matched literally.
                        lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Clauses are joined with AND, so a row must satisfy every pattern and every
                ' equality at once.
                If lstrFieldList.Count > 0 Then
                    sqlSelect &= " WHERE " & Join(lstrFieldList.ToArray, " AND ")
                End If

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(sqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            Using stOPERATOR As New clsDtOPERATOR

                                sqlDataAdapter.Fill(stOPERATOR)

                                ' if record doesn't exists, returns null
                                If stOPERATOR.Rows.Count > 0 Then
                                    ' A broad pattern can match many operators, but only the first
                                    ' row the server returns is kept.
                                    drOPERATOR = CType(stOPERATOR.Rows(0), clsDrOPERATOR)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return drOPERATOR
        End Using
    End Function

    ''' <summary>
    ''' Retrieve selected record as a strongly-typed data row from database.
    ''' </summary>
    ''' <param name="shtfldOperatorCode">Code of the operator to retrieve.</param>
    ''' <returns>clsDrOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal shtfldOperatorCode As Short) As clsDrOPERATOR
        ' Looks up a single operator by code, returning Nothing when no row has that code.
        Using trace As New modPerformance.TraceObject
            Dim drOPERATOR As clsDrOPERATOR = Nothing           ' data row to return
            Dim sqlSelect As String                             ' Select statement with parameters
            Try
                ' Unlike the parameter-array overloads, the filter here is fixed text, so the SQL
                ' never depends on caller-supplied names.
                sqlSelect = _
                   "SELECT " & _
                   "[fldOperatorCode], " & _
                   "[fldOperatorName], " & _
                   "[fldOperatorPassword], " & _
                   "[fldOperatorMaster], " & _
                   "[fldOperatorActive], " & _
                   "[fldOperatorDomainUser], " & _
                   "[fldOperatorMSAGraderCode], " & _
                   "[fldOperatorDomainIdentifier], " & _
                   "[OperatorPreviledge], " & _
                   "[fldOperatorTimeoutMinutes] " & _
                   "FROM [OPERATOR] " & _
                   "WHERE [fldOperatorCode] = @fldOperatorCode"

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(sqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Short argument, which maps to
                        ' SmallInt. This matches the explicit type Update uses for the same
                        ' column.
                        sqlCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            Using stOPERATOR As New clsDtOPERATOR

                                sqlDataAdapter.Fill(stOPERATOR)

                                ' if record doesn't exists, returns null
                                If stOPERATOR.Rows.Count > 0 Then
                                    ' If more than one row carries the code, only one of them is
                                    ' returned.
                                    drOPERATOR = CType(stOPERATOR.Rows(0), clsDrOPERATOR)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return drOPERATOR
        End Using
    End Function

    ''' <summary>
    ''' Retrieve all records as a strongly-type table from database.
    ''' </summary>
    ''' <returns>clsDtOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable() As clsDtOPERATOR
        ' Returns every row of OPERATOR as a new typed table, which is empty rather than Nothing
        ' when the table has no rows.
        Using trace As New modPerformance.TraceObject
            ' Assigned only inside the Try. Any failure before that throws out of the method, so
            ' the Return never sees the variable unassigned.
            Dim stOPERATOR As clsDtOPERATOR     ' Result table to return
            Dim strSqlSelect As String          ' Select statement
            Try
                strSqlSelect = _
                   "SELECT " & _
                   "[fldOperatorCode], " & _
                   "[fldOperatorName], " & _
                   "[fldOperatorPassword], " & _
                   "[fldOperatorMaster], " & _
                   "[fldOperatorActive], " & _
                   "[fldOperatorDomainUser], " & _
                   "[fldOperatorMSAGraderCode], " & _
                   "[fldOperatorDomainIdentifier], " & _
                   "[OperatorPreviledge], " & _
                   "[fldOperatorTimeoutMinutes] " & _
                   "FROM [OPERATOR]"

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            ' Created outside any Using, unlike the tables in the GetDataRow
                            ' overloads, because it is returned; disposing it is left to the
                            ' caller.
                            stOPERATOR = New clsDtOPERATOR

                            ' Rows arrive in whatever order the server returns them, because no
                            ' ORDER BY is given.
                            sqlDataAdapter.Fill(stOPERATOR)
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return stOPERATOR
        End Using
    End Function
    ''' <summary>
    ''' Retrieve ordered records as a strongly-typed table from database.
    ''' </summary>
    ''' <param name="strOrderBy">Column name and order to sort (eg. "Column1, Column1 desc").</param>
    ''' <returns>clsDtOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtOPERATOR
        ' Returns every row ordered by a caller-supplied column list such as "fldOperatorName
        ' DESC".
        Using trace As New modPerformance.TraceObject
            Dim stOPERATOR As clsDtOPERATOR     ' Result table to return
            Dim strSqlSelect As String          ' Select statement
            Try
                ' The pattern allows only a comma-separated list of column names, each plain or
                ' bracketed, optionally dotted and followed by ASC or DESC. For example,
                ' "[fldOperatorName] DESC, fldOperatorCode" passes, while text with quotes,
                ' semicolons, hyphens, parentheses or further words is rejected. An empty string
                ' also passes, but it leaves "ORDER BY" with nothing after it, which SQL Server
                ' rejects. Nothing makes IsMatch throw. Both cases come back as an
                ' ApplicationException.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' This throw is inside the Try, so the caller receives it wrapped, with
                    ' "clsDbOPERATOR.GetDataTable: Error retrieving data..." in front of this
                    ' message.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' The sort text is pasted into the statement rather than passed as a parameter,
                ' because SQL Server does not take parameters in place of column names. The
                ' pattern check must therefore stay ahead of this line. For example,
                ' "fldOperatorName DESC" gives "... FROM [OPERATOR] ORDER BY fldOperatorName
                ' DESC".
                strSqlSelect = _
                   "SELECT " & _
                   "[fldOperatorCode], " & _
                   "[fldOperatorName], " & _
                   "[fldOperatorPassword], " & _
                   "[fldOperatorMaster], " & _
                   "[fldOperatorActive], " & _
                   "[fldOperatorDomainUser], " & _
                   "[fldOperatorMSAGraderCode], " & _
                   "[fldOperatorDomainIdentifier], " & _
                   "[OperatorPreviledge], " & _
                   "[fldOperatorTimeoutMinutes] " & _
                   "FROM [OPERATOR] ORDER BY " & strOrderBy

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            stOPERATOR = New clsDtOPERATOR

                            ' Fill adds rows in the order the reader delivers them, so the table's
                            ' row order follows the ORDER BY.
                            sqlDataAdapter.Fill(stOPERATOR)
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return stOPERATOR
        End Using
    End Function
    ''' <summary>
    ''' Retrieve selected records as a strongly-typed table from database.
    ''' </summary>
    ''' <returns>clsDtOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATOR
        ' Returns every row that matches all supplied parameters by equality; with no parameters
        ' it returns the whole table.
        Using trace As New modPerformance.TraceObject
            Dim stOPERATOR As clsDtOPERATOR     ' Result table to return
            Dim strSqlSelect As String          ' Select statement
            Try
                Dim lstrFieldList As New List(Of String)
                strSqlSelect = _
                    "SELECT " & _
                    "[fldOperatorCode], " & _
                    "[fldOperatorName], " & _
                    "[fldOperatorPassword], " & _
                    "[fldOperatorMaster], " & _
                    "[fldOperatorActive], " & _
                    "[fldOperatorDomainUser], " & _
                    "[fldOperatorMSAGraderCode], " & _
                    "[fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes] " & _
                    "FROM [OPERATOR]"

                ' As in the other overloads, a bad name aborts the call before any connection is
                ' opened.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                Next
                If lstrFieldList.Count > 0 Then
                    ' For example, a single parameter @fldOperatorActive gives "... FROM
                    ' [OPERATOR] WHERE [fldOperatorActive] = @fldOperatorActive".
                    strSqlSelect &= " WHERE " & Join(lstrFieldList.ToArray, " AND ")
                End If

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            ' Returned to the caller, who owns it. An empty table, not Nothing,
                            ' means no row matched.
                            stOPERATOR = New clsDtOPERATOR

                            sqlDataAdapter.Fill(stOPERATOR)
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return stOPERATOR
        End Using
    End Function
    ''' <summary>
    ''' Retrieve ordered, selected records as a strongly-typed table from database.
    ''' </summary>
    ''' <returns>clsDtOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATOR
        ' Combines the equality filter of the parameter-array GetDataTable with the checked ORDER
        ' BY of GetDataTableSort.
        Using trace As New modPerformance.TraceObject
            Dim stOPERATOR As clsDtOPERATOR     ' Result table to return
            Dim strSqlSelect As String          ' Select statement
            Try
                Dim lstrFieldList As New List(Of String)
                strSqlSelect = _
                   "SELECT " & _
                   "[fldOperatorCode], " & _
                   "[fldOperatorName], " & _
                   "[fldOperatorPassword], " & _
                   "[fldOperatorMaster], " & _
                   "[fldOperatorActive], " & _
                   "[fldOperatorDomainUser], " & _
                   "[fldOperatorMSAGraderCode], " & _
                   "[fldOperatorDomainIdentifier], " & _
                   "[OperatorPreviledge], " & _
                   "[fldOperatorTimeoutMinutes] " & _
                   "FROM [OPERATOR]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                Next
                If lstrFieldList.Count > 0 Then
                    strSqlSelect &= " WHERE " & Join(lstrFieldList.ToArray, " AND ")
                End If

                ' The filter is built first and the sort is checked second, but both steps happen
                ' before any connection is opened, so a rejected sort never reaches the server.
                ' The rejection is wrapped by the handler below, like the missing-"@" check.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' ORDER BY must follow WHERE in the statement, which is why it is appended only
                ' after the filter. For example, @fldOperatorActive with "fldOperatorName" gives
                ' "... WHERE [fldOperatorActive] = @fldOperatorActive ORDER BY fldOperatorName".
                strSqlSelect &= " ORDER BY " & strOrderBy

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            ' The caller owns the returned table; with no match it is empty rather
                            ' than Nothing.
                            stOPERATOR = New clsDtOPERATOR

                            sqlDataAdapter.Fill(stOPERATOR)
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return stOPERATOR
        End Using
    End Function
    ''' <summary>
    ''' Retrieve selected records as a strongly-typed table from database using 'LIKE' where appropriate.
    ''' </summary>
    ''' <returns>clsDtOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATOR
        ' Returns all rows that match the supplied parameters, using LIKE for string values and
        ' "=" for others. No parameters returns the whole table.
        Using trace As New modPerformance.TraceObject
            Dim stOPERATOR As clsDtOPERATOR     ' Result table to return
            Dim strSqlSelect As String          ' Select statement
            Try
                Dim lstrFieldList As New List(Of String)
                strSqlSelect = _
                    "SELECT " & _
                    "[fldOperatorCode], " & _
                    "[fldOperatorName], " & _
                    "[fldOperatorPassword], " & _
                    "[fldOperatorMaster], " & _
                    "[fldOperatorActive], " & _
                    "[fldOperatorDomainUser], " & _
                    "[fldOperatorMSAGraderCode], " & _
                    "[fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes] " & _
                    "FROM [OPERATOR]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice is made per value's runtime type. Within one call, some columns
                    ' can therefore be matched by pattern and others exactly.
                    If TypeOf spParam.Value Is String Then
                        lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrFieldList.Count > 0 Then
                    ' For example, @fldOperatorName = "A%" with @fldOperatorActive = True gives
                    ' "... WHERE [fldOperatorName] LIKE @fldOperatorName AND [fldOperatorActive] =
                    ' @fldOperatorActive".
                    strSqlSelect &= " WHERE " & Join(lstrFieldList.ToArray, " AND ")
                End If

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            stOPERATOR = New clsDtOPERATOR

                            ' Every matching row is loaded, in whatever order the server returns
                            ' them.
                            sqlDataAdapter.Fill(stOPERATOR)
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return stOPERATOR
        End Using
    End Function
    ''' <summary>
    ''' Retrieve selected, ordered records as a strongly-typed table from database using 'LIKE' where appropriate.
    ''' </summary>
    ''' <returns>clsDtOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATOR
        ' Applies the LIKE filter of GetDataTableLike, then appends a checked ORDER BY so the
        ' matches come back in a defined order.
        Using trace As New modPerformance.TraceObject
            Dim stOPERATOR As clsDtOPERATOR     ' Result table to return
            Dim strSqlSelect As String          ' Select statement
            Try
                Dim lstrFieldList As New List(Of String)
                strSqlSelect = _
                    "SELECT " & _
                    "[fldOperatorCode], " & _
                    "[fldOperatorName], " & _
                    "[fldOperatorPassword], " & _
                    "[fldOperatorMaster], " & _
                    "[fldOperatorActive], " & _
                    "[fldOperatorDomainUser], " & _
                    "[fldOperatorMSAGraderCode], " & _
                    "[fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes] " & _
                    "FROM [OPERATOR]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' As in the other Like methods, only a string Value switches the comparison to
                    ' LIKE.
                    If TypeOf spParam.Value Is String Then
                        lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrFieldList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrFieldList.Count > 0 Then
                    strSqlSelect &= " WHERE " & Join(lstrFieldList.ToArray, " AND ")
                End If

                ' The sort is checked after the filter is built but before a connection opens, so
                ' an invalid list costs no round trip.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' For example, "Sm%" in @fldOperatorName with "fldOperatorCode DESC" gives "...
                ' WHERE [fldOperatorName] LIKE @fldOperatorName ORDER BY fldOperatorCode DESC".
                strSqlSelect &= " ORDER BY " & strOrderBy

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            stOPERATOR = New clsDtOPERATOR

                            sqlDataAdapter.Fill(stOPERATOR)
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            Return stOPERATOR
        End Using
    End Function
    ''' <summary>
    ''' Retrieve selected record as a strongly-typed table from database.
    ''' </summary>
    ''' <param name="shtfldOperatorCode">Code of the operator to retrieve.</param>
    ''' <returns>clsDtOperator object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal shtfldOperatorCode As Short) As clsDtOPERATOR
        ' Runs the same query as GetDataRow(Short) but returns the whole typed table. A caller
        ' therefore sees every row with that code, and gets an empty table rather than Nothing
        ' when there is none.
        Using trace As New modPerformance.TraceObject
            Dim stOPERATOR As clsDtOPERATOR     ' Result table to return
            Dim strSqlSelect As String          ' Select statement
            Try
                strSqlSelect = _
                   "SELECT " & _
                   "[fldOperatorCode], " & _
                   "[fldOperatorName], " & _
                   "[fldOperatorPassword], " & _
                   "[fldOperatorMaster], " & _
                   "[fldOperatorActive], " & _
                   "[fldOperatorDomainUser], " & _
                   "[fldOperatorMSAGraderCode], " & _
                   "[fldOperatorDomainIdentifier], " & _
                   "[OperatorPreviledge], " & _
                   "[fldOperatorTimeoutMinutes] " & _
                   "FROM [OPERATOR] " & _
                   "WHERE [fldOperatorCode] = @fldOperatorCode"

                Using sqlConnnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSqlSelect, sqlConnnection)
                        sqlCommand.CommandTimeout = 5
                        ' The Short argument makes AddWithValue send the value as SmallInt, the
                        ' same type Update declares for this column.
                        sqlCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)

                            stOPERATOR = New clsDtOPERATOR

                            sqlDataAdapter.Fill(stOPERATOR)
                        End Using
                    End Using
                    sqlConnnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try

            ' Reached only on success, with a table the caller must dispose.
            Return stOPERATOR
        End Using
    End Function

#End Region

End Class
