' Reads and updates rows of the PAYMENTS table through parameterized SQL, as shared members of
' clsDbPAYMENTS. The update overloads either open their own connection from g_strConnectionString
' or run on a connection, and optionally a transaction, that the caller already opened and still
' owns. Their values come from a clsDrPAYMENTS row, from explicit field values, or from
' SqlParameter objects whose names choose the columns to set. The read functions open their own
' connection, fill a clsDtPAYMENTS with a SqlDataAdapter, and return either the whole table or its
' first row, with Nothing when no row matches. Every member gives its command a five-second
' timeout. It logs failures through a TraceObject, rethrows a thread abort unchanged, and wraps
' any other error in an ApplicationException that prefixes the original message and keeps the
' original as its inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPAYMENTS

    ''' <summary>
    ''' Writes the description, active flag and process values held in drRow over the PAYMENTS row
    ''' whose fldPaymentID equals the row's own ID, on a connection it opens and closes itself.
    ''' Values are read through drRow's indexer with the FieldNamefld keys and handed to the
    ''' parameters unchanged, with no Nothing-to-DBNull conversion as in the explicit-value
    ''' overloads.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPAYMENTS)
        ' The TraceObject spans the whole method in a Using block, so it is disposed on every exit
        ' path, including the rethrows below.
        Using traceObj As New TraceObject()
            'Sub Update(
            'drRow As clsDrPAYMENTS
            ')   <-- Update method
            'Updates record in database table

            Try

                ' The ID appears only in the WHERE clause, so the key itself is never changed. If
                ' no row has that ID the statement affects nothing and no error is raised.
                Dim cmdUpdate As String = "UPDATE [PAYMENTS] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess WHERE [fldPaymentID] = @fldPaymentID"
                Using scConnection As New SqlConnection(g_strConnectionString)

                    ' ExecuteNonQuery needs an open connection. It is closed explicitly after the
                    ' command and then disposed by the Using block, so nothing stays open after
                    ' the call, even on failure.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(cmdUpdate, scConnection)
                        ' The timeout is in seconds. A statement that runs longer than 5 seconds
                        ' raises a SqlException, which the general Catch below wraps.
                        scCommand.CommandTimeout = 5

                        ' Parameter types are set explicitly: BigInt for the Long key, Bit for the
                        ' active flag and VarChar for the two text columns.
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is rather than wrapped, so code above
                ' still sees the runtime's own exception type.
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                ' Any other failure, including SQL errors, timeouts and a missing connection
                ' string, is logged and rethrown as ApplicationException. The original exception
                ' is kept as InnerException for callers that need the SqlException details.
                Throw New System.ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " + ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns named by aspParams, for the row whose fldPaymentID equals
    ''' lngfldPaymentID, on a connection of its own. Each parameter's name without its leading @
    ''' becomes the column name, so callers choose the SET list by how they name their parameters.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldPaymentID As Long, ByVal ParamArray aspParams() As SqlParameter)
        Using traceObj As New TraceObject()
            'Sub Update(
            'lngfldPaymentID As Long _
            ')   <-- Update method
            'Updates record in database table

            Try

                Dim lstNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    ' Names without '@' are rejected before any SQL is built. The throw lands in
                    ' the general Catch below, so the caller sees it inside the 'Error updating
                    ' record' ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' Example: a parameter named @fldPaymentActive yields '[fldPaymentActive] =
                    ' @fldPaymentActive'. Only the leading @ is removed, and the value travels as
                    ' a parameter, never in the SQL text.
                    lstNames.Add("[" + spParam.ParameterName.TrimStart("@"c) + "] = " + spParam.ParameterName)
                Next

                ' With parameters @fldPaymentDescription and @fldPaymentActive this becomes
                ' 'UPDATE [PAYMENTS] SET [fldPaymentDescription] = @fldPaymentDescription,
                ' [fldPaymentActive] = @fldPaymentActive WHERE [fldPaymentID] = @fldPaymentID'.
                Dim cmdUpdate As String = "UPDATE [PAYMENTS] SET " + String.Join(", ", lstNames.ToArray) + " WHERE [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(cmdUpdate, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The key parameter is added here, so aspParams carries only the columns
                        ' to change. The caller's SqlParameter objects are then attached to this
                        ' command as they are, and ADO.NET lets a parameter belong to only one
                        ' collection, so each call needs freshly built parameters.
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                        scCommand.Parameters.AddRange(aspParams)

                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " + ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Sets all three non-key columns from explicit values on a connection the caller supplies. The
    ''' caller must have opened it and remains its owner, since this method neither opens nor closes
    ''' it. If the connection has a pending local transaction, use a transaction overload, because
    ''' SqlCommand refuses to run on such a connection without its Transaction set.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String)
        Using traceObj As New TraceObject()
            'Sub Update(
            ' scConnection As SqlConnection _
            ', lngfldPaymentID As Long _
            ', strfldPaymentDescription As String _
            ', blnfldPaymentActive As Boolean _
            ', strfldPaymentProcess As String _
            ')   <-- Update method
            'Updates record in database table

            Try

                Dim cmdUpdate As String = "UPDATE [PAYMENTS] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess WHERE [fldPaymentID] = @fldPaymentID"
                Using scCommand As New SqlCommand(cmdUpdate, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    ' If(CObj(...), DBNull.Value) turns a Nothing description into SQL NULL, since
                    ' ADO.NET treats a parameter whose Value is Nothing as not supplied. An empty
                    ' string is stored as empty, not NULL.
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = If(CObj(strfldPaymentDescription), DBNull.Value)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                    ' Applies the same Nothing-to-DBNull rule as the description, written as an If
                    ' block. The Boolean flag needs no such check because it cannot be Nothing.
                    If strfldPaymentProcess Is Nothing Then
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " + ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Row-based form on a caller-owned open connection. It maps drRow's fields to the columns
    ''' exactly as the first overload does and leaves the connection open afterwards.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPAYMENTS)
        Using traceObj As New TraceObject()
            'Sub Update(
            'scConnection As SqlConnection _
            ', drRow As clsDrPAYMENTS
            ')   <-- Update method
            'Updates record in database table

            Try

                Dim cmdUpdate As String = "UPDATE [PAYMENTS] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess WHERE [fldPaymentID] = @fldPaymentID"
                Using scCommand As New SqlCommand(cmdUpdate, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Parameter-list form on a caller-owned connection. It builds the SET list exactly as the
    ''' self-connecting version does, including the '@' check, and leaves the connection open.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long, ByVal ParamArray aspParams() As SqlParameter)
        Using traceObj As New TraceObject()
            'Sub Update(
            'scConnection As SqlConnection _
            ', lngfldPaymentID As Long _
            ')   <-- Update method
            'Updates record in database table

            Try

                Dim lstNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    lstNames.Add("[" + spParam.ParameterName.TrimStart("@"c) + "] = " + spParam.ParameterName)
                Next

                Dim cmdUpdate As String = "UPDATE [PAYMENTS] SET " + String.Join(", ", lstNames.ToArray) + " WHERE [fldPaymentID] = @fldPaymentID"
                Using scCommand As New SqlCommand(cmdUpdate, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()
                End Using


            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " + ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Explicit-value form enlisted in the caller's transaction. Because the command is created
    ''' with stTransaction, the update commits or rolls back with it. stTransaction must belong to
    ''' scConnection, or SqlCommand rejects the command when it executes.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String)
        Using traceObj As New TraceObject()
            'Sub Update(
            ' scConnection As SqlConnection _
            ', stTransaction As SqlTransaction _
            ', lngfldPaymentID As Long _
            ', strfldPaymentDescription As String _
            ', blnfldPaymentActive As Boolean _
            ', strfldPaymentProcess As String _
            ')   <-- Update method
            'Updates record in database table

            Try

                Dim cmdUpdate As String = "UPDATE [PAYMENTS] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess WHERE [fldPaymentID] = @fldPaymentID"
                Using scCommand As New SqlCommand(cmdUpdate, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = If(CObj(strfldPaymentDescription), DBNull.Value)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                    ' A Nothing process value becomes DBNull so the column is set to NULL instead
                    ' of the parameter being treated as missing.
                    If strfldPaymentProcess Is Nothing Then
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " + ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Row-based form inside the caller's transaction. Commit or rollback, and closing the
    ''' connection, stay with the caller.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPAYMENTS)
        Using traceObj As New TraceObject()
            'Sub Update(
            'scConnection As SqlConnection _
            ', stTransaction As SqlTransaction _
            ', drRow As clsDrPAYMENTS
            ')   <-- Update method
            'Updates record in database table

            Try

                Dim cmdUpdate As String = "UPDATE [PAYMENTS] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess WHERE [fldPaymentID] = @fldPaymentID"
                Using scCommand As New SqlCommand(cmdUpdate, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Parameter-list form inside the caller's transaction. It combines the dynamic SET list with
    ''' stTransaction, so the partial update commits or rolls back with the caller's other
    ''' statements.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long, ByVal ParamArray aspParams() As SqlParameter)
        Using traceObj As New TraceObject()
            'Sub Update(
            'scConnection As SqlConnection _
            ', stTransaction As SqlTransaction _
            ', lngfldPaymentID As Long _
            ')   <-- Update method
            'Updates record in database table

            Try

                Dim lstNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    lstNames.Add("[" + spParam.ParameterName.TrimStart("@"c) + "] = " + spParam.ParameterName)
                Next

                Dim cmdUpdate As String = "UPDATE [PAYMENTS] SET " + String.Join(", ", lstNames.ToArray) + " WHERE [fldPaymentID] = @fldPaymentID"
                Using scCommand As New SqlCommand(cmdUpdate, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    ' SqlClient binds parameters by name, so adding the key before or after the
                    ' caller's parameters does not change which value goes where.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()
                End Using


            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first row that an unfiltered SELECT of PAYMENTS yields, or Nothing for an empty
    ''' table. The query has no ORDER BY, so the server decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPAYMENTS
        Using traceObj As New TraceObject()
            'Function GetDataRow _
            ' () _
            ' As clsDrPAYMENTS
            '   <-- GetDataRow method
            'Returns only the first row of a database table

            'define the return variable
            Dim rtnRow As clsDrPAYMENTS = Nothing

            Try

                Dim cmdSelect As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(cmdSelect, scConnection)
                        scCommand.CommandTimeout = 5

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPAYMENTS
                                ' The adapter loads every row of the table into dtTable before the
                                ' first one is taken.
                                sdaAdapter.Fill(dtTable)

                                ' An empty result leaves rtnRow as Nothing, so callers must test
                                ' for Nothing rather than expect an exception.
                                If dtTable.Rows.Count > 0 Then
                                    rtnRow = dtTable.Rows(0)
                                End If

                            End Using

                        End Using
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataRow: Error retrieving data from table ""PAYMENTS"": " + ex.Message, ex)
            End Try

            Return rtnRow
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row that matches every parameter by equality, with the conditions joined
    ''' by AND. With no parameters no WHERE clause is added, and it behaves like the parameterless
    ''' GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataRow( _
     ByVal ParamArray aspParams() As SqlParameter _
     ) As clsDrPAYMENTS
        Using traceObj As New TraceObject()
            'Function GetDataRow( _
            ' ParamArray aspParams() As SqlParameter _
            ' ) _
            ' As clsDrPAYMENTS
            '   <-- GetDataRow method
            'Returns only the first row of a database table

            'define the return variable
            Dim rtnRow As clsDrPAYMENTS = Nothing

            Try

                Dim cmdSelect As String
                Dim spParam As SqlParameter

                'build a command object
                Dim lstNames As New List(Of String)
                cmdSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends, so '@fldPaymentActive' gives
                    ' '[fldPaymentActive] = @fldPaymentActive'. Two parameters, @fldPaymentActive
                    ' and @fldPaymentProcess, produce 'WHERE [fldPaymentActive] =
                    ' @fldPaymentActive AND [fldPaymentProcess] = @fldPaymentProcess'.
                    lstNames.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next
                If lstNames.Count > 0 Then
                    ' This is VB's Strings.Join, which takes the array first and the delimiter
                    ' second, the reverse of String.Join used in the Update methods.
                    cmdSelect += " WHERE " + Join(lstNames.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(cmdSelect, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The caller's parameters become this command's only parameters, and their
                        ' names must match the placeholders built into the WHERE clause above.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPAYMENTS
                                sdaAdapter.Fill(dtTable)

                                If dtTable.Rows.Count > 0 Then
                                    rtnRow = dtTable.Rows(0)
                                End If

                            End Using

                        End Using
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataRow: Error retrieving data from table ""PAYMENTS"": " + ex.Message, ex)
            End Try

            Return rtnRow
        End Using
    End Function 'GetDataRow

    ''' <summary>
    ''' Works like GetDataRow(ParamArray), but a parameter whose Value is a String is compared with
    ''' LIKE while any other value uses =. The caller therefore puts wildcards such as % into the
    ''' value itself.
    ''' </summary>
    Friend Shared Function GetDataRowLike( _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDrPAYMENTS
        Using traceObj As New TraceObject()
            'Function GetDataRowLike( _
            ' ParamArray aspParams() As SqlParameter _
            ' ) _
            ' As clsDrPAYMENTS
            '   <-- GetDataRowLike method
            'Returns only the first row of a database table

            'define the return variable
            Dim rtnRow As clsDrPAYMENTS = Nothing

            Try

                Dim cmdSelect As String
                Dim spParam As SqlParameter

                'build a command object
                Dim lstNames As New List(Of String)
                cmdSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' Example: @fldPaymentDescription = 'Card%' gives '[fldPaymentDescription]
                    ' LIKE @fldPaymentDescription' and matches descriptions starting with Card,
                    ' while @fldPaymentActive = True gives '[fldPaymentActive] =
                    ' @fldPaymentActive'. Characters such as _ and [ in a string value also act as
                    ' LIKE patterns.
                    If TypeOf spParam.Value Is String Then
                        lstNames.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        lstNames.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                ' With no parameters the query is unfiltered and the first row the server returns
                ' is used.
                If lstNames.Count > 0 Then
                    cmdSelect += " WHERE " + Join(lstNames.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(cmdSelect, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPAYMENTS
                                sdaAdapter.Fill(dtTable)

                                If dtTable.Rows.Count > 0 Then
                                    rtnRow = dtTable.Rows(0)
                                End If

                            End Using

                        End Using
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataRow: Error retrieving data from table ""PAYMENTS"": " + ex.Message, ex)
            End Try

            Return rtnRow
        End Using
    End Function 'GetDataRowLike

    ''' <summary>
    ''' Primary-key lookup. Returns the row whose fldPaymentID equals lngfldPaymentID, or Nothing
    ''' when none does.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal lngfldPaymentID As Long) As clsDrPAYMENTS
        Using traceObj As New TraceObject()
            'Function GetDataRow(ByVal lngfldPaymentID As Long) As clsDrPAYMENTS
            '   <-- GetDataRow method
            'Returns row with specified primary key

            'define the return variable
            Dim rtnRow As clsDrPAYMENTS = Nothing

            Try

                Dim cmdSelect As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(cmdSelect, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers BigInt from the Long argument, which matches the
                        ' explicitly typed @fldPaymentID in the Update methods.
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPAYMENTS
                                sdaAdapter.Fill(dtTable)

                                If dtTable.Rows.Count > 0 Then
                                    rtnRow = dtTable.Rows(0)
                                End If

                            End Using

                        End Using
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataRow: Error retrieving data from table ""PAYMENTS"": " + ex.Message, ex)
            End Try

            Return rtnRow
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of PAYMENTS in a new clsDtPAYMENTS, which is empty when the table has no
    ''' rows. The table is not in a Using block, so it outlives this call and belongs to the caller.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPAYMENTS
        Using traceObj As New TraceObject()
            'Function GetDataTable _
            ' () _
            ' As clsDtPAYMENTS
            '   <-- GetDataTable method
            'Returns entire table

            'define the return variable
            Dim rtnTable As clsDtPAYMENTS

            Try

                Dim cmdSelect As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(cmdSelect, scConnection)
                        scCommand.CommandTimeout = 5

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            rtnTable = New clsDtPAYMENTS
                            ' Fill adds the rows in whatever order the server returns them, since
                            ' this query has no ORDER BY.
                            sdaAdapter.Fill(rtnTable)
                        End Using
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " + ex.Message, ex)
            End Try

            Return rtnTable

        End Using
    End Function 'GetDataTable

    ''' <summary>
    ''' Works like GetDataTable but orders the rows by strOrderBy. That string is placed into the
    ''' SQL text as is, so it must pass the pattern check below first.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPAYMENTS
        Using traceObj As New TraceObject()
            'Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPAYMENTS
            '   <-- GetDataTableSort method
            'Returns entire table

            'define the return variable
            Dim rtnTable As clsDtPAYMENTS

            Try

                'only column names with an optional ASC or DESC may be used for sorting
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    ' This is thrown inside the Try, so the caller receives it wrapped. For
                    ' Nothing, VB string concatenation treats the value as empty and the message
                    ' ends after the colon.
                    Throw New ApplicationException("Invalid sort order: " + strOrderBy)
                End If

                ' The pattern does not check names against the table's columns, so an unknown
                ' column passes here, fails on the server, and surfaces as the wrapped
                ' ApplicationException.
                Dim cmdSelect As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] ORDER BY " + strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(cmdSelect, scConnection)
                        scCommand.CommandTimeout = 5

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            rtnTable = New clsDtPAYMENTS
                            sdaAdapter.Fill(rtnTable)
                        End Using
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObj.Exception(ex)
                Throw
            Catch ex As Exception
                'record the details of the exception
                traceObj.Exception(ex)
                Throw New System.ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " + ex.Message, ex)
            End Try

            ' The returned table holds every row in the requested order. Each call queries the
            ' database afresh, and nothing is cached between calls.
            Return rtnTable

        End Using
    End Function 'GetDataTableSort

End Class 'PAYMENTS
