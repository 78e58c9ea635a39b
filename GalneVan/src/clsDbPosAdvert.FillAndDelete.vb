Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient

Imports Valtatia.Logging.Log

Partial Public NotInheritable Class clsDbPosAdvert


    ''' <summary>
    ''' Fill a DataSet with data from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="aspParams">Collection of SqlParameters used to select rows.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with data from PosAdvert,
    ''' by WHERE clauses using the given SQL parameters with LIKE instead of equals.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter)
        ' An empty aspParams builds no WHERE clause, so the call returns every row in PosAdvert.
        ' Passing Nothing instead of an empty list fails in the loop and comes back wrapped in
        ' ApplicationException.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereClauses As New List(Of String)

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                For Each aspParam In aspParams
                    ' This check runs before any SQL is sent. The exception it throws is caught
                    ' below and wrapped again, so callers see the "clsDbPosAdvert.Fill" message
                    ' with this text appended.
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                aspParam.ParameterName)
                    End If
                    ' The choice between LIKE and "=" follows the runtime type of Value, not
                    ' SqlDbType. For example, "@AdvertFileName" with value "promo%" gives
                    ' "[AdvertFileName] LIKE @AdvertFileName" and matches names that start with
                    ' "promo". "@AdvertEnabled" with value True gives "[AdvertEnabled] =
                    ' @AdvertEnabled". In a string value, %, _ and [ act as wildcards.
                    If TypeOf aspParam.Value Is String Then
                        ' Trim removes "@" from both ends of the name. What remains must be a
                        ' PosAdvert column name; an unknown name only fails when SQL Server runs
                        ' the query.
                        lstWhereClauses.Add("[" & _
                                aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                                "] LIKE " & _
                                aspParam.ParameterName)
                    Else
                        ' A DBNull value lands here as "= @Name". That matches no row while
                        ' ANSI_NULLS is on, which is the SQL Server default.
                        lstWhereClauses.Add("[" & _
                            aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & _
                            aspParam.ParameterName)
                    End If
                Next

                ' Conditions are joined with AND in the order the parameters were passed, so a row
                ' must meet every filter to be returned.
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & _
                            Join(lstWhereClauses.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    ' The timeout is in seconds, twice the SqlCommand default of 30. A timeout
                    ' surfaces as a SqlException, wrapped below.
                    cmCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one parameter collection, and disposing
                    ' the command does not release it. Each call therefore needs fresh parameter
                    ' objects; reusing one throws ArgumentException.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        ' Fill opens scConnection if it is closed and closes it again afterwards;
                        ' an already open connection stays open. Rows are added to the DataTable
                        ' named "PosAdvert". A second call on the same DataSet appends to that
                        ' table rather than replacing it, unless the table has a primary key, in
                        ' which case matching rows are refreshed.
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                ' ThreadAbortException is logged and rethrown with its own type, so the general
                ' handler below does not turn it into an ApplicationException.
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                ' The inner exception keeps the original SqlException or validation error for
                ' callers that need the detail.
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with data from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="aspParams">Collection of SqlParameters used to select rows.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with data from PosAdvert,
    ''' by WHERE clauses using the given SQL parameters with LIKE instead of equals.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter)
        ' The filter rules are the same as FillLike's. strOrderBy is appended after the WHERE
        ' clause, or straight after FROM when there are no parameters.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereClauses As New List(Of String)

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        lstWhereClauses.Add("[" & _
                                aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                                "] LIKE " & _
                                aspParam.ParameterName)
                    Else
                        lstWhereClauses.Add("[" & _
                            aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & _
                            aspParam.ParameterName)
                    End If
                Next

                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & _
                            Join(lstWhereClauses.ToArray, " AND ")
                End If
                ' strOrderBy is inserted verbatim, so it must be a valid ORDER BY list such as
                ' "[AdvertFileName] DESC".
                strSQL = strSQL & " " & _
                        "ORDER BY " & _
                        If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' Parameter objects must be fresh for each call, as in FillLike.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with a row from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="guidAdvertGuid">Parameter for SELECT.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with a SELECT
    ''' with a single-column WHERE clause.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
            ByVal scConnection As SqlConnection, _
            ByVal guidAdvertGuid As Guid)
        ' A key that matches nothing adds no rows and raises no error.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid"

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid type.
                    cmCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with a row from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="guidAdvertGuid">Parameter for SELECT.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with a SELECT
    ''' with a single-column WHERE clause.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal guidAdvertGuid As Guid)
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid " & _
                        "ORDER BY " & _
                        If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with data from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="stTransaction">Transaction to execute within.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with data from PosAdvert.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction)
        ' There is no filter, so every row in PosAdvert is returned.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' When scConnection has an open local transaction, every command on it must carry
                ' that transaction or execution throws InvalidOperationException. stTransaction
                ' may be Nothing only when no transaction is open, and it must belong to
                ' scConnection.
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with data from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="stTransaction">Transaction to execute within.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with data from PosAdvert.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction)
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert] " & _
                        "ORDER BY " & _
                        If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with data from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="stTransaction">Transaction to execute within.</param>
    ''' <param name="aspParams">Collection of SqlParameters used to select rows.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with data from PosAdvert,
    ''' by WHERE clauses using the given SQL parameters with equality.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter)
        ' An empty aspParams returns every row. The transaction rules are the same as for the
        ' unfiltered overload.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereClauses As New List(Of String)

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                aspParam.ParameterName)
                    End If
                    ' Unlike FillLike, every parameter becomes "=" whatever its type, so "%" or
                    ' "_" in a string value is matched literally.
                    lstWhereClauses.Add("[" & _
                            aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & _
                            aspParam.ParameterName)
                Next

                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & _
                            Join(lstWhereClauses.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' A SqlParameter already added to another command cannot be added here; pass
                    ' new objects each call.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with data from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="stTransaction">Transaction to execute within.</param>
    ''' <param name="aspParams">Collection of SqlParameters used to select rows.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with data from PosAdvert,
    ''' by WHERE clauses using the given SQL parameters with equality.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter)
        ' The filter and transaction rules are the same as the equality-only Fill overload above.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereClauses As New List(Of String)

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                aspParam.ParameterName)
                    End If
                    ' Every parameter is compared with "=", so string values are matched exactly,
                    ' not as patterns.
                    lstWhereClauses.Add("[" & _
                            aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & _
                            aspParam.ParameterName)
                Next

                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & _
                            Join(lstWhereClauses.ToArray, " AND ")
                End If
                ' strOrderBy is inserted verbatim.
                strSQL = strSQL & " " & _
                        "ORDER BY " & _
                        If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with data from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="stTransaction">Transaction to execute within.</param>
    ''' <param name="aspParams">Collection of SqlParameters used to select rows.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with data from PosAdvert,
    ''' by WHERE clauses using the given SQL parameters with LIKE instead of equals.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter)
        ' The filter rules are the same as the connection-only FillLike; the query additionally
        ' runs inside stTransaction.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereClauses As New List(Of String)

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                aspParam.ParameterName)
                    End If
                    ' Only a String Value gets LIKE, with its wildcards active. Booleans, numbers,
                    ' Guids and DBNull get "=".
                    If TypeOf aspParam.Value Is String Then
                        lstWhereClauses.Add("[" & _
                                aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                                "] LIKE " & _
                                aspParam.ParameterName)
                    Else
                        lstWhereClauses.Add("[" & _
                            aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & _
                            aspParam.ParameterName)
                    End If
                Next

                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & _
                            Join(lstWhereClauses.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' Parameter objects must be fresh for each call; a parameter still held by an
                    ' earlier command makes AddRange throw.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with data from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="stTransaction">Transaction to execute within.</param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="aspParams">Collection of SqlParameters used to select rows.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with data from PosAdvert,
    ''' by WHERE clauses using the given SQL parameters with LIKE instead of equals.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter)
        ' This combines the LIKE rules of FillLike with sorting and a transaction.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereClauses As New List(Of String)

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        lstWhereClauses.Add("[" & _
                                aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                                "] LIKE " & _
                                aspParam.ParameterName)
                    Else
                        lstWhereClauses.Add("[" & _
                            aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & _
                            aspParam.ParameterName)
                    End If
                Next

                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & _
                            Join(lstWhereClauses.ToArray, " AND ")
                End If

                ' strOrderBy is inserted verbatim after any WHERE clause.
                strSQL = strSQL & " ORDER BY " & _
                        If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a DataSet with a row from PosAdvert.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to be filled.</param>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="stTransaction">Transaction to execute within.</param>
    ''' <param name="guidAdvertGuid">Parameter for SELECT.</param>
    ''' <remarks>
    ''' Uses SqlCommand and SqlDataAdapter to fill a DataSet with a SELECT
    ''' with a single-column WHERE clause.
    ''' The DataSet always has name "PosAdvert".
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal guidAdvertGuid As Guid)
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = "SELECT [AdvertGuid], " & _
                        "[AdvertLength], " & _
                        "[AdvertFrequency], " & _
                        "[AdvertDisplayCount], " & _
                        "[AdvertFileName], " & _
                        "[AdvertEnabled] " & _
                        "FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid"

                ' stTransaction must be the transaction open on scConnection, or Nothing when none
                ' is open. A key that matches nothing adds no rows and raises no error.
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                    Using adAdapter As New SqlDataAdapter(cmCommand)
                        adAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Delete the row with the given keys.
    ''' </summary>
    ''' <param name="guidAdvertGuid">Key value of row to be deleted.</param>
    ''' <remarks>
    ''' Opens a database connection, creates a SqlCommand,
    ''' adds parameters with keys from argument list,
    ''' and deletes matching rows from database.
    ''' </remarks>
    Friend Shared Sub Delete(ByVal guidAdvertGuid As Guid)
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid"

                ' This overload opens its own connection from g_strConnectionString, so the delete
                ' runs outside any caller's transaction and takes effect on its own.
                Using cnDb As New SqlConnection(g_strConnectionString)
                    cnDb.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnDb)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        ' Deleting a key that does not exist affects zero rows and raises no
                        ' error, because the affected-row count is discarded.
                        cmCommand.ExecuteNonQuery()
                    End Using
                    cnDb.Close()
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Delete: Error deleting data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete rows from PosAdvert.
    ''' </summary>
    ''' <param name="aspParams">Collection of SqlParameters used to select rows.</param>
    ''' <remarks>
    ''' Uses SqlCommand to delete rows from PosAdvert.
    ''' </remarks>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        ' With no parameters the statement has no WHERE clause and removes every row in PosAdvert.
        ' Every parameter is compared with "=", never LIKE.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereClauses As New List(Of String)

                strSQL = "DELETE FROM [PosAdvert]"

                Using cnDb As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the parameter names are checked, so a name
                    ' without "@" still opens a connection before the exception.
                    cnDb.Open()

                    For Each aspParam In aspParams
                        If aspParam.ParameterName.StartsWith("@") = False Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                    aspParam.ParameterName)
                        End If
                        lstWhereClauses.Add("[" & _
                                aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                                "] = " & _
                                aspParam.ParameterName)
                    Next

                    If lstWhereClauses.Count > 0 Then
                        strSQL = strSQL & " WHERE " & _
                                Join(lstWhereClauses.ToArray, " AND ")
                    End If

                    Using cmCommand As New SqlCommand(strSQL, cnDb)
                        cmCommand.CommandTimeout = 60
                        ' Parameter objects must be fresh for each call; one still held by an
                        ' earlier command makes AddRange throw.
                        cmCommand.Parameters.AddRange(aspParams)
                        cmCommand.ExecuteNonQuery()
                    End Using
                    cnDb.Close()
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Delete: Error deleting data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete the row with the given keys.
    ''' </summary>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="guidAdvertGuid">Key value of row to be deleted.</param>
    ''' <remarks>
    ''' Opens a database connection, creates a SqlCommand,
    ''' adds parameters with keys from argument list,
    ''' and deletes matching rows from database.
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
            ByVal guidAdvertGuid As Guid)
        ' This overload neither opens nor closes scConnection. The caller owns the connection and
        ' its state.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid"

                ' ExecuteNonQuery needs scConnection already open; a closed connection raises
                ' InvalidOperationException, returned wrapped. If a local transaction is open on
                ' scConnection, use the transaction overload instead.
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                    ' A missing key affects zero rows and raises no error.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Delete: Error deleting data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete rows from PosAdvert.
    ''' </summary>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="aspParams">Collection of SqlParameters used to select rows.</param>
    ''' <remarks>
    ''' Uses SqlCommand to delete rows from PosAdvert.
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter)
        ' An empty aspParams deletes every row in PosAdvert. All comparisons are "=", and
        ' scConnection must already be open.
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereClauses As New List(Of String)

                strSQL = "DELETE FROM [PosAdvert]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                aspParam.ParameterName)
                    End If
                    ' The name after "@" is used as the column name. For example, "@AdvertEnabled"
                    ' with value False gives "[AdvertEnabled] = @AdvertEnabled" and deletes every
                    ' disabled advert.
                    lstWhereClauses.Add("[" & _
                            aspParam.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & _
                            aspParam.ParameterName)
                Next

                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & _
                            Join(lstWhereClauses.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' Each SqlParameter can sit in only one command's collection, so callers must
                    ' not reuse objects passed to an earlier call.
                    cmCommand.Parameters.AddRange(aspParams)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Delete: Error deleting data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete the row with the given keys.
    ''' </summary>
    ''' <param name="scConnection">Connection to database.</param>
    ''' <param name="stTransaction">Transaction to execute within.</param>
    ''' <param name="guidAdvertGuid">Key value of row to be deleted.</param>
    ''' <remarks>
    ''' Opens a database connection, creates a SqlCommand,
    ''' adds parameters with keys from argument list,
    ''' and deletes matching rows from database.
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal guidAdvertGuid As Guid)
        Using toTrace As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid"

                ' The delete becomes part of stTransaction and is undone if the caller rolls it
                ' back. scConnection must be open and must own stTransaction.
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch eEx As Threading.ThreadAbortException
                toTrace.Exception(eEx)
                Throw
            Catch eEx As Exception
                toTrace.Exception(eEx)
                Throw New ApplicationException("clsDbPosAdvert.Delete: Error deleting data from table ""PosAdvert"": " & _
                        eEx.Message, eEx)
            End Try
        End Using
    End Sub


End Class
