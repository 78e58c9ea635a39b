' Reads rows of the PosTillCountDenominations table (DenominationID, Name, Value, SortIndex) into
' DataSets through SqlClient. GetDataSet, GetRecord and GetRecordLike run on the caller's
' connection and transaction and return a new typed clsDsPosTillCountDenominations. The Fill
' family loads a caller-supplied DataSet instead, either over its own connection built from
' g_strConnectionString or over a connection the caller passes in without a transaction. The
' parameter-array overloads turn each SqlParameter's name into a column filter, and all filters
' are joined with AND. Like variants switch string values to LIKE, and Sort variants append ORDER
' BY. Each method records failures on a TraceObject, rethrows ThreadAbortException unchanged and
' wraps every other exception in an ApplicationException whose message names the method and table.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTillCountDenominations

#Region "Fill Methods"

#Region "GetDataSet Method"

    ''' <summary>
    ''' Gets PosTillCountDenominations records
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object</param>
    ''' <param name="stTransaction">The SqlTransaction object</param>
    ''' <param name="intDenominationID">Denomination ID (Primary Key)</param>
    ''' <returns>The PosTillCountDenominations records</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intDenominationID As Integer) As clsDsPosTillCountDenominations
        ' The trace object is disposed on every exit path, including the Return inside the nested
        ' Using blocks and both rethrow paths, and its Exception call records a failure before it
        ' propagates.
        Using objTrace As New TraceObject()

            Try
                '----- Create and Execute the command
                Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
                ' The command is bound to the caller's connection and transaction, so the select
                ' runs inside that transaction; the caller owns both, and nothing here closes the
                ' connection or commits or rolls back the transaction.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of thirty, before the query is
                    ' cancelled with a timeout error that the general handler below wraps.
                    cmdSelect.CommandTimeout = 60

                    ' AddWithValue on an Integer sends the value as SQL int, so the ID is compared
                    ' through a parameter and is never concatenated into the SQL text.
                    cmdSelect.Parameters.AddWithValue("@DenominationID", intDenominationID)

                    Using adpGet As New SqlDataAdapter(cmdSelect)
                        ' A new typed dataset is created on each call, so the caller gets only
                        ' this query's rows; when no row has the given ID the table is simply
                        ' empty and no exception is raised.
                        Dim dsDataSet As New clsDsPosTillCountDenominations()

                        ' Fill puts the rows into the dataset table named
                        ' PosTillCountDenominations, one DataRow per result row; a different name
                        ' would make Fill add a separate untyped table instead of filling the
                        ' typed one.
                        adpGet.Fill(dsDataSet, "PosTillCountDenominations")

                        ' Returning from inside the Using blocks disposes the adapter and command
                        ' first; the dataset itself is not disposed and stays usable by the
                        ' caller.
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so that it is traced
                ' but rethrown as is, which keeps it out of the ApplicationException wrapping; the
                ' runtime would re-raise it at the end of the catch anyway.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure, such as a SQL error, a timeout or a closed connection, is
                ' wrapped with the method and table names, and the original stays available as
                ' InnerException.
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region

#Region "GetRecord Method"

    ''' <summary>
    ''' Gets a PosTillCountDenominations record based on its primary key
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object</param>
    ''' <param name="stTransaction">The SqlTransaction object</param>
    ''' <param name="intDenominationID">Denomination ID (Primary Key)</param>
    ''' <returns>The PosTillCountDenominations record</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intDenominationID As Integer) As clsDsPosTillCountDenominations
        Using objTrace As New TraceObject()

            Try
                '----- Create and Execute the command
                Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
                ' Runs the same statement as GetDataSet under the same connection and transaction
                ' rules, and returns a new dataset holding whatever rows match the ID.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddWithValue("@DenominationID", intDenominationID)

                    Using adpGet As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTillCountDenominations()

                        adpGet.Fill(dsDataSet, "PosTillCountDenominations")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region

