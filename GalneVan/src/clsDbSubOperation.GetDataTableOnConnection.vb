Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSubOperation

#Region " GetDataRowLike "

    ''' <summary>
    ''' Overloaded. Gets a single row from the database, based on a parameter array
    ''' to identify the row.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="aspParams">An array of SqlParameters used for identifying the data row.</param>
    ''' <returns>The first data row retrieved from the database matching your search parameters
    ''' or a null reference, if no row could be retrieved.</returns>
    ''' <remarks>The search parameters are split into an array of parameters, because each
    ''' difference in constellation of parameters in your comparison might lead to a completely
    ''' different search result. Using this method, you only need to define one parameter
    ''' array and you don't need to write MyOwnSearchMethod(x,y,z) and MyOwnSearchMethod(x,z)
    ''' for only this purpose.</remarks>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrSubOperation
        ' The trace object is disposed when the method leaves, whether through the Return or
        ' through one of the rethrows below.
        Using augTrace As New modPerformance.TraceObject
            Dim drSubOperation As clsDrSubOperation = Nothing
            Try
                Dim strSelectCommand As String

                ' Add all parameters to the WHERE clause, if necessary add "LIKE"
                ' instead of "=".
                Dim asSearchStatement As New List(Of String)
                strSelectCommand = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each spParam As SqlParameter In aspParams
                    ' Every parameter name must begin with "@". The name with its at-signs trimmed
                    ' becomes the bracketed column name, and the full name stays the placeholder,
                    ' so "@fldOperatorCode" yields "[fldOperatorCode] = @fldOperatorCode". The
                    ' name must therefore match a column of SubOperation exactly.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This throw happens inside the Try, so the caller receives it wrapped in
                        ' the ApplicationException thrown by the general catch below, with this
                        ' exception kept as the inner one.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with LIKE, so "%" and "_" in the value act as
                    ' wildcards. For example, "12%" on "@fldSubOperationProductCode" matches every
                    ' product code starting with 12. Values of any other type, DBNull included,
                    ' are compared with "=".
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes at-signs from both ends of the name, so "@fldOperatorCode@"
                        ' still gives the column "fldOperatorCode".
                        asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters, no WHERE clause is added and the whole table is read, so the
                ' first row of the unfiltered result is returned. Conditions are always joined
                ' with AND, never OR; two parameters give "WHERE [a] = @a AND [b] LIKE @b".
                If asSearchStatement.Count > 0 Then strSelectCommand += " WHERE " & Join(asSearchStatement.ToArray, " AND ")

                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection)
                    ' The timeout is in seconds. A SELECT that runs longer raises a SqlException,
                    ' which the general catch below wraps.
                    scmdSubOperation.CommandTimeout = 60
                    ' The caller's own parameter objects are attached to this command, so their
                    ' names must match the placeholders built above. A SqlParameter can belong to
                    ' only one parameter collection, so each call needs fresh parameter objects.
                    scmdSubOperation.Parameters.AddRange(aspParams)
                    Using sdaSubOperation As New SqlDataAdapter(scmdSubOperation)
                        Using dtSubOperation As New clsDtSubOperation
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards. A connection that was already open is left open.
                            sdaSubOperation.Fill(dtSubOperation)
                            ' There is no ORDER BY, so when several rows match, SQL Server decides
                            ' which comes first. Only that first row is returned and the others
                            ' are discarded.
                            If dtSubOperation.Rows.Count > 0 Then
                                drSubOperation = dtSubOperation.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' Every other failure, such as an unknown column name taken from a parameter, a
                ' timeout or a closed server, reaches the caller as an ApplicationException with
                ' the original exception as InnerException.
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            ' Nothing is returned only when no row matched; a failure never reaches this line.
            Return drSubOperation
        End Using
    End Function

#End Region

