' Loads rows of the PosProductMenu database table, always the same eighteen columns, into a table
' named "PosProductMenu" inside a caller-supplied DataSet. The overloads differ in three ways: how
' rows are filtered (no filter, equality on parameter-named columns, LIKE for string parameter
' values, or a single ProductMenuGuid value), whether an ORDER BY text is appended, and whether a
' connection is opened from g_strConnectionString or taken from the caller. Each one builds the
' complete SQL string first and then runs it through a SqlDataAdapter on a command with a
' 60-second timeout. Every failure is passed to a TraceObject that spans the call. Thread aborts
' are rethrown unchanged, and every other exception is wrapped in an ApplicationException that
' keeps the original as its inner exception.
Imports System.Data.SqlClient
Imports GalneVan.modGlobals

Partial Public NotInheritable Class clsDbPosProductMenu

    ' *******************************************************************************
    '  Fill Method (1 of 4)  - Fill Dataset with all records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As Data.DataSet)
        ' The trace object is created before the Try, so both Catch handlers below can report to
        ' it, and it is disposed at End Using whether the method returns or throws.
        Using Trace As New modPerformance.TraceObject
            Try
                ' There is no WHERE clause, so every row of the table is read, in whatever order
                ' the server returns them.
                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' A fresh connection is built from the shared g_strConnectionString for this call
                ' only, and End Using releases it even when Open or Fill throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Allows sixty seconds for the read instead of the SqlCommand default of
                        ' thirty.
                        scCommand.CommandTimeout = 60
                        Using daDataAdapter As New SqlDataAdapter(scCommand)
                            ' The adapter creates the PosProductMenu DataTable on first use.
                            ' Calling again with the same DataSet adds rows to that table rather
                            ' than replacing them, unless the table has a primary key, in which
                            ' case rows with a matching key are refreshed.
                            daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        End Using
                    End Using
                    ' Closing here covers the success path; on the error path the End Using
                    ' disposal closes the connection.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and then rethrown with a bare Throw, so it keeps its
                ' type and stack instead of being wrapped by the general handler below.
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other error, including connection and SQL failures, is logged, and the new
                ' exception text ends with the original message, which also stays available as
                ' InnerException.
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  FillSort Method (2 of 4)  - Fill Dataset with all records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   strOrderBy - Order By clause
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As Data.DataSet, ByVal strOrderBy As String)
        Using Trace As New modPerformance.TraceObject
            ' When strOrderBy is Nothing or empty, the statement ends in ORDER BY (SELECT NULL).
            ' The clause stays well formed but gives the server nothing to sort by, so rows arrive
            ' in no defined order, as in the unsorted Fill. With strOrderBy "[ProductMenuText]
            ' DESC", the statement ends in FROM [PosProductMenu] ORDER BY [ProductMenuText] DESC.
            Try
                ' strOrderBy is appended directly after the table name.
                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu] " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Connection handling is the same as in the unsorted Fill: the connection is
                ' opened here and released at End Using.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using daDataAdapter As New SqlDataAdapter(scCommand)
                            ' New rows are appended after any rows already in the DataTable, so
                            ' the sort holds across the whole table only when that table starts
                            ' empty.
                            daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Every overload uses this same message prefix, so searching the log for it finds
                ' failures from all of them.
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  Fill Method (3 of 4)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   aspParams - Parameters to filter output
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As Data.DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Holds one condition per parameter; the conditions are joined with AND further
                ' down.
                Dim arrConditions As New List(Of String)

                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' Each parameter's name also serves as the column name. "@ProductMenuPage" gives
                ' "[ProductMenuPage] = @ProductMenuPage", so every name must match a column of
                ' PosProductMenu or the server rejects the statement.
                For Each spParam As SqlParameter In aspParams
                    ' A name without the leading @ is refused before any SQL is sent. The
                    ' exception is thrown inside the Try, so the general Catch wraps it, and the
                    ' caller sees an ApplicationException whose inner exception carries this
                    ' message.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips @ from both ends of the name to form the bracketed column. The
                    ' value itself never enters the SQL text; only the placeholder does.
                    arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters the list stays empty and no WHERE is added, so this overload
                ' then returns every row, like the first Fill. With @ProductMenuPage and
                ' @ProductMenuParentGuid, the statement gets WHERE [ProductMenuPage] =
                ' @ProductMenuPage AND [ProductMenuParentGuid] = @ProductMenuParentGuid.
                If (arrConditions.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrConditions.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's own SqlParameter objects go into this command's collection.
                        ' SqlClient rejects a parameter that already belongs to another command's
                        ' collection, so callers need fresh parameter objects for each call.
                        scCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  FillSort Method (4 of 4)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   strOrderBy - Order By clause
    '   aspParams - Parameters to filter output
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Builds the same filter as the parameter Fill and then appends the sort, always
                ' in that order.
                Dim arrConditions As New List(Of String)

                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' The name check and equality condition are the same as in the unsorted parameter
                ' overload, including the empty-list case that yields no WHERE.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If (arrConditions.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrConditions.ToArray, " AND ")
                End If

                ' ORDER BY must follow the WHERE clause. strOrderBy becomes part of the statement
                ' text, so it has to be a valid sort list over the selected columns, such as
                ' "[ProductMenuPage], [ProductMenuYPos]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters are attached after the SQL text is final. The placeholder
                        ' names in the text and in the collection agree because both come from the
                        ' same parameter objects.
                        scCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Errors from a bad sort list and from bad parameter names both end up in this
                ' wrapped exception.
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  FillLike Method (1 of 2)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   aspParams - Parameters to filter output
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub FillLike(ByVal dsDataSet As Data.DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Conditions are gathered as in Fill, but the comparison operator is chosen per
                ' parameter.
                Dim arrConditions As New List(Of String)

                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' LIKE or = is chosen from the runtime type of each parameter's Value, not from
                ' its SqlDbType.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values use LIKE, so the caller supplies any wildcards. A Value of
                    ' "Cof%" for @ProductMenuText keeps rows whose text starts with "Cof", while
                    ' "Coffee" without a wildcard matches only text equal to it.
                    If (TypeOf spParam.Value Is String) Then
                        arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, such as an Integer for @ProductMenuPage or a Guid,
                        ' use =. DBNull.Value is not a String, so it lands here too, and under SQL
                        ' Server's default null handling "= NULL" matches no row.
                        arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Mixed filters are combined with AND, for example [ProductMenuText] LIKE
                ' @ProductMenuText AND [ProductMenuPage] = @ProductMenuPage.
                If (arrConditions.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrConditions.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The same parameter objects that chose the operators are sent as values,
                        ' so the placeholders all resolve.
                        scCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  FillLikeSort Method (2 of 2)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   strOrderBy - Order By clause
    '   aspParams - Parameters to filter output
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using Trace As New modPerformance.TraceObject
            Try
                Dim arrConditions As New List(Of String)

                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' LIKE or = is chosen per parameter exactly as in FillLike.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A string value containing % or _ acts as a pattern here, not as literal
                    ' text. Callers who need a literal match must escape those characters in the
                    ' value.
                    If (TypeOf spParam.Value Is String) Then
                        arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (arrConditions.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrConditions.ToArray, " AND ")
                End If

                ' As in FillSort, strOrderBy must follow the WHERE clause and be a valid sort
                ' list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Parameter ownership follows the same rule as the other filtered
                        ' overloads: each call needs its own SqlParameter objects.
                        scCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  Fill Method (1 of 2)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   guidProductMenuGuid - Primary key
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As Data.DataSet, ByVal guidProductMenuGuid As Guid)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Filters on the key column only. The Guid is sent as a parameter and is never
                ' placed in the SQL text.
                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu] " & _
                        "WHERE [ProductMenuGuid] = @ProductMenuGuid"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the uniqueidentifier type from the Guid. If no row
                        ' carries this value, Fill adds no rows and no error is raised.
                        scCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
                        Using daDataAdapter As New SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' A failure here, such as a connection error, surfaces as the same wrapped
                ' ApplicationException as in the other overloads.
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  FillSort Method (2 of 2)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   strOrderBy - Order By clause
    '   guidProductMenuGuid - Primary key
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As Data.DataSet, ByVal strOrderBy As String, ByVal guidProductMenuGuid As Guid)
        Using Trace As New modPerformance.TraceObject
            Try
                ' The key filter comes before ORDER BY, and strOrderBy must be a sort
                ' list or the statement fails.
                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu] " & _
                        "WHERE [ProductMenuGuid] = @ProductMenuGuid " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Uses the same key parameter as the Guid Fill. The ORDER BY only changes
                        ' the result when several rows share this ProductMenuGuid value.
                        scCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
                        Using daDataAdapter As New SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  Fill Method (1 of 4)  - Fill Dataset with all records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   scConnection - SqlConnection - Connection object to use.
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As Data.DataSet, ByVal scConnection As SqlConnection)
        ' This overload and those that follow use the caller's connection in place of
        ' g_strConnectionString, with otherwise the same SQL and error handling.
        Using Trace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' The caller's connection is neither opened, closed nor disposed here; the caller
                ' owns it. SqlDataAdapter.Fill opens a closed connection for the read and closes
                ' it afterwards, and it leaves an already open connection open.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        ' The command is given no Transaction. If the connection has a pending
                        ' local transaction, SqlClient refuses to run the command, and that error
                        ' arrives wrapped by the Catch below.
                        daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  FillSort Method (2 of 4)  - Fill Dataset with all records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   strOrderBy - Order By clause
    '   scConnection - SqlConnection - Connection object to use.
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        ' The ORDER BY text is built as in FillSort, including the (SELECT NULL) fallback when
        ' strOrderBy is empty.
        Using Trace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu] " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Only the command and adapter are disposed here; the connection stays with the
                ' caller in whatever state Fill left it.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  Fill Method (3 of 4)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   scConnection - SqlConnection - Connection object to use.
    '   aspParams - Parameters to filter output
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As Data.DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Conditions follow the same rules as the parameter Fill that opens its own
                ' connection.
                Dim arrConditions As New List(Of String)

                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' A name without the leading @ throws before the caller's connection is touched,
                ' so its state stays unchanged.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If (arrConditions.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrConditions.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter objects become part of this command's collection, as in the
                    ' other filtered overloads.
                    scCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  FillSort Method (4 of 4)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   strOrderBy - Order By clause
    '   scConnection - SqlConnection - Connection object to use.
    '   aspParams - Parameters to filter output
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Combines the caller's connection with both the equality filter and the sort.
                Dim arrConditions As New List(Of String)

                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' Each parameter adds one equality condition, named after its column without the
                ' @.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If (arrConditions.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrConditions.ToArray, " AND ")
                End If

                ' As in the other sorted overloads, the ORDER BY text follows the WHERE clause. It
                ' must be a sort list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The connection is left open or closed exactly as the caller passed it.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' *******************************************************************************
    '  FillLike Method (1 of 2)  - Fill Dataset with selected records
    ' Parameters:
    '   dsDataSet - Dataset to fill
    '   scConnection - SqlConnection - Connection object to use.
    '   aspParams - Parameters to filter output
    ' Return Value:
    '   None
    ' *******************************************************************************
    Friend Shared Sub FillLike(ByVal dsDataSet As Data.DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Same LIKE-or-= filter as FillLike, run on the caller's connection.
        Using Trace As New modPerformance.TraceObject
            Try
                Dim arrConditions As New List(Of String)

                Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], " & _
                        "[ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], " & _
                        "[ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
                        "[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], " & _
                        "[ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], " & _
                        "[ProductMenuBackgroundColor] " & _
                    "FROM [PosProductMenu]"

                ' The name check runs before any condition is built, so a bad name fails the call
                ' before anything is read.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A String value selects LIKE; any other type, DBNull included, selects =.
                    If (TypeOf spParam.Value Is String) Then
                        arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        arrConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (arrConditions.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrConditions.ToArray, " AND ")
                End If

                ' No ORDER BY is added, so rows come back in whatever order the server returns
                ' them.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        ' Rows are added to the PosProductMenu DataTable under the same
                        ' append-or-refresh rule as every other overload.
                        daDataAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Errors are logged to the trace and wrapped just as in the overloads that open
                ' their own connection.
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