#Region "GetRecord Overload for (params SqlParameter[] )"

    ''' <summary>
    ''' GetRecord with Custom SqlParameter Array
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object</param>
    ''' <param name="stTransaction">The SqlTransaction object</param>
    ''' <param name="aspParams">Custom Parameters</param>
    ''' <returns>The specified PosTillCountDenominations record</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        Using objTrace As New TraceObject()

            Try
                Dim strSQL As String
                ' Collects one condition per parameter; the conditions are joined with AND, so a
                ' row must match every supplied column.
                Dim lsWHERE As New List(Of String)
                strSQL = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Build WHERE clause
                For Each objParam As SqlParameter In aspParams
                    ' Each parameter's name doubles as its column name, so it must carry the
                    ' leading '@' that the SQL placeholder needs. This ApplicationException is
                    ' thrown inside the Try, so the general handler below wraps it again and its
                    ' text follows the method prefix.
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends to get the column name, so "@SortIndex"
                        ' yields "[SortIndex] = @SortIndex"; only the name reaches the SQL text
                        ' and the value stays in the parameter.
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                ' With no parameters the list stays empty and no WHERE is added, so every row of
                ' the table is returned; with "@Name" and "@Value" the statement gains " WHERE
                ' [Name] = @Name AND [Value] = @Value".
                If lsWHERE.Count > 0 Then strSQL &= " WHERE " & Join(lsWHERE.ToArray, " AND ")
                '----- Create and Execute the command
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command, and a
                    ' SqlParameter can belong to only one collection at a time, so pass new
                    ' instances on each call rather than ones already added to another command.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adpGet As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTillCountDenominations()

                        adpGet.Fill(dsDataSet, "PosTillCountDenominations")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region

#Region "GetRecordLike Method"

    ''' <summary>
    ''' Gets PosTillCountDenominations records with fields like the parameter values
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object</param>
    ''' <param name="stTransaction">The SqlTransaction object</param>
    ''' <param name="aspParams">Custom Parameters</param>
    ''' <returns>The specified PosTillCountDenominations record</returns>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
        Using objTrace As New TraceObject()

            Try
                '----- Create the SQL Select statement
                Dim strSQL As String
                Dim lsWHERE As New List(Of String)
                strSQL = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Build WHERE clause
                For Each objParam As SqlParameter In aspParams
                    ' Uses the same naming rule and double wrapping of the error as the equality
                    ' overloads.
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    ElseIf TypeOf objParam.Value Is String Then
                        ' String values are compared with LIKE, so the caller puts any wildcards
                        ' in the value itself: "Fi%" matches names that begin with Fi, and a value
                        ' without wildcards behaves much like equality.
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
                    Else
                        ' Values that are not strings, Nothing included, fall through to an
                        ' equality test, so @Name = "Fi%" with @Value = 20 gives "WHERE [Name]
                        ' LIKE @Name AND [Value] = @Value".
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                ' As in GetRecord, no parameters means no WHERE clause, so all rows are returned.
                If lsWHERE.Count > 0 Then strSQL &= " WHERE " & Join(lsWHERE.ToArray, " AND ")
                '----- Create and Execute the command
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    ' The same ownership rule for the parameter objects applies as in GetRecord.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adpGet As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTillCountDenominations()

                        adpGet.Fill(dsDataSet, "PosTillCountDenominations")

                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region

#End Region

#Region "Fill Methods"

#Region "Fill DataSet"

    ''' <summary>
    ''' Fills a PosTillCountDenominations DataSet
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using objTrace As New TraceObject

            Try
                '----- Create the SQL Select statement
                Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Create a connection and execute the command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Each call opens its own connection from the global connection string and
                    ' runs without a transaction, so it is independent of any transaction the
                    ' caller holds.
                    scConnection.Open()

                    Using cmdSelect As New SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60

                        Using adpFill As New SqlDataAdapter(cmdSelect)
                            ' Rows go into the caller's dataset: an existing table of that name
                            ' receives them, otherwise Fill creates one. If that table has no
                            ' primary key, filling the same dataset twice appends duplicate rows.
                            adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                        End Using
                    End Using

                    ' Close is called explicitly, but the enclosing Using would also close the
                    ' connection on dispose, including when Fill throws.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Fills a PosTillCountDenominations DataSet with sorting
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="strOrderBy">Field(s) to sort by</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' strOrderBy is appended verbatim after ORDER BY, so it must be a complete ORDER BY list,
        ' for example "[SortIndex], [Name] DESC".
        Using objTrace As New TraceObject

            ' When strOrderBy is Nothing or empty, ORDER BY (SELECT NULL) is emitted instead,
            ' which keeps the statement valid while imposing no particular row order, for example
            ' "... FROM [PosTillCountDenominations] ORDER BY (SELECT NULL)".
            Try
                '----- Create the SQL Select statement
                Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '----- Create a connection and execute the command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60

                        Using adpFill As New SqlDataAdapter(cmdSelect)
                            ' Rows are added in the order the server returns them; whether that
                            ' order survives depends on the target table having no primary key
                            ' that merges rows already present.
                            adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

