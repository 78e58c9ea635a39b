Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbGiftCardLog

#Region "Fill() methods"

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns for all records in the GiftCardLog table that match sort
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <param name="aspParams">Parameters to match</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub FillLikeSort(
        ByVal dsDataSet As DataSet,
        ByVal strOrderBy As String,
        ByVal ParamArray aspParams() As SqlParameter)
        ' Filters on the given parameters, using LIKE for strings and "=" for everything else,
        ' sorts by strOrderBy, and reads over a connection of its own.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                Dim aList As List(Of String) = New List(Of String)

                ' Every overload selects the same eight columns in the same order, so the
                ' "GiftCardLog" DataTable has one schema whichever overload fills it. Change all
                ' the column lists together.
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

                ' All names are checked before any connection is opened. The ApplicationException
                ' thrown here is still inside the Try, so the general handler rewraps it, and
                ' callers get the "Error retrieving data" message with this one as InnerException.
                For Each sp As SqlParameter In aspParams
                    'If the parameter name does not have '@' as its first letter throw exception
                    If Not sp.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' A String value produces LIKE, so wildcards in it act as patterns. For
                    ' example, "@SiteName" = "North%" matches every site whose name starts with
                    ' North. Any other type produces "=", and so does a value of Nothing, because
                    ' TypeOf Nothing Is String is False.
                    If (TypeOf (sp.Value) Is String) Then
                        ' The column name is the parameter name with '@' trimmed from both ends,
                        ' so "@Operation" filters [Operation]. A name that is not a GiftCardLog
                        ' column fails only when the server compiles the statement.
                        aList.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        aList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                ' With no parameters there is no WHERE and the whole table is returned. Several
                ' parameters are joined with AND, so "@GiftCardID" and "@SiteName" give "WHERE
                ' [GiftCardID] = @GiftCardID AND [SiteName] LIKE @SiteName".
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                ' strOrderBy is placed into the SQL text as it stands rather than passed as a
                ' parameter. It must be a valid ORDER BY list such as "[TimestampUTC] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' This overload opens and disposes its own connection from g_strConnectionString,
                ' so it runs outside any transaction the caller holds. Use the scConnection and
                ' stTransaction overloads to read within one.
                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using SQLcmd As New SqlCommand(strSQL, SQLconn)
                        ' This is 60 seconds, against the SqlCommand default of 30. A query that
                        ' runs longer raises SqlException, which is wrapped below.
                        SQLcmd.CommandTimeout = 60
                        ' The parameters join this command's collection and stay attached to it
                        ' after the command is disposed. A SqlParameter can belong to only one
                        ' collection, so passing the same instances to a second call throws
                        ' ArgumentException, which is wrapped below. Build new SqlParameter
                        ' objects for every call.
                        SQLcmd.Parameters.AddRange(aspParams)

                        Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                            ' Rows go into the DataSet's existing "GiftCardLog" table, or into a
                            ' new one if it has none. If that table has no primary key, filling
                            ' the same DataSet twice doubles the rows. If it has one, matching
                            ' rows are updated instead.
                            SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                        End Using
                    End Using

                    SQLconn.Close()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                ' ThreadAbortException is rethrown as is, so callers still see an abort rather
                ' than an ApplicationException.
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                ' Any other failure inside the Try, including a SqlException from a timeout or bad
                ' SQL, leaves as ApplicationException with the original as InnerException. Callers
                ' catching SqlException directly will not see it.
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting the given record from the GiftCardLog table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet, ByVal guidGiftCardLogID As Guid)
        ' Reads the record with the given GiftCardLogID over a connection of its own.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" _
                         & " WHERE [GiftCardLogID] = @GiftCardLogID"
                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using SQLcmd As New SqlCommand(strSQL, SQLconn)
                        SQLcmd.CommandTimeout = 60
                        ' A Guid value is sent as uniqueidentifier, so the match is exact.
                        SQLcmd.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                        Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                            SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                        End Using
                    End Using

                    SQLconn.Close()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting the given record from the GiftCardLog table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidGiftCardLogID As Guid)
        ' Reads the record with the given GiftCardLogID over a connection of its own, sorted by
        ' strOrderBy.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                ' strOrderBy follows the WHERE as SQL text as it stands and must be a
                ' valid ORDER BY list.
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" _
                         & " WHERE [GiftCardLogID] = @GiftCardLogID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using SQLcmd As New SqlCommand(strSQL, SQLconn)
                        SQLcmd.CommandTimeout = 60
                        SQLcmd.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                        Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                            SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                        End Using
                    End Using

                    SQLconn.Close()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns and records in the GiftCardLog table.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to receive data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        ' Reads the whole table on the caller's connection, with no filter.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
                ' The caller owns scConnection, and it is neither opened nor disposed here. If it
                ' is closed, SqlDataAdapter.Fill opens it for this query and closes it again. If
                ' it is open, it stays open. If it has a pending local transaction, the command
                ' fails because no Transaction is set, so use the stTransaction overloads.
                Using SQLcmd As New SqlCommand(strSQL, scConnection)
                    SQLcmd.CommandTimeout = 60
                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns and records in the GiftCardLog table.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to receive data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" _
                         & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using SQLcmd As New SqlCommand(strSQL, scConnection)
                    SQLcmd.CommandTimeout = 60
                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns for all records in the GiftCardLog table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="aspParams">Parameters to match</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet,
        ByVal scConnection As SqlConnection,
        ByVal ParamArray aspParams() As SqlParameter)
        ' Filters on the given parameters with "=" only, on the caller's connection.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                Dim aList As List(Of String) = New List(Of String)

                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
                For Each sp As SqlParameter In aspParams
                    'If the parameter name does not have '@' as its first letter throw exception
                    If Not sp.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Every parameter is compared with "=", strings included, so a "%" in a value
                    ' is matched literally. Use FillLike when patterns are wanted.
                    aList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                ' With no parameters the whole table is returned. Several parameters are joined
                ' with AND.
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using SQLcmd As New SqlCommand(strSQL, scConnection)
                    SQLcmd.CommandTimeout = 60
                    ' These parameter instances stay attached to this command, so each call needs
                    ' freshly created SqlParameter objects.
                    SQLcmd.Parameters.AddRange(aspParams)

                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns for all records in the GiftCardLog table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="aspParams">Parameters to match</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal ParamArray aspParams() As SqlParameter)
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                Dim aList As List(Of String) = New List(Of String)

                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

                For Each sp As SqlParameter In aspParams
                    'If the parameter name does not have '@' as its first letter throw exception
                    If Not sp.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Every parameter is compared with "=", strings included, so a "%" in a value
                    ' is matched literally.
                    aList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                ' strOrderBy becomes SQL text as it stands and must be a valid ORDER BY
                ' list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SQLcmd As New SqlCommand(strSQL, scConnection)
                    SQLcmd.CommandTimeout = 60
                    ' These parameter instances stay attached to this command, so each call needs
                    ' freshly created SqlParameter objects.
                    SQLcmd.Parameters.AddRange(aspParams)

                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns for all records in the GiftCardLog table that match
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="aspParams">Parameters to match</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub FillLike(
        ByVal dsDataSet As DataSet,
        ByVal scConnection As SqlConnection,
        ByVal ParamArray aspParams() As SqlParameter)
        ' Filters on the given parameters, using LIKE for strings and "=" for others, on the
        ' caller's connection.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                Dim aList As List(Of String) = New List(Of String)

                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

                For Each sp As SqlParameter In aspParams
                    'If the parameter name does not have '@' as its first letter throw exception
                    If Not sp.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' A String value produces LIKE with its wildcards in effect. Any other value,
                    ' including Nothing, produces "=".
                    If (TypeOf (sp.Value) Is String) Then
                        aList.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        aList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using SQLcmd As New SqlCommand(strSQL, scConnection)
                    SQLcmd.CommandTimeout = 60
                    ' These parameter instances stay attached to this command, so each call needs
                    ' freshly created SqlParameter objects.
                    SQLcmd.Parameters.AddRange(aspParams)

                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns for all records in the GiftCardLog table that match sort
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="aspParams">Parameters to match</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub FillLikeSort(
        ByVal dsDataSet As DataSet,
        ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal ParamArray aspParams() As SqlParameter)
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                Dim aList As List(Of String) = New List(Of String)

                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

                For Each sp As SqlParameter In aspParams
                    'If the parameter name does not have '@' as its first letter throw exception
                    If Not sp.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' A String value produces LIKE with its wildcards in effect. Any other value,
                    ' including Nothing, produces "=".
                    If (TypeOf (sp.Value) Is String) Then
                        aList.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        aList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                ' strOrderBy becomes SQL text as it stands and must be a valid ORDER BY
                ' list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SQLcmd As New SqlCommand(strSQL, scConnection)
                    SQLcmd.CommandTimeout = 60
                    ' These parameter instances stay attached to this command, so each call needs
                    ' freshly created SqlParameter objects.
                    SQLcmd.Parameters.AddRange(aspParams)

                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting the given record from the GiftCardLog table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet,
        ByVal scConnection As SqlConnection,
        ByVal guidGiftCardLogID As Guid)
        ' Reads one record by GiftCardLogID on the caller's connection, which is left in the state
        ' it was found.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" _
                         & " WHERE [GiftCardLogID] = @GiftCardLogID"
                Using SQLcmd As New SqlCommand(strSQL, scConnection)
                    SQLcmd.CommandTimeout = 60
                    SQLcmd.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Selects the record with the given GiftCardLogID on the caller's connection, sorted by
    ''' strOrderBy, which becomes SQL text as it stands.
    ''' </summary>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet,
        ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal guidGiftCardLogID As Guid)
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" _
                         & " WHERE [GiftCardLogID] = @GiftCardLogID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using SQLcmd As New SqlCommand(strSQL, scConnection)
                    SQLcmd.CommandTimeout = 60
                    SQLcmd.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns and records in the GiftCardLog table.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to receive data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="stTransaction">Transaction to use</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction)
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
                ' stTransaction must belong to scConnection. The read then runs inside that
                ' transaction and sees its uncommitted changes.
                Using SQLcmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    SQLcmd.CommandTimeout = 60
                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns and records in the GiftCardLog table.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to receive data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="stTransaction">Transaction to use</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction)
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" _
                         & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' stTransaction must belong to scConnection, and the read runs inside it.
                Using SQLcmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    SQLcmd.CommandTimeout = 60
                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns for all records in the GiftCardLog table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="stTransaction">Transaction to use</param>
    ''' <param name="aspParams">Parameters to match</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter)
        ' Filters on the given parameters with "=" only, inside the caller's transaction.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                Dim aList As List(Of String) = New List(Of String)

                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
                For Each sp As SqlParameter In aspParams
                    'If the parameter name does not have '@' as its first letter throw exception
                    If Not sp.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Every parameter is compared with "=", strings included, so a "%" in a value
                    ' is matched literally.
                    aList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' stTransaction must belong to scConnection, and the read runs inside it.
                Using SQLcmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    SQLcmd.CommandTimeout = 60
                    ' These parameter instances stay attached to this command, so each call needs
                    ' freshly created SqlParameter objects.
                    SQLcmd.Parameters.AddRange(aspParams)

                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the passed dsDataSet with the result of selecting all columns for all records in the GiftCardLog table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet receiving data</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="stTransaction">Transaction to use</param>
    ''' <param name="aspParams">Parameters to match</param>
    ''' <remarks>
    ''' Throws exceptions derived from SqlException or ApplicationException
    ''' </remarks>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter)
        ' Filters on the given parameters with "=" only, inside the caller's transaction, sorted
        ' by strOrderBy.
        Using mTracer As New TraceObject
            Try
                'Create Sql statement and execute
                Dim strSQL As String
                Dim aList As List(Of String) = New List(Of String)

                strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

                For Each sp As SqlParameter In aspParams
                    'If the parameter name does not have '@' as its first letter throw exception
                    If Not sp.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Every parameter is compared with "=", strings included, so a "%" in a value
                    ' is matched literally.
                    aList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If aList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                End If
                ' strOrderBy becomes SQL text as it stands and must be a valid ORDER BY
                ' list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' stTransaction must belong to scConnection, and the read runs inside it.
                Using SQLcmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    SQLcmd.CommandTimeout = 60
                    ' These parameter instances stay attached to this command, so each call needs
                    ' freshly created SqlParameter objects.
                    SQLcmd.Parameters.AddRange(aspParams)

                    Using SQLAdapter1 As New SqlDataAdapter(SQLcmd)
                        SQLAdapter1.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                mTracer.Exception(exThread)
                Throw

            Catch ex As Exception
                mTracer.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

#End Region

End Class