#Region " GetDataRow "

    ''' <summary>
    ''' Gets a single row from the database, based on a given primary key.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="lngfldSubOperationID">The value to use as search key on table "SubOperation", field "fldSubOperationID".</param>
    ''' <returns>The first data row retrieved from the database matching your search parameters
    ''' or a null reference, if no row could be retrieved.</returns>
    ''' <remarks>Most of the time you'll want to be using this method for retrieving data
    ''' from your table, using a unique row identifier.</remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldSubOperationID As Long) As clsDrSubOperation
        Using augTrace As New modPerformance.TraceObject

            ' the following variable holds the record we want to return
            ' to the caller
            Dim drSubOperation As clsDrSubOperation = Nothing
            ' AddWithValue below infers the SQL type from the Long argument, so the key is sent as
            ' bigint. When no record has this ID, the result is Nothing; a database error is
            ' thrown, not turned into Nothing.
            Try
                ' this SQL statement retrieves all data columns from the given primary keys
                Dim strSelectCommand As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                ' instantiate a SqlCommand object for querying the data
                ' instantiate a SqlDataAdapter object for retrieving the data
                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection), _
                    sdaSubOperation As SqlDataAdapter = New SqlDataAdapter(scmdSubOperation)

                    ' set timeout value for SELECT action
                    scmdSubOperation.CommandTimeout = 60

                    ' add parameter fldSubOperationID
                    scmdSubOperation.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    ' instantiate DataTable to hold records and fill it; note automatic opening and closing of connection
                    Using dtSubOperation As New clsDtSubOperation
                        sdaSubOperation.Fill(dtSubOperation)

                        ' retrieve the one and only data row from the data table
                        If dtSubOperation.Rows.Count > 0 Then
                            ' Only the first row is returned; any further rows with the same ID
                            ' are discarded.
                            drSubOperation = dtSubOperation.Rows(0)
                        End If

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            ' return record to caller
            Return drSubOperation
        End Using
    End Function

#End Region

