Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosProductMenu

    '##	----------------------------------------------------------------------
    '##	Routine : Update
    '##	Parameters:
    '##		scConnection            - Open SqlConnection object.
    '##		stTransaction           - SqlTransaction object.
    '##		guidProductMenuGuid - Primary Key: ProductMenuGuid.
    '##		aspParams               - Array of parameters for the SQL command.
    '##
    '##	Return Value:	None
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Updates a single record in the "PosProductMenu" table.
    '## </summary>
    '## <param name="scConnection">Open SqlConnection object.</param>
    '## <param name="stTransaction">SqlTransaction object.</param>
    '## <param name="guidProductMenuGuid">ProductMenuGuid - System.Guid.</param>
    '## <param name="aspParams">Array of parameters for the SQL command.</param>
    '## <remarks>None</remarks>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductMenuGuid As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Runs on the caller's open connection and transaction, and never opens, closes, commits
        ' or rolls back either one. The SqlTransaction must belong to scConnection. The affected
        ' row count from ExecuteNonQuery is not checked, so a key that matches no row completes
        ' without error.
        Using ptRoutineTrace As New TraceObject
            Try
                '## Define our SQL command ...
                Dim strSql As String
                Dim lstrClause As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    '## Ensure each parameter starts with @.
                    If (Not sp.ParameterName.StartsWith("@")) Then
                        ' A name without '@' is rejected before any SQL is built, because the
                        ' column name is derived by stripping that character. Only the leading
                        ' character is tested, so the rest of the name must still match a
                        ' PosProductMenu column, or the server reports an invalid column.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    '## Build this part of the set clause.
                    lstrClause.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next
                ' Each parameter name, minus its leading '@', becomes a column name. For example,
                ' @ProductMenuText and @ProductMenuPage give "UPDATE [PosProductMenu] SET
                ' [ProductMenuText] = @ProductMenuText, [ProductMenuPage] = @ProductMenuPage WHERE
                ' [ProductMenuGuid] = @ProductMenuGuid". With an empty parameter list the SET
                ' clause is empty, and the server rejects the statement.
                strSql = "UPDATE [PosProductMenu] SET " & String.Join(", ", lstrClause.ToArray()) & " WHERE [ProductMenuGuid] = @ProductMenuGuid"
                '## Create a command object with our connection information.
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    '## Ensure we don't connect forever if the SQL Server has gone away ...
                    cmCommand.CommandTimeout = 60
                    '## Add the primary key parameter: @ProductMenuGuid.
                    cmCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
                    '## Add the remaining parameters.
                    cmCommand.Parameters.AddRange(aspParams)
                    '## Execute the command.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' ThreadAbortException is traced and rethrown as is, ahead of the general catch.
                ' The runtime raises it again at the end of any catch block anyway. Rethrowing
                ' keeps its own type visible instead of placing it inside an ApplicationException.
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                ' The '@' check above throws inside this Try, so that error also lands here and is
                ' wrapped a second time. Callers always receive an ApplicationException carrying
                ' this routine's message, with the original exception as InnerException.
                Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using                               '## ptRoutineTrace.
    End Sub

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataRow
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDrPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns the first clsDrPosProductMenu object in the table.
    '## </summary>
    '## <returns>clsDrPosProductMenu object.</returns>
    '## <remarks>
    '## If the record cannot be located, Nothing is returned.
    '## </remarks>
    Friend Shared Function GetDataRow() As clsDrPosProductMenu
        ' Reads without any filter, so the result is whichever row the server returns first.
        ' Returns Nothing only when the table is empty.
        Using ptRoutineTrace As New TraceObject
            Dim drRecord As clsDrPosProductMenu = Nothing

            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    ' Each read opens its own connection from g_strConnectionString. That
                    ' connection is separate from the connection and SqlTransaction passed to
                    ' Update.
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            Using dtTable As New clsDtPosProductMenu
                                ' Fill uses the connection already opened above and leaves it
                                ' open. The surrounding Using closes it.
                                da.Fill(dtTable)
                                '## If data is returned - return the reference to the one and only row.
                                If (dtTable.Rows.Count > 0) Then
                                    ' The query has no ORDER BY, so when several rows match, which
                                    ' one is first is left to the server. Only a filter matching a
                                    ' single row gives a determined result.
                                    drRecord = dtTable.Rows(0)
                                End If
                            End Using
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return drRecord
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataRow
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDrPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a single clsDrPosProductMenu object - selected by the values of the parameters.
    '## </summary>
    '## <param name="aspParams">Array of parameters.</param>
    '## <returns>clsDrPosProductMenu object.</returns>
    '## <remarks>
    '## If the record cannot be located, Nothing is returned.
    '## </remarks>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosProductMenu
        ' With an empty parameter list this runs the same unfiltered query as the parameterless
        ' overload. A call with no arguments at all binds to that overload rather than this one.
        Using ptRoutineTrace As New TraceObject
            Dim drRecord As clsDrPosProductMenu = Nothing

            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                ' Trim removes '@' from both ends of the name, and the remainder is used as a
                ' bracketed column name. For example, "@ProductMenuPage" becomes
                ' "[ProductMenuPage] = @ProductMenuPage". A name that is not a column of
                ' PosProductMenu fails on the server, not here.
                Dim lstrClause As New List(Of String)
                Dim sp As SqlParameter
                ' A Nothing array, or a Nothing element in it, raises a NullReferenceException at
                ' this loop. That exception is wrapped by the general catch like any other error.
                For Each sp In aspParams
                    '## Ensure each parameter starts with @.
                    If (Not sp.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    '## Build this part of the where clause - does not handle the '%' character.
                    lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                '## Double check there's something to add to the where clause.
                If (lstrClause.Count > 0) Then
                    ' All conditions are ANDed. For example, @ProductMenuPage and
                    ' @ProductMenuParentGuid give " WHERE [ProductMenuPage] = @ProductMenuPage AND
                    ' [ProductMenuParentGuid] = @ProductMenuParentGuid". An empty parameter list
                    ' adds no WHERE at all, so the whole table is read.
                    strSql &= " WHERE " & Join(lstrClause.ToArray(), " AND ")
                End If
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        ' The caller's SqlParameter objects are added to this command's
                        ' collection. A parameter still held by another command's collection is
                        ' refused with an ArgumentException, so each call needs its own parameter
                        ' objects.
                        cm.Parameters.AddRange(aspParams)
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            Using dtTable As New clsDtPosProductMenu
                                da.Fill(dtTable)
                                '## If data is returned - return the reference to the one and only row.
                                If (dtTable.Rows.Count > 0) Then
                                    drRecord = dtTable.Rows(0)
                                End If
                            End Using
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return drRecord
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataRowLike
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDrPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a single clsDrPosProductMenu object - selected by the values of the parameters.
    '## </summary>
    '## <param name="aspParams">Array of parameters.</param>
    '## <returns>clsDrPosProductMenu object.</returns>
    '## <remarks>
    '## If the record cannot be located, Nothing is returned. Any string
    '## parameters will create an "SQL LIKE" clause instead of an equal clause.
    '## </remarks>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosProductMenu
        ' Returns the first row of possibly many matches. As with the other single-row reads,
        ' there is no ORDER BY, so which matching row comes back is not fixed. Returns Nothing
        ' when nothing matches.
        Using ptRoutineTrace As New TraceObject
            Dim drRecord As clsDrPosProductMenu = Nothing

            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                Dim lstrClause As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    '## Ensure each parameter starts with @.
                    If (Not sp.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    '## Build this part of the where clause - turns a string parameter into an SQL LIKE clause.
                    If (TypeOf sp.Value Is String) Then
                        ' A string value switches this column to LIKE, so the caller puts any % or
                        ' _ wildcards into the value itself. For example, "Burg%" matches text
                        ' starting with Burg, while a value with no wildcard matches like an
                        ' equality test. Values of any other type, including Nothing and DBNull,
                        ' fall through to "=".
                        lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' A DBNull value here produces "[column] = @column". With the ANSI_NULLS
                        ' setting SqlClient uses by default, that comparison is never true, so
                        ' such a condition matches no row.
                        lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                '## Double check there's something to add to the where clause.
                If (lstrClause.Count > 0) Then
                    strSql &= " WHERE " & Join(lstrClause.ToArray(), " AND ")
                End If
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            Using dtTable As New clsDtPosProductMenu
                                da.Fill(dtTable)
                                '## If data is returned - return the reference to the one and only row.
                                If (dtTable.Rows.Count > 0) Then
                                    drRecord = dtTable.Rows(0)
                                End If
                            End Using
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                ' The message carries the GetDataRow name, the same as the exact-match overloads.
                ' A log search for that name also finds failures from this routine.
                Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return drRecord
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataRow
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDrPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a single clsDrPosProductMenu object - selected by the primary key.
    '## </summary>
    '## <param name="guidProductMenuGuid">ProductMenuGuid - System.Guid.</param>
    '## <returns>clsDrPosProductMenu object.</returns>
    '## <remarks>
    '## If the record cannot be located, Nothing is returned.
    '## </remarks>
    Friend Shared Function GetDataRow(ByVal guidProductMenuGuid As System.Guid) As clsDrPosProductMenu
        Using ptRoutineTrace As New TraceObject
            Dim drRecord As clsDrPosProductMenu = Nothing

            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        ' AddWithValue takes the SQL type from the Guid value, so the parameter is
                        ' sent as a uniqueidentifier and compared directly with [ProductMenuGuid].
                        cm.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            Using dtTable As New clsDtPosProductMenu
                                da.Fill(dtTable)
                                '## If data is returned - return the reference to the one and only row.
                                If (dtTable.Rows.Count > 0) Then
                                    drRecord = dtTable.Rows(0)
                                End If
                            End Using
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return drRecord
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataTable
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDtPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a clsDtPosProductMenu object.
    '## </summary>
    '## <returns>clsDtPosProductMenu object.</returns>
    '## <remarks>
    '## If the table is empty - the table will be empty.
    '## </remarks>
    Friend Shared Function GetDataTable() As clsDtPosProductMenu
        Using ptRoutineTrace As New TraceObject
            ' dtTable is assigned only inside the Try. Every path that skips that assignment ends
            ' in a throw, so the Return below never sees an unassigned table.
            Dim dtTable As clsDtPosProductMenu
            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            dtTable = New clsDtPosProductMenu
                            ' The table is created before Fill and returned even when no rows come
                            ' back. On a normal return it is never Nothing.
                            da.Fill(dtTable)
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataTableSort
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDtPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a clsDtPosProductMenu object.
    '## </summary>
    '## <returns>clsDtPosProductMenu object.</returns>
    '## <remarks>
    '## If the table is empty - the table will be empty.
    '## </remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosProductMenu
        ' strOrderBy is appended after "ORDER BY " unchanged, so it must be complete ORDER BY
        ' syntax. An empty or malformed value fails on the server and is rethrown as an
        ' ApplicationException. With no WHERE clause, every row of PosProductMenu is returned in
        ' that order.
        Using ptRoutineTrace As New TraceObject
            Dim dtTable As clsDtPosProductMenu
            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            dtTable = New clsDtPosProductMenu
                            da.Fill(dtTable)
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataTable
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDtPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a clsDtPosProductMenu object.
    '## </summary>
    '## <returns>clsDtPosProductMenu object.</returns>
    '## <remarks>
    '## If the table is empty - the table will be empty.
    '## </remarks>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
        ' Every parameter becomes an exact "=" condition ANDed with the others. String values are
        ' matched whole, with no wildcard handling. No parameters means the whole table.
        Using ptRoutineTrace As New TraceObject
            Dim dtTable As clsDtPosProductMenu
            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                Dim lstrClause As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    '## Ensure each parameter starts with @.
                    If (Not sp.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    '## Build this part of the where clause - does not handle the '%' character.
                    lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                '## Double check there's something to add to the where clause.
                If (lstrClause.Count > 0) Then
                    strSql &= " WHERE " & Join(lstrClause.ToArray(), " AND ")
                End If
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            dtTable = New clsDtPosProductMenu
                            da.Fill(dtTable)
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataTableSort
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDtPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a clsDtPosProductMenu object.
    '## </summary>
    '## <returns>clsDtPosProductMenu object.</returns>
    '## <remarks>
    '## If the table is empty - the table will be empty.
    '## </remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
        ' Filters exactly as GetDataTable(aspParams) does, then appends strOrderBy verbatim. The
        ' same syntax rules apply to strOrderBy as in the single-argument sort overload.
        Using ptRoutineTrace As New TraceObject
            Dim dtTable As clsDtPosProductMenu
            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                Dim lstrClause As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    '## Ensure each parameter starts with @.
                    If (Not sp.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    '## Build this part of the where clause - does not handle the '%' character.
                    lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                '## Double check there's something to add to the where clause.
                If (lstrClause.Count > 0) Then
                    strSql &= " WHERE " & Join(lstrClause.ToArray(), " AND ")
                End If
                ' The ORDER BY text goes after the WHERE clause because SQL requires it last. It
                ' is inserted verbatim, not as a parameter, so it must be valid ORDER BY syntax
                ' naming PosProductMenu columns, such as "[ProductMenuPage], [ProductMenuYPos]
                ' DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            dtTable = New clsDtPosProductMenu
                            da.Fill(dtTable)
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataTableLike
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDtPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a clsDtPosProductMenu object.
    '## </summary>
    '## <returns>clsDtPosProductMenu object.</returns>
    '## <remarks>
    '## If the table is empty - the table will be empty.
    '## </remarks>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
        ' String parameters become LIKE conditions and all others become "=", all ANDed together.
        ' Rows come back in whatever order the server chooses, because no ORDER BY is added.
        Using ptRoutineTrace As New TraceObject
            Dim dtTable As clsDtPosProductMenu
            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                Dim lstrClause As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    '## Ensure each parameter starts with @.
                    If (Not sp.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    '## Build this part of the where clause - turns a string parameter into an SQL LIKE clause.
                    If (TypeOf sp.Value Is String) Then
                        ' Any % or _ in a string value acts as a wildcard. A value meant to
                        ' contain those characters literally would need LIKE escaping by the
                        ' caller.
                        lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                '## Double check there's something to add to the where clause.
                If (lstrClause.Count > 0) Then
                    strSql &= " WHERE " & Join(lstrClause.ToArray(), " AND ")
                End If
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            dtTable = New clsDtPosProductMenu
                            da.Fill(dtTable)
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using                               '## ptRoutineTrace.
    End Function

    '##	----------------------------------------------------------------------
    '##	Routine : GetDataTableLikeSort
    '##	Parameters:
    '##		Various - Please see code comments.
    '##
    '##	Return Value:
    '##		clsDtPosProductMenu object.
    '##
    '##	Description:
    '##	----------------------------------------------------------------------
    '## <summary>
    '## Returns a clsDtPosProductMenu object.
    '## </summary>
    '## <returns>clsDtPosProductMenu object.</returns>
    '## <remarks>
    '## If the table is empty - the table will be empty.
    '## </remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
        ' Combines the LIKE filtering of GetDataTableLike with the verbatim ORDER BY of
        ' GetDataTableSort. The WHERE clause is built first so that ORDER BY stays last in the
        ' statement.
        Using ptRoutineTrace As New TraceObject
            Dim dtTable As clsDtPosProductMenu
            Try
                '## Define our SQL string ...
                Dim strSql As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                Dim lstrClause As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    '## Ensure each parameter starts with @.
                    If (Not sp.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    '## Build this part of the where clause - turns a string parameter into an SQL LIKE clause.
                    If (TypeOf sp.Value Is String) Then
                        lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        lstrClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                '## Double check there's something to add to the where clause.
                If (lstrClause.Count > 0) Then
                    strSql &= " WHERE " & Join(lstrClause.ToArray(), " AND ")
                End If
                ' strOrderBy is appended after any WHERE clause and inserted unchanged.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '## Open our connection ...
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    '## Setup our command object.
                    Using cm As New SqlCommand(strSql, cn)
                        '## Ensure we don't keep the SQL Server locked up forever ... 
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        '## Create a data adapter for retrieving data.
                        Using da As New SqlDataAdapter(cm)
                            '## Create our DataTable.
                            dtTable = New clsDtPosProductMenu
                            da.Fill(dtTable)
                        End Using               '## da.
                    End Using                   '## cm.
                    cn.Close()
                End Using                       '## cn.
            Catch exThreadAbort As Threading.ThreadAbortException
                ptRoutineTrace.Exception(exThreadAbort)
                '## No exception needed for this one.
                Throw
            Catch ex As Exception
                ptRoutineTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using                               '## ptRoutineTrace.
    End Function

End Class
