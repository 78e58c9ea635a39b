Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbCUSTOMER

#Region " Select "

    ''' <summary>
    ''' Returns all records in the CUSTOMER table.
    ''' </summary>
    ''' <param name="strOrderBy">Column to sort the results by.</param>
    ''' <param name="scConnection">Sql Connection to use 
    ''' within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate 
    ''' this select with.</param>
    ''' <returns>Table of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection 
    ''' and Transaction need to remain within control of the business 
    ''' layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDtCUSTOMER
    ''' </history>
    Friend Shared Function GetDataTableSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal ParamArray aspParams() As SqlParameter _
                            ) As clsDtCUSTOMER

        ' Callers pass a sort expression, zero or more filter parameters, the connection, and the
        ' transaction pending on it, or Nothing when there is none. A call with only the sort
        ' expression and connection binds here rather than to the Long overload and returns every
        ' row. tpMethod is disposed on every exit, including the Return inside the nested Using
        ' blocks.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                ' Create a new list of string items for the WHERE parameters
                Dim asParams As New List(Of String)

                ' Store the base part of the sql statement
                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                    "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' Check the parameters for the WHERE clause
                For Each spParam As SqlParameter In aspParams
                    ' Each parameter name doubles as the column name in the WHERE clause, so it
                    ' must be the CUSTOMER column name with a leading '@'. The loop stops at the
                    ' first bad name, before any SQL is sent.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' Raised inside the Try, so callers see this wrapped again by the general
                        ' handler, with this message carried on the inner exception.
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim strips every leading and trailing '@', so "@fldCustomerCity"
                        ' becomes "[fldCustomerCity] = @fldCustomerCity". A name that is not a
                        ' CUSTOMER column is not caught here and fails at the server.
                        asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                            & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                ' With no parameters the WHERE keyword is left out, so an empty ParamArray returns
                ' all rows. Appending " WHERE " with nothing after it would not parse.
                If asParams.Count > 0 Then
                    ' Filters combine with AND only. Two parameters named @fldCustomerCity and
                    ' @fldCustomerActive give "WHERE [fldCustomerCity] = @fldCustomerCity AND
                    ' [fldCustomerActive] = @fldCustomerActive".
                    strSql += " WHERE " & _
                    Join(asParams.ToArray, " AND ")
                End If

                ' ORDER BY must follow WHERE, so it is appended last. An empty or Nothing
                ' strOrderBy passes the validator but leaves a bare "ORDER BY ", which the server
                ' rejects. That failure then surfaces through the general handler below.
                strSql += " ORDER BY " & ValidateCustomerOrderBy(strOrderBy)

                ' The command must carry stTransaction, because SqlClient refuses to run a command
                ' without it while its connection has a pending local transaction. Fill leaves an
                ' already open connection open, and this method never closes it.
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' This is five seconds rather than the 30-second default. A slower query
                    ' throws a timeout SqlException, which is wrapped below.
                    cmCommand.CommandTimeout = 5
                    ' An SqlParameter can belong to only one parameter collection. Each call
                    ' therefore needs parameter objects that are not already held by another
                    ' command.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDtCUSTOMER()

                        ' myClsTable exists before Fill, so a search with no match returns an
                        ' empty table, never Nothing. Callers test the row count.
                        daAdapter.Fill(myClsTable)

                        ' Returning inside the Using blocks still disposes the adapter and
                        ' command, and the filled table outlives them.
                        Return myClsTable

                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                ' Caught ahead of the general handler so a thread abort is traced and rethrown
                ' unchanged instead of being wrapped. The runtime re-raises it at the end of the
                ' catch block in any case.
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                ' Every other failure is traced and rethrown as an ApplicationException carrying
                ' the original as InnerException. This includes the name and sort checks above, a
                ' timeout and a server error.
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns records in the CUSTOMER table depending on the filter.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>Table of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDtCUSTOMER
    ''' </history>
    Friend Shared Function GetDataTableLike( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDtCUSTOMER

        ' This has the same contract as GetDataTableSort but without sorting, so row order is
        ' whatever the server returns. Filters on String values use LIKE, and all others use =.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                ' Create a new list of string items for the WHERE parameters
                Dim asParams As New List(Of String)

                ' Store the base part of the sql statement
                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                        "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                        "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                        "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                        "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                        "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' Check the parameters for the WHERE clause
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName)
                    Else
                        ' The choice rests on the runtime type of Value, not on SqlDbType. A
                        ' String gets LIKE, so the caller supplies any % or _ wildcards, and a
                        ' String without them must match in full. Any other type, DBNull included,
                        ' gets =.
                        If TypeOf spParam.Value Is String Then
                            asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                                & "] LIKE " & spParam.ParameterName)
                        Else
                            ' Example: @fldCustomerName = "Sm%" and @fldCustomerActive = True give
                            ' "[fldCustomerName] LIKE @fldCustomerName AND [fldCustomerActive] =
                            ' @fldCustomerActive".
                            asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                                & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next spParam

                If asParams.Count > 0 Then
                    strSql += " WHERE " & _
                    Join(asParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDtCUSTOMER()

                        daAdapter.Fill(myClsTable)

                        Return myClsTable

                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                ' The abort is kept apart from the general handler for the same reason as in
                ' GetDataTableSort.
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)

                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try

        End Using

    End Function
    ''' <summary>
    ''' Returns records in the CUSTOMER table depending 
    ''' on the filter.
    ''' </summary>
    ''' <param name="strOrderBy">Column to sort the results by.</param>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>Table of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDtCUSTOMER
    ''' </history>
    Friend Shared Function GetDataTableLikeSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDtCUSTOMER

        ' This combines the LIKE rule of GetDataTableLike with the sort rules of GetDataTableSort.
        ' An empty sort expression fails on the server here as well.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                ' Create a new list of string items for the WHERE parameters
                Dim asParams As New List(Of String)

                ' Store the base part of the sql statement
                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                        "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                        "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                        "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                        "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                        "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' Check the parameters for the WHERE clause
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName)
                    Else
                        ' This is the same String-to-LIKE rule as in GetDataTableLike, decided per
                        ' parameter by the runtime type of its value.
                        If TypeOf spParam.Value Is String Then
                            asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                                & "] LIKE " & spParam.ParameterName)
                        Else
                            asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                                & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next spParam

                If asParams.Count > 0 Then
                    strSql += " WHERE " & _
                    Join(asParams.ToArray, " AND ")
                End If

                ' Appended after the optional WHERE. A rejected or empty expression ends in the
                ' wrapped ApplicationException.
                strSql += " ORDER BY " & ValidateCustomerOrderBy(strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDtCUSTOMER()

                        daAdapter.Fill(myClsTable)

                        Return myClsTable

                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns the CUSTOMER record from the table with the specified primary key.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>CUSTOMER datatable</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDtCUSTOMER
    ''' </history>
    Friend Shared Function GetDataTable( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal lngfldCustomerID As Long _
                ) As clsDtCUSTOMER

        ' Returns the rows whose fldCustomerID equals lngfldCustomerID. An unknown ID gives an
        ' empty table rather than an error.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                    "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                    "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                    "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                    "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                    "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER] " & _
                    "WHERE [fldCustomerID] = @fldCustomerID"

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    ' AddWithValue infers BigInt from Long. The ID is always sent as a parameter
                    ' and never placed in the statement text.
                    cmCommand.Parameters.AddWithValue( _
                        "@fldCustomerID", _
                        lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDtCUSTOMER()

                        daAdapter.Fill(myClsTable)

                        Return myClsTable

                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try

        End Using

    End Function
    ''' <summary>
    ''' Returns the CUSTOMER record from the table with the specified primary key.
    ''' </summary>
    ''' <param name="strOrderBy">Column to sort the results by.</param>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>CUSTOMER datatable</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDtCUSTOMER
    ''' </history>
    Friend Shared Function GetDataTableSort( _
        ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal lngfldCustomerID As Long _
            ) As clsDtCUSTOMER

        ' This binds when the last argument is a Long. Passing SqlParameter objects, or no further
        ' argument, selects the filter overload of the same name instead.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                ' The sort expression is validated while this string is built, inside the Try. A
                ' rejected one is therefore wrapped like any other failure.
                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                    "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                    "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                    "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                    "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                    "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER] " & _
                    "WHERE [fldCustomerID] = @fldCustomerID " & _
                    "ORDER BY " & ValidateCustomerOrderBy(strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddWithValue( _
                        "@fldCustomerID", _
                        lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDtCUSTOMER()

                        daAdapter.Fill(myClsTable)

                        Return myClsTable

                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns all records in the CUSTOMER table.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>Untyped DataSet of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDsCUSTOMER
    ''' </history>
    Friend Shared Function GetDataSet( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction _
                ) As clsDsCUSTOMER

        ' Returns every row with no WHERE or ORDER BY, so row order is not fixed. A call with only
        ' connection and transaction binds here, not to the ParamArray overload.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                    "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                    "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                    "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                    "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                    "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDsCUSTOMER()

                        ' Rows go into the data set's table named CUSTOMER, and callers read the
                        ' result by that table name.
                        daAdapter.Fill(myClsTable, "CUSTOMER")

                        Return myClsTable

                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try
        End Using
    End Function
    ''' <summary>
    '''  Returns all records in the CUSTOMER table.
    ''' </summary>
    ''' <param name="strOrderBy">Column to sort the results by.</param>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>Untyped DataSet of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDsCUSTOMER
    ''' </history>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction _
            ) As clsDsCUSTOMER

        ' Unfiltered counterpart of the data set sort with parameters. The sort rules of
        ' GetDataTableSort apply, including failure on an empty expression.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                    "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                    "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                    "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                    "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                    "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER] " & _
                    "ORDER BY " & ValidateCustomerOrderBy(strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDsCUSTOMER()

                        daAdapter.Fill(myClsTable, "CUSTOMER")

                        Return myClsTable

                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns records in the CUSTOMER table depending on the filter.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>Untyped DataSet of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDsCUSTOMER
    ''' </history>
    Friend Shared Function GetDataSet( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal ParamArray aspParams() As SqlParameter _
                ) As clsDsCUSTOMER

        ' Data set form of the equality filter, with the same name and AND rules as
        ' GetDataTableSort but no ORDER BY. A call passing no parameters binds to the
        ' parameterless GetDataSet instead.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                ' Create a new list of string items for the WHERE parameters
                Dim asParams As New List(Of String)

                ' Store the base part of the sql statement
                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                        "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                        "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                        "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                        "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                        "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' Check the parameters for the WHERE clause
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName)
                    Else
                        asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                            & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If asParams.Count > 0 Then
                    strSql += " WHERE " & _
                    Join(asParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)

                    cmCommand.CommandTimeout = 5
                    ' The same one-collection rule applies, so pass parameter objects not added to
                    ' another command.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDsCUSTOMER()

                        daAdapter.Fill(myClsTable, "CUSTOMER")

                        Return myClsTable
                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns records in the CUSTOMER table depending on the filter.
    ''' </summary>
    ''' <param name="strOrderBy">Column to sort the results by.</param>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>Untyped DataSet of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDsCUSTOMER
    ''' </history>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsCUSTOMER

        ' Data set form of GetDataTableSort. Its filters always use =, even for String values.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                ' Create a new list of string items for the WHERE parameters
                Dim asParams As New List(Of String)

                ' Store the base part of the sql statement
                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                        "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                        "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                        "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                        "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                        "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' Check the parameters for the WHERE clause
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName)
                    Else
                        asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                            & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If asParams.Count > 0 Then
                    strSql += " WHERE " & _
                    Join(asParams.ToArray, " AND ")
                End If

                strSql += " ORDER BY " & ValidateCustomerOrderBy(strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)

                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDsCUSTOMER()

                        daAdapter.Fill(myClsTable, "CUSTOMER")

                        Return myClsTable
                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns records in the CUSTOMER table depending on the filter.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>Untyped DataSet of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDsCUSTOMER
    ''' </history>
    Friend Shared Function GetDataSetLike( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal ParamArray aspParams() As SqlParameter _
                ) As clsDsCUSTOMER

        ' Data set form of GetDataTableLike: String values are matched with LIKE, others with =,
        ' and row order is not fixed.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                ' Create a new list of string items for the WHERE parameters
                Dim asParams As New List(Of String)

                ' Store the base part of the sql statement
                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                        "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                        "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                        "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                        "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                        "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' Check the parameters for the WHERE clause
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName)
                    Else
                        ' LIKE is chosen only for String values, so numeric or Boolean filters
                        ' still compare exactly.
                        If TypeOf spParam.Value Is String Then
                            asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                                & "] LIKE " & spParam.ParameterName)
                        Else
                            asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                                & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next spParam

                If asParams.Count > 0 Then
                    strSql += " WHERE " & _
                    Join(asParams.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDsCUSTOMER()

                        daAdapter.Fill(myClsTable, "CUSTOMER")

                        Return myClsTable
                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)

                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)

            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns records in the CUSTOMER table depending on the filter.
    ''' </summary>
    ''' <param name="strOrderBy">Column to sort the results by.</param>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>Untyped DataSet of CUSTOMERS</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDsCUSTOMER
    ''' </history>
    Friend Shared Function GetDataSetLikeSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsCUSTOMER

        ' Data set form of GetDataTableLikeSort. It combines the LIKE rule with a validated,
        ' non-empty sort expression.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                ' Create a new list of string items for the WHERE parameters
                Dim asParams As New List(Of String)

                ' Store the base part of the sql statement
                Dim strSql As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                        "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                        "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                        "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                        "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                        "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' Check the parameters for the WHERE clause
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName)
                    Else
                        ' The same String-to-LIKE rule applies as in the other Like methods.
                        If TypeOf spParam.Value Is String Then
                            asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                                & "] LIKE " & spParam.ParameterName)
                        Else
                            asParams.Add("[" & spParam.ParameterName.Trim("@"c) _
                                & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next spParam

                If asParams.Count > 0 Then
                    strSql += " WHERE " & _
                    Join(asParams.ToArray, " AND ")
                End If

                ' ORDER BY is appended after the optional WHERE, and an empty expression is
                ' rejected by the server.
                strSql += " ORDER BY " & ValidateCustomerOrderBy(strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDsCUSTOMER()

                        daAdapter.Fill(myClsTable, "CUSTOMER")

                        Return myClsTable
                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)

                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)

            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the CUSTOMER record(s) from the table with the specified primary key.
    ''' </summary>
    ''' <param name="scConnection">Sql Connection to use within transaction and connection scope.</param>
    ''' <param name="stTransaction">Sql Transaction to associate this select with.</param>
    ''' <returns>CUSTOMER datatable</returns>
    ''' <remarks>Private version used inside, where the Sql Connection and Transaction need to remain within control of the business layer method.</remarks>
    ''' <history>
    ''' Changed return type to clsDsCUSTOMER
    ''' </history>
    Friend Shared Function GetDataSet( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal lngfldCustomerID As Long _
                ) As clsDsCUSTOMER

        ' Returns a data set whose CUSTOMER table holds the rows matching lngfldCustomerID. The
        ' table is empty when no row matches.
        Using tpMethod As modPerformance.TraceObject = New modPerformance.TraceObject()

            Try

                Dim strSql As String = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
                "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " & _
                "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " & _
                "[fldCustomerPoints] " & _
                    "FROM [CUSTOMER] " & _
                    "WHERE [fldCustomerID] = @fldCustomerID"

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    ' BigInt is inferred from Long, and the ID travels only as a parameter.
                    cmCommand.Parameters.AddWithValue( _
                        "@fldCustomerID", _
                        lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Dim myClsTable As New clsDsCUSTOMER()

                        daAdapter.Fill(myClsTable, "CUSTOMER")

                        Return myClsTable

                    End Using
                End Using

            Catch tae As System.Threading.ThreadAbortException
                tpMethod.Exception(tae)
                Throw

            Catch ex As Exception
                tpMethod.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                        "Error retrieving data from table ""CUSTOMER"": " & ex.Message _
                            , ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Allows only column names, brackets, commas, dots and sort keywords in a sort expression.
    ''' </summary>
    Private Shared Function ValidateCustomerOrderBy(ByVal strOrderBy As String) As String
        ' \w covers letters, digits and underscore, so "[fldCustomerName] DESC, fldCustomerCode"
        ' passes, while quotes, semicolons, parentheses and hyphens fail. The pattern also accepts
        ' an empty string, and Nothing skips the test entirely.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, _
                "^\s*(?:\[?\w+\]?(?:\.\[?\w+\]?)*(?:\s+(?:ASC|DESC))?" & _
                "(?:\s*,\s*\[?\w+\]?(?:\.\[?\w+\]?)*(?:\s+(?:ASC|DESC))?)*)?\s*$", _
                RegexOptions.IgnoreCase) Then
            ' This is thrown from inside each caller's Try, so callers receive it wrapped again in
            ' that caller's own ApplicationException, with this one as InnerException.
            Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
        End If
        ' The text is returned unchanged and placed straight into the SQL, so whatever passes the
        ' pattern reaches the server as written. Column names are not checked against CUSTOMER
        ' here; an unknown name fails at the server.
        Return strOrderBy
    End Function

#End Region

End Class
