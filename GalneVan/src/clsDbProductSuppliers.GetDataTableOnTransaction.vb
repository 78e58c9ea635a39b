Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductSuppliers

#Region "SELECT methods"

#Region "Get single data row"

    ''' <summary>Get single data row from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <returns>Strong-typed single data row</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrProductSuppliers

        ' With no filter, the first row of the whole table is returned, in an order the server
        ' chooses.
        Using objTrace As New modPerformance.TraceObject

            ' Stays Nothing unless a row is found. The catches never return, so Nothing means "no
            ' row".
            Dim drFilled As clsDrProductSuppliers = Nothing

            Try

                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    ' Sixty seconds, double the ADO.NET default of thirty. A query still running
                    ' after that is cancelled with a SqlException, which the catch below wraps.
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)

                        Using dtFilling As New clsDtProductSuppliers
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards, and it leaves an open connection open. stTransaction
                            ' must belong to scConnection. It must also be given whenever that
                            ' connection has a pending transaction, or the command fails.
                            daDataAdapter.Fill(dtFilling)
                            ' No rows leaves drFilled as Nothing. An empty result is reported as
                            ' Nothing, not as an exception.
                            If dtFilling.Rows.Count > 0 Then
                                ' Only the first row is kept. With no ORDER BY, the server decides
                                ' which row comes first when several qualify. Rows(0) is a plain
                                ' DataRow, so this assignment is a runtime conversion and throws
                                ' InvalidCastException if the table's rows are not
                                ' clsDrProductSuppliers.
                                drFilled = dtFilling.Rows(0)
                            End If
                        End Using 'using dtFilling as new clsDtProductSuppliers

                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'using cmCommand as new sqlcommand(strSqlStatement, scConnection, stTransaction)

            Catch ex As Threading.ThreadAbortException
                ' This catch must stay ahead of "Catch ex As Exception", or the abort would be
                ' wrapped in an ApplicationException. Rethrowing it unchanged keeps its type, and
                ' the runtime re-raises a ThreadAbortException at the end of a catch anyway.
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The original exception becomes InnerException and its message is appended, so
                ' callers see the table name and the SQL Server error together.
                Throw New ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            ' Reached only when nothing was thrown, because every error path above rethrows.
            Return drFilled

        End Using 'objTrace as new TraceObject

    End Function

    ''' <summary>Get single data row from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="aspParams">SqlParameter(): parameters to be used to create the query's WHERE clause</param>
    ''' <returns>Strong-typed single data row</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDrProductSuppliers

        ' Each parameter name without its "@" becomes the column it filters, and all filters are
        ' joined with AND. For example, "@fldSupplierCode" and "@ProductSuppliersIsActive" give
        ' "WHERE [fldSupplierCode] = @fldSupplierCode AND [ProductSuppliersIsActive] =
        ' @ProductSuppliersIsActive". The name must match a column of ProductSuppliers, or the
        ' server rejects the statement.
        Using objTrace As New modPerformance.TraceObject

            Dim drFilled As clsDrProductSuppliers = Nothing

            Try


                ' An empty parameter array leaves this list empty. Then no WHERE clause is added
                ' and the whole table is read before the first row is taken.
                Dim astrParameterSql As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"

                'process parameters
                For Each spParam In aspParams

                    'check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This throw sits inside the Try, so the caller gets it wrapped in the
                        ' ApplicationException below, with this message as the inner exception. No
                        ' query is sent once a name fails.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'extract column name, use to create parameter sql
                    astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                'check if any parameter sql
                If astrParameterSql.Count > 0 Then

                    'assign parameter sql to main sql
                    strSqlStatement &= " WHERE " & Join(astrParameterSql.ToArray, " AND ")

                End If

                'build your command and data adapter
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    'add parameters to command
                    cmCommand.Parameters.AddRange(aspParams)
                    ' AddRange just above ties the caller's SqlParameter objects to this command.
                    ' A SqlParameter can belong to only one parameter collection, so build new
                    ' parameter objects for each call.
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using dtFilling As New clsDtProductSuppliers
                            daDataAdapter.Fill(dtFilling)
                            If dtFilling.Rows.Count > 0 Then
                                drFilled = dtFilling.Rows(0)
                            End If
                        End Using 'using dtFilling as new clsDtProductSuppliers
                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'dispose cmCommand

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return drFilled

        End Using

    End Function

    ''' <summary>Get single data row from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="aspParams">SqlParameter(): parameters to be used to create the query's WHERE clause with LIKE if string</param>
    ''' <returns>Strong-typed single data row</returns>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDrProductSuppliers

        ' String values are matched with LIKE, so the caller supplies any wildcards. Every other
        ' value uses "=", including DBNull, and "= NULL" matches no row while ANSI_NULLS is on.
        Using objTrace As New modPerformance.TraceObject

            Dim drFilled As clsDrProductSuppliers = Nothing

            Try


                Dim astrParameterSql As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"

                'process parameters
                For Each spParam In aspParams

                    'check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' As in GetDataRow, this throw is caught and wrapped below, so callers see
                        ' an ApplicationException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'extract column name, use to create parameter sql
                    If TypeOf spParam.Value Is String Then
                        ' Example: @fldProductCode set to "12%" gives "[fldProductCode] LIKE
                        ' @fldProductCode", which finds every code starting with 12.
                        astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Guid, Boolean, numeric and DBNull values all fall through to equality.
                        ' The LIKE choice follows the runtime type of Value, not the declared
                        ' SqlDbType.
                        astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next

                'check if any parameter sql
                If astrParameterSql.Count > 0 Then

                    'assign parameter sql to main sql
                    strSqlStatement &= " WHERE " & Join(astrParameterSql.ToArray, " AND ")

                End If

                'build your command and data adapter
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    'add parameters to command
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using dtFilling As New clsDtProductSuppliers
                            daDataAdapter.Fill(dtFilling)
                            If dtFilling.Rows.Count > 0 Then
                                drFilled = dtFilling.Rows(0)
                            End If
                        End Using 'using dtFilling as new clsDtProductSuppliers
                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'dispose cmCommand

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message text is shared with GetDataRow, so the stack trace, not the message,
                ' tells the two apart.
                Throw New ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return drFilled

        End Using

    End Function

    ''' <summary>Get 1 data row from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="guidProductSuppliersID">Argument of type "uniqueidentifier"</param>
    ''' <returns>Strong-typed single data row</returns>
    ''' <remarks>All arguments for the data row's primary key must be passed to the method in the same order as listed in this method's parameter list.</remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As Guid) As clsDrProductSuppliers

        ' Filters on ProductSuppliersID, which the doc comments call the primary key, so at most
        ' one row is expected. Nothing means no link has that ID.
        Using objTrace As New modPerformance.TraceObject

            Dim drFilled As clsDrProductSuppliers = Nothing

            Try

                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers] " & _
                    "WHERE [ProductSuppliersID] = @ProductSuppliersID"
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers uniqueidentifier from the Guid, so the column is
                    ' compared without a type conversion.
                    cmCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)

                        Using dtFilling As New clsDtProductSuppliers
                            daDataAdapter.Fill(dtFilling)
                            If dtFilling.Rows.Count > 0 Then
                                drFilled = dtFilling.Rows(0)
                            End If
                        End Using 'using dtFilling as new clsDtProductSuppliers

                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'using cmCommand as new sqlcommand(strSqlStatement, scConnection, stTransaction)

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return drFilled

        End Using 'objTrace as new TraceObject

    End Function

