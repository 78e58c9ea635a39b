Imports Valtatia.PropertyGridEditors
Imports System.Data.SqlClient
Imports System.Threading
Imports Valtatia.Logging
Imports Valtatia.PosSync

Partial Public NotInheritable Class clsDbPosWastageReason

#Region "Methods"

    ''' <summary>
    ''' Fills a DataSet with records in the [PosWastageReason] table matching the given parameters
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="strOrderBy">The field list to be used as the ORDER BY clause.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="aspParams">Array containing 0 or more SqlParameter objects matching fields in the WHERE clause of the SELECT statement to execute. String values use the LIKE operator. All conditions must match.</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Builds one condition per parameter from its name, using LIKE for string values and = for
        ' others. It then appends strOrderBy and fills without a transaction.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim liWhere As New List(Of String)()

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each spParam In aspParams
                    ' The name without its '@' becomes the column name, so every parameter must be
                    ' named after a column; "@Text" filters on [Text]. This exception is thrown
                    ' inside the Try, so the caller receives it wrapped in the
                    ' ApplicationException built below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values switch to LIKE, so any wildcards come from the caller:
                    ' "Dam%" matches "Damaged", while a value without % or _ matches only equal
                    ' text. DBNull and Nothing are not String and fall through to =, which matches
                    ' no rows under SQL Server's default ANSI_NULLS setting.
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes every leading and trailing '@', so "@Text" and "@@Text"
                        ' both give [Text].
                        liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters, no WHERE clause is added and every row is read.
                If liWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", liWhere.ToArray())
                End If

                ' strOrderBy is inserted as SQL text, not as a parameter, so it must be a column
                ' list such as "[Text] DESC".
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The caller's SqlParameter objects are added to this command and stay attached to
                ' it after the call. ADO.NET refuses a parameter that already belongs to another
                ' command's collection, so each call needs fresh parameter instances.
                Using sCmd As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds, twice the ADO.NET default of 30.
                    sCmd.CommandTimeout = 60

                    ' Create a parameter for every provided parameter
                    sCmd.Parameters.AddRange(aspParams)

                    Using sda As New SqlDataAdapter(sCmd)
                        ' Rows go into a DataTable named "PosWastageReason", which is created on
                        ' first use. Filling an existing table appends rows, or merges them by
                        ' primary key if that DataTable has one. The adapter opens a closed
                        ' connection for the fill and closes it again, and leaves an already open
                        ' connection open.
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                ' ThreadAbortException is caught first so it is traced and rethrown unchanged,
                ' rather than being wrapped by the general handler below.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure, including the missing '@' check above, is rethrown as an
                ' ApplicationException with the table name prefixed to the message. The original
                ' exception stays in InnerException.
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with records in the [PosWastageReason] table matching the specified Primary Key
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="intWastageReasonID">The Primary Key value to match on.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intWastageReasonID As Integer)
        ' Reads the rows whose WastageReasonID equals the given value, without a transaction. If
        ' the connection has a pending local transaction, SqlCommand refuses to run without it, so
        ' such callers need the transaction overload.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

                Using sCmd As New SqlCommand(strSql, scConnection)
                    sCmd.CommandTimeout = 60

                    ' Declare parameters
                    '--------------------------------------------------------------
                    ' WASTAGE REASON ID
                    '--------------------------------------------------------------
                    sCmd.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with records in the [PosWastageReason] table matching the specified Primary Key
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="strOrderBy">The field list to be used as the ORDER BY clause.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="intWastageReasonID">The Primary Key value to match on.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intWastageReasonID As Integer)
        ' Same as Fill by ID, but appends strOrderBy verbatim after the WHERE clause, so it must
        ' be a field list.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sCmd As New SqlCommand(strSql, scConnection)
                    sCmd.CommandTimeout = 60

                    ' Declare parameters
                    '--------------------------------------------------------------
                    ' WASTAGE REASON ID
                    '--------------------------------------------------------------
                    sCmd.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Fills a DataSet with all records in the [PosWastageReason] table
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="stTransaction">The transaction to associate with the retrieval.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Reads every row of the table inside stTransaction. The transaction must belong to
        ' scConnection.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                ' Passing the transaction to the command is what lets it run on a connection that
                ' has a pending transaction.
                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with all records in the [PosWastageReason] table
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="strOrderBy">The field list to be used as the ORDER BY clause.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="stTransaction">The transaction to associate with the retrieval.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Sorted form of the full-table read. strOrderBy is appended verbatim and must not be
        ' empty.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with records in the [PosWastageReason] table matching the given parameters
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="stTransaction">The transaction to associate with the retrieval.</param>
    ''' <param name="aspParams">Array containing 0 or more SqlParameter objects matching fields in the WHERE clause of the SELECT statement to execute. All conditions must match.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Unlike the Like variants, every parameter here is compared with =, string values
        ' included, so % and _ in a value are matched literally.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim liWhere As New List(Of String)()

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' "@Enabled" with value True produces "[Enabled] = @Enabled". Conditions are
                    ' joined with AND, so each extra parameter narrows the result.
                    liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If liWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", liWhere.ToArray())
                End If

                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    ' Create a parameter for every provided parameter
                    sCmd.Parameters.AddRange(aspParams)

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with records in the [PosWastageReason] table matching the given parameters
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="strOrderBy">The field list to be used as the ORDER BY clause.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="stTransaction">The transaction to associate with the retrieval.</param>
    ''' <param name="aspParams">Array containing 0 or more SqlParameter objects matching fields in the WHERE clause of the SELECT statement to execute. All conditions must match.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match filter inside the transaction, followed by sorting on strOrderBy.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim liWhere As New List(Of String)()

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If liWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", liWhere.ToArray())
                End If

                ' ORDER BY is appended only after the WHERE clause, because SQL Server requires
                ' that order.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    ' Create a parameter for every provided parameter
                    sCmd.Parameters.AddRange(aspParams)

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with records in the [PosWastageReason] table matching the given parameters
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="stTransaction">The transaction to associate with the retrieval.</param>
    ''' <param name="aspParams">Array containing 0 or more SqlParameter objects matching fields in the WHERE clause of the SELECT statement to execute. String values use the LIKE operator. All conditions must match.</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' LIKE for String values and = for others, inside stTransaction and unsorted.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim liWhere As New List(Of String)()

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", liWhere.ToArray())
                End If

                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    ' Create a parameter for every provided parameter
                    sCmd.Parameters.AddRange(aspParams)

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with records in the [PosWastageReason] table matching the given parameters
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="strOrderBy">The field list to be used as the ORDER BY clause.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="stTransaction">The transaction to associate with the retrieval.</param>
    ''' <param name="aspParams">Array containing 0 or more SqlParameter objects matching fields in the WHERE clause of the SELECT statement to execute. String values use the LIKE operator. All conditions must match.</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Transaction form of the first FillLikeSort overload; only the command construction
        ' differs.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim liWhere As New List(Of String)()

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", liWhere.ToArray())
                End If

                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    ' Create a parameter for every provided parameter
                    sCmd.Parameters.AddRange(aspParams)

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with records in the [PosWastageReason] table matching the specified Primary Key
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill.</param>
    ''' <param name="scConnection">The connection to use to retrieve db data.</param>
    ''' <param name="stTransaction">The transaction to associate with the retrieval.</param>
    ''' <param name="intWastageReasonID">The Primary Key value to match on.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intWastageReasonID As Integer)
        ' Transaction form of Fill by ID. stTransaction must have been started on scConnection.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String

                ' Build command text
                strSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    ' Declare parameters
                    '--------------------------------------------------------------
                    ' WASTAGE REASON ID
                    '--------------------------------------------------------------
                    sCmd.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

                    Using sda As New SqlDataAdapter(sCmd)
                        sda.Fill(dsDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes a record from the [PosWastageReason] table by its primary key
    ''' </summary>
    ''' <param name="intWastageReasonID">Primary Key Value.</param>
    Friend Shared Sub Delete(ByVal intWastageReasonID As Integer)
        ' Opens its own connection from g_strConnectionString, so the delete runs outside any
        ' SqlTransaction the caller holds on another connection.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String

                ' Build command text
                strSql = "DELETE FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using sCmd As New SqlCommand(strSql, scConnection)
                        sCmd.CommandTimeout = 60

                        ' Declare parameters
                        '--------------------------------------------------------------
                        ' WASTAGE REASON ID
                        '--------------------------------------------------------------
                        sCmd.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

                        ' Deleting an ID that does not exist affects zero rows and raises no
                        ' error, because the returned row count is discarded.
                        sCmd.ExecuteNonQuery()
                    End Using

                    ' The Using block also closes the connection, including when ExecuteNonQuery
                    ' throws.
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Delete: Error deleting data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes records from the PosWastageReason table matching the given parameters.
    ''' </summary>
    ''' <param name="aspParams">Array containing 0 or more SqlParameter objects matching fields in the WHERE clause of the DELETE statement to execute. All conditions must match.</param>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        ' Deletes on its own connection, filtered by exact matches. Called with no parameters, it
        ' builds no WHERE clause and deletes every row in the table.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim liWhere As New List(Of String)()

                ' Build command text
                strSql = "DELETE FROM [PosWastageReason]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' If a parameter name lacks '@', the exception leaves through the Using block,
                    ' which closes this connection.
                    scConnection.Open()

                    For Each spParam In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' Conditions always use =, never LIKE, so a string value deletes only
                        ' exact matches.
                        liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next

                    If liWhere.Count > 0 Then
                        strSql = strSql & " WHERE " & String.Join(" AND ", liWhere.ToArray())
                    End If

                    Using sCmd As New SqlCommand(strSql, scConnection)
                        sCmd.CommandTimeout = 60

                        sCmd.Parameters.AddRange(aspParams)

                        sCmd.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Delete: Error deleting data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes a record from the [PosWastageReason] table by its primary key
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="intWastageReasonID">Primary Key Value.</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intWastageReasonID As Integer)
        ' The caller's connection must already be open, since ExecuteNonQuery does not open it. If
        ' the connection has a pending transaction, the transaction overload has to be used
        ' instead.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String

                ' Build command text
                strSql = "DELETE FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

                Using sCmd As New SqlCommand(strSql, scConnection)
                    sCmd.CommandTimeout = 60

                    ' Declare parameters
                    '--------------------------------------------------------------
                    ' WASTAGE REASON ID
                    '--------------------------------------------------------------
                    sCmd.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

                    sCmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Delete: Error deleting data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes records from the PosWastageReason table matching the given parameters.
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="aspParams">Array containing 0 or more SqlParameter objects matching fields in the WHERE clause of the DELETE statement to execute. All conditions must match.</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Delete(scConnection) with no further arguments binds to this overload with an empty
        ' array and removes every row. The connection must already be open.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim liWhere As New List(Of String)()

                ' Build command text
                strSql = "DELETE FROM [PosWastageReason]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If liWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", liWhere.ToArray())
                End If

                Using sCmd As New SqlCommand(strSql, scConnection)
                    sCmd.CommandTimeout = 60

                    sCmd.Parameters.AddRange(aspParams)

                    sCmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Delete: Error deleting data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes a record from the [PosWastageReason] table by its primary key
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">The Sql Transaction.</param>
    ''' <param name="intWastageReasonID">Primary Key Value.</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intWastageReasonID As Integer)
        ' stTransaction must be the transaction started on scConnection. The delete becomes
        ' permanent only when the caller commits it, and is undone on rollback.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String

                ' Build command text
                strSql = "DELETE FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    ' Declare parameters
                    '--------------------------------------------------------------
                    ' WASTAGE REASON ID
                    '--------------------------------------------------------------
                    sCmd.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

                    sCmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Delete: Error deleting data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes records from the PosWastageReason table matching the given parameters.
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">The Sql Transaction.</param>
    ''' <param name="aspParams">Array containing 0 or more SqlParameter objects matching fields in the WHERE clause of the DELETE statement to execute. All conditions must match.</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' With an empty parameter array this deletes every row, but inside stTransaction, so a
        ' rollback still restores them.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim liWhere As New List(Of String)()

                ' Build command text
                strSql = "DELETE FROM [PosWastageReason]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    liWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If liWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", liWhere.ToArray())
                End If

                Using sCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    sCmd.CommandTimeout = 60

                    sCmd.Parameters.AddRange(aspParams)

                    sCmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Delete: Error deleting data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


#End Region

End Class
