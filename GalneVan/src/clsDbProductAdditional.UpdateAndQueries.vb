' Reads and writes rows of the ProductAdditional table through SqlClient, as shared members of a
' partial class. The three Update overloads run on a connection and transaction supplied by the
' caller, so opening, committing and rolling back belong to the caller. They set columns from
' typed arguments, from a typed row, or from a list of parameters the caller chooses. The
' GetDataRow, GetDataRowLike and GetDataTable members each open their own connection from
' g_strConnectionString, select all eleven columns (optionally filtered or sorted) and fill a
' clsDtProductAdditional. Every member traces failures through a TraceObject and rethrows them
' wrapped in an ApplicationException prefixed with the class name.
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductAdditional
    'Table Name: ProductAdditional


    ' Field names


    ''' <summary>
    ''' Updates a record in the ProductAdditional table.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidProductAdditionalID As System.Guid, ByVal dtProductLogDateTime As Date?, ByVal strProductCode As String, ByVal decFreightCost As Decimal?, ByVal intProductCoOLPercentage As Int32?, ByVal strProductCoOLDescription As String, ByVal blnProductCoOLLogo As Boolean?, ByVal strProductAdditionalLabelName1 As String, ByVal strProductAdditionalLabelName2 As String, ByVal dtProductCreated As Date?, ByVal decVehicleID As Decimal?)
        ' Writes every non-key column of the row chosen by guidProductAdditionalID from typed
        ' arguments. A Nothing argument stores NULL, so this overload cannot leave a column
        ' unchanged; the ParamArray overload below sets only the columns it is given.
        Using objTrace As New TraceObject
            ' The Try covers building and running the command, so a failure anywhere becomes the
            ' wrapped ApplicationException. The TraceObject's Using encloses the Try and is
            ' disposed after the rethrow.
            Try

                Dim strSQL As String
                ' All ten non-key columns are always assigned. The key appears only in the WHERE
                ' clause, so a row's ID is never changed here.
                strSQL = "UPDATE [ProductAdditional] SET " & _
                             "[ProductLogDateTime] = @ProductLogDateTime, " & _
                             "[ProductCode] = @ProductCode, " & _
                             "[FreightCost] = @FreightCost, " & _
                             "[ProductCoOLPercentage] = @ProductCoOLPercentage, " & _
                             "[ProductCoOLDescription] = @ProductCoOLDescription, " & _
                             "[ProductCoOLLogo] = @ProductCoOLLogo, " & _
                             "[ProductAdditionalLabelName1] = @ProductAdditionalLabelName1, " & _
                             "[ProductAdditionalLabelName2] = @ProductAdditionalLabelName2, " & _
                             "[ProductCreated] = @ProductCreated, " & _
                             "[VehicleID] = @VehicleID" & _
                             " WHERE [ProductAdditionalID] = @ProductAdditionalID"
                ' The command is bound to the caller's connection and transaction. The connection
                ' must already be open, and stTransaction must be the transaction active on it, or
                ' Nothing when there is none, otherwise SqlClient refuses to execute.
                Using aCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Allows sixty seconds rather than the SqlClient default of thirty. When
                    ' exceeded, the timeout error surfaces through the general Catch below.
                    aCommand.CommandTimeout = 60

                    'Set parameters
                    aCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID

                    ' An empty nullable argument is mapped to DBNull.Value because a parameter
                    ' whose Value is Nothing is treated as not supplied rather than as SQL NULL.
                    ' The same pattern repeats for every column below.
                    If Not dtProductLogDateTime.HasValue Then
                        aCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = dtProductLogDateTime
                    End If

                    ' Strings are tested with Is Nothing instead of HasValue. A zero-length string
                    ' is a value and is stored as such; only Nothing becomes NULL.
                    If strProductCode Is Nothing Then
                        aCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If

                    If Not decFreightCost.HasValue Then
                        aCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = decFreightCost
                    End If

                    If Not intProductCoOLPercentage.HasValue Then
                        aCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = intProductCoOLPercentage
                    End If

                    If strProductCoOLDescription Is Nothing Then
                        aCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = strProductCoOLDescription
                    End If

                    ' True is written as bit 1 and False as 0, and an empty Boolean? gives NULL,
                    ' so the column can hold three states.
                    If Not blnProductCoOLLogo.HasValue Then
                        aCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = blnProductCoOLLogo
                    End If

                    If strProductAdditionalLabelName1 Is Nothing Then
                        aCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = strProductAdditionalLabelName1
                    End If

                    If strProductAdditionalLabelName2 Is Nothing Then
                        aCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = strProductAdditionalLabelName2
                    End If

                    ' ProductCreated is overwritten like every other column. A caller that means
                    ' to keep the creation time must pass back the value it read, not Nothing.
                    If Not dtProductCreated.HasValue Then
                        aCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = dtProductCreated
                    End If

                    If Not decVehicleID.HasValue Then
                        aCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        aCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = decVehicleID
                    End If
                    ' The affected-row count is discarded. An ID that matches no row updates
                    ' nothing and raises no error.
                    aCommand.ExecuteNonQuery()

                End Using

            Catch tae As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general Catch so that it is traced
                ' and rethrown with Throw, keeping its type and stack, instead of being wrapped
                ' into an ApplicationException.
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                ' The original exception is kept as InnerException and its message is appended.
                ' For example, a timeout reaches the caller as the Update prefix followed by the
                ' SqlClient timeout text.
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & e.Message, e)
            End Try
        End Using


    End Sub
    ''' <summary>
    ''' Updates a record in the ProductAdditional table.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrProductAdditional)
        ' Runs the same UPDATE as the typed overload, but takes its values from a
        ' clsDrProductAdditional. The row's key column selects the record to write, and its other
        ' columns overwrite all ten stored values.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String
                strSQL = "UPDATE [ProductAdditional] SET " & _
                             "[ProductLogDateTime] = @ProductLogDateTime, " & _
                             "[ProductCode] = @ProductCode, " & _
                             "[FreightCost] = @FreightCost, " & _
                             "[ProductCoOLPercentage] = @ProductCoOLPercentage, " & _
                             "[ProductCoOLDescription] = @ProductCoOLDescription, " & _
                             "[ProductCoOLLogo] = @ProductCoOLLogo, " & _
                             "[ProductAdditionalLabelName1] = @ProductAdditionalLabelName1, " & _
                             "[ProductAdditionalLabelName2] = @ProductAdditionalLabelName2, " & _
                             "[ProductCreated] = @ProductCreated, " & _
                             "[VehicleID] = @VehicleID" & _
                             " WHERE [ProductAdditionalID] = @ProductAdditionalID"
                Using aCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    aCommand.CommandTimeout = 60

                    'Set parameters
                    aCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductAdditionalID)
                    ' Reading a null column through the row indexer yields DBNull.Value, so no
                    ' HasValue checks are needed here: NULLs in the row pass straight through as
                    ' SQL NULL.
                    aCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = drRow(FieldNameProductLogDateTime)
                    aCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    aCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = drRow(FieldNameFreightCost)
                    aCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = drRow(FieldNameProductCoOLPercentage)
                    aCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = drRow(FieldNameProductCoOLDescription)
                    aCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = drRow(FieldNameProductCoOLLogo)
                    aCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = drRow(FieldNameProductAdditionalLabelName1)
                    aCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = drRow(FieldNameProductAdditionalLabelName2)
                    aCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = drRow(FieldNameProductCreated)
                    aCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = drRow(FieldNameVehicleID)
                    ' As in the typed overload, a key that matches no stored row changes nothing
                    ' and raises no error.
                    aCommand.ExecuteNonQuery()

                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & e.Message, e)
            End Try
        End Using


    End Sub
    ''' <summary>
    ''' Updates records in the ProductAdditional table.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidProductAdditionalID As System.Guid, ByVal ParamArray aspParams As SqlClient.SqlParameter())
        ' Updates only the columns named by the supplied parameters, so callers can change a
        ' subset. Each parameter name, minus its leading @, is used as the column name, and the
        ' parameter object itself supplies the value.
        Using objTrace As New TraceObject
            Dim strSQL As String
            ' Collects one "[Column] = @Column" assignment per parameter, in the order the
            ' parameters were passed.
            Dim lstrUpdateColumns As New List(Of String)
            Try
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' Without the @, the assignment's right side would not refer to a parameter.
                    ' This exception is thrown inside the Try, so it reaches the caller as an
                    ' ApplicationException wrapping this message.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, a parameter named "@FreightCost" with value 4.5 yields
                    ' "[FreightCost] = @FreightCost"; TrimStart removes only leading @ characters.
                    lstrUpdateColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With parameters @ProductCode and @FreightCost the text becomes UPDATE
                ' [ProductAdditional] SET [ProductCode] = @ProductCode, [FreightCost] =
                ' @FreightCost WHERE [ProductAdditionalID] = @ProductAdditionalID. An empty array
                ' leaves nothing after SET, so the server rejects the statement and the caller
                ' receives the wrapped error.
                strSQL = "UPDATE [ProductAdditional] SET " & _
                        String.Join(", ", lstrUpdateColumns.ToArray()) & _
                        " WHERE [ProductAdditionalID] = @ProductAdditionalID"

                ' The command is created only after every name has passed the @ check, so a bad
                ' name fails before anything is sent to the server.
                Using aCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    aCommand.CommandTimeout = 60

                    'Set parameters
                    aCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID
                    ' The caller's parameter objects are added themselves, not copies, and a
                    ' parameter already held by another command's collection makes AddRange throw.
                    ' A caller parameter named @ProductAdditionalID would duplicate the key
                    ' parameter added just above.
                    aCommand.Parameters.AddRange(aspParams)
                    aCommand.ExecuteNonQuery()
                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & e.Message, e)
            End Try
        End Using


    End Sub

    ''' <summary>
    ''' Retrieves data from the ProductAdditional table and returns it in a DataRow.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrProductAdditional
        ' Returns the first row of an unfiltered SELECT, or Nothing when the table is empty.
        ' Without ORDER BY, SQL Server does not fix which row comes first, so the result is
        ' predictable only when the table holds a single row.
        Using objTrace As New TraceObject
            Dim drRow As clsDrProductAdditional = Nothing
            Try

                Dim strSQL As String
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]" & _
                       " FROM [ProductAdditional]"

                ' Opens a fresh connection on each call, separate from any connection or
                ' transaction a caller of Update may hold.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60

                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            ' Fill loads the result into the typed table, whose rows are then cast
                            ' to clsDrProductAdditional.
                            Using dtTable As New clsDtProductAdditional
                                adpAdapter.Fill(dtTable)
                                ' Only the first row is kept; any further rows are loaded and
                                ' ignored. When none are returned, drRow stays Nothing.
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrProductAdditional)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & e.Message, e)
            End Try
            ' Nothing here means no row was found. Exceptions never reach this line, because both
            ' Catch blocks rethrow.
            Return drRow
        End Using

    End Function
    ''' <summary>
    ''' Retrieves data from the ProductAdditional table and returns it in a DataRow.
    ''' </summary>
    Friend Shared Function GetDataRow(ParamArray aspParams As SqlClient.SqlParameter()) As clsDrProductAdditional
        ' Returns the first row whose columns equal every supplied parameter, with the conditions
        ' combined by AND. With no parameters it behaves like the parameterless GetDataRow.
        Using objTrace As New TraceObject
            Dim drRow As clsDrProductAdditional = Nothing
            Try

                Dim strSQL As String

                Dim strWhereColumns As New List(Of String)
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes @ from both ends of the name, so "@ProductCode" gives
                    ' "[ProductCode] = @ProductCode".
                    strWhereColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' WHERE is appended only when at least one condition exists. For example,
                ' @ProductCode and @VehicleID give WHERE [ProductCode] = @ProductCode AND
                ' [VehicleID] = @VehicleID.
                If strWhereColumns.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(strWhereColumns.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60
                        ' As in the ParamArray Update, the caller's parameter objects are added
                        ' themselves, and their names must match the ones written into the WHERE
                        ' text.
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dtTable As New clsDtProductAdditional
                                adpAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrProductAdditional)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & e.Message, e)
            End Try
            Return drRow
        End Using

    End Function
    ''' <summary>
    ''' Retrieves data from the ProductAdditional table and returns it in a DataRow.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ParamArray aspParams As SqlClient.SqlParameter()) As clsDrProductAdditional
        ' Works like GetDataRow with parameters, except that String values are matched with LIKE,
        ' so the caller puts any wildcards in the value. Other values still use =. Returns the
        ' first match or Nothing.
        Using objTrace As New TraceObject
            Dim drRow As clsDrProductAdditional = Nothing
            Try

                Dim strSQL As String

                Dim strWhereColumns As New List(Of String)
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A parameter declared NVarChar whose Value is still Nothing is not
                    ' a String, so it gets =.
                    If TypeOf spParam.Value Is String Then
                        ' For example, @ProductCode with value "AB%" yields [ProductCode] LIKE
                        ' @ProductCode and matches codes beginning with AB. A value without % or _
                        ' matches only the exact text.
                        strWhereColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhereColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhereColumns.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(strWhereColumns.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dtTable As New clsDtProductAdditional
                                adpAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrProductAdditional)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & e.Message, e)
            End Try
            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Retrieves data from the ProductAdditional table and returns it in a DataRow.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidProductAdditionalID As System.Guid) As clsDrProductAdditional
        ' Fetches the row whose key equals guidProductAdditionalID, or Nothing if no row has that
        ' key.
        Using objTrace As New TraceObject
            Dim drRow As clsDrProductAdditional = Nothing
            Try

                Dim strSQL As String
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]" & _
                       " FROM [ProductAdditional]" & _
                         " WHERE [ProductAdditionalID] = @ProductAdditionalID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60
                        ' AddWithValue infers UniqueIdentifier from the Guid, the same type the
                        ' Update overloads declare explicitly.
                        cmdSelect.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dtTable As New clsDtProductAdditional
                                adpAdapter.Fill(dtTable)
                                ' If several rows shared the key, only the first would be
                                ' returned.
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrProductAdditional)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.GetDataRow: Error retrieving data from table ""ProductAdditional"": " & e.Message, e)
            End Try
            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Retrieves data from the ProductAdditional table and returns it in a DataTable.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtProductAdditional
        ' Returns every row of the table in a new clsDtProductAdditional, which is empty but not
        ' Nothing when there are no rows. The table is not wrapped in a Using here, so it passes
        ' to the caller intact.
        Using objTrace As New TraceObject
            Dim dtTable As clsDtProductAdditional
            Try

                Dim strSQL As String
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]" & _
                       " FROM [ProductAdditional]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60

                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            ' The table is created inside the Try, so dtTable is assigned on every
                            ' path that reaches the Return; failures leave by rethrow instead.
                            dtTable = New clsDtProductAdditional
                            adpAdapter.Fill(dtTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & e.Message, e)
            End Try
            Return dtTable
        End Using

    End Function
    ''' <summary>
    ''' Retrieves data from the ProductAdditional table and returns it in a DataTable.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtProductAdditional
        ' Returns all rows ordered by a caller-supplied ORDER BY expression. The expression is
        ' checked against a pattern and then concatenated into the SQL text, because column names
        ' cannot be passed as parameters.
        Using objTrace As New TraceObject
            Dim dtTable As clsDtProductAdditional
            Try

                ' The pattern accepts one or more comma-separated names. Each may be bracketed,
                ' may carry one dotted qualifier, and may be followed by ASC or DESC in any case;
                ' surrounding whitespace is allowed. "ProductCode DESC, [FreightCost]" passes,
                ' while "ProductCode; x" or an empty string is refused. Nothing is refused before
                ' the regex runs.
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    ' Thrown inside the Try, so the caller receives it wrapped: the general Catch
                    ' adds its own prefix and keeps this exception as InnerException.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                Dim strSQL As String
                ' \w permits only word characters, so an accepted expression contains no quotes or
                ' semicolons. A name that passes but is not a column fails at the server and
                ' arrives through the same wrapper.
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]" & _
                       " FROM [ProductAdditional]" & _
                       " ORDER BY " & strOrderBy

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60

                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            dtTable = New clsDtProductAdditional
                            adpAdapter.Fill(dtTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & e.Message, e)
            End Try
            Return dtTable
        End Using

    End Function
    ''' <summary>
    ''' Retrieves data from the ProductAdditional table and returns it in a DataTable.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtProductAdditional
        ' Returns, as a table, all rows whose columns equal every supplied parameter, joined with
        ' AND. With no parameters it returns the whole table, like GetDataTable().
        Using objTrace As New TraceObject
            Dim dtTable As clsDtProductAdditional
            Try

                Dim strSQL As String

                Dim strWhereColumns As New List(Of String)
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Uses the same mapping as GetDataRow: "@VehicleID" gives "[VehicleID] =
                    ' @VehicleID". A column name that does not exist is detected only by the
                    ' server when the query runs.
                    strWhereColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If strWhereColumns.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(strWhereColumns.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmdSelect.CommandTimeout = 60
                        ' Values travel as parameters rather than text, so only the names, checked
                        ' above for the leading @, shape the statement.
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using adpAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            dtTable = New clsDtProductAdditional
                            adpAdapter.Fill(dtTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw
            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & e.Message, e)
            End Try
            ' An empty table, not Nothing, is returned when nothing matches.
            Return dtTable
        End Using

    End Function


 End Class