#Region " GetDataTable "

    ''' <summary>
    ''' Gets all records from the database and returns the DataTable containing all
    ''' the records of the database table.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <returns>A data table containing all records in the database table.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtSubOperation
        Using augTrace As New modPerformance.TraceObject
            ' The table is assigned only inside the Try. Every catch ends by throwing, so the
            ' Return is reached only after a successful Fill.
            Dim dtSubOperation As clsDtSubOperation
            Try
                ' this SQL statement retrieves all data columns from the given primary keys
                ' or all rows.
                Dim strSelectCommand As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                ' instantiate a SqlCommand object for querying the data
                ' instantiate a SqlDataAdapter object for retrieving the data
                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection), _
                    sdaSubOperation As SqlDataAdapter = New SqlDataAdapter(scmdSubOperation)

                    ' set timeout value for SELECT action
                    scmdSubOperation.CommandTimeout = 60

                    ' instantiate DataTable to hold records and fill it
                    dtSubOperation = New clsDtSubOperation
                    ' Every row of SubOperation is read with no filter or limit, and the whole
                    ' result is held in memory.
                    sdaSubOperation.Fill(dtSubOperation)

                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dtSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Gets all records from the database in the specified sort order and returns the
    ''' DataTable containing all records.
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the ORDER BY portion of a SQL query;
    ''' in effect containing a comma-separated list of sort columns, and optionally "ASC"
    ''' or "DESC" after the column name.</param>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <returns>A data table containing all records in the database table.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dtSubOperation As clsDtSubOperation
            Try
                ' this SQL statement retrieves all data columns from the given primary keys
                ' or all rows.
                Dim strSelectCommand As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' instantiate a SqlCommand object for querying the data
                ' instantiate a SqlDataAdapter object for retrieving the data
                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection), _
                    sdaSubOperation As SqlDataAdapter = New SqlDataAdapter(scmdSubOperation)

                    ' set timeout value for SELECT action
                    scmdSubOperation.CommandTimeout = 60

                    ' instantiate DataTable to hold records and fill it
                    dtSubOperation = New clsDtSubOperation
                    ' Rows arrive in the order given by strOrderBy and keep that order in the
                    ' table.
                    sdaSubOperation.Fill(dtSubOperation)

                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dtSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Overloaded. Gets all records from the database based on a parameter array
    ''' for identifying the data rows.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="aspParams">An array of SqlParameters used for identifying the data rows.</param>
    ''' <returns>A data table containing any records found in the database table.</returns>
    ''' <remarks>The search parameters are split into an array of parameters, because each
    ''' difference in constellation of parameters in your comparison might lead to a completely
    ''' different search result. Using this method, you only need to define one parameter
    ''' array and you don't need to write MyOwnSearchMethod(x,y,z) and MyOwnSearchMethod(x,z)
    ''' for only this purpose.</remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtSubOperation
        Using augTrace As New modPerformance.TraceObject
            ' As in the other filtered reads, the table is assigned only inside the Try; a failed
            ' Fill always throws, so Nothing is never returned.
            Dim dtSubOperation As clsDtSubOperation
            Try
                Dim strSelectCommand As String
                ' Add all parameters to the WHERE clause.
                Dim asSearchStatement As New List(Of String)
                strSelectCommand = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Unlike the Like variants, every parameter here is compared with "=", strings
                    ' included, so "%" and "_" in a value are matched as literal characters.
                    asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters, no WHERE clause is added and every row of the table is
                ' returned.
                If asSearchStatement.Count > 0 Then strSelectCommand += " WHERE " & Join(asSearchStatement.ToArray, " AND ")

                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection)
                    scmdSubOperation.CommandTimeout = 60
                    ' The parameter objects are attached to this command, so each call needs its
                    ' own fresh instances.
                    scmdSubOperation.Parameters.AddRange(aspParams)
                    Using sdaSubOperation As New SqlDataAdapter(scmdSubOperation)
                        dtSubOperation = New clsDtSubOperation
                        ' No match gives an empty table, not Nothing.
                        sdaSubOperation.Fill(dtSubOperation)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dtSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Overloaded. Gets all records from the database based on a parameter array
    ''' for identifying the data rows.
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the ORDER BY portion of a SQL query;
    ''' in effect containing a comma-separated list of sort columns, and optionally "ASC"
    ''' or "DESC" after the column name.</param>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="aspParams">An array of SqlParameters used for identifying the data rows.</param>
    ''' <returns>A data table containing any records found in the database table.</returns>
    ''' <remarks>The search parameters are split into an array of parameters, because each
    ''' difference in constellation of parameters in your comparison might lead to a completely
    ''' different search result. Using this method, you only need to define one parameter
    ''' array and you don't need to write MyOwnSearchMethod(x,y,z) and MyOwnSearchMethod(x,z)
    ''' for only this purpose.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dtSubOperation As clsDtSubOperation
            Try
                Dim strSelectCommand As String
                ' Add all parameters to the WHERE clause.
                Dim asSearchStatement As New List(Of String)
                strSelectCommand = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Every parameter is compared with "=" here, strings included; wildcards are
                    ' only honoured by the Like variants.
                    asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If asSearchStatement.Count > 0 Then strSelectCommand += " WHERE " & Join(asSearchStatement.ToArray, " AND ")
                ' ORDER BY has to follow the WHERE clause, so it is appended last. strOrderBy goes
                ' in verbatim.
                strSelectCommand += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection)
                    scmdSubOperation.CommandTimeout = 60
                    ' The parameter objects become part of this command's collection, so they
                    ' cannot be passed on to another call.
                    scmdSubOperation.Parameters.AddRange(aspParams)
                    Using sdaSubOperation As New SqlDataAdapter(scmdSubOperation)
                        dtSubOperation = New clsDtSubOperation
                        sdaSubOperation.Fill(dtSubOperation)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dtSubOperation
        End Using
    End Function

#End Region

