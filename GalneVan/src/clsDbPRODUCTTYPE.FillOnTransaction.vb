' Reads and deletes rows of the PRODUCTTYPE table through ADO.NET SqlClient. The Fill variants
' build one SELECT over the table's five columns, filtered by a caller-supplied parameter list, by
' a single ID, or not at all, and optionally sorted. They load the result into the DataSet table
' named PRODUCTTYPE through a SqlDataAdapter. The Delete variants either open their own connection
' from g_strConnectionString or run on the caller's connection, optionally inside the caller's
' transaction. Every method builds the SQL text, binds parameters and runs it with a five-second
' timeout; on failure it hands the exception to a TraceObject and rethrows, wrapping everything
' except ThreadAbortException in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCTTYPE

#Region "Fill Methods"

    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' The TraceObject lives for the whole call, and both catch blocks hand their exception to
        ' it before rethrowing.
        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstSQL As New List(Of String)

                ' The column list is fixed, so the DataSet table always receives these five
                ' columns in this order.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aspParam In aspParams
                    ' A name must start with '@' because the same text serves as the SQL
                    ' placeholder and, once stripped, as the column name. This throw happens
                    ' inside the Try, so it reaches the generic catch below and is wrapped a
                    ' second time.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The choice depends on the runtime type of Value. A String, even an empty
                    ' one, takes LIKE. Integer, Boolean, Nothing or DBNull.Value take '='.
                    If TypeOf (aspParam.Value) Is String Then
                        ' Trim strips '@' from both ends, so "@fldProductTypeActive" gives the
                        ' column [fldProductTypeActive] while the placeholder keeps the full name.
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' With no parameters the list stays empty, no WHERE is added and every row is
                ' returned. With ID and Active the text ends WHERE [fldProductTypeID] =
                ' @fldProductTypeID AND [fldProductTypeActive] = @fldProductTypeActive.
                If lstSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstSQL.ToArray(), " AND ")
                End If

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds. A query that runs longer fails and surfaces as
                    ' the wrapped ApplicationException.
                    scmdCommand.CommandTimeout = 5
                    ' The caller's own SqlParameter objects join this command's collection.
                    ' SqlClient refuses to add a parameter that already belongs to another
                    ' command's collection, so callers should build new parameter objects for each
                    ' call.
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, but leaves an already open connection open. The rows go into
                        ' the DataSet table named PRODUCTTYPE, which Fill creates when missing; an
                        ' existing table is loaded into rather than replaced.
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                ' ThreadAbortException is logged and rethrown unchanged, so its type is kept for
                ' handlers further up.
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                ' Any other failure, including the name check above, becomes an
                ' ApplicationException. It keeps the original as InnerException and appends the
                ' original message to its text.
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Filters exactly as FillLike does, then appends strOrderBy after ORDER BY. That text goes
    ''' into the SQL as given, so it must be a valid ORDER BY list such as "[fldProductTypeOrder],
    ''' [fldProductTypeDescription] DESC". An empty string leaves a bare ORDER BY, which the server
    ''' rejects.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstSQL As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' As in FillLike, only String values switch the comparison to LIKE.
                    If TypeOf (aspParam.Value) Is String Then
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstSQL.ToArray(), " AND ")
                End If
                ' ORDER BY comes after any WHERE clause, as SQL requires, and is added whether or
                ' not a filter was built.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Loads the row whose ID equals intfldProductTypeID into the PRODUCTTYPE table of the DataSet.
    ''' If no row matches, nothing is added and no error is raised.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    ' AddWithValue infers the Int SQL type from the Integer argument.
                    scmdCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Same single-ID lookup as the Fill overload above, with strOrderBy appended under the rules
    ''' described for FillLikeSort.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & strOrderBy

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Loads every PRODUCTTYPE row through a command enlisted in stTransaction, which must belong
    ''' to scConnection. SqlClient requires a command on a connection with a pending local
    ''' transaction to carry that transaction, so these overloads are the ones to use there.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                ' Passing the transaction to the constructor enlists the command. Reads inside it
                ' see changes the same transaction has made but not yet committed.
                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' All rows inside stTransaction, sorted by strOrderBy, which goes into the SQL text as given.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String

                ' Without a WHERE clause, ORDER BY follows the table name directly.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] ORDER BY " & strOrderBy

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transactional filter in which every parameter uses '=', unlike FillLike, so the string
    ''' "Sub%" matches only that literal text. With no parameters every row is returned.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstSQL As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' This loop never branches on the value type, unlike the LIKE variants.
                    lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                Next
                If lstSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstSQL.ToArray(), " AND ")
                End If

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Equality filter inside stTransaction, followed by strOrderBy taken as given.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstSQL As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                Next
                If lstSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstSQL.ToArray(), " AND ")
                End If
                ' Appended after any WHERE clause. Sorting is applied even when no parameter was
                ' supplied.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Same LIKE-for-strings, equals-otherwise filter as the first FillLike, but the command runs
    ''' inside stTransaction.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstSQL As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' A String value selects LIKE and anything else selects '=', as in the
                    ' connection-only FillLike.
                    If TypeOf (aspParam.Value) Is String Then
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstSQL.ToArray(), " AND ")
                End If

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' LIKE filter inside stTransaction, followed by strOrderBy, combining the rules of FillLike
    ''' and FillLikeSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstSQL As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    If TypeOf (aspParam.Value) Is String Then
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstSQL.ToArray(), " AND ")
                End If
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Single-ID lookup inside stTransaction. It sees the row as the transaction currently has it,
    ''' including uncommitted edits or deletes.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCTTYPE")
                    End Using
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Fill: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Delete Methods"

    ''' <summary>
    ''' Removes the row with the given ID over a connection of its own built from
    ''' g_strConnectionString. It therefore runs outside any transaction the caller holds and takes
    ''' effect at once under SQL Server's autocommit. Zero matching rows is not an error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal intfldProductTypeID As Integer)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                ' Unlike the overloads that take a connection, this one opens its own and must do
                ' so before executing, since ExecuteNonQuery does not open it.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scmdCommand.CommandTimeout = 5
                        scmdCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        ' The affected-row count returned here is discarded, so the caller cannot
                        ' tell whether a row was removed.
                        scmdCommand.ExecuteNonQuery()
                    End Using
                    ' Close is explicit, but the Using block disposes of the connection even when
                    ' ExecuteNonQuery throws.
                    scConnection.Close()
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Delete: Error deleting data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Deletes the rows that match every parameter, using equality only, over its own connection.
    ''' With no parameters no WHERE is built, and the statement removes every row of the table.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstSQL As New List(Of String)

                strSQL = "DELETE FROM [PRODUCTTYPE]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' The name check runs after the connection is opened. A rejected name still
                    ' exits through the Using block, which closes the connection.
                    For Each aspParam In aspParams
                        If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    Next
                    ' Conditions are joined with AND, so each parameter narrows the rows that are
                    ' deleted.
                    If lstSQL.Count > 0 Then
                        strSQL = strSQL & " WHERE " & Join(lstSQL.ToArray(), " AND ")
                    End If

                    Using scmdCommand As New SqlCommand(strSQL, scConnection)
                        scmdCommand.CommandTimeout = 5
                        scmdCommand.Parameters.AddRange(aspParams)
                        scmdCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Delete: Error deleting data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which must already be open: unlike SqlDataAdapter.Fill,
    ''' ExecuteNonQuery does not open it and throws InvalidOperationException otherwise, which the
    ''' catch below wraps. The connection is left open for the caller to close.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    ' As in the other Delete overloads, a missing row affects zero rows and is not
                    ' reported.
                    scmdCommand.ExecuteNonQuery()
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Delete: Error deleting data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Equality-filtered delete on the caller's open connection. An empty parameter list removes
    ''' every row, and the connection is neither opened nor closed here.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstSQL As New List(Of String)

                strSQL = "DELETE FROM [PRODUCTTYPE]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    lstSQL.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                Next
                ' Without this guard an empty list would produce a dangling WHERE; skipping it
                ' leaves an unconditional DELETE.
                If lstSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstSQL.ToArray(), " AND ")
                End If

                Using scmdCommand As New SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    scmdCommand.ExecuteNonQuery()
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Delete: Error deleting data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Deletes by ID through a command enlisted in stTransaction, so the removal becomes permanent
    ''' only when the caller commits and is undone if the caller rolls back. The transaction must
    ''' belong to scConnection, which must already be open.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer)

        Using clsLogging As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                Using scmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    ' Locks taken by this delete are held until the caller's transaction ends.
                    scmdCommand.ExecuteNonQuery()
                End Using
            Catch odEx As Threading.ThreadAbortException
                clsLogging.Exception(odEx)
                Throw
            Catch ex As Exception
                clsLogging.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.Delete: Error deleting data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

End Class
