' Reads rows from the GiftCard table into a clsDsGiftCard or a caller-supplied DataSet, always
' with the same seven columns and always under the table name "GiftCard". The methods that take a
' SqlConnection and SqlTransaction run on the caller's connection and return a new clsDsGiftCard.
' The Fill and FillSort subs open their own connection from g_strConnectionString and add rows to
' the DataSet passed in. The ParamArray overloads turn each parameter name into a column filter
' joined with AND, the Like variants use LIKE for string values, and the Sort variants append an
' ORDER BY clause. Every method logs failures through a TraceObject and rethrows them wrapped in
' an ApplicationException, except thread aborts, which pass through unchanged.
Option Strict On
Option Explicit On
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbGiftCard

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetDataSet(SqlConnection, SqlTransaction)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsGiftCard
        ' Returns every row of GiftCard, unfiltered and in no set order, on the caller's
        ' connection. A non-Nothing stTransaction must be the transaction pending on scConnection,
        ' because SqlCommand refuses to run on a connection with a pending local transaction
        ' unless the command carries that transaction. The Using block disposes the trace object
        ' on every exit path, including a throw.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds, so a query running past one minute raises a
                    ' SqlException, which the generic catch below wraps.
                    sdpCommand.CommandTimeout = 60
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        ' The function name doubles as the return variable and is assigned before
                        ' Fill so the adapter has a target; if Fill throws, the catch blocks
                        ' rethrow, so no half-filled set reaches the caller.
                        GetDataSet = New clsDsGiftCard
                        ' Fill opens scConnection itself if it is closed and closes it again
                        ' afterwards. It loads rows into the table named "GiftCard" inside the
                        ' typed set, creating that table if the set lacks one.
                        adpAdapter.Fill(GetDataSet, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is, so callers see the abort itself
                ' rather than an ApplicationException wrapping it.
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                ' Any other error, including SQL errors and timeouts, is logged and then wrapped
                ' with the method name and table in the message. The original error is kept as
                ' InnerException for callers that need the SqlException details.
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetDataSetSort(string, SqlConnection, SqlTransaction)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsGiftCard
        ' Identical to the unfiltered GetDataSet apart from the ORDER BY clause. The text in
        ' strOrderBy is placed into the SQL unchanged, so it must name real GiftCard columns and
        ' cannot be sent as a parameter.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                ' strOrderBy must be a complete ORDER BY list, for example "[Code] DESC".
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetDataSetSort = New clsDsGiftCard
                        adpAdapter.Fill(GetDataSetSort, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetDataSet(SqlConnection, SqlTransaction, SqlParameter ())
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsGiftCard
        ' Filters by column equality: each parameter named "@Column" becomes "[Column] = @Column"
        ' and all of them are joined with AND. Parameter names must therefore match GiftCard
        ' column names, while the values travel as parameters rather than as SQL text.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim oalSQL As New List(Of String)
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                ' An empty ParamArray, including a call with no extra arguments, skips the loop
                ' and leaves the query without a WHERE clause, so every row is returned.
                For Each aspParam In aspParams
                    ' The '@' check throws inside the Try, so the caller receives this message
                    ' wrapped by the generic catch, after its "Error retrieving data" prefix.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@Code" yields "[Code] =
                    ' @Code". The full name, '@' included, stays as the placeholder matched by the
                    ' SqlParameter added below.
                    oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next aspParam
                If oalSQL.Count > 0 Then
                    ' Example: parameters @Code and @Active produce " WHERE [Code] = @Code AND
                    ' [Active] = @Active", so a row must satisfy every filter; there is no way to
                    ' express OR here.
                    strSQL = strSQL & " WHERE " & Join(oalSQL.ToArray, " AND ")
                End If
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached to this command directly. A
                    ' SqlParameter can belong to only one parameter collection, so callers should
                    ' pass new objects on each call rather than ones already attached to another
                    ' command.
                    sdpCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetDataSet = New clsDsGiftCard
                        adpAdapter.Fill(GetDataSet, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetDataSetSort(String, SqlConnection, SqlTransaction, SqlParameter ())
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsGiftCard
        ' Builds the same AND-joined equality filter as the ParamArray GetDataSet, then appends
        ' ORDER BY, so the sort applies to the filtered rows.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim oalSQL As New List(Of String)
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next aspParam
                If oalSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(oalSQL.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE, so this step runs once the filter is in place. SQL
                ' Server rejects a bare constant as a sort key, so an empty or Nothing strOrderBy
                ' becomes (SELECT NULL). That keeps the statement valid and leaves row order to
                ' the server, e.g. "... WHERE [Active] = @Active ORDER BY (SELECT NULL)".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    sdpCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetDataSetSort = New clsDsGiftCard
                        adpAdapter.Fill(GetDataSetSort, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetDataSetLike(SqlConnection, SqlTransaction, SqlParameter ())
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsGiftCard
        ' Works like the ParamArray GetDataSet, except that a parameter whose Value is a String is
        ' compared with LIKE. The caller therefore supplies any wildcards inside the value itself;
        ' other values keep an equality test.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim oalSQL As New List(Of String)
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on SqlDbType. A
                    ' parameter @Code with Value "GC%" gives "[Code] LIKE @Code" and matches codes
                    ' starting with GC, while a Boolean, an Integer, DBNull or Nothing gives "=".
                    If TypeOf aspParam.Value Is String Then
                        oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam
                If oalSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(oalSQL.ToArray, " AND ")
                End If
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    ' The parameters are sent exactly as given, so the LIKE pattern reaches the
                    ' server as parameter data and not as part of the SQL text.
                    sdpCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetDataSetLike = New clsDsGiftCard
                        adpAdapter.Fill(GetDataSetLike, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetDataSetLikeSort(String, SqlConnection, SqlTransaction, SqlParameter ())
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsGiftCard
        ' Combines the LIKE-or-equality filter of GetDataSetLike with the ORDER BY handling of the
        ' other Sort methods.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim oalSQL As New List(Of String)
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Mixing kinds is allowed: a String @Code and a Boolean @Active give "[Code]
                    ' LIKE @Code AND [Active] = @Active".
                    If TypeOf aspParam.Value Is String Then
                        oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam
                If oalSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(oalSQL.ToArray, " AND ")
                End If
                ' This is appended after the WHERE clause; when strOrderBy is empty, the (SELECT
                ' NULL) fallback applies here too.
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    sdpCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetDataSetLikeSort = New clsDsGiftCard
                        adpAdapter.Fill(GetDataSetLikeSort, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetDataSet(SqlConnection, SqlTransaction, intGiftCardID)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intGiftCardID As Integer) As clsDsGiftCard
        ' Looks up cards by key and holds the rows whose GiftCardID equals the argument. If no
        ' card matches, the GiftCard table is left empty and no error is raised, so callers must
        ' check the row count.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Integer argument, so the key is
                    ' sent as an int parameter rather than formatted into the SQL text.
                    sdpCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetDataSet = New clsDsGiftCard
                        adpAdapter.Fill(GetDataSet, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetRecord(SqlConnection, SqlTransaction, intGiftCardID)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intGiftCardID As Integer) As clsDsGiftCard
        ' Runs the same key lookup as GetDataSet(SqlConnection, SqlTransaction, Integer); only the
        ' method name in the wrapped error message differs.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    sdpCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetRecord = New clsDsGiftCard
                        adpAdapter.Fill(GetRecord, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetRecord: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetRecord(SqlConnection, SqlTransaction, SqlParameter ())
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsGiftCard
        ' Uses the same equality filter as the ParamArray GetDataSet and does not limit the result
        ' to one row, so filters that match several cards return all of them.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim oalSQL As New List(Of String)
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next aspParam
                If oalSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(oalSQL.ToArray, " AND ")
                End If
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    sdpCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetRecord = New clsDsGiftCard
                        adpAdapter.Fill(GetRecord, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetRecord: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' GetRecordLike(SqlConnection, SqlTransaction, SqlParameter ())
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsGiftCard
        ' Uses the same LIKE-or-equality filtering as GetDataSetLike and returns every matching
        ' row, with errors reported under the GetRecord name.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim oalSQL As New List(Of String)
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam
                If oalSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(oalSQL.ToArray, " AND ")
                End If
                Using sdpCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    sdpCommand.CommandTimeout = 60
                    sdpCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(sdpCommand)
                        GetRecordLike = New clsDsGiftCard
                        adpAdapter.Fill(GetRecordLike, "GiftCard")
                    End Using
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.GetRecord: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Fill(DataSet)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Unlike the Get methods, this opens its own connection from g_strConnectionString, so it
        ' cannot take part in a caller's transaction. It adds rows to dsDataSet instead of
        ' returning a new set.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using sdpCommand As New SqlCommand(strSQL, ccConnection)
                        sdpCommand.CommandTimeout = 60
                        Using adpAdapter As New SqlDataAdapter(sdpCommand)
                            ' Fill adds to any existing "GiftCard" table in dsDataSet. If that
                            ' table has a primary key, rows with a matching key are refreshed;
                            ' otherwise calling twice leaves duplicate rows.
                            adpAdapter.Fill(dsDataSet, "GiftCard")
                        End Using
                    End Using
                    ' Close runs only on the normal path; when an exception escapes, this line is
                    ' skipped and End Using still closes the connection.
                    ccConnection.Close()
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' FillSort(DataSet, String)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' Loads all rows into the caller's DataSet with an ORDER BY over a private connection,
        ' using the same empty-order fallback to (SELECT NULL) as the other Sort methods.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                ' Here strOrderBy comes after the DataSet in the argument list, unlike the Get
                ' Sort methods; its text follows ORDER BY unchanged, e.g. "[Created] DESC".
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using sdpCommand As New SqlCommand(strSQL, ccConnection)
                        sdpCommand.CommandTimeout = 60
                        Using adpAdapter As New SqlDataAdapter(sdpCommand)
                            adpAdapter.Fill(dsDataSet, "GiftCard")
                        End Using
                    End Using
                    ccConnection.Close()
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Fill(DataSet, SqlParameter ())
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())
        ' Loads filtered rows into the caller's DataSet over a private connection. The filter is
        ' built exactly as in the ParamArray GetDataSet, and an empty ParamArray loads all rows.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim oalSQL As New List(Of String)
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each aspParam In aspParams
                    ' The loop runs before the Using block, so a badly named parameter stops the
                    ' method before any connection is opened.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next aspParam
                If oalSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(oalSQL.ToArray, " AND ")
                End If
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using sdpCommand As New SqlCommand(strSQL, ccConnection)
                        sdpCommand.CommandTimeout = 60
                        ' The parameters are attached only after the connection is open and the
                        ' SQL is final, and Fill sends them together with the assembled WHERE
                        ' text.
                        sdpCommand.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlDataAdapter(sdpCommand)
                            adpAdapter.Fill(dsDataSet, "GiftCard")
                        End Using
                    End Using
                    ccConnection.Close()
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' FillSort(DataSet, String, SqlParameter ())
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())
        ' Combines the equality filter, the ORDER BY fallback and the private connection of the
        ' Fill methods. The SQL is fully built before the connection opens, so a failed name check
        ' costs no round trip to the server.
        Using poTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim oalSQL As New List(Of String)
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    oalSQL.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next aspParam
                If oalSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(oalSQL.ToArray, " AND ")
                End If
                ' Example: strOrderBy "[Code]" with a single @Active parameter gives "... WHERE
                ' [Active] = @Active ORDER BY [Code]".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using sdpCommand As New SqlCommand(strSQL, ccConnection)
                        sdpCommand.CommandTimeout = 60
                        sdpCommand.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlDataAdapter(sdpCommand)
                            ' As with Fill, rows are merged by primary key into an existing
                            ' "GiftCard" table that has one, and are otherwise appended.
                            adpAdapter.Fill(dsDataSet, "GiftCard")
                        End Using
                    End Using
                    ccConnection.Close()
                End Using
            Catch trThreadErr As Threading.ThreadAbortException
                poTrace.Exception(trThreadErr)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & excError.Message, excError)
            End Try
        End Using
    End Sub

End Class
