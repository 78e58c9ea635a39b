' Reads rows of the ProductAdditional table into typed containers through ADO.NET:
' clsDsProductAdditional data sets, or one clsDtProductAdditional table. Most methods run on a
' connection and transaction the caller supplies, so their reads happen inside the caller's unit
' of work; Fill and FillSort open and close their own connection from g_strConnectionString
' instead. Filters come either from one ProductAdditionalID Guid or from SqlParameter arrays whose
' names are also used as column names. Every sort text passes through CheckOrderBy before it is
' pasted into the SQL. Failures are logged through trace and wrapped in an ApplicationException
' that keeps the original as InnerException, except ThreadAbortException, which is rethrown
' unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductAdditional

    ''' <summary>
    ''' Returns a single table rather than a data set, holding the rows whose ProductAdditionalID
    ''' equals the given Guid, sorted by strOrderBy once CheckOrderBy has accepted it. The caller
    ''' must pass an open connection, and if that connection has a pending local transaction it must
    ''' pass that same transaction, because SqlCommand refuses to run otherwise.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlConnection, _
                                            ByVal stTransaction As SqlTransaction, _
                                            ByVal guidProductAdditionalID As System.Guid) As clsDtProductAdditional
        ' The Using block disposes trace on every way out of the method, including both rethrow
        ' paths below.
        Using trace As New TraceObject
            Try
                ' CheckOrderBy runs while this string is built, so a rejected sort text throws
                ' before any command exists; the general catch below then wraps that error. The
                ' same 11 columns appear in every query in this file.
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional] " & _
                    "WHERE [ProductAdditionalID] = @ProductAdditionalID " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)
                ' Binding the command to stTransaction makes the read part of the caller's
                ' transaction; the transaction has to belong to scConnection or execution fails.
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    ' Allows sixty seconds, double the SqlCommand default of 30, before a slow
                    ' query is abandoned with a timeout error.
                    scCommand.CommandTimeout = 60

                    ' AddWithValue infers UniqueIdentifier from the Guid, so the ID is sent as a
                    ' typed parameter and not as text.
                    scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    ' The adapter's Fill opens the connection only if it is closed and then
                    ' restores that state, so a caller's open connection stays open afterwards.
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDtProductAdditional
                        ' The result rows are loaded straight into the new table; when nothing
                        ' matches, the caller gets an empty table and not Nothing.
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler so it can be logged
                ' through trace and rethrown unchanged, instead of being wrapped like other
                ' failures.
                trace.Exception(ex)
                ' Throw with no operand keeps the original exception and its stack trace.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Any other failure, such as a rejected sort text or a SQL error, is replaced by
                ' an ApplicationException whose message ends with the original message and whose
                ' InnerException holds the original.
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of ProductAdditional, unfiltered and unsorted, into a new data set through
    ''' the caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional]"
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDsProductAdditional
                        ' Naming the table ProductAdditional sends the rows into the data set's
                        ' table of that name, which Fill creates if the data set does not have it.
                        sdaAdapter.Fill(GetDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the unfiltered GetDataSet but adds an ORDER BY built from strOrderBy; an empty
    ''' sort text leaves the row order to the server.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' A new data set is created on each call, so rows from an earlier call are
                        ' never mixed into the result.
                        GetDataSetSort = New clsDsProductAdditional
                        sdaAdapter.Fill(GetDataSetSort, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction, _
                                      ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                ' Holds one condition per parameter, in the order the parameters were given, to be
                ' joined with AND.
                Dim lstWhere As New List(Of String)
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional]"
                ' Each parameter adds exactly one condition, so passing the same name twice
                ' repeats the condition.
                For Each spParam As SqlParameter In aspParams
                    ' A name without '@' would not match the placeholder written into the SQL, so
                    ' it is refused before any query runs; the throw lands in the general catch
                    ' and comes out wrapped.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips '@' from both ends of the name, so @FreightCost becomes
                    ' [FreightCost] = @FreightCost. A DBNull value compared with = matches no rows
                    ' under the default ANSI_NULLS setting.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' WHERE is added only when at least one condition exists; an empty array leaves
                ' the plain SELECT, which returns every row.
                If lstWhere.Count > 0 Then
                    ' Joining with " AND " means every condition must hold; these parameters
                    ' cannot express an OR.
                    strSelect = strSelect & " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The same SqlParameter objects are attached to this command, so their names
                    ' must match the placeholders written above, and no parameter may sit in
                    ' another command's collection at the same time.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDsProductAdditional
                        sdaAdapter.Fill(GetDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters with equality conditions like the ParamArray GetDataSet, then sorts by the accepted
    ''' strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSelect = strSelect & " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If
                ' ORDER BY has to come after the WHERE clause, so it is appended only once the
                ' conditions are in place.
                strSelect = strSelect & " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetDataSetSort = New clsDsProductAdditional
                        sdaAdapter.Fill(GetDataSetSort, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TypeOf on a Nothing value is False, so a parameter with no value gets =
                    ' instead of LIKE. The choice depends on the runtime value, not on the
                    ' parameter's DbType.
                    If TypeOf spParam.Value Is String Then
                        ' A string with no % or _ wildcard makes LIKE behave almost like an
                        ' equality test.
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSelect = strSelect & " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetDataSetLike = New clsDsProductAdditional
                        sdaAdapter.Fill(GetDataSetLike, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE-or-equals filtering of GetDataSetLike with a CheckOrderBy sort appended
    ''' after the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                              ByVal scConnection As SqlConnection, _
                                              ByVal stTransaction As SqlTransaction, _
                                              ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSelect = strSelect & " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If
                ' The sort goes after the WHERE clause, as SQL requires; an empty sort text leaves
                ' the order to the server.
                strSelect = strSelect & " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetDataSetLikeSort = New clsDsProductAdditional
                        sdaAdapter.Fill(GetDataSetLikeSort, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects into a new data set the rows whose ProductAdditionalID equals the Guid; the code
    ''' places no limit on how many rows come back.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction, _
                                      ByVal guidProductAdditionalID As System.Guid) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional] " & _
                    "WHERE [ProductAdditionalID] = @ProductAdditionalID"
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDsProductAdditional
                        sdaAdapter.Fill(GetDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as the Guid overload of GetDataSet and differs only in the method name
    ''' in its error message; an empty ProductAdditional table in the result means no row has that
    ''' ID.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction, _
                                     ByVal guidProductAdditionalID As System.Guid) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional] " & _
                    "WHERE [ProductAdditionalID] = @ProductAdditionalID"
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetRecord = New clsDsProductAdditional
                        sdaAdapter.Fill(GetRecord, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters with equality conditions like the ParamArray GetDataSet. Nothing limits the result
    ''' to one row, so a filter that matches several rows returns them all.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction, _
                                     ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSelect = strSelect & " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetRecord = New clsDsProductAdditional
                        sdaAdapter.Fill(GetRecord, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equals filter as GetDataSetLike and returns every matching row.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
                                         ByVal stTransaction As SqlTransaction, _
                                         ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional
        Using trace As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values get LIKE and all other values, including Nothing, get =, as in
                    ' GetDataSetLike.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSelect = strSelect & " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        GetRecordLike = New clsDsProductAdditional
                        sdaAdapter.Fill(GetRecordLike, "ProductAdditional")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Adds all ProductAdditional rows to the caller's data set over a connection of its own, so it
    ''' takes no part in any caller transaction and needs no open connection from the caller.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using trace As New TraceObject
            Try
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional]"
                ' The connection string comes from g_strConnectionString, and the Using block
                ' disposes the connection even when the query throws.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' The connection is opened before Fill, so the adapter finds it open and
                    ' leaves it open until the Close below.
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            ' Rows go into the caller's table named ProductAdditional. Rows
                            ' already there are kept, and if that table has a primary key, an
                            ' incoming row with a matching key updates the existing row and is not
                            ' added again.
                            sdaAdapter.Fill(dsDataSet, "ProductAdditional")
                        End Using
                    End Using
                    ' Closing here releases the connection as soon as the read is done; disposal
                    ' at End Using would close it anyway.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sorted form of Fill. The sort text is checked by CheckOrderBy while the SQL string is built,
    ''' before any connection is opened.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using trace As New TraceObject
            Try
                Dim strSelect As String = "SELECT " & _
                    "[ProductAdditionalID], " & _
                    "[ProductLogDateTime], " & _
                    "[ProductCode], " & _
                    "[FreightCost], " & _
                    "[ProductCoOLPercentage], " & _
                    "[ProductCoOLDescription], " & _
                    "[ProductCoOLLogo], " & _
                    "[ProductAdditionalLabelName1], " & _
                    "[ProductAdditionalLabelName2], " & _
                    "[ProductCreated], " & _
                    "[VehicleID] " & _
                    "FROM [ProductAdditional] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            ' Rows arrive in sorted order, but any rows already in the target
                            ' table stay where they are, so the table as a whole may not end up
                            ' sorted.
                            sdaAdapter.Fill(dsDataSet, "ProductAdditional")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Accepts only column names, brackets, commas, dots and sort keywords in an ORDER BY clause.
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Callers append the result directly after "ORDER BY ", so an empty or Nothing expression
        ' gives (SELECT NULL), a sort in no set order.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' The sort text is joined into the SQL and not passed as a parameter, so this match
        ' against g_strOrderByListPattern is the only check it gets; a mismatch throws, and the
        ' calling method wraps the error.
        If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
        End If
        ' An accepted expression is returned exactly as given, with nothing trimmed or quoted.
        Return strOrderBy
    End Function

End Class
