' Reads rows of the PRODUCTTYPE table into DataSets through a family of overloads that differ only
' in three ways: how the WHERE clause is formed, whether an ORDER BY is added, and whose
' connection runs the query. Filters come in as SqlParameter objects whose names double as column
' names, so a caller picks columns by naming parameters. The Like variants turn string values into
' LIKE tests. Sort text is spliced into the SQL only after IsValidOrderBy accepts it. Overloads
' without a connection argument open their own from g_strConnectionString, while the others run on
' the caller's connection and leave its lifetime to the caller.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>
''' Provides access to the PRODUCTTYPE table and its records.
''' </summary>
Partial Public NotInheritable Class clsDbPRODUCTTYPE

    ''' <summary>
    ''' Retrieves record/s based on the Where clause from the database and returns it as a strongly typed DataSet.
    ''' </summary>
    ''' <param name="scConnection">Active SQL Connection</param>
    ''' <param name="aspParams">SqlParameters to build the Where clause</param>
    ''' <returns>A strongly typed DataSet containing the value of the record as stored in the database.</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        ' The TraceObject spans the whole call and is handed every exception before it leaves; the
        ' Using block ends its scope on both the normal path and the failing path.
        Using trcTrace As New TraceObject
            ' Only the Try block assigns this variable, and every Catch rethrows, so the Return
            ' below is reached only after a successful Fill.
            Dim dsDataSet As clsDsPRODUCTTYPE

            Try

                Dim strSQL As String
                Dim aParam As SqlParameter

                Dim aColumns As New List(Of String)

                ' The same five-column list is repeated in every method of this file, so a change
                ' to the table's columns has to be made in each copy.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                ' Each parameter yields one condition, and its name supplies the column. For
                ' example, a parameter named "@fldProductTypeActive" with value True becomes
                ' "[fldProductTypeActive] = @fldProductTypeActive".
                For Each aParam In aspParams
                    ' This check runs before any SQL is sent. Because it throws inside the Try,
                    ' the caller receives it wrapped in the outer ApplicationException built in
                    ' the Catch below.
                    If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
                    ' Trim removes '@' from both ends of the name, so "@@fldProductTypeOrder" also
                    ' yields the column "fldProductTypeOrder".
                    aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aParam.ParameterName)
                Next
                ' An empty ParamArray leaves out the WHERE clause, so every row is returned.
                ' Several parameters are joined with AND, so a row must satisfy all of them. A
                ' DBNull value compared with "=" matches no rows under SQL Server's default
                ' ANSI_NULLS setting.
                If aColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(aColumns.ToArray, " AND ")
                End If

                ' The command runs on the caller's connection. If that connection has a pending
                ' transaction, SqlCommand refuses to execute unless it is given that same
                ' transaction here.
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Any query that takes longer than 5 seconds fails with a timeout
                    ' SqlException, which the Catch below wraps.
                    cmdSelect.CommandTimeout = 5
                    ' The caller's parameter objects are attached unchanged. Their names match the
                    ' placeholders built above by construction, and their values travel as
                    ' parameters rather than as SQL text.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        ' A new DataSet is created on each call, so the result holds only the rows
                        ' of this query.
                        dsDataSet = New clsDsPRODUCTTYPE
                        ' The rows land in the DataTable named "PRODUCTTYPE". The adapter opens
                        ' the connection if it is closed and restores that state afterwards, so a
                        ' connection that was open stays open.
                        adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using

            Catch tax As System.Threading.ThreadAbortException
                ' A thread abort is traced and then rethrown as it is, rather than wrapped, so it
                ' reaches callers with its own type.
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' Every other failure, including the validation errors thrown above, reaches the
                ' caller as an ApplicationException. It carries the table name and the original
                ' message, and keeps the original exception as InnerException.
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Retrieves record/s based on the Like clause from the database and returns it as a strongly typed DataSet.
    ''' </summary>
    ''' <param name="scConnection">Active SQL Connection</param>
    ''' <param name="aspParams">SqlParameters to build the Where clause</param>
    ''' <returns>A strongly typed DataSet containing the value of the record as stored in the database.</returns>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        Using trcTrace As New TraceObject
            Dim dsDataSet As clsDsPRODUCTTYPE

            Try

                Dim strSQL As String
                Dim aParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aParam In aspParams
                    If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
                    ' Only String values get LIKE, so the caller supplies any wildcards. A value
                    ' of "Van%" for "@fldProductTypeDescription" matches descriptions that begin
                    ' with "Van", while a string with no wildcard behaves like an equality test.
                    If TypeOf aParam.Value Is String Then
                        aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & aParam.ParameterName)
                    Else
                        ' Numbers, Booleans, DBNull and other non-string values fall back to "=",
                        ' so one call can mix pattern tests and exact tests.
                        aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aParam.ParameterName)
                    End If
                Next
                If aColumns.Count > 0 Then
                    ' The LIKE and "=" conditions are joined with AND, as in GetRecord, and an
                    ' empty ParamArray again returns the whole table.
                    strSQL &= " WHERE " & Join(aColumns.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' The names of the attached parameters are the same names used in the
                    ' conditions above, so the values bind to both the LIKE tests and the "="
                    ' tests.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPRODUCTTYPE
                        adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Retrieves all records from the database and stores it on the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using trcTrace As New TraceObject
            Try

                Dim strSQL As String
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                ' This connection is private to the call and is built from g_strConnectionString.
                ' It takes part in no transaction that a caller holds on another connection.
                Using cctConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cctConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cctConnection)
                        cmdSelect.CommandTimeout = 5
                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            ' Fill adds rows to the supplied DataSet and does not replace them.
                            ' Rows already in its PRODUCTTYPE table are kept, and if that table
                            ' defines a primary key, incoming rows with a matching key update the
                            ' existing ones instead of being duplicated.
                            adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                        End Using
                    End Using
                    ' The Using block still disposes the connection when Fill throws and this
                    ' explicit Close is skipped.
                    cctConnection.Close()
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves all records from the database and stores it on the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using trcTrace As New TraceObject
            Try

                ' The sort text is checked before any SQL is built or any connection is opened.
                ' The ArgumentException thrown here is wrapped by the Catch, so callers see an
                ' ApplicationException.
                If Not IsValidOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)

                Dim strSQL As String
                ' The sort text is placed into the SQL verbatim, so the regex in IsValidOrderBy is
                ' the only limit on what it contains.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] ORDER BY " & strOrderBy

                Using cctConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cctConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cctConnection)
                        cmdSelect.CommandTimeout = 5
                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                        End Using
                    End Using
                    cctConnection.Close()
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves record/s based on the Where clause from the database and stores it in the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    ''' <param name="aspParams">SqlParameters to build the Where clause</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using trcTrace As New TraceObject
            Try

                Dim strSQL As String
                Dim aParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aParam In aspParams
                    If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
                    ' These conditions are formed in the same way as in GetRecord: the parameter
                    ' name minus its '@' becomes the bracketed column, and the conditions are
                    ' joined with AND.
                    aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aParam.ParameterName)
                Next
                If aColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(aColumns.ToArray, " AND ")
                End If

                ' The WHERE clause is fully built before the connection opens, so a bad parameter
                ' name fails without any round trip to the server.
                Using cctConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cctConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cctConnection)
                        cmdSelect.CommandTimeout = 5
                        ' The parameters go to a command on a connection that this method creates,
                        ' so they run outside any caller transaction.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                        End Using
                    End Using
                    cctConnection.Close()
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves record/s based on the Where clause from the database and stores it in the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    ''' <param name="aspParams">SqlParameters to build the Where clause</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using trcTrace As New TraceObject
            Try

                Dim strSQL As String
                Dim aParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aParam In aspParams
                    If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
                    aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aParam.ParameterName)
                Next
                If aColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(aColumns.ToArray, " AND ")
                End If
                ' Validation comes after the WHERE clause is built but before the connection
                ' opens, so a rejected sort never reaches the server.
                If Not IsValidOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                ' ORDER BY must follow WHERE in the statement, which is why it is appended last.
                strSQL &= " ORDER BY " & strOrderBy

                Using cctConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cctConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cctConnection)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                        End Using
                    End Using
                    cctConnection.Close()
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves record/s based on the Like clause from the database and stores it in the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    ''' <param name="aspParams">SqlParameters to build the Where clause</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using trcTrace As New TraceObject
            Try

                Dim strSQL As String
                Dim aParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aParam In aspParams
                    If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
                    ' As in GetRecordLike, only String values are compared with LIKE and any
                    ' wildcards come from the caller. All other values use "=".
                    If TypeOf aParam.Value Is String Then
                        aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & aParam.ParameterName)
                    Else
                        aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aParam.ParameterName)
                    End If
                Next
                If aColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(aColumns.ToArray, " AND ")
                End If

                Using cctConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cctConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cctConnection)
                        cmdSelect.CommandTimeout = 5
                        ' A LIKE value such as "%Op%" is sent only as a parameter value, so the
                        ' pattern can match text but cannot change the statement.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                        End Using
                    End Using
                    cctConnection.Close()
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves record/s based on the Like clause from the database and stores it in the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    ''' <param name="aspParams">SqlParameters to build the Where clause</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using trcTrace As New TraceObject
            Try

                Dim strSQL As String
                Dim aParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aParam In aspParams
                    If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
                    If TypeOf aParam.Value Is String Then
                        aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & aParam.ParameterName)
                    Else
                        aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aParam.ParameterName)
                    End If
                Next
                If aColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(aColumns.ToArray, " AND ")
                End If
                If Not IsValidOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                ' For example, strOrderBy "fldProductTypeOrder, fldProductTypeDescription DESC"
                ' combined with one LIKE parameter produces "... WHERE [fldProductTypeDescription]
                ' LIKE @fldProductTypeDescription ORDER BY fldProductTypeOrder,
                ' fldProductTypeDescription DESC".
                strSQL &= " ORDER BY " & strOrderBy

                Using cctConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cctConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cctConnection)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                        End Using
                    End Using
                    cctConnection.Close()
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves all records from the database with the supplied Primary Key value and stores it in the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intfldProductTypeID As Integer)
        Using trcTrace As New TraceObject
            Try

                ' Generate SQL command based on current Primary Key
                Dim strSQL As String
                ' The key filter is fixed in the SQL text here rather than built from parameter
                ' names.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]" _
                       & " WHERE [fldProductTypeID] = @fldProductTypeID"

                Using cctConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cctConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cctConnection)
                        cmdSelect.CommandTimeout = 5
                        ' AddWithValue with an Integer sends the value as an int. An ID that
                        ' matches no row, zero included, adds nothing to the DataSet and raises no
                        ' error.
                        cmdSelect.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                        End Using
                    End Using
                    cctConnection.Close()
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves record/s with the supplied Primary Key value and stores it in the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intfldProductTypeID As Integer)
        Using trcTrace As New TraceObject
            Try

                ' The sort is checked first, as in the other FillSort overloads, although a filter
                ' on the primary key alone returns at most one row to order.
                If Not IsValidOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)

                ' Generate SQL command based on current Primary Key
                Dim strSQL As String
                ' The ORDER BY is appended after the fixed key condition, so the named placeholder
                ' @fldProductTypeID still matches the parameter added below.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]" _
                       & " WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & strOrderBy

                Using cctConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cctConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cctConnection)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                        End Using
                    End Using
                    cctConnection.Close()
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves all records from the database and stores it on the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using trcTrace As New TraceObject
            Try

                Dim strSQL As String
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                ' This command is given no transaction. If the caller's connection has a
                ' transaction pending, execution fails with an InvalidOperationException, which
                ' arrives wrapped in an ApplicationException.
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        ' If the caller's connection is closed, the adapter opens it just for this
                        ' Fill and closes it again. If it is open, it is left open for the caller.
                        adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves all records from the database and stores it on the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using trcTrace As New TraceObject
            Try

                ' A rejected sort stops the call before the caller's connection is touched.
                If Not IsValidOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)

                Dim strSQL As String
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] ORDER BY " & strOrderBy

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves record/s based on the Where clause from the database and stores it in the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    ''' <param name="aspParams">SqlParameters to build the Where clause</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using trcTrace As New TraceObject
            Try

                Dim strSQL As String
                Dim aParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aParam In aspParams
                    If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
                    aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aParam.ParameterName)
                Next
                If aColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(aColumns.ToArray, " AND ")
                End If

                ' Unlike GetRecord, which runs the same query, this overload takes no transaction
                ' and fills a DataSet the caller supplies rather than a new typed one.
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves record/s based on the Where clause from the database and stores it in the supplied DataSet.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet containing a table called "PRODUCTTYPE"</param>
    ''' <param name="aspParams">SqlParameters to build the Where clause</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using trcTrace As New TraceObject
            Try

                Dim strSQL As String
                Dim aParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aParam In aspParams
                    If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
                    aColumns.Add("[" & aParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aParam.ParameterName)
                Next
                If aColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(aColumns.ToArray, " AND ")
                End If
                If Not IsValidOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                ' The sort is validated only after the WHERE text is built, but still before the
                ' command is created on the caller's connection.
                strSQL &= " ORDER BY " & strOrderBy

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        adpAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using

            Catch tax As System.Threading.ThreadAbortException
                trcTrace.Exception(tax)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Checks that a sort order consists only of column names, each optionally followed by ASC or DESC.
    ''' </summary>
    Private Shared Function IsValidOrderBy(ByVal strOrderBy As String) As Boolean
        ' Nothing or an empty string counts as invalid.
        If String.IsNullOrEmpty(strOrderBy) Then Return False
        ' The regex accepts a comma-separated list of terms. Each term is a name made of \w
        ' characters, optionally in brackets and optionally qualified with dots, and may be
        ' followed by ASC or DESC in any letter case. "[dbo].[PRODUCTTYPE].fldProductTypeOrder
        ' asc, fldProductTypeID" passes. "fldProductTypeOrder;" fails, as do a trailing comma,
        ' whitespace alone, and a bracketed name containing a space. Whether a name is an actual
        ' column is left to the server, and a bare number such as "2" passes and is read by SQL
        ' Server as a column position.
        Return Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\s*\.\s*)*\[?\w+\]?(\s+(ASC|DESC))?\s*(,\s*(\[?\w+\]?\s*\.\s*)*\[?\w+\]?(\s+(ASC|DESC))?\s*)*$", RegexOptions.IgnoreCase)
    End Function

End Class
