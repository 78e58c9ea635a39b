' Reads rows of the PosKitItemExclude table over a caller-supplied SqlConnection into new
' clsDtPosKitItemExclude or clsDsPosKitItemExclude containers. Every method builds the same
' six-column SELECT and may add a WHERE clause, taken either from the names of the caller's
' SqlParameter objects or from a single Guid ID. It may then append raw ORDER BY text before
' filling the container through a SqlDataAdapter. The variants differ only in container type, in
' whether string values are compared with LIKE, in whether a sort is applied, and in whether the
' filter is a parameter list or an ID. Each call runs inside a modPerformance.TraceObject and
' passes failures to it. Failures are rethrown as ApplicationException, except
' ThreadAbortException, which passes through unwrapped. No state is kept between calls, and the
' connection stays the caller's.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosKitItemExclude

#Region "Select"
    ''' <summary>
    ''' Gets all rows in the table that match the specified values with a specified sort order
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">The params to filter by.</param>
    ''' <returns>The DataTable containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItemExclude
        ' The TraceObject spans the whole call. Both Catch blocks hand it the exception before the
        ' Using block disposes it, so it sees every failure before the method exits.
        Using t As New modPerformance.TraceObject()
            Try
                ' Each filter parameter becomes an equality test on the column named by the
                ' parameter without its '@'. For example, @ProductCode and
                ' @PosKitItemExcludeIsActive give WHERE [ProductCode] = @ProductCode AND
                ' [PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive. With no parameters the
                ' WHERE clause is left off and every row is returned.
                Dim strFrom As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                Dim alCriteria As New List(Of String)
                For Each prmParam As SqlParameter In aspParams
                    ' Names are checked before any SQL is sent. This throw is inside the Try, so
                    ' the general Catch below wraps it in a second ApplicationException whose
                    ' message starts with the method prefix and then repeats this text.
                    If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmParam.ParameterName)

                    ' Trim strips '@' from both ends of the name. The parameter name itself stays
                    ' in the SQL text, so the placeholder binds to the same SqlParameter added by
                    ' AddRange below. A bracketed name that is not a column of PosKitItemExclude
                    ' makes the server reject the query, and that error also arrives wrapped.
                    alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] = " + prmParam.ParameterName)
                Next

                If alCriteria.Count > 0 Then
                    ' Join here is the Visual Basic Strings.Join. Criteria are combined with AND,
                    ' so a row must satisfy every supplied parameter to be returned.
                    strFrom = strFrom + " WHERE " + Join(alCriteria.ToArray(), " AND ")
                End If
                ' strOrderBy is appended as SQL text, not as a parameter. It must be a valid ORDER
                ' BY list such as "[ProductCode], [PosKitItemExcludeCreated] DESC".
                ' The clause has to come after
                ' the WHERE clause, which is why it is appended last.
                strFrom = strFrom + " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' By now an empty or Nothing strOrderBy has become ORDER BY (SELECT NULL). SQL
                ' Server accepts this as a complete clause that imposes no order, so rows then
                ' come back in whatever order the server produces.
                Using cmdCommand As New SqlCommand(strFrom, scConnection)
                    ' The timeout is in seconds. A query that runs longer raises a SqlException,
                    ' which the general Catch reports and wraps.
                    cmdCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects join this command's collection.
                    ' ADO.NET refuses to add a parameter already held by another command's
                    ' collection, so callers should create fresh parameter objects for each call.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtTable As New clsDtPosKitItemExclude
                        ' Fill opens scConnection if it is closed and closes it again afterwards;
                        ' an open connection is left open. A filter that matches nothing yields an
                        ' empty table, not an error or Nothing.
                        adpAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ' ThreadAbortException is caught on its own so it is reported and rethrown as is,
                ' rather than wrapped in an ApplicationException. The runtime would re-raise it at
                ' the end of the Catch block in any case.
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                ' The original exception becomes the InnerException, and its message is also
                ' appended to this one for logs that show only the outer message.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets all rows in the table that match the specified values
    ''' </summary>
    ''' <returns>The DataTable containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItemExclude
        ' Follows the same build-fill-wrap flow as GetDataTableSort, but adds no ORDER BY and lets
        ' string values match by pattern.
        Using t As New modPerformance.TraceObject()
            Try
                Dim strFrom As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                Dim alCriteria As New List(Of String)
                For Each prmParam As SqlParameter In aspParams
                    If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmParam.ParameterName)

                    ' The operator depends on the runtime type of Value, not on SqlDbType. For
                    ' example, @ProductCode = "AB%" gives [ProductCode] LIKE @ProductCode and
                    ' matches codes beginning with AB. A Guid or Boolean value gives =. A DBNull
                    ' value is not a String, so it takes the = branch, which matches no rows under
                    ' SQL Server's default ANSI_NULLS setting.
                    If TypeOf (prmParam.Value) Is String Then
                        ' Wildcards come only from the caller's value, and nothing is escaped, so
                        ' a literal % or _ in a string also acts as a wildcard. A string without
                        ' either character behaves like an equality test.
                        alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] LIKE " + prmParam.ParameterName)
                    Else
                        alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] = " + prmParam.ParameterName)
                    End If
                Next

                If alCriteria.Count > 0 Then
                    strFrom = strFrom + " WHERE " + Join(alCriteria.ToArray(), " AND ")
                End If

                ' No ORDER BY is appended in this method, so callers must not rely on the row
                ' order.
                Using cmdCommand As New SqlCommand(strFrom, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' As elsewhere, the caller's parameter objects are attached to this command,
                    ' so the same objects cannot be passed to a second call.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtTable As New clsDtPosKitItemExclude
                        adpAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets all rows in the table that match the specified values with a specified sort order
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <returns>The DataTable containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItemExclude
        ' Combines the LIKE-or-equals filter of GetDataTableLike with the raw ORDER BY text of
        ' GetDataTableSort.
        Using t As New modPerformance.TraceObject()
            Try
                Dim strFrom As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                Dim alCriteria As New List(Of String)
                For Each prmParam As SqlParameter In aspParams
                    If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmParam.ParameterName)

                    ' Strings become LIKE tests and all other values become equality tests. For
                    ' example, @PosKitItemID with a Guid value gives [PosKitItemID] =
                    ' @PosKitItemID.
                    If TypeOf (prmParam.Value) Is String Then
                        alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] LIKE " + prmParam.ParameterName)
                    Else
                        alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] = " + prmParam.ParameterName)
                    End If
                Next

                If alCriteria.Count > 0 Then
                    strFrom = strFrom + " WHERE " + Join(alCriteria.ToArray(), " AND ")
                End If
                ' strOrderBy is raw ORDER BY text and must follow the WHERE clause.
                strFrom = strFrom + " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The command text ends in strOrderBy, or in (SELECT NULL) when none is given. A
                ' malformed order list is rejected by the server at Fill time and surfaces as a
                ' wrapped ApplicationException.
                Using cmdCommand As New SqlCommand(strFrom, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtTable As New clsDtPosKitItemExclude
                        adpAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets the PosKitItemExclude specified.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="guidPosKitItemExcludeID">The identifier.</param>
    ''' <returns>The record.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidPosKitItemExcludeID As Guid) As clsDtPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' The ID is always sent as a parameter, so this overload needs no name check. The
                ' table holds the rows whose PosKitItemExcludeID equals the value, and is empty
                ' when none does.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, which maps to
                    ' uniqueidentifier.
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtTable As New clsDtPosKitItemExclude

                        ' No check on the row count is made, so callers must test for an empty
                        ' table themselves.
                        adpAdapter.Fill(dtTable)

                        Return dtTable
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets the PosKitItemExclude specified.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="guidPosKitItemExcludeID">The identifier.</param>
    ''' <returns>The record.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosKitItemExcludeID As Guid) As clsDtPosKitItemExclude
        ' Sorting applies only among rows that share this one ID. When no order is given, the
        ' (SELECT NULL) placeholder keeps the clause valid.
        Using t As New modPerformance.TraceObject()
            Try
                ' strOrderBy follows the WHERE clause as raw SQL text.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' Only the ID is parameterized. The order text is part of the command string,
                    ' so the caller must build it from trusted column names.
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtTable As New clsDtPosKitItemExclude

                        adpAdapter.Fill(dtTable)

                        Return dtTable
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets all records from the PosKitItemExclude table.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>The DataSet containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' With no WHERE clause and no parameters, every row of PosKitItemExclude is loaded
                ' into memory.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude

                        ' Fill with a table name puts the rows into the DataSet table called
                        ' PosKitItemExclude, creating that table if the DataSet has none. Callers
                        ' read the rows through that name.
                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                ' This prefix is shared by all the DataSet overloads, so the message alone does
                ' not tell which one failed.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets all records from the PosKitItemExclude table.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>The DataSet containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' With no WHERE clause, ORDER BY follows FROM directly. An empty strOrderBy falls
                ' back to (SELECT NULL), leaving the order undefined.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude


                        ' The rows land in the same named table as in GetDataSet, only ordered.
                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets records from the PosKitItemExclude table according to the specified filter.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">The params to filter by.</param>
    ''' <returns>The DataSet containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' Runs the same name-to-column equality filter as GetDataTableSort, but returns a
                ' DataSet with no sort.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                Dim alCriteria As New List(Of String)

                For Each prmParam As SqlParameter In aspParams
                    If Not prmParam.ParameterName.StartsWith("@") Then

                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmParam.ParameterName)
                    End If
                    ' For example, a single parameter @PosKitItemID gives WHERE [PosKitItemID] =
                    ' @PosKitItemID. Passing Nothing as the whole array makes the loop fail, and
                    ' that failure is wrapped like any other.
                    alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] = " + prmParam.ParameterName)
                Next

                If alCriteria.Count > 0 Then
                    ' The criteria text appears in the same order as the parameters. That order
                    ' only affects the generated SQL, not which rows match.
                    strCommand = strCommand + " WHERE " + Join(alCriteria.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The parameters must be added after validation, so the check above has passed
                    ' for every one of them before any is attached.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets records from the PosKitItemExclude table according to the specified filter.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">The params to filter by.</param>
    ''' <returns>The DataSet containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' Equality filter plus raw ORDER BY; the clauses are appended in SELECT, WHERE,
                ' ORDER BY order.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                Dim alCriteria As New List(Of String)

                For Each prmParam As SqlParameter In aspParams
                    If Not prmParam.ParameterName.StartsWith("@") Then

                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmParam.ParameterName)
                    End If
                    ' Each criterion is named after its parameter. For example, @ProductCode =
                    ' "X1" becomes [ProductCode] = @ProductCode, an exact match even though the
                    ' value is a string.
                    alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] = " + prmParam.ParameterName)
                Next

                If alCriteria.Count > 0 Then
                    strCommand = strCommand + " WHERE " + Join(alCriteria.ToArray, " AND ")
                End If
                ' Appended after the WHERE clause; strOrderBy must be an ORDER BY list.
                strCommand = strCommand + " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The parameter values travel separately from the command text. Only the
                    ' column names derived from ParameterName and the order text are spliced into
                    ' the SQL.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets records from the PosKitItemExclude table according to the specified filter.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">The params to filter by. Accepts wildcards.</param>
    ''' <returns>The DataSet containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' Runs the same flow as GetDataTableLike, but fills a DataSet table named
                ' PosKitItemExclude.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                Dim alCriteria As New List(Of String)

                For Each prmParam As SqlParameter In aspParams
                    If Not prmParam.ParameterName.StartsWith("@") Then

                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmParam.ParameterName)
                    End If
                    ' Pass some parameters as-is, letting the caller set the wildcards
                    If TypeOf (prmParam.Value) Is String Then
                        ' A string value such as "%55" gives [ProductCode] LIKE @ProductCode and
                        ' matches any code ending in 55. An empty string matches only empty
                        ' values.
                        alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] LIKE " + prmParam.ParameterName)
                    Else
                        ' Non-string values such as Guid, Boolean or DateTime fall here and must
                        ' match exactly.
                        alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] = " + prmParam.ParameterName)
                    End If
                Next

                If alCriteria.Count > 0 Then
                    strCommand = strCommand + " WHERE " + Join(alCriteria.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' Attaching these objects ties them to this command, so they cannot be reused
                    ' in a second call.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets records from the PosKitItemExclude table according to the specified filter.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">The params to filter by. Accepts wildcards.</param>
    ''' <returns>The DataSet containing the data.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' Combines the LIKE-or-equals filter with caller-supplied order text, and fills a
                ' DataSet instead of a DataTable.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                Dim alCriteria As New List(Of String)

                For Each prmParam As SqlParameter In aspParams
                    If Not prmParam.ParameterName.StartsWith("@") Then

                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmParam.ParameterName)
                    End If
                    ' Pass some parameters as-is, letting the caller set the wildcards
                    If TypeOf (prmParam.Value) Is String Then
                        ' The type test looks at Value at call time. A parameter whose Value is
                        ' set after construction behaves according to that final value.
                        alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] LIKE " + prmParam.ParameterName)
                    Else
                        ' For example, @PosKitItemExcludeIsActive = True gives
                        ' [PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive.
                        alCriteria.Add("[" + prmParam.ParameterName.Trim("@"c) + "] = " + prmParam.ParameterName)
                    End If
                Next

                If alCriteria.Count > 0 Then
                    strCommand = strCommand + " WHERE " + Join(alCriteria.ToArray, " AND ")
                End If
                ' ORDER BY has to follow the WHERE clause.
                strCommand = strCommand + " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' For example, strOrderBy "[PosKitItemExcludeModified] DESC" puts the most
                ' recently modified matches first.
                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets the PosKitItemExclude specified.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="guidPosKitItemExcludeID">The identifier.</param>
    ''' <returns>The record.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidPosKitItemExcludeID As Guid) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' Runs the ID lookup of GetDataTable, but returns the rows in a DataSet table
                ' named PosKitItemExclude.
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The Guid is bound as uniqueidentifier. A Guid.Empty argument is sent like
                    ' any other value and simply matches whatever rows carry it.
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude

                        ' When no row has the ID, the DataSet still contains a PosKitItemExclude
                        ' table, which is empty.
                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets the PosKitItemExclude specified.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="guidPosKitItemExcludeID">The identifier.</param>
    ''' <returns>The record.</returns>
    ''' <exception cref="ApplicationException">If database operation fails.</exception>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosKitItemExcludeID As Guid) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                ' Only the ID is parameterized; the order text is concatenated into the command
                ' string. An empty strOrderBy becomes (SELECT NULL).
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude

                        ' Any ordering is kept in the DataSet table's row order as the adapter
                        ' read it.
                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the same ID lookup as GetDataSet(scConnection, guidPosKitItemExcludeID) and returns a
    ''' whole DataSet, not a single row. The only difference is the GetRecord prefix in the wrapped
    ''' error message. Callers must check the row count of the PosKitItemExclude table themselves,
    ''' since an unknown ID yields an empty table rather than Nothing or an error.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidPosKitItemExcludeID As Guid) As clsDsPosKitItemExclude
        Using t As New modPerformance.TraceObject()
            Try
                Dim strCommand As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using cmdCommand As New SqlCommand(strCommand, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' As in the other ID lookups, the Guid is passed by AddWithValue, so its SQL
                    ' type is inferred as uniqueidentifier.
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosKitItemExclude

                        ' Fill opens and closes the connection itself only if the caller left it
                        ' closed.
                        adpAdapter.Fill(dsDataSet, "PosKitItemExclude")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ' ThreadAbortException is logged and rethrown unwrapped, as in every other method
                ' here.
                t.Exception(ex)
                Throw
            Catch ex As Exception
                t.Exception(ex)
                ' The inner exception keeps the SqlException details, such as error number and
                ' server message, for callers that need them.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " + ex.Message, ex)
            End Try
        End Using
    End Function
#End Region


End Class