#End Region

#Region "Fill DataSet with params"

    ''' <summary>
    ''' Fill with Custom SqlParameter Array
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="aspParams">Custom Parameters</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim lsWHERE As New List(Of String)
                strSQL = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Build WHERE clause
                For Each objParam As SqlParameter In aspParams
                    ' The same rule applies as in GetRecord: names must start with '@' and give
                    ' the column name once '@' is trimmed.
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                ' With no parameters the statement reads the whole table, just like the
                ' parameterless Fill.
                If lsWHERE.Count > 0 Then strSQL &= " WHERE " & Join(lsWHERE.ToArray, " AND ")
                '----- Create a connection and execute the command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The SQL is built and every parameter name is checked before the connection
                    ' opens, so a bad name fails without a round trip to the server.
                    scConnection.Open()

                    Using cmdSelect As New SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60
                        ' These parameter objects become owned by this command's collection, so
                        ' each call needs fresh SqlParameter instances.
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using adpFill As New SqlDataAdapter(cmdSelect)
                            adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Fill with Custom SqlParameter Array with Sorting
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="strOrderBy">Field(s) to sort by</param>
    ''' <param name="aspParams">Custom Parameters</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim lsWHERE As New List(Of String)
                strSQL = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Build WHERE clause
                For Each objParam As SqlParameter In aspParams
                    ' Name validation and WHERE building match Fill with parameters.
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lsWHERE.Count > 0 Then strSQL &= " WHERE " & Join(lsWHERE.ToArray, " AND ")
                ' ORDER BY must follow WHERE, so it is appended only after the filter text is
                ' complete; "@Value" with strOrderBy "[SortIndex]" gives "... WHERE [Value] =
                ' @Value ORDER BY [SortIndex]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '----- Create a connection and execute the command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60
                        ' The parameters are added after the full statement is built; their names
                        ' must match the placeholders produced in the loop above.
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using adpFill As New SqlDataAdapter(cmdSelect)
                            adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' FillLike with Custom SqlParameter Array
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="aspParams">Custom Parameters</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject

            Try
                '----- Create the SQL Select statement
                Dim strSQL As String
                Dim lsWHERE As New List(Of String)
                strSQL = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Build WHERE clause
                For Each objParam As SqlParameter In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    ElseIf TypeOf objParam.Value Is String Then
                        ' The same LIKE-versus-equality choice as GetRecordLike, but the rows go
                        ' into the caller's dataset over a new connection that has no transaction.
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
                    Else
                        ' Because this test is on the value's type, a numeric column that is given
                        ' a string value is compared with LIKE.
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                ' Without parameters FillLike behaves exactly like the parameterless Fill.
                If lsWHERE.Count > 0 Then strSQL &= " WHERE " & Join(lsWHERE.ToArray, " AND ")
                '----- Create a connection and execute the command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using adpFill As New SqlDataAdapter(cmdSelect)
                            adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' FillLike with Custom SqlParameter Array with Sorting
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="strOrderBy">Field(s) to sort by</param>
    ''' <param name="aspParams">Custom Parameters</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject

            Try
                '----- Create the SQL Select statement
                Dim strSQL As String
                Dim lsWHERE As New List(Of String)
                strSQL = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Build WHERE clause
                For Each objParam As SqlParameter In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    ElseIf TypeOf objParam.Value Is String Then
                        ' String values again select LIKE, so wildcards come from the caller's
                        ' values.
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
                    Else
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lsWHERE.Count > 0 Then strSQL &= " WHERE " & Join(lsWHERE.ToArray, " AND ")
                ' The LIKE and equality conditions come first and the ordering last, so "@Name" =
                ' "Fi%" with "[SortIndex]" gives "... WHERE [Name] LIKE @Name ORDER BY
                ' [SortIndex]"; an empty order falls back to (SELECT NULL).
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '----- Create a connection and execute the command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using adpFill As New SqlDataAdapter(cmdSelect)
                            adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

#End Region

