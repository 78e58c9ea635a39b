Option Explicit On
Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbCUSTOMER

#Region "Methods (Fill)"

#Region "Fill Overloads without Transaction"

    ''' <summary>
    ''' Fills the specified <see cref="DataSet"/> with records from table <b>CUSTOMER</b>,
    ''' based on the specified <see cref="SqlParameter"/>s.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="aspParams"><see cref="SqlParameter"/>s that specify WHERE clause relating to a FK or Index.</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        ' Loads the rows that match every supplied parameter by equality, on scConnection without
        ' a transaction.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                Dim singleParam As SqlParameter
                Dim paramNames As New List(Of String)
                ' The parameter name minus its "@" becomes the column name, so "@fldCustomerCode"
                ' yields "[fldCustomerCode] = @fldCustomerCode". Names must therefore match
                ' CUSTOMER columns. A Nothing element fails on ParameterName and is reported
                ' through the catch below.
                For Each singleParam In aspParams
                    ' Enforce use of "@" prefix, otherwise the later string comparisons will fail.
                    If Not singleParam.ParameterName.StartsWith("@") Then
                        ' This exception is raised inside the Try, so the caller receives it
                        ' wrapped in a second ApplicationException, with this one as
                        ' InnerException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & singleParam.ParameterName)
                    End If

                    ' Add to list.
                    paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] = " & singleParam.ParameterName)
                Next

                ' Add a WHERE clause if parameters were supplied
                If paramNames.Count > 0 Then
                    ' Every condition must hold. Two parameters give " WHERE [fldCustomerCode] =
                    ' @fldCustomerCode AND [fldCustomerActive] = @fldCustomerActive". With no
                    ' parameters there is no WHERE, and every row of CUSTOMER is loaded.
                    strSQL &= " WHERE " & Join(paramNames.ToArray, " AND ")
                End If

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' This allows five seconds, against the ADO.NET default of 30. A slower query
                    ' fails with a timeout, which is wrapped and rethrown below.
                    scCommand.CommandTimeout = 5
                    ' The caller's own SqlParameter objects are attached here. ADO.NET lets a
                    ' parameter belong to only one command's collection, so instances already held
                    ' by another command are rejected with an exception.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Rows go into the table named "CUSTOMER", which is created if absent. If
                        ' that table has no primary key, a second fill appends duplicate rows;
                        ' with one, matching rows are overwritten. A closed scConnection is opened
                        ' and closed again by Fill, and an open one is left open.
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                ' A ThreadAbortException is raised again at the end of any catch that does not
                ' reset it. It is therefore traced and rethrown unchanged rather than wrapped.
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every failure, including a missing "@" prefix or a rejected ORDER BY, surfaces
                ' as ApplicationException with the original as InnerException. The message names
                ' Fill for all of these overloads.
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified <see cref="DataSet"/> with records from table <b>CUSTOMER</b>,
    ''' based on the specified <see cref="SqlParameter"/>s.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="strOrderBy">String specifying the ORDER BY columns.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="aspParams"><see cref="SqlParameter"/>s that specify WHERE clause relating to a FK or Index.</param>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        ' Same filter as Fill, then sorts by strOrderBy. The clause must pass CheckOrderBy, and a
        ' rejection is wrapped like any other failure.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                Dim singleParam As SqlParameter
                Dim paramNames As New List(Of String)
                For Each singleParam In aspParams
                    ' Enforce use of "@" prefix, otherwise the later string comparisons will fail.
                    If Not singleParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & singleParam.ParameterName)
                    End If

                    ' Add to list.
                    paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] = " & singleParam.ParameterName)
                Next

                ' Add a WHERE clause if parameters were supplied
                If paramNames.Count > 0 Then
                    strSQL &= " WHERE " & Join(paramNames.ToArray, " AND ")
                End If

                ' Specify the order of the columns.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified <see cref="DataSet"/> with records from table <b>CUSTOMER</b>,
    ''' based on the specified <see cref="SqlParameter"/>s.
    ''' Any <see cref="SqlParameter"/> relating to strings will instead use a LIKE
    ''' keyword in the WHERE clause.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="aspParams"><see cref="SqlParameter"/>s that specify WHERE clause relating to a FK or Index.</param>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        ' Like Fill, except that parameters whose Value is a String are compared with LIKE. The
        ' caller puts any % or _ wildcards in the value itself, so "Smi%" on @fldCustomerName
        ' matches names beginning with "Smi".
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                Dim singleParam As SqlParameter
                Dim paramNames As New List(Of String)
                For Each singleParam In aspParams
                    ' Enforce use of "@" prefix, otherwise the later string comparisons will fail.
                    If Not singleParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & singleParam.ParameterName)
                    End If

                    ' The test is on the runtime type of Value, not on SqlDbType. A SqlString, a
                    ' Char array or DBNull.Value takes "=" even on a text column, and "=" against
                    ' DBNull matches no rows under SqlClient's default ANSI_NULLS setting.
                    If TypeOf singleParam.Value Is String Then
                        ' Support searching with wildcards.
                        paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] LIKE " & singleParam.ParameterName)
                    Else
                        ' Add to list.
                        paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] = " & singleParam.ParameterName)
                    End If
                Next

                ' Add a WHERE clause if parameters were supplied
                If paramNames.Count > 0 Then
                    strSQL &= " WHERE " & Join(paramNames.ToArray, " AND ")
                End If


                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified <see cref="DataSet"/> with records from table <b>CUSTOMER</b>,
    ''' based on the specified <see cref="SqlParameter"/>s.
    ''' Any <see cref="SqlParameter"/> relating to strings will instead use a LIKE
    ''' keyword in the WHERE clause.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="strOrderBy">String specifying the ORDER BY columns.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="aspParams"><see cref="SqlParameter"/>s that specify WHERE clause relating to a FK or Index.</param>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        ' Combines the LIKE filter of FillLike with the ordering of FillSort.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                Dim singleParam As SqlParameter
                Dim paramNames As New List(Of String)
                For Each singleParam In aspParams
                    ' Enforce use of "@" prefix, otherwise the later string comparisons will fail.
                    If Not singleParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & singleParam.ParameterName)
                    End If

                    ' Only a String Value switches the condition to LIKE, as in FillLike.
                    If TypeOf singleParam.Value Is String Then
                        ' Support searching with wildcards.
                        paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] LIKE " & singleParam.ParameterName)
                    Else
                        ' Add to list.
                        paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] = " & singleParam.ParameterName)
                    End If
                Next

                ' Add a WHERE clause if parameters were supplied
                If paramNames.Count > 0 Then
                    strSQL &= " WHERE " & Join(paramNames.ToArray, " AND ")
                End If

                ' Specify the order of the columns.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="lngfldCustomerID">Value to use in WHERE clause relating to Primary Key.</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, lngfldCustomerID As Long)
        ' Loads the rows whose fldCustomerID equals lngfldCustomerID.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' AddWithValue infers the type from the Long, so the value is sent as bigint;
                    ' 42 goes out as @fldCustomerID = 42.
                    scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="strOrderBy">String specifying the ORDER BY columns.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="lngfldCustomerID">Value to use in WHERE clause relating to Primary Key.</param>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, lngfldCustomerID As Long)
        ' CheckOrderBy runs while the string is built, inside the Try, so a rejected clause
        ' reaches the caller wrapped.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID ORDER BY " & CheckOrderBy(strOrderBy)

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill Overloads with Transaction"

    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to use to retrieve data.</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)
        ' Loads every row of CUSTOMER, with no filter, inside stTransaction.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' The command is bound to stTransaction, which must belong to scConnection.
                    ' SqlClient refuses to run a command that lacks the transaction on a
                    ' connection with a pending local transaction. Reads here also see that
                    ' transaction's own uncommitted changes.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="strOrderBy">String specifying the ORDER BY columns.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to use to retrieve data.</param>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)
        ' Loads the whole table inside stTransaction, sorted by a clause that must pass
        ' CheckOrderBy.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] ORDER BY " & CheckOrderBy(strOrderBy)

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified <see cref="DataSet"/> with records from table <b>CUSTOMER</b>,
    ''' based on the specified <see cref="SqlParameter"/>s.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to use to retrieve data.</param>
    ''' <param name="aspParams"><see cref="SqlParameter"/>s that specify WHERE clause relating to a FK or Index.</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
        ' Same equality filter as the Fill without a transaction; only the command's transaction
        ' differs.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                Dim singleParam As SqlParameter
                Dim paramNames As New List(Of String)
                ' The "@" prefix rule and the name-to-column mapping are the same as in the first
                ' Fill.
                For Each singleParam In aspParams
                    ' Enforce use of "@" prefix, otherwise the later string comparisons will fail.
                    If Not singleParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & singleParam.ParameterName)
                    End If

                    ' Add to list.
                    paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] = " & singleParam.ParameterName)
                Next

                ' Add a WHERE clause if parameters were supplied
                If paramNames.Count > 0 Then
                    strSQL &= " WHERE " & Join(paramNames.ToArray, " AND ")
                End If

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified <see cref="DataSet"/> with records from table <b>CUSTOMER</b>,
    ''' based on the specified <see cref="SqlParameter"/>s.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="strOrderBy">String specifying the ORDER BY columns.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to use to retrieve data.</param>
    ''' <param name="aspParams"><see cref="SqlParameter"/>s that specify WHERE clause relating to a FK or Index.</param>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
        ' Equality filter plus ordering, inside stTransaction; the ORDER BY must pass
        ' CheckOrderBy.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                Dim singleParam As SqlParameter
                Dim paramNames As New List(Of String)
                For Each singleParam In aspParams
                    ' Enforce use of "@" prefix, otherwise the later string comparisons will fail.
                    If Not singleParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & singleParam.ParameterName)
                    End If

                    ' Add to list.
                    paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] = " & singleParam.ParameterName)
                Next

                ' Add a WHERE clause if parameters were supplied
                If paramNames.Count > 0 Then
                    strSQL &= " WHERE " & Join(paramNames.ToArray, " AND ")
                End If

                ' Specify the order of the columns.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified <see cref="DataSet"/> with records from table <b>CUSTOMER</b>,
    ''' based on the specified <see cref="SqlParameter"/>s.  Any <see cref="SqlParameter"/>
    ''' relating to strings will instead use a LIKE keyword in the WHERE clause.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to use to retrieve data.</param>
    ''' <param name="aspParams"><see cref="SqlParameter"/>s that specify WHERE clause relating to a FK or Index.</param>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
        ' LIKE filter for String values, inside stTransaction.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                Dim singleParam As SqlParameter
                Dim paramNames As New List(Of String)
                For Each singleParam In aspParams
                    ' Enforce use of "@" prefix, otherwise the later string comparisons will fail.
                    If Not singleParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & singleParam.ParameterName)
                    End If

                    ' The runtime type of Value decides, so DBNull and SqlString values take "=".
                    If TypeOf singleParam.Value Is String Then
                        ' Support searching with wildcards.
                        paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] LIKE " & singleParam.ParameterName)
                    Else
                        ' Add to list.
                        paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] = " & singleParam.ParameterName)
                    End If
                Next

                ' Add a WHERE clause if parameters were supplied
                If paramNames.Count > 0 Then
                    strSQL &= " WHERE " & Join(paramNames.ToArray, " AND ")
                End If

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the specified <see cref="DataSet"/> with records from table <b>CUSTOMER</b>,
    ''' based on the specified <see cref="SqlParameter"/>s.  Any <see cref="SqlParameter"/>
    ''' relating to strings will instead use a LIKE keyword in the WHERE clause.
    ''' </summary>
    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="strOrderBy">String specifying the ORDER BY columns.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to use to retrieve data.</param>
    ''' <param name="aspParams"><see cref="SqlParameter"/>s that specify WHERE clause relating to a FK or Index.</param>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
        ' LIKE filter plus ordering, inside stTransaction.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                Dim singleParam As SqlParameter
                Dim paramNames As New List(Of String)
                For Each singleParam In aspParams
                    ' Enforce use of "@" prefix, otherwise the later string comparisons will fail.
                    If Not singleParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & singleParam.ParameterName)
                    End If

                    If TypeOf singleParam.Value Is String Then
                        ' Support searching with wildcards.
                        paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] LIKE " & singleParam.ParameterName)
                    Else
                        ' Add to list.
                        paramNames.Add("[" & singleParam.ParameterName.Trim("@"c) & "] = " & singleParam.ParameterName)
                    End If
                Next

                ' Add a WHERE clause if parameters were supplied
                If paramNames.Count > 0 Then
                    strSQL &= " WHERE " & Join(paramNames.ToArray, " AND ")
                End If

                ' Specify the order of the columns.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <param name="dsDataSet"><see cref="DataSet"/> to fill with records from table <b>CUSTOMER</b>.</param>
    ''' <param name="scConnection"><see cref="SqlConnection"/> to use to retrieve data.</param>
    ''' <param name="stTransaction"><see cref="SqlTransaction"/> to use to retrieve data.</param>
    ''' <param name="lngfldCustomerID">Value to use in WHERE clause relating to Primary Key.</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldCustomerID As Long)
        ' Loads the rows with the given fldCustomerID inside stTransaction.
        Using objTrace As New TraceObject
            Try
                ' Build SELECT query.
                Dim strSQL As String = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"

                ' Create the command and fill the dataset.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' As in the overload without a transaction, the Long is sent as bigint.
                    scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "CUSTOMER")
                    End Using
                End Using
            Catch thrdex As System.Threading.ThreadAbortException
                objTrace.Exception(thrdex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' Columns of table <b>CUSTOMER</b> that may be named in an ORDER BY clause.
    ''' </summary>
    Private Shared ReadOnly astrOrderByColumns As String() = { _
        "fldCustomerID", "fldCustomerCode", "fldCustomerName", "fldCustomerAddress", "fldCustomerCity", "fldCustomerState", _
        "fldCustomerPostcode", "fldCustomerTel", "fldCustomerFax", "fldCustomerEmail", "fldCustomerWeb", "fldCustomerABN", _
        "fldCustomerContact1", "fldCustomerContact2", "fldCustomerActive", "fldCustomerPoints"}

    ''' <summary>
    ''' Rejects an ORDER BY clause that is not a comma-separated list of columns of table <b>CUSTOMER</b>,
    ''' each optionally enclosed in brackets and optionally followed by ASC or DESC.
    ''' </summary>
    ''' <param name="strOrderBy">String specifying the ORDER BY columns.</param>
    Private Shared Function CheckOrderBy(strOrderBy As String) As String
        If strOrderBy Is Nothing Then
            Return strOrderBy
        End If
        ' Each comma-separated part is checked on its own, and one bad part rejects the whole
        ' clause.
        For Each strPart As String In strOrderBy.Split(","c)
            ' A null separator array splits on any white space, and RemoveEmptyEntries folds runs
            ' of spaces or tabs, so "fldCustomerName   DESC" yields the two words
            ' "fldCustomerName" and "DESC".
            Dim astrWords As String() = strPart.Split(CType(Nothing, Char()), StringSplitOptions.RemoveEmptyEntries)
            ' An empty string or a doubled or trailing comma leaves a part with zero words. A
            ' third word, as in "fldCustomerName DESC X", gives three. Both are rejected.
            If astrWords.Length < 1 OrElse astrWords.Length > 2 Then
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If
            Dim strColumn As String = astrWords(0)
            ' The length test keeps "[]" from being stripped to an empty name; it stays "[]" and
            ' fails the column check. A bracket on one side only is left in place and also fails.
            If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If
            ' The clause is pasted into the SQL text rather than sent as a parameter, so each
            ' column must appear in astrOrderByColumns. The match ignores case, so
            ' "FLDCUSTOMERNAME" passes and is sent exactly as typed.
            If Not Array.Exists(astrOrderByColumns, Function(strName As String) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase)) Then
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If
            ' Only ASC or DESC, in any case, may follow the column name.
            If astrWords.Length = 2 AndAlso Not (String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If
        Next
        ' The caller's string is returned as given, brackets and spacing included, so
        ' "[fldCustomerName] desc, fldCustomerID" reaches the SQL text unchanged.
        Return strOrderBy
    End Function

#End Region

End Class