#Region " GetDataTableLike "

    ''' <summary>
    ''' Overloaded. Gets all records from the database based on a parameter array
    ''' for identifying the data rows.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="aspParams">An array of SqlParameters used for identifying the data rows.</param>
    ''' <returns>A data table containing any records found in the database table.</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dtSubOperation As clsDtSubOperation
            Try
                Dim strSelectCommand As String
                ' Add all parameters to the WHERE clause, if necessary add "LIKE"
                ' instead of "=".
                Dim asSearchStatement As New List(Of String)
                strSelectCommand = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values use LIKE, so "%" and "_" act as wildcards. Other types, DBNull
                    ' included, use "=".
                    If TypeOf spParam.Value Is String Then
                        asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters, no WHERE clause is added and all rows are returned.
                If asSearchStatement.Count > 0 Then strSelectCommand += " WHERE " & Join(asSearchStatement.ToArray, " AND ")

                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection)
                    scmdSubOperation.CommandTimeout = 60
                    ' The parameter objects are attached to this command, so each call needs fresh
                    ' instances.
                    scmdSubOperation.Parameters.AddRange(aspParams)
                    Using sdaSubOperation As New SqlDataAdapter(scmdSubOperation)
                        dtSubOperation = New clsDtSubOperation
                        ' Unlike GetDataRowLike, all matching rows are kept; an empty table, not
                        ' Nothing, means nothing matched.
                        sdaSubOperation.Fill(dtSubOperation)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dtSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Overloaded. Gets all records from the database based on a parameter array
    ''' for identifying the data rows.
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the ORDER BY portion of a SQL query;
    ''' in effect containing a comma-separated list of sort columns, and optionally "ASC"
    ''' or "DESC" after the column name.</param>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="aspParams">An array of SqlParameters used for identifying the data rows.</param>
    ''' <returns>A data table containing any records found in the database table.</returns>
    ''' <remarks>For string parameters, this method uses the SQL LIKE operator in the WHERE clause,
    ''' therefore allowing wildcards in your parameters. You may set a parameter value
    ''' to the percent sign (%) to find all values or use text, and place a percent sign
    ''' at the beginning, at the end, or at both the beginning and the end of the text,
    ''' in order to find all values containing or starting with or ending with your text.</remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dtSubOperation As clsDtSubOperation
            Try
                Dim strSelectCommand As String
                ' Add all parameters to the WHERE clause, if necessary add "LIKE"
                ' instead of "=".
                Dim asSearchStatement As New List(Of String)
                strSelectCommand = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values use LIKE. A value of "%" matches every row whose column is not
                    ' NULL, because NULL never satisfies LIKE. Other types, DBNull included, use
                    ' "=".
                    If TypeOf spParam.Value Is String Then
                        asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asSearchStatement.Count > 0 Then strSelectCommand += " WHERE " & Join(asSearchStatement.ToArray, " AND ")
                ' ORDER BY must come after the WHERE clause, so it is appended last. strOrderBy is
                ' used verbatim.
                strSelectCommand += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection)
                    scmdSubOperation.CommandTimeout = 60
                    ' Each call needs its own parameter objects, since these now belong to this
                    ' command.
                    scmdSubOperation.Parameters.AddRange(aspParams)
                    Using sdaSubOperation As New SqlDataAdapter(scmdSubOperation)
                        dtSubOperation = New clsDtSubOperation
                        sdaSubOperation.Fill(dtSubOperation)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dtSubOperation
        End Using
    End Function

#End Region

#Region " GetDataTable by primary keys "

    ''' <summary>
    ''' Gets a set of rows from the database, based on a given primary key.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="lngfldSubOperationID">The value to use as search key on table "SubOperation", field "fldSubOperationID".</param>
    ''' <returns>The data table with rows retrieved from the database matching your search parameters.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldSubOperationID As Long) As clsDtSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dtSubOperation As clsDtSubOperation
            Try
                ' this SQL statement retrieves all data columns from the given primary keys
                Dim strSelectCommand As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                ' instantiate a SqlCommand object for querying the data
                ' instantiate a SqlDataAdapter object for retrieving the data
                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection), _
                    sdaSubOperation As SqlDataAdapter = New SqlDataAdapter(scmdSubOperation)

                    ' set timeout value for SELECT action
                    scmdSubOperation.CommandTimeout = 60

                    ' add parameter fldSubOperationID
                    scmdSubOperation.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    ' instantiate DataTable to hold records and fill it
                    dtSubOperation = New clsDtSubOperation
                    ' When no record has this ID, the result is an empty table rather than
                    ' Nothing.
                    sdaSubOperation.Fill(dtSubOperation)

                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dtSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Gets a set of rows from the database, based on a given primary key.
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the ORDER BY portion of a SQL query;
    ''' in effect containing a comma-separated list of sort columns, and optionally "ASC"
    ''' or "DESC" after the column name.</param>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="lngfldSubOperationID">The value to use as search key on table "SubOperation", field "fldSubOperationID".</param>
    ''' <returns>The data table with rows retrieved from the database matching your search parameters.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldSubOperationID As Long) As clsDtSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dtSubOperation As clsDtSubOperation
            Try
                ' this SQL statement retrieves all data columns from the given primary keys
                Dim strSelectCommand As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' instantiate a SqlCommand object for querying the data
                ' instantiate a SqlDataAdapter object for retrieving the data
                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection), _
                    sdaSubOperation As SqlDataAdapter = New SqlDataAdapter(scmdSubOperation)

                    ' set timeout value for SELECT action
                    scmdSubOperation.CommandTimeout = 60

                    ' add parameter fldSubOperationID
                    scmdSubOperation.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    ' instantiate DataTable to hold records and fill it
                    dtSubOperation = New clsDtSubOperation
                    ' An ID with no record gives an empty table, not Nothing.
                    sdaSubOperation.Fill(dtSubOperation)

                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dtSubOperation
        End Using
    End Function

#End Region

#Region " GetDataSet "

    ''' <summary>
    ''' Gets all records from the database and returns the DataSet containing all
    ''' the records of the database table.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <returns>A dataset holding a table containing all records in the database table.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dsSubOperation As clsDsSubOperation
            Try
                ' this SQL statement retrieves all data columns from the given primary keys
                ' or all rows.
                Dim strSelectCommand As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                ' instantiate a SqlCommand object for querying the data
                ' instantiate a SqlDataAdapter object for retrieving the data
                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection), _
                    sdaSubOperation As SqlDataAdapter = New SqlDataAdapter(scmdSubOperation)

                    ' set timeout value for SELECT action
                    scmdSubOperation.CommandTimeout = 60

                    ' instantiate DataSet to hold records and fill it
                    dsSubOperation = New clsDsSubOperation
                    ' Fill puts the rows into the DataSet table named "SubOperation", creating
                    ' that table if the DataSet holds none of that name.
                    sdaSubOperation.Fill(dsSubOperation, "SubOperation")

                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dsSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Gets all records from the database in the specified sort order and returns the
    ''' DataSet containing the records the SubOperation table.
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the ORDER BY portion of a SQL query;
    ''' in effect containing a comma-separated list of sort columns, and optionally "ASC"
    ''' or "DESC" after the column name.</param>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <returns>A dataset holding a table containing all records in the database table.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dsSubOperation As clsDsSubOperation
            Try
                ' this SQL statement retrieves all data columns from the given primary keys
                ' or all rows.
                Dim strSelectCommand As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' instantiate a SqlCommand object for querying the data
                ' instantiate a SqlDataAdapter object for retrieving the data
                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection), _
                    sdaSubOperation As SqlDataAdapter = New SqlDataAdapter(scmdSubOperation)

                    ' set timeout value for SELECT action
                    scmdSubOperation.CommandTimeout = 60

                    ' instantiate DataSet to hold records and fill it
                    dsSubOperation = New clsDsSubOperation
                    ' Rows go into the DataSet table named "SubOperation" in the order given by
                    ' strOrderBy.
                    sdaSubOperation.Fill(dsSubOperation, "SubOperation")

                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' some error occured. Bubble it to caller and encapsulate Exception object
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dsSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Overloaded. Gets all records from the database based on a parameter array
    ''' for identifying the data rows.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for retrieving the data.</param>
    ''' <param name="aspParams">An array of SqlParameters used for identifying the data rows.</param>
    ''' <returns>A dataset holding a table with records and the rows.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using augTrace As New modPerformance.TraceObject
            Dim dsSubOperation As clsDsSubOperation
            Try
                Dim strSelectCommand As String
                ' Add all parameters to the WHERE clause.
                Dim asSearchStatement As New List(Of String)
                strSelectCommand = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Every parameter is compared with "=", strings included, so "%" and "_" in a
                    ' value are matched literally.
                    asSearchStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters, no WHERE clause is added and the DataSet receives every row
                ' of the table.
                If asSearchStatement.Count > 0 Then strSelectCommand += " WHERE " & Join(asSearchStatement.ToArray, " AND ")

                Using scmdSubOperation As New SqlCommand(strSelectCommand, scConnection)
                    scmdSubOperation.CommandTimeout = 60
                    ' The parameter objects are attached to this command, so each call needs fresh
                    ' instances.
                    scmdSubOperation.Parameters.AddRange(aspParams)
                    Using sdaSubOperation As New SqlDataAdapter(scmdSubOperation)
                        dsSubOperation = New clsDsSubOperation
                        ' No match leaves the "SubOperation" table in the DataSet empty; Nothing
                        ' is never returned.
                        sdaSubOperation.Fill(dsSubOperation, "SubOperation")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                augTrace.Exception(ex)
                Throw

            Catch ex As Exception
                augTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            ' return records to caller
            Return dsSubOperation
        End Using
    End Function

#End Region

End Class
