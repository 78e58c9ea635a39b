Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbPosKitItemExclude

    ''' <summary>
    ''' Fill the specified data table from the database table "PosKitItemExclude".
    ''' </summary>
    ''' <param name="dsDataSet">The data set into which to load the data.</param>
    ''' <param name="strOrderBy">The fields to sort by that make up the "ORDER BY" clause of the SQL statement.</param>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="stTransaction">The transaction against which to perform the command.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Try
                '' Build SQL statement and command object
                Dim strSql As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' strOrderBy goes into the statement as SQL text, not as a parameter. It must
                ' be a valid list of sort columns or the command fails when run.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Reads get 60 seconds before timing out, double the ADO.NET default of
                    ' 30.
                    scCommand.CommandTimeout = 60

                    '' Get data
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' If the data set already holds a "PosKitItemExclude" table, rows are
                        ' added to it. Rows whose primary key matches an existing row update
                        ' that row instead of being duplicated.
                        sdaDataAdapter.Fill(dsDataSet, "PosKitItemExclude")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                ' ThreadAbortException is logged and rethrown unwrapped. It must be caught
                ' before the general Catch below, which would otherwise wrap it in an
                ' ApplicationException.
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                ' All other errors are logged and wrapped, with the original exception kept as
                ' InnerException. This includes the missing '@' check above, since it is
                ' thrown inside the Try.
                Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Fill the specified data table from database table "PosKitItemExclude" using the given criteria.
    ''' </summary>
    ''' <param name="dsDataSet">The data set into which to load the data.</param>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="stTransaction">The transaction against which to perform the command.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()
            Try

                ' Build SQL statement and command object
                Dim strSql As String
                Dim aliParamList As New List(Of String)
                strSql = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        ' This exception is caught by the general Catch below, so callers
                        ' receive it wrapped in another ApplicationException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' The column name is the parameter name with '@' trimmed, so
                    ' "@ProductCode" gives "[ProductCode] = @ProductCode". The name must
                    ' therefore match a column of PosKitItemExclude exactly. A DBNull value
                    ' produces "= @x", which matches no rows when ANSI_NULLS is on.
                    aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next spParameter
                ' With no parameters no WHERE clause is added, and the whole table is loaded.
                If aliParamList.Count > 0 Then strSql &= " WHERE " & Join(aliParamList.ToArray(), " AND ")
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one command's parameter collection at
                    ' a time. The same parameter objects cannot be passed to a second command
                    ' unless they are removed from this one first.
                    scCommand.Parameters.AddRange(aspParams)

                    '' Get data
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKitItemExclude")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill the specified data table from database table "PosKitItemExclude" using the given criteria.
    ''' </summary>
    ''' <param name="dsDataSet">The data set into which to load the data.</param>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="stTransaction">The transaction against which to perform the command.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()
            Try

                ' Build SQL statement and command object
                Dim strSql As String
                Dim aliParamList As New List(Of String)
                strSql = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next spParameter
                If aliParamList.Count > 0 Then strSql &= " WHERE " & Join(aliParamList.ToArray(), " AND ")
                ' ORDER BY has to come after the optional WHERE clause. strOrderBy is inserted
                ' as SQL text, so it must be a valid sort list or the command
                ' fails.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    '' Get data
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKitItemExclude")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill the specified data table from database table "PosKitItemExclude" using the given criteria.
    ''' </summary>
    ''' <param name="dsDataSet">The data set into which to load the data.</param>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="stTransaction">The transaction against which to perform the command.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()
            Try

                ' Build SQL statement and command object
                Dim strSql As String
                Dim aliParamList As New List(Of String)
                strSql = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If TypeOf spParameter.Value Is String Then
                        ' String values are matched with LIKE, so the caller must put any % or
                        ' _ wildcards into the value. A string without wildcards matches by
                        ' equality. All other value types use "=".
                        aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next spParameter
                If aliParamList.Count > 0 Then strSql &= " WHERE " & Join(aliParamList.ToArray(), " AND ")
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    '' Get data
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKitItemExclude")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill the specified data table from database table "PosKitItemExclude" using the given criteria.
    ''' </summary>
    ''' <param name="dsDataSet">The data set into which to load the data.</param>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="stTransaction">The transaction against which to perform the command.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()
            Try

                ' Build SQL statement and command object
                Dim strSql As String
                Dim aliParamList As New List(Of String)
                strSql = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If TypeOf spParameter.Value Is String Then
                        aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next spParameter
                If aliParamList.Count > 0 Then strSql &= " WHERE " & Join(aliParamList.ToArray(), " AND ")
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    '' Get data
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKitItemExclude")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieve data for the given key from table "PosKitItemExclude".
    ''' </summary>
    ''' <param name="dsDataSet">The data set into which to load the data.</param>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="stTransaction">The transaction against which to perform the command.</param>
    ''' <param name="guidPosKitItemExcludeID">Key value to select data by.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal guidPosKitItemExcludeID As Guid)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Try

                '' Build SQL statement and command object
                Dim strSql As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    '' Add parameter for find
                    scCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    '' Get data
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' A key with no matching row leaves the data set table empty or
                        ' unchanged, and no error is raised.
                        sdaDataAdapter.Fill(dsDataSet, "PosKitItemExclude")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete from the database the row having the given key values.
    ''' </summary>
    ''' <param name="guidPosKitItemExcludeID">Key value for row to delete.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Overloads Shared Sub Delete(ByVal guidPosKitItemExcludeID As Guid)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Try

                '' Build SQL statement and command object
                Dim strSql As String = "DELETE FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"
                ' This overload opens its own connection from
                ' modGlobals.g_strConnectionString. The delete is therefore not part of any
                ' transaction held by the caller and is committed on its own.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    ' No error is raised if no row has this key, because the affected-row
                    ' count from ExecuteNonQuery is not checked.
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        '' Add parameter for find
                        scCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                        '' Perform delete
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Delete: Error deleting data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete from the database the row having the given key values.
    ''' </summary>
    ''' <param name="aspParams">Criteria to use to delete rows.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Overloads Shared Sub Delete(ParamArray aspParams() As SqlParameter)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Try

                '' Build SQL statement and command object
                Dim strSql As String
                Dim aliParamList As New List(Of String)
                strSql = "DELETE FROM [PosKitItemExclude]"
                ' The connection is opened before the parameter names are checked. If a check
                ' fails, the Using block still closes the connection.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    For Each spParameter In aspParams
                        If Not spParameter.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                        End If
                        aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    Next spParameter
                    ' With no parameters no WHERE clause is added, and every row in
                    ' PosKitItemExclude is deleted.
                    If aliParamList.Count > 0 Then strSql &= " WHERE " & Join(aliParamList.ToArray(), " AND ")
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        '' Perform delete
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Delete: Error deleting data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete from the database the row having the given key values.
    ''' </summary>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="guidPosKitItemExcludeID">Key value for row to delete.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Overloads Shared Sub Delete(scConnection As SqlConnection, ByVal guidPosKitItemExcludeID As Guid)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Try

                '' Build SQL statement and command object
                Dim strSql As String = "DELETE FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"
                ' The command is given no transaction. If scConnection has an open
                ' transaction, SqlClient refuses to run the command, so the overloads that
                ' take stTransaction must be used in that case.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    '' Add parameter for find
                    scCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    '' Perform delete
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Delete: Error deleting data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete from the database the row having the given key values.
    ''' </summary>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="aspParams">Criteria to use to delete rows.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Overloads Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Try

                '' Build SQL statement and command object
                Dim strSql As String
                Dim aliParamList As New List(Of String)
                strSql = "DELETE FROM [PosKitItemExclude]"
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next spParameter
                ' As with the other delete overloads, an empty parameter list deletes every
                ' row in the table.
                If aliParamList.Count > 0 Then strSql &= " WHERE " & Join(aliParamList.ToArray(), " AND ")
                ' No transaction is attached here either, so this overload only works on a
                ' connection with no open transaction.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    '' Perform delete
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Delete: Error deleting data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete from the database the row having the given key values.
    ''' </summary>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="stTransaction">The transaction against which to perform the command.</param>
    ''' <param name="guidPosKitItemExcludeID">Key value for row to delete.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Overloads Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal guidPosKitItemExcludeID As Guid)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Try

                '' Build SQL statement and command object
                Dim strSql As String = "DELETE FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"
                ' The delete runs inside stTransaction, so it is undone if the caller rolls
                ' that transaction back. stTransaction must belong to scConnection.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    '' Add parameter for find
                    scCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    '' Perform delete
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Delete: Error deleting data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete from the database the row having the given key values.
    ''' </summary>
    ''' <param name="scConnection">The connection against which to perform the command.</param>
    ''' <param name="stTransaction">The transaction against which to perform the command.</param>
    ''' <param name="aspParams">Criteria to use to delete rows.</param>
    ''' <remarks>Thrown if an error occurs.</remarks>
    Friend Overloads Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

        ' Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Try

                '' Build SQL statement and command object
                Dim strSql As String
                Dim aliParamList As New List(Of String)
                strSql = "DELETE FROM [PosKitItemExclude]"
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    aliParamList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next spParameter
                ' An empty parameter list deletes every row in the table, but it can still be
                ' rolled back with stTransaction.
                If aliParamList.Count > 0 Then strSql &= " WHERE " & Join(aliParamList.ToArray(), " AND ")
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    '' Perform delete
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' On thread abort, only log
                poTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Delete: Error deleting data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Looks up one row in a table already loaded in memory, without going to the database.
    ''' Each parameter name minus its leading '@' must be a column name of dtTable, and all
    ''' conditions must hold (AND).
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(dtTable As clsDtPosKitItemExclude, ParamArray aspParams() As SqlParameter) As clsDrPosKitItemExclude

        'Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Dim aliParamList As New List(Of String)

            Try

                '' Build parameter list
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    '' Add column name to list
                    If TypeOf spParameter.Value Is String Then
                        ' String values are quoted and their single quotes doubled so the
                        ' expression parser reads them as one literal. For example, a value of
                        ' O'Neil becomes 'O''Neil'. This branch must stay ahead of the
                        ' IsNumeric branch, because a numeric-looking string such as "12"
                        ' would pass IsNumeric and lose its quotes.
                        aliParamList.Add(spParameter.ParameterName.Substring(1) & " = '" & CType(spParameter.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf spParameter.Value Is Boolean Then
                        aliParamList.Add(spParameter.ParameterName.Substring(1) & " = " & CBool(spParameter.Value))
                    ElseIf TypeOf spParameter.Value Is Date Then
                        ' Dates are written between # signs in the invariant culture format,
                        ' so the month and day order the expression parser reads does not
                        ' depend on the culture of the machine running it.
                        aliParamList.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParameter.Value))
                    ElseIf IsNumeric(spParameter.Value) Then
                        ' Numbers are formatted with the invariant culture so the decimal
                        ' separator is always '.', e.g. 2.5 rather than "2,5", which the
                        ' expression parser would not read as one number.
                        aliParamList.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParameter.ParameterName.Substring(1) & " = {0}", spParameter.Value))
                    ElseIf TypeOf spParameter.Value Is Guid Then
                        ' A Guid is compared as its quoted string form. Only the value types
                        ' listed above can be used to filter.
                        aliParamList.Add(spParameter.ParameterName.Substring(1) & " = '" & spParameter.Value.ToString() & "'")
                    Else
                        ' A DBNull value reaches this branch and is rejected by type name. A
                        ' value of Nothing fails on GetType instead, and that error is wrapped
                        ' by the Catch below.
                        Throw New ApplicationException("Cannot select by data type '" & spParameter.Value.GetType().ToString() & "' on field [" & spParameter.ParameterName.Substring(1) & "]")
                    End If
                Next spParameter
                ' The conditions are joined into a DataTable.Select filter expression, not
                ' SQL, and run only against rows already in dtTable. With no parameters the
                ' filter is an empty string, which Select treats as "all rows".
                Dim drRows As clsDrPosKitItemExclude() = dtTable.Select(String.Join(" AND ", aliParamList.ToArray()))
                If drRows Is Nothing OrElse drRows.Length = 0 Then
                    Return Nothing
                End If
                ' Only the first matching row is returned and no sort is applied, so with
                ' several matches the caller must not rely on which one comes back. No match
                ' returns Nothing rather than throwing.
                Return drRows(0)

            Catch exThreadAbort As Threading.ThreadAbortException

                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.LookupDataRowFromTable: Error filtering data in table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Same filter as LookupDataRowFromTable, but every matching row is copied into a new
    ''' table. No match returns an empty table, never Nothing.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtPosKitItemExclude, ParamArray aspParams() As SqlParameter) As clsDtPosKitItemExclude

        'Enable performance and error logging for this procedure
        Using poTrace As New modPerformance.TraceObject()

            Dim aliParamList As New List(Of String)
            Dim dtReturn As clsDtPosKitItemExclude

            Try

                '' Build parameter list
                dtReturn = New clsDtPosKitItemExclude
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    '' Add column name to list
                    If TypeOf spParameter.Value Is String Then
                        ' Single quotes are doubled exactly as in LookupDataRowFromTable. Keep
                        ' the two builders identical so both lookups give the same matches.
                        aliParamList.Add(spParameter.ParameterName.Substring(1) & " = '" & CType(spParameter.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf spParameter.Value Is Boolean Then
                        aliParamList.Add(spParameter.ParameterName.Substring(1) & " = " & CBool(spParameter.Value))
                    ElseIf TypeOf spParameter.Value Is Date Then
                        aliParamList.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParameter.Value))
                    ElseIf IsNumeric(spParameter.Value) Then
                        aliParamList.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParameter.ParameterName.Substring(1) & " = {0}", spParameter.Value))
                    ElseIf TypeOf spParameter.Value Is Guid Then
                        aliParamList.Add(spParameter.ParameterName.Substring(1) & " = '" & spParameter.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParameter.Value.GetType().ToString() & "' on field [" & spParameter.ParameterName.Substring(1) & "]")
                    End If
                Next spParameter
                Dim drRows As clsDrPosKitItemExclude() = dtTable.Select(String.Join(" AND ", aliParamList.ToArray()))
                If drRows IsNot Nothing Then
                    For Each drRow As clsDrPosKitItemExclude In drRows
                        ' ImportRow copies the row's values and RowState into dtReturn.
                        ' dtTable itself is left unchanged.
                        dtReturn.ImportRow(drRow)
                    Next
                End If

            Catch exThreadAbort As Threading.ThreadAbortException

                Throw

            Catch ex As Exception

                ' Log the exception and throw
                poTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.LookupDataTableFromTable: Error filtering data in table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using

    End Function

    ''' <summary>
    ''' Create a parameter for the key column "PosKitItemExcludeID".
    ''' </summary>
    ''' <param name="guidPosKitItemExcludeID">Key value for the parameter.</param>
    Friend Shared Function ParamPosKitItemExcludeID(ByVal guidPosKitItemExcludeID As Guid) As SqlParameter
        ' The parameter name matches the column name, so the criteria builders above turn it
        ' into "[PosKitItemExcludeID] = @PosKitItemExcludeID". The type is set explicitly
        ' rather than inferred from the value.
        Return New SqlParameter() With {.ParameterName = "@PosKitItemExcludeID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPosKitItemExcludeID}
    End Function

End Class