#End Region

#Region "Get single data table"

    ''' <summary>Get data table from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <returns>Strong-typed single data table</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtProductSuppliers

        ' Reads every row of ProductSuppliers, and an empty table comes back as an empty
        ' clsDtProductSuppliers, never Nothing.
        Using objTrace As New modPerformance.TraceObject

            Dim dtFilling As clsDtProductSuppliers

            Try

                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)

                        ' The table is created only after the command and adapter exist. If
                        ' anything throws first, the function rethrows and never returns an
                        ' unassigned variable.
                        dtFilling = New clsDtProductSuppliers
                        daDataAdapter.Fill(dtFilling)

                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'using cmCommand as new sqlcommand(strSqlStatement, scConnection, stTransaction)

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtFilling

        End Using 'objTrace as new TraceObject

    End Function

    ''' <summary>Get data table from table "ProductSuppliers"</summary>
    ''' <param name="strOrderBy">Name of column by which to sort results. You may include additional, comma-separated column names for sorting.</param>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <returns>Strong-typed single data table</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtProductSuppliers

        ' Same read as GetDataTable without a filter, but sorted by strOrderBy, which must name
        ' columns of ProductSuppliers.
        Using objTrace As New modPerformance.TraceObject

            Dim dtFilling As clsDtProductSuppliers

            Try

                ' Column names cannot be sent as SQL parameters, so the sort text goes straight
                ' into the statement, and only CheckOrderByClause screens it first.
                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers] " & _
                    "ORDER BY " & CheckOrderByClause(strOrderBy)
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)

                        dtFilling = New clsDtProductSuppliers
                        daDataAdapter.Fill(dtFilling)

                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'using cmCommand as new sqlcommand(strSqlStatement, scConnection, stTransaction)

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtFilling

        End Using 'objTrace as new TraceObject

    End Function

    ''' <summary>Get data table from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="aspParams">SqlParameter(): parameters to be used to create the query's WHERE clause</param>
    ''' <returns>Strong-typed single data table</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtProductSuppliers

        ' Applies the same filter rules as the parameterised GetDataRow, but returns every
        ' matching row. No match gives an empty table, not Nothing.
        Using objTrace As New modPerformance.TraceObject

            Dim dtFilling As clsDtProductSuppliers

            Try


                Dim astrParameterSql As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"

                'process parameters
                For Each spParam In aspParams

                    'check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' Wrapped by the general catch below like every other error in this
                        ' method.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'extract column name, use to create parameter sql
                    astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                'check if any parameter sql
                If astrParameterSql.Count > 0 Then

                    'assign parameter sql to main sql
                    strSqlStatement &= " WHERE " & Join(astrParameterSql.ToArray, " AND ")

                End If

                'build your command and data adapter
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    ' The same sixty-second limit applies to the filtered read.
                    cmCommand.CommandTimeout = 60
                    'add parameters to command
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        dtFilling = New clsDtProductSuppliers
                        daDataAdapter.Fill(dtFilling)
                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'dispose cmCommand

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtFilling

        End Using

    End Function

    ''' <summary>Get data table from table "ProductSuppliers"</summary>
    ''' <param name="strOrderBy">Name of column by which to sort results. You may include additional, comma-separated column names for sorting.</param>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="aspParams">SqlParameter(): parameters to be used to create the query's WHERE clause</param>
    ''' <returns>Strong-typed single data table</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtProductSuppliers

        ' Filters exactly as the parameterised GetDataTable, then sorts by strOrderBy. With no
        ' parameters, it sorts the whole table.
        Using objTrace As New modPerformance.TraceObject

            Dim dtFilling As clsDtProductSuppliers

            Try


                Dim astrParameterSql As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"

                'process parameters
                For Each spParam In aspParams

                    'check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' A bad name stops the method before any SQL is sent.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'extract column name, use to create parameter sql
                    astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                'check if any parameter sql
                If astrParameterSql.Count > 0 Then

                    'assign parameter sql to main sql
                    strSqlStatement &= " WHERE " & Join(astrParameterSql.ToArray, " AND ")

                End If

                ' ORDER BY must follow the WHERE clause, so this append has to stay after the
                ' parameter loop and the WHERE join.
                strSqlStatement &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                'build your command and data adapter
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    'add parameters to command
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        dtFilling = New clsDtProductSuppliers
                        daDataAdapter.Fill(dtFilling)
                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'dispose cmCommand

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtFilling

        End Using

    End Function

    ''' <summary>Get data table from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="aspParams">SqlParameter(): parameters to be used to create the query's WHERE clause with LIKE if a string</param>
    ''' <returns>Strong-typed single data table</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtProductSuppliers

        ' Table form of GetDataRowLike. String parameters use LIKE and all others use "=", and
        ' every matching row is returned.
        Using objTrace As New modPerformance.TraceObject

            Dim dtFilling As clsDtProductSuppliers

            Try


                Dim astrParameterSql As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"

                'process parameters
                For Each spParam In aspParams

                    'check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' The "@" check runs before the LIKE choice, so a bad name is rejected
                        ' whatever its value type.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'extract column name, use to create parameter sql
                    If TypeOf spParam.Value Is String Then
                        astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next

                'check if any parameter sql
                If astrParameterSql.Count > 0 Then

                    'assign parameter sql to main sql
                    strSqlStatement &= " WHERE " & Join(astrParameterSql.ToArray, " AND ")

                End If

                'build your command and data adapter
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    'add parameters to command
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        dtFilling = New clsDtProductSuppliers
                        daDataAdapter.Fill(dtFilling)
                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'dispose cmCommand

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtFilling

        End Using

    End Function

    ''' <summary>Get data table from table "ProductSuppliers"</summary>
    ''' <param name="strOrderBy">Name of column by which to sort results. You may include additional, comma-separated column names for sorting.</param>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="aspParams">SqlParameter(): parameters to be used to create the query's WHERE clause with LIKE if a string</param>
    ''' <returns>Strong-typed single data table</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtProductSuppliers

        ' Combines the LIKE filter with a sort. The WHERE text is built first and ORDER BY is
        ' appended after it.
        Using objTrace As New modPerformance.TraceObject

            Dim dtFilling As clsDtProductSuppliers

            Try


                Dim astrParameterSql As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"

                'process parameters
                For Each spParam In aspParams

                    'check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'extract column name, use to create parameter sql
                    If TypeOf spParam.Value Is String Then
                        astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrParameterSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next

                'check if any parameter sql
                If astrParameterSql.Count > 0 Then

                    'assign parameter sql to main sql
                    strSqlStatement &= " WHERE " & Join(astrParameterSql.ToArray, " AND ")

                End If

                ' Like the exact-match sort, the sort clause is appended only after the WHERE text
                ' is complete.
                strSqlStatement &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                'build your command and data adapter
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    'add parameters to command
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        dtFilling = New clsDtProductSuppliers
                        daDataAdapter.Fill(dtFilling)
                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'dispose cmCommand

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtFilling

        End Using

    End Function

    ''' <summary>Get data table from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="guidProductSuppliersID">Argument of type "uniqueidentifier"</param>
    ''' <returns>Strong-typed single data table</returns>
    ''' <remarks>All arguments for the data row's primary key must be passed to the method in the same order as listed in this method's parameter list.</remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As Guid) As clsDtProductSuppliers

        ' Returns a table instead of a row for a single ID. No match gives an empty table, not
        ' Nothing.
        Using objTrace As New modPerformance.TraceObject

            Dim dtFilling As clsDtProductSuppliers

            Try

                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers] " & _
                    "WHERE [ProductSuppliersID] = @ProductSuppliersID"
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The parameter name must match "@ProductSuppliersID" in the statement text,
                    ' or the server reports an undeclared variable.
                    cmCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)

                        dtFilling = New clsDtProductSuppliers
                        daDataAdapter.Fill(dtFilling)

                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'using cmCommand as new sqlcommand(strSqlStatement, scConnection, stTransaction)

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtFilling

        End Using 'objTrace as new TraceObject

    End Function

    ''' <summary>Get data table from table "ProductSuppliers"</summary>
    ''' <param name="strOrderBy">Name of column by which to sort results. You may include additional, comma-separated column names for sorting.</param>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <param name="guidProductSuppliersID">Argument of type "uniqueidentifier"</param>
    ''' <returns>Strong-typed single data table</returns>
    ''' <remarks>All arguments for the data row's primary key must be passed to the method in the same order as listed in this method's parameter list.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As Guid) As clsDtProductSuppliers

        ' The filter is on one ProductSuppliersID, so the sort changes the order only if that ID
        ' occurs in more than one row.
        Using objTrace As New modPerformance.TraceObject

            Dim dtFilling As clsDtProductSuppliers

            Try

                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers] " & _
                    "WHERE [ProductSuppliersID] = @ProductSuppliersID " & _
                    "ORDER BY " & CheckOrderByClause(strOrderBy)
                ' The sort text was checked while the statement string was built, before this
                ' command exists.
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)

                        dtFilling = New clsDtProductSuppliers
                        daDataAdapter.Fill(dtFilling)

                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'using cmCommand as new sqlcommand(strSqlStatement, scConnection, stTransaction)

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtFilling

        End Using 'objTrace as new TraceObject

    End Function


