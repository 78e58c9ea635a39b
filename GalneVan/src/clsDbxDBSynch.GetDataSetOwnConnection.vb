Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbxDBSynch
    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects all records in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query. This query body is based on the
    ''' primary key, unique index and foreigh key information defined in the database.
    ''' </summary>
    ''' <param name="aspParams">the SQL parameters used to fetch the records</param>
    ''' <returns>a data table filled with records retrieved using a SELECT query</returns>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtxDBSynch
        ' Everything below runs inside the trace object's Using block, so the trace object is
        ' disposed whether the call returns a table or throws.
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim lstrQuery As String
                Dim lpobjParam As SqlParameter
                Dim lstrFilter As List(Of String) = New List(Of String)

                ' Build SELECT query
                lstrQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Build WHERE clause
                For Each lpobjParam In aspParams
                    ' The filter is built from each parameter's name, so callers must name every
                    ' parameter after a column with a leading "@". Because this check sits inside
                    ' the Try, the failure reaches the caller wrapped in the ApplicationException
                    ' below, with this message appended. A Nothing element in aspParams fails here
                    ' too and is wrapped the same way.
                    If Not lpobjParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + lpobjParam.ParameterName)
                    ' Trim strips "@" from both ends of the name to form the column. For example,
                    ' "@DBSynchSiteName" becomes "[DBSynchSiteName] = @DBSynchSiteName". Names
                    ' must be distinct, because a repeated name would declare the same variable
                    ' twice and the server would reject the batch.
                    lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] = " & lpobjParam.ParameterName)
                Next

                ' Add WHERE clause into query
                If lstrFilter.Count > 0 Then
                    ' Filters are ANDed in the order the parameters were passed. With no
                    ' parameters there is no WHERE clause and every row comes back. Two filters
                    ' give "WHERE [DBSynchIsClient] = @DBSynchIsClient AND [DBSynchIsActive] =
                    ' @DBSynchIsActive".
                    lstrQuery &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(lstrQuery, loConn)
                        ' The command waits up to 60 seconds, instead of the 30-second default,
                        ' before raising a timeout. That timeout is then wrapped like any other
                        ' error.
                        loCmmd.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached here. An SqlParameter
                        ' can belong to only one command's collection at a time, so passing one
                        ' that is already attached to another command makes AddRange throw.
                        loCmmd.Parameters.AddRange(aspParams)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loDtx As New clsDtxDBSynch
                            loAdpt.Fill(loDtx)
                            ' Returning from inside the Using blocks disposes the adapter, the
                            ' command and then the connection on the way out, and disposing the
                            ' connection closes it.
                            Return loDtx
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged rather than wrapped, so callers
                ' still see a ThreadAbortException.
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                ' Every other failure, including a bad parameter name, a SQL error or a timeout,
                ' becomes an ApplicationException that keeps the original as InnerException.
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects all records in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query. This query body is based on the
    ''' primary key, unique index and foreigh key information defined in the database.
    ''' </summary>
    ''' <param name="strOrderBy">the columns to sort the result by</param>
    ''' <param name="aspParams">the SQL parameters used to fetch the records</param>
    ''' <returns>a data table filled with records retrieved using a SELECT query</returns>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtxDBSynch
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim lstrQuery As String
                Dim lpobjParam As SqlParameter
                Dim lstrFilter As List(Of String) = New List(Of String)

                ' Build SELECT query
                lstrQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Build WHERE clause
                For Each lpobjParam In aspParams
                    ' The name rule is the same as in GetDataTable: a leading "@" is required, and
                    ' the name minus "@" must be a column of xDBSynch.
                    If Not lpobjParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + lpobjParam.ParameterName)
                    lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] = " & lpobjParam.ParameterName)
                Next

                ' Add WHERE clause into query
                If lstrFilter.Count > 0 Then
                    lstrQuery &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                ' strOrderBy goes into the query text as given, after any WHERE clause. It must be
                ' a valid ORDER BY list such as "[DBSynchSiteName] DESC".
                lstrQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(lstrQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        loCmmd.Parameters.AddRange(aspParams)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loDtx As New clsDtxDBSynch
                            loAdpt.Fill(loDtx)
                            Return loDtx
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                ' Failures from this method carry the same message prefix as GetDataTable.
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects all records in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query.  This query body is based on the
    ''' parameters provided. Strings use the LIKE operator so % wildcards work.
    ''' </summary>
    ''' <param name="aspParams">the SQL parameters used to fetch the records</param>
    ''' <returns>a data table filled with records retreived using a SELECT query</returns>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtxDBSynch
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim lstrQuery As String
                Dim lpobjParam As SqlParameter
                Dim lstrFilter As List(Of String) = New List(Of String)

                ' Build SELECT query
                lstrQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Build WHERE clause
                For Each lpobjParam In aspParams
                    If Not lpobjParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + lpobjParam.ParameterName)
                    ' Only String values are matched with LIKE, so the caller supplies any %
                    ' wildcards. For example, "North%" matches every site name starting with
                    ' "North". A string without wildcards still behaves as a pattern, so "_" and
                    ' "[" in the value act as pattern characters.
                    If TypeOf lpobjParam.Value Is String Then
                        lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] LIKE " & lpobjParam.ParameterName)
                    Else
                        lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] = " & lpobjParam.ParameterName)
                    End If
                Next

                ' Add WHERE clause into query
                If lstrFilter.Count > 0 Then
                    lstrQuery &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(lstrQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        loCmmd.Parameters.AddRange(aspParams)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loDtx As New clsDtxDBSynch
                            loAdpt.Fill(loDtx)
                            Return loDtx
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                ' Failures from this method carry the same message prefix as GetDataTable.
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects all records in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query.  This query body is based on the
    ''' parameters provided. Strings use the LIKE operator so % wildcards work.
    ''' </summary>
    ''' <param name="strOrderBy">the columns to sort the result by</param>
    ''' <param name="aspParams">the SQL parameters used to fetch the records</param>
    ''' <returns>a data table filled with records retreived using a SELECT query</returns>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtxDBSynch
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim lstrQuery As String
                Dim lpobjParam As SqlParameter
                Dim lstrFilter As List(Of String) = New List(Of String)

                ' Build SELECT query
                lstrQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Build WHERE clause
                For Each lpobjParam In aspParams
                    If Not lpobjParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + lpobjParam.ParameterName)
                    ' The LIKE-versus-equality choice is the same as in GetDataTableLike: strings
                    ' use LIKE with caller-supplied wildcards, and everything else uses "=".
                    If TypeOf lpobjParam.Value Is String Then
                        lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] LIKE " & lpobjParam.ParameterName)
                    Else
                        lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] = " & lpobjParam.ParameterName)
                    End If
                Next

                ' Add WHERE clause into query
                If lstrFilter.Count > 0 Then
                    lstrQuery &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                ' The sort text is inserted as given, so it must be a valid ORDER BY list.
                lstrQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(lstrQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        loCmmd.Parameters.AddRange(aspParams)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loDtx As New clsDtxDBSynch
                            loAdpt.Fill(loDtx)
                            Return loDtx
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                ' Failures from this method carry the same message prefix as GetDataTable.
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This overload fetches the rows whose DBSynchID equals the given Guid. If no row matches, it
    ''' returns an empty table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(guidDBSynchID As Guid) As clsDtxDBSynch
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim lstrQuery As String

                ' Build SELECT query
                lstrQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]" _
                & " WHERE [DBSynchID] = @DBSynchID"

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(lstrQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Guid, so the comparison is
                        ' uniqueidentifier to uniqueidentifier.
                        loCmmd.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loDtx As New clsDtxDBSynch
                            loAdpt.Fill(loDtx)
                            Return loDtx
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                ' Failures from this method carry the same message prefix as GetDataTable.
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This is the same lookup by DBSynchID, with strOrderBy appended as raw ORDER BY text after
    ''' the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, guidDBSynchID As Guid) As clsDtxDBSynch
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim lstrQuery As String

                ' Build SELECT query
                lstrQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]" _
                & " WHERE [DBSynchID] = @DBSynchID" _
                & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(lstrQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        ' The parameter name must match the "@DBSynchID" placeholder written into
                        ' the query text above.
                        loCmmd.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loDtx As New clsDtxDBSynch
                            loAdpt.Fill(loDtx)
                            Return loDtx
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                ' Failures from this method carry the same message prefix as GetDataTable.
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects all records in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query. This query body is based on the
    ''' primary key, unique index and foreigh key information defined in the database.
    ''' </summary>
    ''' <returns>a strongly-typed data set filled with data</returns>
    Friend Shared Function GetDataSet() As clsDsxDBSynch
        ' This unfiltered form returns every row of xDBSynch inside the typed data set.
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SELECT query
                strQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(strQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loData As New clsDsxDBSynch
                            ' The rows are filled into the data set's table named "xDBSynch". If
                            ' the typed set had no table by that name, the adapter would add a new
                            ' untyped one instead, so this name must match the typed table.
                            loAdpt.Fill(loData, "xDBSynch")
                            Return loData
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                ' Every failure is wrapped with the GetDataSet prefix, and the original is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects all records in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query. This query body is based on the
    ''' primary key, unique index and foreigh key information defined in the database.
    ''' </summary>
    ''' <param name="strOrderBy">the columns to sort the result by</param>
    ''' <returns>a strongly-typed data set filled with data</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsxDBSynch
        ' This is the unfiltered data set form, with every row sorted by strOrderBy.
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SELECT query
                strQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]" _
                & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(strQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loData As New clsDsxDBSynch
                            ' The table name must match the typed table in clsDsxDBSynch, as in
                            ' GetDataSet.
                            loAdpt.Fill(loData, "xDBSynch")
                            Return loData
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects a record in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query.
    ''' </summary>
    ''' <param name="aspParams">the SQL parameters used to fetch the records</param>
    ''' <returns>a strongly-typed data set filled with data</returns>
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' This is the filtered data set form. It follows the same rules as GetDataTable:
        ' "@"-prefixed column names, equality tests joined with AND, and all rows when no
        ' parameters are given.
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim lpobjParam As SqlParameter
                Dim lstrFilter As List(Of String) = New List(Of String)

                ' Build SELECT query
                strQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Build WHERE clause
                For Each lpobjParam In aspParams
                    ' Because this check is inside the Try, a bad name reaches the caller wrapped
                    ' in the GetDataSet ApplicationException.
                    If Not lpobjParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + lpobjParam.ParameterName)
                    lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] = " & lpobjParam.ParameterName)
                Next

                ' Add WHERE clause into query
                If lstrFilter.Count > 0 Then
                    strQuery &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(strQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        ' The caller's parameter objects are attached to this command, and each
                        ' may belong to only one command's collection at a time.
                        loCmmd.Parameters.AddRange(aspParams)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loData As New clsDsxDBSynch
                            ' The rows land in the typed "xDBSynch" table only because this name
                            ' matches it.
                            loAdpt.Fill(loData, "xDBSynch")
                            Return loData
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects a record in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query.
    ''' </summary>
    ''' <param name="strOrderBy">the columns to sort the result by</param>
    ''' <param name="aspParams">the SQL parameters used to fetch the records</param>
    ''' <returns>a strongly-typed data set filled with data</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' This is the filtered and sorted data set form: equality filters, then strOrderBy
        ' appended verbatim.
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim lpobjParam As SqlParameter
                Dim lstrFilter As List(Of String) = New List(Of String)

                ' Build SELECT query
                strQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Build WHERE clause
                For Each lpobjParam In aspParams
                    If Not lpobjParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + lpobjParam.ParameterName)
                    lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] = " & lpobjParam.ParameterName)
                Next

                ' Add WHERE clause into query
                If lstrFilter.Count > 0 Then
                    strQuery &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                ' The ORDER BY clause always comes after the optional WHERE clause.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(strQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        loCmmd.Parameters.AddRange(aspParams)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loData As New clsDsxDBSynch
                            loAdpt.Fill(loData, "xDBSynch")
                            Return loData
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects a record in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query. Strings use the LIKE operator so
    ''' % wildcards work.
    ''' </summary>
    ''' <param name="aspParams">the SQL parameters used to fetch the records</param>
    ''' <returns>a strongly-typed data set filled with data</returns>
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' This is the data set form of the wildcard search: String values use LIKE, and other
        ' values use "=".
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim lpobjParam As SqlParameter
                Dim lstrFilter As List(Of String) = New List(Of String)

                ' Build SELECT query
                strQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Build WHERE clause
                For Each lpobjParam In aspParams
                    If Not lpobjParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + lpobjParam.ParameterName)
                    ' Only a value typed as String gets LIKE. A Nothing or DBNull value falls
                    ' through to "=", which matches no row.
                    If TypeOf lpobjParam.Value Is String Then
                        lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] LIKE " & lpobjParam.ParameterName)
                    Else
                        lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] = " & lpobjParam.ParameterName)
                    End If
                Next

                ' Add WHERE clause into query
                If lstrFilter.Count > 0 Then
                    strQuery &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(strQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        loCmmd.Parameters.AddRange(aspParams)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loData As New clsDsxDBSynch
                            ' As in GetDataSet, the table name must match the typed table.
                            loAdpt.Fill(loData, "xDBSynch")
                            Return loData
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary> NOTE: This method was auto generated. See dbxgen.exe on how the code is generated.
    ''' Static function that selects a record in the xDBSynch table by constructing
    ''' and invoking an appropriate SELECT query. Strings use the LIKE operator so
    ''' % wildcards work.
    ''' </summary>
    ''' <param name="strOrderBy">the columns to sort the result by</param>
    ''' <param name="aspParams">the SQL parameters used to fetch the records</param>
    ''' <returns>a strongly-typed data set filled with data</returns>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        ' This is the wildcard data set search with sorting. The filters follow the LIKE rules of
        ' GetDataSetLike, and the sort follows the rules of GetDataSetSort.
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim lpobjParam As SqlParameter
                Dim lstrFilter As List(Of String) = New List(Of String)

                ' Build SELECT query
                strQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]"

                ' Build WHERE clause
                For Each lpobjParam In aspParams
                    If Not lpobjParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + lpobjParam.ParameterName)
                    ' Strings are matched as patterns, so % and _ in the value act as wildcards.
                    If TypeOf lpobjParam.Value Is String Then
                        lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] LIKE " & lpobjParam.ParameterName)
                    Else
                        lstrFilter.Add("[" & lpobjParam.ParameterName.Trim("@"c) & "] = " & lpobjParam.ParameterName)
                    End If
                Next

                ' Add WHERE clause into query
                If lstrFilter.Count > 0 Then
                    strQuery &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                ' The sort text is inserted unparameterised, after the filters, and must be a
                ' valid ORDER BY list.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(strQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        loCmmd.Parameters.AddRange(aspParams)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loData As New clsDsxDBSynch
                            loAdpt.Fill(loData, "xDBSynch")
                            Return loData
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This overload is the data set form of the lookup by DBSynchID. If no row matches, the typed
    ''' table comes back empty rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(guidDBSynchID As Guid) As clsDsxDBSynch
        Using lpobjTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SELECT query
                strQuery = "SELECT " _
                & "[DBSynchID], " _
                & "[DBSynchSiteName], " _
                & "[DBSynchURL], " _
                & "[DBSynchIsClient], " _
                & "[DBSynchIsActive], " _
                & "[DBSynchPassword]" _
                & " FROM [xDBSynch]" _
                & " WHERE [DBSynchID] = @DBSynchID"

                ' Use the base table adapter to fill the data table
                Using loConn As New SqlConnection(g_strConnectionString)
                    loConn.Open()
                    Using loCmmd As New SqlCommand(strQuery, loConn)
                        loCmmd.CommandTimeout = 60
                        ' The name must match the "@DBSynchID" placeholder in the query text. The
                        ' Guid makes the parameter a uniqueidentifier.
                        loCmmd.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                        Using loAdpt As New SqlDataAdapter(loCmmd)
                            Dim loData As New clsDsxDBSynch
                            ' The rows go into the typed "xDBSynch" table because the name
                            ' matches.
                            loAdpt.Fill(loData, "xDBSynch")
                            Return loData
                        End Using
                    End Using
                    loConn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                lpobjTrace.Exception(ex)
                Throw
            Catch ex As Exception
                lpobjTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function
End Class
