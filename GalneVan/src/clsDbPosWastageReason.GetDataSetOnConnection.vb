' Reads rows of the PosWastageReason table (WastageReasonID, Text, Enabled) into typed dataset,
' table or row objects. The variants filter by ID or by caller-supplied SqlParameters, compared
' with = or LIKE, and some add an ORDER BY string checked by IsSafeOrderBy. Each query method
' builds one SELECT text, runs it through a SqlDataAdapter with a 60-second timeout and returns
' what was filled. The dataset methods use the bare connection, while the table and row methods
' also take a transaction. Filter columns come from the parameter names, so a parameter named
' @Text filters column [Text]. Each query method reports exceptions to a
' modPerformance.TraceObject and rethrows most failures as ApplicationException with the original
' as inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosWastageReason

    ''' <summary>
    ''' Nothing is accepted outright, meaning no sort; any other text must satisfy
    ''' g_strOrderByListPattern. Regex.IsMatch succeeds when the pattern matches anywhere in the
    ''' string, so how much of the text is constrained depends on how that pattern is anchored.
    ''' Callers run this check before appending the text verbatim after ORDER BY, because a sort
    ''' expression cannot be passed as a SqlParameter.
    ''' </summary>
    Private Shared Function IsSafeOrderBy(strOrderBy As String) As Boolean
        Return strOrderBy Is Nothing OrElse Regex.IsMatch(strOrderBy, g_strOrderByListPattern)
    End Function

    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
        ' The trace object is disposed when this Using block ends, whether the method returns or
        ' throws, so the catches below can report to it before the exception leaves.
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dsData As clsDsPosWastageReason
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim strWhere As New List(Of String)

                ' All variants select the same three columns, so their results fit the typed
                ' PosWastageReason classes.
                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each aspParam In aspParams
                    ' The parameter name doubles as the placeholder in the SQL text, so without
                    ' the leading @ the text would hold a bare word instead of a parameter
                    ' reference; this check throws before any SQL is sent.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + aspParam.ParameterName)
                    ' Trim removes @ from both ends of the name, so "@Text" yields the clause
                    ' [Text] = @Text.
                    strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] = " + aspParam.ParameterName)
                Next
                ' Join puts AND between clauses; a single parameter gives one clause with no AND,
                ' and none leaves strWhere empty so no WHERE keyword is added.
                If strWhere.Count > 0 Then strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                ' The sort is validated after the WHERE text is built but inside the Try, so a
                ' rejected sort reaches the caller as an ApplicationException whose inner
                ' exception is this ArgumentException.
                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " + strOrderBy)
                ' ORDER BY is appended after WHERE because SQL requires that order; a blank or
                ' whitespace-only sort that passed the check adds nothing.
                If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL += " ORDER BY " + strOrderBy

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds; 60 doubles the SqlCommand default of 30.
                    cmdToExecute.CommandTimeout = 60
                    ' The same SqlParameter objects whose names produced the WHERE clauses are
                    ' attached here, so every placeholder in the text has a value.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsData = New clsDsPosWastageReason
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, leaving an already open connection open. Rows go into the
                        ' dataset table named PosWastageReason.
                        daTable.Fill(dsData, "PosWastageReason")
                    End Using
                End Using
                Return dsData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Any other failure, including the ArgumentException and ApplicationException
                ' thrown above, is rethrown with the table name and the original message, and the
                ' original is kept as InnerException.
                Throw New ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dsData As clsDsPosWastageReason
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim strWhere As New List(Of String)

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + aspParam.ParameterName)
                    ' The operator is chosen by the runtime type of Value: a String uses LIKE,
                    ' while Boolean, Integer, Nothing or DBNull.Value fall through to equality.
                    ' Setting only SqlDbType on a parameter does not change the operator.
                    If TypeOf aspParam.Value Is String Then
                        strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] LIKE " + aspParam.ParameterName)
                    Else
                        strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] = " + aspParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    ' Every parameter used to build the clauses is attached, whichever operator it
                    ' was given.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsData = New clsDsPosWastageReason
                        daTable.Fill(dsData, "PosWastageReason")
                    End Using
                End Using
                Return dsData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dsData As clsDsPosWastageReason
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim strWhere As New List(Of String)

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + aspParam.ParameterName)
                    If TypeOf aspParam.Value Is String Then
                        strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] LIKE " + aspParam.ParameterName)
                    Else
                        strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] = " + aspParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                ' As in GetDataSetSort, the sort is checked only after the WHERE clause exists,
                ' and a rejection is rewrapped by the general catch below.
                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " + strOrderBy)
                If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL += " ORDER BY " + strOrderBy

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsData = New clsDsPosWastageReason
                        daTable.Fill(dsData, "PosWastageReason")
                    End Using
                End Using
                Return dsData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose WastageReasonID equals the given ID into a new dataset. When no row
    ''' matches, the returned dataset simply has no rows; the method does not return Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, intWastageReasonID As Integer) As clsDsPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dsData As clsDsPosWastageReason
                Dim strSQL As String

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    ' AddWithValue with an Integer infers SqlDbType.Int, which fills the fixed
                    ' @WastageReasonID placeholder in the text above.
                    cmdToExecute.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsData = New clsDsPosWastageReason
                        daTable.Fill(dsData, "PosWastageReason")
                    End Using
                End Using
                Return dsData
            Catch tx As Threading.ThreadAbortException

                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same ID lookup with an optional sort. Here the sort is validated before the SQL is built,
    ''' but the ArgumentException is still thrown inside the Try and so reaches the caller wrapped
    ''' in ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, intWastageReasonID As Integer) As clsDsPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dsData As clsDsPosWastageReason
                Dim strSQL As String

                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " + strOrderBy)
                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"
                If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL += " ORDER BY " + strOrderBy

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsData = New clsDsPosWastageReason
                        daTable.Fill(dsData, "PosWastageReason")
                    End Using
                End Using
                Return dsData
            Catch tx As Threading.ThreadAbortException

                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same ID query as GetDataSet and returns a dataset; only the method name in a
    ''' wrapped error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, intWastageReasonID As Integer) As clsDsPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dsData As clsDsPosWastageReason
                Dim strSQL As String

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsData = New clsDsPosWastageReason
                        daTable.Fill(dsData, "PosWastageReason")
                    End Using
                End Using
                Return dsData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetRecord: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds an equality-only filter from the parameter names, the same query as the unsorted path
    ''' of GetDataSetSort. An empty argument list returns every row.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dsData As clsDsPosWastageReason
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim strWhere As New List(Of String)

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + aspParam.ParameterName)
                    strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] = " + aspParam.ParameterName)
                Next
                If strWhere.Count > 0 Then strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsData = New clsDsPosWastageReason
                        daTable.Fill(dsData, "PosWastageReason")
                    End Using
                End Using
                Return dsData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetRecord: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same filter rules as GetDataSetLike, so string values use LIKE and all other
    ''' values use equality; wrapped errors name GetRecord.
    ''' </summary>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dsData As clsDsPosWastageReason
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim strWhere As New List(Of String)

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + aspParam.ParameterName)
                    If TypeOf aspParam.Value Is String Then
                        strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] LIKE " + aspParam.ParameterName)
                    Else
                        strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] = " + aspParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dsData = New clsDsPosWastageReason
                        daTable.Fill(dsData, "PosWastageReason")
                    End Using
                End Using
                Return dsData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetRecord: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table with no filter or ORDER BY and returns only its first row, or Nothing
    ''' when the table is empty. Which row comes first is left to the server.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDrPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dtData As clsDtPosWastageReason
                Dim strSQL As String
                Dim drData As clsDrPosWastageReason = Nothing

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                ' Passing stTransaction enlists the command in it. SqlClient requires this when
                ' the connection has a pending local transaction, and accepts Nothing when there
                ' is none.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' A typed table is created for each call. The CType below relies on this
                        ' table producing clsDrPosWastageReason rows, and the row returned still
                        ' belongs to it.
                        Using dtTemp As clsDtPosWastageReason = New clsDtPosWastageReason
                            daTable.Fill(dtTemp)
                            ' Only Rows(0) is kept and any further rows are dropped; zero rows
                            ' leave drData as Nothing, so callers must test the result for
                            ' Nothing.
                            If dtTemp.Rows.Count > 0 Then drData = CType(dtTemp.Rows(0), clsDrPosWastageReason)
                        End Using
                    End Using
                End Using
                Return drData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds an equality filter from the parameter names and runs it inside the given transaction,
    ''' returning the first matching row or Nothing. The same leading-@ rule applies.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dtData As clsDtPosWastageReason
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim strWhere As New List(Of String)
                Dim drData As clsDrPosWastageReason = Nothing

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + aspParam.ParameterName)
                    strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] = " + aspParam.ParameterName)
                Next
                If strWhere.Count > 0 Then strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        Using dtTemp As clsDtPosWastageReason = New clsDtPosWastageReason
                            daTable.Fill(dtTemp)
                            ' When several rows match, the returned row is whichever the server
                            ' sends first, since no ORDER BY is added.
                            If dtTemp.Rows.Count > 0 Then drData = CType(dtTemp.Rows(0), clsDrPosWastageReason)
                        End Using
                    End Using
                End Using
                Return drData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter version of GetDataRow, but string values are matched with LIKE as
    ''' in GetDataSetLike. A pattern such as "B%" can therefore match many rows, of which only the
    ''' first is returned.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dtData As clsDtPosWastageReason
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim strWhere As New List(Of String)
                Dim drData As clsDrPosWastageReason = Nothing

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + aspParam.ParameterName)
                    If TypeOf aspParam.Value Is String Then
                        strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] LIKE " + aspParam.ParameterName)
                    Else
                        strWhere.Add("[" + aspParam.ParameterName.Trim("@"c) + "] = " + aspParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        Using dtTemp As clsDtPosWastageReason = New clsDtPosWastageReason
                            daTable.Fill(dtTemp)
                            If dtTemp.Rows.Count > 0 Then drData = CType(dtTemp.Rows(0), clsDrPosWastageReason)
                        End Using
                    End Using
                End Using
                Return drData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up an ID inside the transaction and returns the first row with that WastageReasonID,
    ''' or Nothing when none exists.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, intWastageReasonID As Integer) As clsDrPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dtData As clsDtPosWastageReason
                Dim strSQL As String
                Dim drData As clsDrPosWastageReason = Nothing

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        Using dtTemp As clsDtPosWastageReason = New clsDtPosWastageReason
                            daTable.Fill(dtTemp)
                            If dtTemp.Rows.Count > 0 Then drData = CType(dtTemp.Rows(0), clsDrPosWastageReason)
                        End Using
                    End Using
                End Using
                Return drData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of the table into a new typed table under the given transaction, in no
    ''' guaranteed order. An empty table gives an empty result, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dtData As clsDtPosWastageReason
                Dim strSQL As String

                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dtData = New clsDtPosWastageReason
                        ' With no dataset involved, Fill writes straight into the typed table and
                        ' needs no table name.
                        daTable.Fill(dtData)
                    End Using
                End Using
                Return dtData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the whole table with an optional ORDER BY. The sort is checked before the SQL text
    ''' is assembled, and a rejected sort still reaches the caller as ApplicationException through
    ''' the general catch.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtPosWastageReason
        Using trace As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                Dim dtData As clsDtPosWastageReason
                Dim strSQL As String

                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " + strOrderBy)
                strSQL = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                ' The SQL has no WHERE clause, so the ORDER BY follows the table name directly;
                ' without a sort the row order is up to the server.
                If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL += " ORDER BY " + strOrderBy

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        dtData = New clsDtPosWastageReason
                        daTable.Fill(dtData)
                    End Using
                End Using
                Return dtData
            Catch tx As Threading.ThreadAbortException
                trace.Exception(tx)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " + ex.Message, ex)
            End Try
        End Using
    End Function

End Class