#End Region

#Region "Get single data set"

    ''' <summary>Get single data set from table "ProductSuppliers"</summary>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <returns>Strong-typed single data set</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsProductSuppliers

        ' Loads the whole table into a typed data set instead of a bare table.
        Using objTrace As New modPerformance.TraceObject

            Dim dsFilling As clsDsProductSuppliers

            Try

                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers]"
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)

                        dsFilling = New clsDsProductSuppliers
                        ' Naming "ProductSuppliers" makes Fill load into that table of the data
                        ' set. Without the name, Fill would use a table called "Table".
                        daDataAdapter.Fill(dsFilling, "ProductSuppliers")

                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'using cmCommand as new sqlcommand(strSqlStatement, scConnection, stTransaction)

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dsFilling

        End Using 'objTrace as new TraceObject

    End Function

    ''' <summary>Get single data set from table "ProductSuppliers"</summary>
    ''' <param name="strOrderBy">Name of column by which to sort results. You may include additional, comma-separated column names for sorting.</param>
    ''' <param name="scConnection">SqlConnection: connection</param>
    ''' <param name="stTransaction">SqlTransaction: transaction</param>
    ''' <returns>Strong-typed single data set</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsProductSuppliers

        ' Data-set form of GetDataTableSort, filled into the "ProductSuppliers" table of the data
        ' set.
        Using objTrace As New modPerformance.TraceObject

            Dim dsFilling As clsDsProductSuppliers

            Try

                Dim strSqlStatement As String = _
                    "SELECT [ProductSuppliersID], " & _
                    "[fldProductCode], " & _
                    "[fldSupplierCode], " & _
                    "[ProductSuppliersOrder], " & _
                    "[ProductSuppliersCode], " & _
                    "[ProductSuppliersIsActive] " & _
                    "FROM [ProductSuppliers] " & _
                    "ORDER BY " & CheckOrderByClause(strOrderBy)
                Using cmCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)

                        dsFilling = New clsDsProductSuppliers
                        ' The table name must match the one used in GetDataSet, so both methods
                        ' fill the same table of clsDsProductSuppliers.
                        daDataAdapter.Fill(dsFilling, "ProductSuppliers")

                    End Using 'using daDataAdapter as new sqldataadapter(cmCommand)
                End Using 'using cmCommand as new sqlcommand(strSqlStatement, scConnection, stTransaction)

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw 'pass threadabort along
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dsFilling

        End Using 'objTrace as new TraceObject

    End Function

#End Region

#End Region

    ''' <summary>Rejects sort clauses that could end the statement or smuggle in further SQL</summary>
    Private Shared Function CheckOrderByClause(ByVal strOrderBy As String) As String
        ' Nothing or an empty string gives (SELECT NULL), a sort in no set order, instead of being
        ' rejected.
        If String.IsNullOrEmpty(strOrderBy) Then
            Return "(SELECT NULL)"
        End If
        ' Only comma-separated column names, each optionally bracketed or dotted and followed by
        ' ASC or DESC, pass. For example,
        ' "fldSupplierCode DESC, ProductSuppliersOrder" passes, while "fldSupplierCode;" throws.
        If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' Every caller builds its SQL inside its Try, so this ArgumentException reaches
            ' callers wrapped in that method's ApplicationException.
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        Return strOrderBy
    End Function

End Class
