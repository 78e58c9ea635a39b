' Reads rows from the PosMarkdownBarcodes table through a connection and transaction supplied by
' the caller, and returns them as one typed row, a typed data table or a typed data set. Each
' method builds a SELECT of ID, Barcode, Amount and Enabled. Some methods add a WHERE clause,
' built either from an ID or from the names of the SqlParameters passed in. The Sort methods add
' an ORDER BY text, which must first pass CheckedOrderBy because it is placed directly into the
' SQL. Each method reports failures to a modPerformance.TraceObject, then rethrows
' ThreadAbortException unchanged and wraps any other error in an ApplicationException. None of
' these methods commits, rolls back or disposes the connection or transaction, so those stay the
' caller's responsibility.
Option Explicit On
Option Infer Off
Option Strict Off

Partial Public NotInheritable Class clsDbPosMarkdownBarcodes

    '''<summary>Get Singe Data Row from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, _
                                          ByVal stTransaction As SqlClient.SqlTransaction, _
                                          ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosMarkdownBarcodes
        ' The trace object is created outside the Try, so both Catch blocks can report to it, and
        ' the Using disposes it on every exit path, including a rethrow.
        Using otiData As New modPerformance.TraceObject
            ' Starts as Nothing, so a filter that matches no row gives a Nothing return instead of
            ' an exception; callers must check for Nothing.
            Dim oaiResult As clsDrPosMarkdownBarcodes = Nothing
            Try
                'Build SQL command
                Dim strSQL As String
                ' A parameter's name does two jobs: it is the placeholder, and with its '@'
                ' removed it is the column name. For example, "@Barcode" produces "[Barcode] LIKE
                ' @Barcode".
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                'Prepare statement
                strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                'Add parameters
                For Each aspParam In aspParams
                    ' Names without '@' are rejected before any SQL is sent. The throw is inside
                    ' the Try, so the caller receives it wrapped in the outer
                    ' ApplicationException. Trim removes '@' from both ends of the name.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' String values are compared with LIKE, so callers can pass wildcard patterns.
                    ' For example, @Barcode = "40%" together with @Enabled = True gives "WHERE
                    ' [Barcode] LIKE @Barcode AND [Enabled] = @Enabled". Values of any other type
                    ' are compared with "=".
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' When no parameters are passed, no WHERE clause is added and the whole table is
                ' read. This method then returns whichever row the server delivers first, because
                ' no ORDER BY is given.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Allows 60 seconds before the command times out. The command is enlisted in
                    ' stTransaction, which must belong to scConnection. The same SqlParameter
                    ' objects are then attached to this command, so each one must not already
                    ' belong to another command's parameter collection.
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddRange(aspParams)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        ' A fresh typed table is used for every call. The Using disposes it once
                        ' the first row has been taken from it.
                        Using dtData As New clsDtPosMarkdownBarcodes
                            damAdapter.Fill(dtData)
                            ' Only the first matching row is kept, even when several rows match.
                            ' With Option Strict Off, the DataRow is converted to
                            ' clsDrPosMarkdownBarcodes at run time, so the conversion depends on
                            ' the typed table producing rows of that type.
                            If dtData.Rows.Count > 0 Then oaiResult = dtData.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' The abort is recorded and then rethrown as it is, so it keeps its own type and
                ' is not converted into an ApplicationException.
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                ' The original exception is kept as InnerException, and its message is added to
                ' the text, so the SQL Server error is still visible to the caller.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception occurred. The result is either the first row or
            ' Nothing.
            Return oaiResult
        End Using
    End Function


    '''<summary>Get Singe Data Row from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal stTransaction As SqlClient.SqlTransaction, _
                                      ByVal intID As Integer) As clsDrPosMarkdownBarcodes
        ' Same flow as GetDataRowLike, but the filter is fixed to the ID column and passed as a
        ' parameter, so no SQL text is built from caller input.
        Using otiData As New modPerformance.TraceObject
            ' Stays Nothing when no row has the given ID.
            Dim oaiResult As clsDrPosMarkdownBarcodes = Nothing
            Try
                'Prepare statement
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' AddWithValue on the next lines infers an Int parameter type from the Integer
                    ' argument.
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddWithValue("@ID", intID)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Using dtData As New clsDtPosMarkdownBarcodes
                            damAdapter.Fill(dtData)
                            ' If more than one row has the ID, only the first one delivered is
                            ' returned.
                            If dtData.Rows.Count > 0 Then oaiResult = dtData.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                ' Wrapping keeps the ADO.NET error as the inner exception for callers who log the
                ' whole chain.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return oaiResult
        End Using
    End Function


    '''<summary>Get Data Table from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal stTransaction As SqlClient.SqlTransaction) As clsDtPosMarkdownBarcodes
        ' Reads every row with no filter or ordering, so row order is whatever the server returns.
        Using otiData As New modPerformance.TraceObject
            Try
                'Prepare statement
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The command and adapter are disposed when the Return leaves their Using
                    ' blocks, but the table is not, because it passes to the caller.
                    cmdCommand.CommandTimeout = 60
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dtData As New clsDtPosMarkdownBarcodes
                        ' Fill adds one row per result row. If the table is empty, an empty table
                        ' is returned, not Nothing.
                        damAdapter.Fill(dtData)
                        Return dtData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Table from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction) As clsDtPosMarkdownBarcodes
        ' strOrderBy becomes SQL text because ORDER BY cannot take a parameter, so it is validated
        ' while the string is built. A rejected value throws ArgumentException inside the Try, and
        ' the general Catch then wraps it.
        Using otiData As New modPerformance.TraceObject
            Try
                'Prepare statement
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] ORDER BY " & CheckedOrderBy(strOrderBy)
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The command timeout is 60 seconds, the same as every other query in this
                    ' class.
                    cmdCommand.CommandTimeout = 60
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dtData As New clsDtPosMarkdownBarcodes
                        damAdapter.Fill(dtData)
                        ' Rows arrive in the order given by the validated ORDER BY. For example,
                        ' "[Amount] DESC, ID" sorts by amount, highest first, then by ID.
                        Return dtData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Table from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal stTransaction As SqlClient.SqlTransaction, _
                                        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosMarkdownBarcodes
        ' Same parameter-driven WHERE as the Like variants, except that every value uses "=" here,
        ' strings included. Passing "40%" therefore matches only the literal text, not a pattern.
        Using otiData As New modPerformance.TraceObject
            Try
                'Build SQL command
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                'Prepare statement
                strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                'Add parameters
                For Each aspParam In aspParams
                    ' The '@' check comes before any text is added, so a bad name stops the query
                    ' before it reaches the server.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' With several parameters, the conditions are joined with AND, so a row must
                ' satisfy every one of them. With none, the full table is returned.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddRange(aspParams)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dtData As New clsDtPosMarkdownBarcodes
                        ' Fill leaves the table empty when nothing matches, so callers test
                        ' Rows.Count rather than testing for Nothing.
                        damAdapter.Fill(dtData)
                        Return dtData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                ' The same wrapping as above. The inner exception carries the original error.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Table from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosMarkdownBarcodes
        ' Combines the equality filter with a validated sort order.
        Using otiData As New modPerformance.TraceObject
            Try
                'Build SQL command
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                'Prepare statement
                strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                'Add parameters
                For Each aspParam In aspParams
                    ' The name is checked first because the column name comes from the parameter
                    ' name.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' The WHERE clause must be added before the ORDER BY below, because SQL requires
                ' that order of clauses.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                ' CheckedOrderBy runs here, after the filter text is built but before any database
                ' call. An invalid sort text fails without contacting the server.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddRange(aspParams)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dtData As New clsDtPosMarkdownBarcodes
                        damAdapter.Fill(dtData)
                        ' The returned table belongs to the caller, who is responsible for its
                        ' lifetime.
                        Return dtData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Table from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosMarkdownBarcodes
        ' Same filter rule as GetDataRowLike: LIKE for string values and "=" for everything else.
        ' Here every matching row is returned in a table, instead of only the first row.
        Using otiData As New modPerformance.TraceObject
            Try
                'Build SQL command
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                'Prepare statement
                strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                'Add parameters
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The choice depends on the run-time type of Value, not on SqlDbType, so a
                    ' string held in a parameter typed as another SqlDbType still gets LIKE.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' An empty parameter list leaves the query unfiltered.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddRange(aspParams)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dtData As New clsDtPosMarkdownBarcodes
                        damAdapter.Fill(dtData)
                        ' The table is returned undisposed. The command and adapter are released
                        ' as the Using blocks unwind.
                        Return dtData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Table from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                                ByVal scConnection As SqlClient.SqlConnection, _
                                                ByVal stTransaction As SqlClient.SqlTransaction, _
                                                ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosMarkdownBarcodes
        ' Pattern filtering combined with a validated ORDER BY, so wildcard matches can come back
        ' sorted.
        Using otiData As New modPerformance.TraceObject
            Try
                'Build SQL command
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                'Prepare statement
                strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                'Add parameters
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' String values become LIKE conditions, so "%" and "_" inside them act as
                    ' wildcards.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND before the sort clause is added.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                ' The sort text is validated here. A failure is wrapped by the general Catch, like
                ' any other error.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddRange(aspParams)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dtData As New clsDtPosMarkdownBarcodes
                        damAdapter.Fill(dtData)
                        ' Rows are in the order set by ORDER BY, and an empty table is returned if
                        ' nothing matched.
                        Return dtData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Table from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal stTransaction As SqlClient.SqlTransaction, _
                                        ByVal intID As Integer) As clsDtPosMarkdownBarcodes
        ' Integer overload, chosen when the third argument is an ID and not SqlParameters. It
        ' returns a table that holds zero or more rows with that ID.
        Using otiData As New modPerformance.TraceObject
            Try
                'Prepare statement
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Same 60-second timeout as the other queries.
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddWithValue("@ID", intID)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dtData As New clsDtPosMarkdownBarcodes
                        damAdapter.Fill(dtData)
                        ' Unlike GetDataRow, this returns the whole table even when it is empty.
                        Return dtData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Table from PosMarkdownBarcodes</summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                                            ByVal intID As Integer) As clsDtPosMarkdownBarcodes
        ' Filters on the ID parameter, then sorts by the validated order. This is useful only when
        ' several rows can share an ID.
        Using otiData As New modPerformance.TraceObject
            Try
                'Prepare statement
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID ORDER BY " & CheckedOrderBy(strOrderBy)
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The ORDER BY text was already checked when strSQL was built, before this
                    ' command was created.
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddWithValue("@ID", intID)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dtData As New clsDtPosMarkdownBarcodes
                        damAdapter.Fill(dtData)
                        ' The table passes to the caller undisposed.
                        Return dtData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Set from PosMarkdownBarcodes</summary>
    ''' <remarks>For compatibilty with Strong Typed Data Sets</remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal stTransaction As SqlClient.SqlTransaction) As clsDsPosMarkdownBarcodes
        ' Fills a typed data set instead of a lone table, for callers that need the data-set form.
        ' The query is unfiltered.
        Using otiData As New modPerformance.TraceObject
            Try
                'Prepare statement
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout matches the table-returning methods.
                    cmdCommand.CommandTimeout = 60
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dsData As New clsDsPosMarkdownBarcodes
                        ' Fill loads the rows into the data set's table named
                        ' "PosMarkdownBarcodes", creating that table only if the data set does not
                        ' already define it.
                        damAdapter.Fill(dsData, "PosMarkdownBarcodes")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                ' Wrapping keeps the original error as InnerException.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Set from PosMarkdownBarcodes</summary>
    ''' <remarks>For compatibilty with Strong Typed Data Sets</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlClient.SqlConnection, _
                                          ByVal stTransaction As SqlClient.SqlTransaction) As clsDsPosMarkdownBarcodes
        ' Data-set form of GetDataTableSort. The sort text is checked before the command exists.
        Using otiData As New modPerformance.TraceObject
            Try
                'Prepare statement
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] ORDER BY " & CheckedOrderBy(strOrderBy)
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dsData As New clsDsPosMarkdownBarcodes
                        ' Rows land in the "PosMarkdownBarcodes" table in ORDER BY sequence.
                        damAdapter.Fill(dsData, "PosMarkdownBarcodes")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Get Data Set from PosMarkdownBarcodes</summary>
    ''' <remarks>For compatibilty with Strong Typed Data Sets</remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal stTransaction As SqlClient.SqlTransaction, _
                                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosMarkdownBarcodes
        ' Data-set form of the equality filter. String values are matched exactly, without LIKE.
        Using otiData As New modPerformance.TraceObject
            Try
                'Build SQL command
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                'Prepare statement
                strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                'Add parameters
                For Each aspParam In aspParams
                    ' Names are checked for the leading '@' before the WHERE text is built from
                    ' them.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' Conditions are joined with AND. With no parameters, the whole table is loaded.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                'Execute
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    'Add parameters
                    cmdCommand.Parameters.AddRange(aspParams)
                    'Fill table
                    Using damAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        Dim dsData As New clsDsPosMarkdownBarcodes
                        ' Fill targets the named table inside the typed data set, and the whole
                        ' data set is returned.
                        damAdapter.Fill(dsData, "PosMarkdownBarcodes")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                otiData.Exception(ex)
                Throw
            Catch ex As Exception
                otiData.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>Allow only a list of column names, each optionally followed by ASC or DESC, in an ORDER BY clause</summary>
    Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
        ' Accepts one or more items separated by commas. Each item is either a bracketed name
        ' containing no ']' or a run of word characters, optionally followed by ASC or DESC. For
        ' example, "[Bar code] asc, ID" matches, while "ID; SELECT" fails at the semicolon.
        Dim strPattern As String = "^\s*(\[[^\]]+\]|\w+)(\s+(ASC|DESC))?(\s*,\s*(\[[^\]]+\]|\w+)(\s+(ASC|DESC))?)*\s*$"
        ' Nothing is tested first, through OrElse, because Regex.IsMatch would throw
        ' ArgumentNullException on a null input. An empty or all-blank string fails the pattern
        ' and raises the ArgumentException. IgnoreCase lets "desc" and "Asc" pass.
        If strOrderBy Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, strPattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Throw New ArgumentException("Invalid sort order: " & strOrderBy)
        End If
        ' The text is returned exactly as given, including surrounding spaces, and is used
        ' unchanged after ORDER BY.
        Return strOrderBy
    End Function

End Class
