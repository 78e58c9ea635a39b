Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosProductMenu
    ''' <summary>
    ''' Fetches the rows whose ProductMenuGuid equals the given id into a typed table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductMenuGuid As Guid) As clsDtPosProductMenu

        ' The trace object's Using block encloses the whole Try, so it is disposed only after a
        ' Catch has logged and rethrown. It is also disposed on the normal return from inside the
        ' inner Using blocks.
        Using toTrace As New modPerformance.TraceObject
            ' The Try covers command creation, parameter binding and Fill, so a failure at any of
            ' those steps reaches the Catch blocks below, including a connection that cannot be
            ' opened.
            Try
                ' This column list is repeated in every query of the class. A column added to or
                ' dropped from the table has to be changed in each copy.
                Const strQuery As String = _
                    "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"
                ' When the connection has a pending local transaction, that transaction must be
                ' passed here or execution throws InvalidOperationException. Pass Nothing when
                ' there is none.
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    ' Sixty seconds, double the SqlCommand default of 30.
                    scCommand.CommandTimeout = 60

                    ' AddWithValue infers UniqueIdentifier from the Guid value.
                    scCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                    ' The adapter takes scCommand as its select command. The command keeps the
                    ' connection and transaction it was built with, so Fill runs inside the
                    ' caller's transaction when one was passed.
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        ' A new typed table per call means the result holds only this query's
                        ' rows, because Fill appends to whatever the table already contains and
                        ' here it contains nothing. It ends up with zero or more rows, each
                        ' carrying the requested ProductMenuGuid.
                        Dim dtList As New clsDtPosProductMenu
                        ' Fill opens a closed connection and closes it again afterwards, and
                        ' leaves an open connection open. Columns are matched to the typed table
                        ' by name. An unknown id gives an empty table, not an exception.
                        sdaDataAdapter.Fill(dtList)
                        ' Returning inside the Using blocks still disposes the command and
                        ' adapter. The filled table itself goes to the caller.
                        Return dtList

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught first so it is rethrown unchanged instead of
                ' being wrapped in an ApplicationException. The runtime would raise the abort
                ' again at the end of the catch anyway.
                toTrace.Exception(ex)
                ' Throw with no operand rethrows the same exception object with its original stack
                ' trace.
                Throw
            Catch ex As Exception
                ' The original exception goes to the trace object before wrapping, so the trace
                ' records the real failure type and message rather than the ApplicationException
                ' built below.
                toTrace.Exception(ex)
                ' Every other failure is wrapped with the method and table name, and the original
                ' is kept as InnerException, so callers always receive ApplicationException.
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as GetDataTable, with the rows sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductMenuGuid As Guid) As clsDtPosProductMenu

        ' Tracing, binding and wrapping follow GetDataTable. Only the ORDER BY suffix in the query
        ' text differs.
        Using toTrace As New modPerformance.TraceObject
            Try
                ' This is Dim rather than Const because the text includes the run-time strOrderBy.
                ' That value is pasted into the SQL as written, not sent as a parameter, so it
                ' must be a complete ORDER BY list such as "[ProductMenuPage], [ProductMenuYPos]
                ' DESC". An unknown column fails at execution and comes back wrapped. When
                ' strOrderBy is Nothing or empty, "(SELECT NULL)" fills the clause, because SQL
                ' Server rejects a bare constant in ORDER BY and the subquery gives a valid clause
                ' that imposes no particular order.
                Dim strQuery As String = _
                    "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' The command is built only after the full text, sort included, is in strQuery.
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    ' The same 60-second limit applies to every query here. A slow sort over many
                    ' rows counts against it, and a timeout surfaces as a SqlException that the
                    ' Catch below wraps.
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dtList As New clsDtPosProductMenu
                        ' Rows are added to the table in the order the server returns them, so
                        ' reading dtList.Rows by index follows the sort. With the empty-sort
                        ' default, that order is whatever the server produces.
                        sdaDataAdapter.Fill(dtList)
                        Return dtList

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                ' For a bad sort column, the server's message is appended here, and the
                ' SqlException itself stays reachable through InnerException.
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table with no filter.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosProductMenu

        ' This is an unfiltered read, so the result holds every row of PosProductMenu. Its size
        ' grows with the table, and the 60-second timeout below bounds how long the read may take.
        Using toTrace As New modPerformance.TraceObject
            Try
                ' Const works here because nothing in the text depends on arguments, and no
                ' parameters are added to the command.
                Const strQuery As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                ' The transaction argument still matters without parameters. Rows written but not
                ' yet committed in that transaction are visible to this read when it runs inside
                ' it.
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        ' The returned set is a new object on every call, so changing it does not
                        ' affect results returned earlier.
                        Dim dsDataSet As New clsDsPosProductMenu
                        ' Rows go into the data set's table named "PosProductMenu". If the typed
                        ' set had no table of that name, Fill would add an untyped one instead.
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        ' The whole data set is returned even though Fill writes only into its
                        ' PosProductMenu table, so callers reach the rows through that table.
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Whole table, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosProductMenu

        Using toTrace As New modPerformance.TraceObject
            Try
                ' The sort rule matches GetDataTableSort: an empty or Nothing strOrderBy gives
                ' "ORDER BY (SELECT NULL)", and otherwise the text is inserted verbatim. For
                ' example, strOrderBy "[ProductMenuText]" produces "... FROM [PosProductMenu]
                ' ORDER BY [ProductMenuText]".
                Dim strQuery As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        ' Rows are added to the PosProductMenu table in the order the server sends
                        ' them, so the sort carries into the table's row order.
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Exact-match filter built from the parameters. Each parameter name, without its '@', names
    ''' the column to compare.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu

        ' The Using and Try pattern is unchanged. The difference is that the WHERE clause is built
        ' at run time from aspParams.
        Using toTrace As New modPerformance.TraceObject
            Try
                ' strQuery is a variable rather than a Const because WHERE conditions are appended
                ' to it below.
                Dim strQuery As String
                Dim spParam As SqlParameter
                ' The list holds one condition string per parameter, in the order of aspParams, so
                ' the generated WHERE lists the conditions in the caller's order.
                Dim alstrWhere As New List(Of String)
                strQuery = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

                ' Conditions are built from parameter names, not positions, and are joined with
                ' AND, so each extra parameter narrows the result.
                For Each spParam In aspParams
                    ' The check runs before any command is created, so a badly named parameter
                    ' fails without a database round trip, and conditions built for earlier
                    ' parameters are dropped with the list. A Nothing element in aspParams also
                    ' fails here, on reading ParameterName, and is wrapped like any other error.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This exception is raised inside the Try, so the Catch below wraps it in
                        ' a second ApplicationException before the caller sees it.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The parameter name is also the column name: "@ProductMenuPage" becomes
                        ' "[ProductMenuPage] = @ProductMenuPage". Trim removes every leading and
                        ' trailing '@', so the rest of the name must match a column of
                        ' PosProductMenu exactly.
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters no WHERE clause is added, and every row of the table is
                ' returned.
                If alstrWhere.Count > 0 Then
                    ' For example, parameters @ProductMenuPage = 2 and @ProductMenuParentGuid = a
                    ' Guid give " WHERE [ProductMenuPage] = @ProductMenuPage AND
                    ' [ProductMenuParentGuid] = @ProductMenuParentGuid". Only rows passing both
                    ' tests come back.
                    strQuery &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                ' The text already names every parameter in aspParams, and those same objects are
                ' attached next, so each placeholder in the SQL has a matching entry in the
                ' command's collection.
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    ' A SqlParameter can belong to only one command's collection. One still held
                    ' by another command raises ArgumentException here.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Each parameter's own SqlDbType, or the type inferred from its Value, decides
                    ' how the server compares it with the column.
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        ' An empty aspParams returns the same rows as the unfiltered GetDataSet,
                        ' in a new set.
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Exact-match filter as in GetDataSet, followed by the sort in strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu

        ' This combines the run-time WHERE of the ParamArray GetDataSet with the ORDER BY rule of
        ' the Sort methods. Filtering, binding and error handling are unchanged.
        Using toTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim alstrWhere As New List(Of String)
                strQuery = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

                For Each spParam In aspParams
                    ' The '@' check runs before strOrderBy is looked at, so a bad parameter name
                    ' is reported even when the sort text is also invalid.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Every condition here uses =, so a String value containing % is matched
                        ' literally. Wildcard matching needs GetDataSetLikeSort.
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alstrWhere.Count > 0 Then
                    ' For example, @ProductMenuPage with strOrderBy "[ProductMenuYPos],
                    ' [ProductMenuXPos]" gives "... WHERE [ProductMenuPage] = @ProductMenuPage
                    ' ORDER BY [ProductMenuYPos], [ProductMenuXPos]".
                    strQuery &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                ' ORDER BY is appended after the WHERE clause, as SQL requires.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    ' Parameters are attached after the full text, sort included, is built, and
                    ' the sort text gets no parameters of its own.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        ' The filtered rows arrive sorted and are stored in that order in the
                        ' set's PosProductMenu table.
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Like the exact-match GetDataSet, except that String parameters are compared with LIKE.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu

        ' This builds the same run-time filter as the ParamArray GetDataSet, but it picks the
        ' operator for each parameter from the run-time type of its Value.
        Using toTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim alstrWhere As New List(Of String)
                strQuery = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

                ' The loop decides LIKE or = for each parameter on its own, so one call can mix
                ' wildcard text tests with exact Guid or number tests.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Only String values become LIKE patterns. The caller puts the % or _
                        ' wildcards in the value, and a string without them behaves as an exact
                        ' match. Guids, numbers and DBNull keep the equality test.
                        If TypeOf spParam.Value Is String Then
                            ' For example, @ProductMenuText = "Cof%" produces "[ProductMenuText]
                            ' LIKE @ProductMenuText" and matches texts starting with "Cof", while
                            ' "%Cof%" matches them anywhere. The test is on the Value's .NET type,
                            ' not on the parameter's SqlDbType, so a String value goes to LIKE
                            ' whatever SqlDbType says.
                            alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            ' Under the default ANSI_NULLS setting, a DBNull value compared with =
                            ' matches no rows.
                            alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If alstrWhere.Count > 0 Then
                    ' With no parameters, the query reads the whole table, as the unfiltered
                    ' GetDataSet does.
                    strQuery &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    ' The parameter values reach the server unchanged and no escaping is done, so
                    ' %, _ and [ inside a String value act as LIKE wildcards.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        ' The set is new for this call, holding only the rows that passed every
                        ' condition.
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Wildcard filter as in GetDataSetLike, followed by the sort in strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu

        ' This works like GetDataSetLike, with strOrderBy appended after the WHERE clause.
        Using toTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim alstrWhere As New List(Of String)
                strQuery = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

                For Each spParam In aspParams
                    ' The name check happens before any operator is chosen, so a missing '@' is
                    ' reported whatever the value's type.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Same rule as GetDataSetLike: String values use LIKE with caller-supplied
                        ' wildcards, and all other values use =.
                        If TypeOf spParam.Value Is String Then
                            ' For example, @ProductMenuText = "_ea" matches three-character texts
                            ' ending in "ea", because _ stands for exactly one character.
                            alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            ' A Value of Nothing is not a String, so it takes this branch as well.
                            alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If alstrWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                ' With strOrderBy "[ProductMenuText]" and the Cof% example, the text ends "WHERE
                ' [ProductMenuText] LIKE @ProductMenuText ORDER BY [ProductMenuText]". With an
                ' empty sort, it ends "ORDER BY (SELECT NULL)".
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    ' AddRange attaches the same objects whose names were just written into the
                    ' text, so LIKE and = placeholders both resolve.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        ' Rows are stored in the sorted order within the set's PosProductMenu
                        ' table.
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same query as GetDataTable, but the result is returned inside the typed data set.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductMenuGuid As Guid) As clsDsPosProductMenu

        ' This runs the same single-id query as GetDataTable, but Fill targets the typed set's
        ' PosProductMenu table, so code working with the data set gets the rows without wrapping a
        ' separate table.
        Using toTrace As New modPerformance.TraceObject
            Try
                Const strQuery As String = _
                    "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        ' Fill adds the rows to the set's existing PosProductMenu table, which
                        ' starts empty here.
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' No matching id yields an empty data set, not an error.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductMenuGuid As Guid) As clsDsPosProductMenu

        ' The query, binding and result match the Guid overload of GetDataSet. Only the method
        ' name in the wrapped error message differs.
        Using toTrace As New modPerformance.TraceObject
            Try
                Const strQuery As String = _
                    "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        ' The set is returned whether or not a row matched, so callers check the
                        ' PosProductMenu table's row count to tell a missing id from a found one.
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' More than one row comes back when several rows match the filters.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu

        ' Filter building and binding match the ParamArray GetDataSet, with errors reported under
        ' the GetRecord name.
        Using toTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim alstrWhere As New List(Of String)
                strQuery = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Each parameter adds an exact-match condition, so filtering on a column
                        ' other than ProductMenuGuid can match many rows.
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alstrWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    ' AddRange with an empty aspParams adds nothing, which matches the query text
                    ' that then has no WHERE and returns the whole table.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        ' The set may hold zero, one or many rows, depending on how selective the
                        ' filters are.
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Wildcard variant of GetRecord, with the same String-to-LIKE rule as GetDataSetLike.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu

        ' The LIKE-or-equals choice matches GetDataSetLike and the result is returned the same
        ' way, with errors reported under the GetRecord name.
        Using toTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim alstrWhere As New List(Of String)
                strQuery = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' For example, a String parameter @ProductMenuText = "%Tea%" and a Guid
                        ' parameter @ProductMenuParentGuid give one LIKE condition and one =
                        ' condition joined by AND.
                        If TypeOf spParam.Value Is String Then
                            alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If alstrWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60

                    ' The same parameter objects used to write the conditions are attached here,
                    ' so every placeholder has its value.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosProductMenu
                        sdaDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        ' The set may hold several rows, because wildcard conditions and non-key
                        ' columns can match more than one row.
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