#Region "Fill DataSet (with Primary Keys)"

    ''' <summary>
    ''' Fills a PosTillCountDenominations DataSet based on its primary key
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="intDenominationID">the primary key of the search</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
                           ByVal intDenominationID As Integer)
        Using objTrace As New TraceObject

            ' Unlike GetRecord, this overload opens its own connection and fills the caller's
            ' dataset instead of returning a new one.
            Try
                '----- Create the SQL Select statement
                Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
                '----- Create a connection and execute the command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60

                        ' The Integer key is sent as SQL int, and only rows whose DenominationID
                        ' equals it are loaded.
                        cmdSelect.Parameters.AddWithValue("@DenominationID", intDenominationID)

                        Using adpFill As New SqlDataAdapter(cmdSelect)
                            ' A caller can pass a dataset that already holds the table; the
                            ' matching rows are added to it, and if the table has a primary key
                            ' they refresh any existing row with the same key.
                            adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Fills a PosTillCountDenominations DataSet based on its primary key with Sorting
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="strOrderBy">Field(s) to sort by</param>
    ''' <param name="intDenominationID">the primary key of the search</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String,
                               ByVal intDenominationID As Integer)
        Using objTrace As New TraceObject

            ' The ORDER BY is appended after the fixed key filter, and an empty strOrderBy again
            ' becomes (SELECT NULL).
            Try
                '----- Create the SQL Select statement
                Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '----- Create a connection and execute the command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60

                        cmdSelect.Parameters.AddWithValue("@DenominationID", intDenominationID)

                        Using adpFill As New SqlDataAdapter(cmdSelect)
                            adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

#End Region

#Region "Fill DataSet with existing SqlConnection"

    ''' <summary>
    ''' Fills a PosTillCountDenominations DataSet using an existing SqlConnection
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="scConnection">The SqlConnection object</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
                           ByVal scConnection As SqlConnection)
        Using objTrace As New TraceObject

            ' The caller's connection is used with no transaction set. SqlDataAdapter.Fill opens a
            ' closed connection and closes it again afterwards, and it leaves an already open one
            ' open. If that connection has a pending local transaction, SqlClient rejects a
            ' command that has none, so transactional reads belong in GetRecord.
            Try
                '----- Create the SQL Select statement
                Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Execute the command
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using adpFill As New SqlDataAdapter(cmdSelect)
                        ' Fills the whole table into the caller's dataset; nothing here disposes
                        ' the caller's connection.
                        adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Fills a PosTillCountDenominations DataSet using an existing SqlConnection with Sorting
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="strOrderBy">Field(s) to sort by</param>
    ''' <param name="scConnection">The SqlConnection object</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String,
                               ByVal scConnection As SqlConnection)
        Using objTrace As New TraceObject

            ' Applies the same connection rules as the overload above, with the ORDER BY fallback
            ' to (SELECT NULL) when strOrderBy is Nothing or empty.
            Try
                '----- Create the SQL Select statement
                Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]" &
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '----- Execute the command
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using adpFill As New SqlDataAdapter(cmdSelect)
                        ' Rows arrive in the requested order and are added to the existing or
                        ' newly created table in the caller's dataset.
                        adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Fill with Custom SqlParameter Array and an existing SqlConnection
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled</param>
    ''' <param name="scConnection">The SqlConnection object</param>
    ''' <param name="aspParams">Custom Parameters</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
                           ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject

            ' Combines the parameter filtering of Fill with parameters with the caller-owned
            ' connection of the overload above; the same rules for names, parameter ownership and
            ' transactions apply.
            Try
                Dim strSQL As String
                Dim lsWHERE As New List(Of String)
                strSQL = "SELECT [DenominationID], [Name], [Value], [SortIndex] " &
                    "FROM [PosTillCountDenominations]"
                '----- Build WHERE clause
                For Each objParam As SqlParameter In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        lsWHERE.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                ' With no parameters this matches Fill with an existing connection and returns
                ' every row.
                If lsWHERE.Count > 0 Then strSQL &= " WHERE " & Join(lsWHERE.ToArray, " AND ")
                '----- Execute the command
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' After this call the caller's SqlParameter objects belong to this command's
                    ' collection and cannot be added to another one.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adpFill As New SqlDataAdapter(cmdSelect)
                        ' Fill opens the caller's connection only if it is closed and restores
                        ' that state afterwards, so a connection the caller has opened stays open
                        ' for later calls.
                        adpFill.Fill(dsDataSet, "PosTillCountDenominations")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

#End Region

#End Region

End Class
