' Reads rows of the ProductAdditional table into typed data objects, returning a whole dataset, a
' typed table or only the first row. Every method runs the same eleven-column SELECT. Some methods
' append a WHERE clause built from the caller's SqlParameter names, and some append an ORDER BY
' checked against g_strOrderByListPattern. A SqlDataAdapter then fills a fresh typed container.
' All methods except GetRecordLike bind the command to the supplied transaction. Each method runs
' inside a modPerformance.TraceObject and reports any exception to it. It rethrows thread aborts
' as they are and wraps every other failure in an ApplicationException that names the table.
Partial Public NotInheritable Class clsDbProductAdditional

    ''' <summary>
    ''' Get matching records (as a dataset)
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductAdditional
        ' The trace object is disposed whether the method returns or throws, and both catch blocks
        ' hand their exception to it before leaving.
        Using clsTraceObject As New modPerformance.TraceObject
            Try
                ' Get the records
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' If we have any criteria
                Dim lstWhere As New List(Of String)
                ' Each parameter adds one condition. Its column name is the ParameterName with the
                ' '@' trimmed off, so the name must spell a real column: @ProductCode becomes
                ' [ProductCode]. Trim removes '@' from both ends of the name, not only the start.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' A name without the leading '@' could not match its placeholder in the SQL
                    ' text. This exception is raised inside the Try, so the caller receives it
                    ' wrapped a second time by the general catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with LIKE, so the caller controls the wildcards.
                    ' A value of AB% matches codes starting with AB, while a value with no %, _ or
                    ' brackets behaves like equality. Any other value, including DBNull.Value or
                    ' Nothing, takes the equality branch. The test looks at the .NET Value object,
                    ' not the declared SqlDbType, so a Guid for @VehicleID gives [VehicleID] =
                    ' @VehicleID.
                    If TypeOf spParam.Value Is String Then
                        ' Do a like
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Don't do a like
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters the statement stays unfiltered and returns every row. With
                ' several parameters the conditions are joined by AND, for example WHERE
                ' [ProductCode] LIKE @ProductCode AND [VehicleID] = @VehicleID.
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Create the dataset
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    ' Allows up to 60 seconds for the query, twice the SqlCommand default of 30.
                    scCommand.CommandTimeout = 60
                    ' The same parameter objects that named the WHERE placeholders are attached
                    ' here, so every placeholder in the text has a value with the same name.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the dataset
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsProductAdditional As New clsDsProductAdditional
                        ' This overload creates its command without a transaction, so it cannot be
                        ' used on a connection with a pending local transaction; SqlClient rejects
                        ' such a command. Fill opens a closed connection and closes it again
                        ' afterwards. It places the rows in the dataset table named
                        ' ProductAdditional, and callers read them back under that name.
                        sdAdapter.Fill(dsProductAdditional, "ProductAdditional")
                        Return dsProductAdditional
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are caught on their own so they are reported but rethrown
                ' unchanged instead of being wrapped. Throw without an argument keeps the original
                ' stack trace.
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                ' Any other failure, including the parameter-name check above, is wrapped with a
                ' fixed prefix plus the original message. The original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Get the first record (as a data row)
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            ' Declared outside the Try so the value survives the closing of the Using blocks. It
            ' stays Nothing when the table comes back empty.
            Dim drProductAdditional As clsDrProductAdditional = Nothing

            Try
                ' Perform the query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                ' Passing the transaction lets this read see changes made earlier in the same
                ' uncommitted transaction. It also meets SqlClient's rule that commands on a
                ' connection with a pending transaction must carry it. Because of that rule, the
                ' connection must already be open here.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Create the dataset
                        Using dtProductAdditional As New clsDtProductAdditional
                            ' The query has no WHERE or ORDER BY, so every row of the table is
                            ' loaded. Which row comes first is not fixed by the statement, and
                            ' only that first row is kept.
                            sdAdapter.Fill(dtProductAdditional)
                            If dtProductAdditional.Rows.Count > 0 Then
                                ' The cast relies on the typed table creating its rows as
                                ' clsDrProductAdditional. If the cast failed, the
                                ' InvalidCastException would be wrapped by the general catch.
                                drProductAdditional = CType(dtProductAdditional.Rows(0), clsDrProductAdditional)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            ' Reached only after the Using blocks have closed without error; the result is the
            ' first row or Nothing.
            Return drProductAdditional
        End Using
    End Function


    ''' <summary>
    ''' Get the first matching record (as a data row)
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Dim drProductAdditional As clsDrProductAdditional = Nothing

            Try
                ' Get the records
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' If we have any criteria
                Dim lstWhere As New List(Of String)
                ' Unlike the Like variants, every parameter becomes an equality test whatever its
                ' value type. A string containing % is therefore compared literally rather than as
                ' a pattern.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Don't do a wildcard match
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' An empty parameter array leaves the query unfiltered, making this call behave
                ' like the parameterless GetDataRow overload.
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Placeholders and values come from the same parameter objects, so their names
                    ' match by construction.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Create the dataset
                        Using dtProductAdditional As New clsDtProductAdditional
                            sdAdapter.Fill(dtProductAdditional)
                            ' When several rows match, the rest are loaded and then discarded.
                            ' Without an ORDER BY, the row kept is whichever one the server
                            ' returns first.
                            If dtProductAdditional.Rows.Count > 0 Then
                                drProductAdditional = CType(dtProductAdditional.Rows(0), clsDrProductAdditional)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return drProductAdditional
        End Using
    End Function


    ''' <summary>
    ''' Get the first matching record (as a data row)
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Dim drProductAdditional As clsDrProductAdditional = Nothing

            Try
                ' Get the records
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' If we have any criteria
                Dim lstWhere As New List(Of String)
                ' Builds the conditions the same way as GetRecordLike: string values use LIKE and
                ' all other values use equality.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A parameter whose Value is Nothing or DBNull.Value takes the equality branch
                    ' even if its SqlDbType is a text type, because only the runtime type of Value
                    ' is tested.
                    If TypeOf spParam.Value Is String Then
                        ' Do a like
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Don't do a like
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Create the dataset
                        Using dtProductAdditional As New clsDtProductAdditional
                            sdAdapter.Fill(dtProductAdditional)
                            ' Only the first match is returned. A broad pattern such as % on a
                            ' text column matches every row where that column is not null, and one
                            ' of them is picked without a defined order.
                            If dtProductAdditional.Rows.Count > 0 Then
                                drProductAdditional = CType(dtProductAdditional.Rows(0), clsDrProductAdditional)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return drProductAdditional
        End Using
    End Function


    ''' <summary>
    ''' Get a single record (as a data row)
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidProductAdditionalID As Guid) As clsDrProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Dim drProductAdditional As clsDrProductAdditional = Nothing

            Try
                ' Set up our SQL query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"

                ' Now create a dataset
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the UniqueIdentifier type from the Guid, so the key is
                    ' sent as a typed parameter rather than embedded in the text.
                    scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    ' Let's create the dataset
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtProductAdditional As New clsDtProductAdditional
                            sdAdapter.Fill(dtProductAdditional)
                            ' A key with no row yields Nothing rather than an exception, so
                            ' callers must test the result before using it.
                            If dtProductAdditional.Rows.Count > 0 Then
                                drProductAdditional = CType(dtProductAdditional.Rows(0), clsDrProductAdditional)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

            Return drProductAdditional
        End Using
    End Function


    ''' <summary>
    ''' Get all records (as a data table)
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Try
                ' Perform the query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                Using scCommandRun As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommandRun.CommandTimeout = 60

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommandRun)
                        ' Create the dataset
                        Dim dtProductAdditional As New clsDtProductAdditional
                        ' The table is created with Dim, not Using, so it reaches the caller
                        ' undisposed. An empty table, never Nothing, means the table holds no
                        ' rows.
                        sdAdapter.Fill(dtProductAdditional)
                        ' Returning inside the Using blocks still disposes the adapter and the
                        ' command before control leaves the method.
                        Return dtProductAdditional
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Get all records, sorted (as a data table)
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Try
                ' Reject sort orders that could alter the statement
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Nothing skips the pattern check entirely. An empty string must still pass
                    ' g_strOrderByListPattern before it can fall back to no ordering. This
                    ' rejection is wrapped again by the general catch, so it reaches the caller as
                    ' an InnerException.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Perform the query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' A sort value that passed the check is appended verbatim: ProductCode DESC, if
                ' the pattern accepts it, ends the statement with ORDER BY ProductCode DESC.
                ' Nothing yields ORDER BY (SELECT NULL), which is valid syntax but imposes no
                ' order.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Create the dataset
                        Dim dtProductAdditional As New clsDtProductAdditional
                        ' The adapter adds rows to the table in the order the statement produced
                        ' them, so the sort carries through to the caller.
                        sdAdapter.Fill(dtProductAdditional)
                        Return dtProductAdditional
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Get matching records (as a data table)
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Try
                ' Perform the query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' If we have any criteria
                Dim lstWhere As New List(Of String)
                ' Conditions are always equality here; GetDataTableLike is the variant that turns
                ' string values into LIKE patterns.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Don't do a wildcard match
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' An empty parameter array yields all rows, the same result as the unfiltered
                ' GetDataTable overload.
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Values travel only as parameters. Only column names derived from the
                    ' parameter names and the placeholders themselves become part of the SQL text.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Create the dataset
                        Dim dtProductAdditional As New clsDtProductAdditional
                        ' All matches are returned as a table, which is empty when nothing
                        ' matches.
                        sdAdapter.Fill(dtProductAdditional)
                        Return dtProductAdditional
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Get matching records, sorted (as a data table)
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Try
                ' Perform the query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' If we have any criteria
                Dim lstWhere As New List(Of String)
                ' The WHERE conditions are built before the sort order is checked. A bad parameter
                ' name is therefore reported first when both inputs are wrong.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Don't do a wildcard match
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Reject sort orders that could alter the statement
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The check runs after the WHERE text is built but before any command exists,
                    ' so a rejected sort order sends nothing to the server.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Sort
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The final text is the SELECT, then the optional WHERE, then ORDER BY. For
                ' example, with one Guid parameter and strOrderBy Nothing it reads ... WHERE
                ' [VehicleID] = @VehicleID ORDER BY (SELECT NULL).
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Create the dataset
                        Dim dtProductAdditional As New clsDtProductAdditional
                        sdAdapter.Fill(dtProductAdditional)
                        Return dtProductAdditional
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Get matching records (as a data table)
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Try
                ' Perform the query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' If we have any criteria
                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Mixed parameters are allowed. @ProductAdditionalLabelName1 holding %frozen%
                    ' together with @FreightCost holding the Decimal 12.5 yields
                    ' [ProductAdditionalLabelName1] LIKE @ProductAdditionalLabelName1 AND
                    ' [FreightCost] = @FreightCost.
                    If TypeOf spParam.Value Is String Then
                        ' Do a like
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Don't do a like
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Create the dataset
                        Dim dtProductAdditional As New clsDtProductAdditional
                        ' Unlike GetDataRowLike, which keeps only the first row, every matching
                        ' row is kept in the returned table.
                        sdAdapter.Fill(dtProductAdditional)
                        Return dtProductAdditional
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Get matching records, sorted (as a data table)
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Try
                ' Perform the query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' If we have any criteria
                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Strings use LIKE and all other values use equality, exactly as in
                    ' GetDataTableLike; only the trailing ORDER BY differs.
                    If TypeOf spParam.Value Is String Then
                        ' Do a like
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Don't do a like
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Reject sort orders that could alter the statement
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' A rejected sort order is caught by the general catch below. Callers see it
                    ' inside an ApplicationException whose InnerException carries this message.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Sort
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' ORDER BY must stay last in the text for the statement to parse, which is why it
                ' is appended after the WHERE clause.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the columns and get the data
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Create the dataset
                        Dim dtProductAdditional As New clsDtProductAdditional
                        sdAdapter.Fill(dtProductAdditional)
                        Return dtProductAdditional
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a single record (as data table)
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidProductAdditionalID As Guid) As clsDtProductAdditional
        Using clsTraceObject As New modPerformance.TraceObject
            Try
                ' Set up our SQL query
                Dim strSql As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"

                ' Now create a dataset
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The key is bound as a typed Guid parameter. An unknown ID produces a table
                    ' with zero rows rather than an error.
                    scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    ' Let's create the dataset
                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtProductAdditional As New clsDtProductAdditional
                        sdAdapter.Fill(dtProductAdditional)
                        ' Returns the single-key result in table form for callers that need a
                        ' table. The GetDataRow overload with the same key gives the row itself or
                        ' Nothing.
                        Return dtProductAdditional
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                clsTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
