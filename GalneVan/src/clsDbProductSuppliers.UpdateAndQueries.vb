Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductSuppliers

    ''' <summary>Update an existing record in table "ProductSuppliers".</summary>
    ''' <param name="scConnection">SqlConnection: The connection instance.</param>
    ''' <param name="guidProductSuppliersID">Guid: Value for field ProductSuppliersID.</param>
    ''' <param name="strfldProductCode">String: Value for field fldProductCode.</param>
    ''' <param name="strfldSupplierCode">String: Value for field fldSupplierCode.</param>
    ''' <param name="intProductSuppliersOrder">Integer?: Value for field ProductSuppliersOrder.</param>
    ''' <param name="strProductSuppliersCode">String: Value for field ProductSuppliersCode.</param>
    ''' <param name="blnProductSuppliersIsActive">Boolean?: Value for field ProductSuppliersIsActive.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid, ByVal strfldProductCode As String, ByVal strfldSupplierCode As String, ByVal intProductSuppliersOrder As Integer?, ByVal strProductSuppliersCode As String, ByVal blnProductSuppliersIsActive As Boolean?)
        ' Overwrites all five data columns of the row whose ProductSuppliersID matches. The
        ' affected-row count is not checked, so an unknown ID updates nothing and raises no error.
        ' scConnection must already be open, and this method leaves it open.
        Using _PerformanceTrace As New TraceObject()
            Try
                ' Compose SQL statement.
                Dim strSQL As String
                strSQL = "" _
                    & "UPDATE [ProductSuppliers]" _
                    & " SET [fldProductCode] = @fldProductCode, [fldSupplierCode] = @fldSupplierCode, [ProductSuppliersOrder] = @ProductSuppliersOrder, [ProductSuppliersCode] = @ProductSuppliersCode, [ProductSuppliersIsActive] = @ProductSuppliersIsActive" _
                    & " WHERE [ProductSuppliersID] = @ProductSuppliersID"

                ' Create the command.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is measured in seconds. A value of 60 gives the statement one
                    ' minute, twice the SqlCommand default of 30, before it fails with a timeout
                    ' error.
                    scCommand.CommandTimeout = 60

                    ' Create SQL parameters and set their values.
                    scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
                    ' SqlClient treats a parameter whose Value is Nothing as not supplied, and the
                    ' command then fails. Nothing is mapped to DBNull so that the column is stored
                    ' as NULL.
                    If strfldProductCode Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = strfldProductCode
                    End If
                    If strfldSupplierCode Is Nothing Then
                        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = strfldSupplierCode
                    End If
                    ' Without a value the column is set to NULL. Otherwise the Integer inside the
                    ' nullable is sent.
                    If Not intProductSuppliersOrder.HasValue Then
                        scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = intProductSuppliersOrder
                    End If
                    If strProductSuppliersCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = strProductSuppliersCode
                    End If
                    If Not blnProductSuppliersIsActive.HasValue Then
                        scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = blnProductSuppliersIsActive
                    End If

                    ' Execute the command.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught first and rethrown unchanged, so it is not
                ' wrapped in ApplicationException. This Catch must stay above the general one,
                ' because the first matching Catch is used.
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                ' Every other failure goes to the trace object and is rethrown as
                ' ApplicationException with the method name prefixed. The original exception is
                ' kept as InnerException.
                Throw New System.ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>Update an existing record in table "ProductSuppliers".</summary>
    ''' <param name="scConnection">SqlConnection: The connection instance.</param>
    ''' <param name="drRow">clsDrProductSuppliers: DataRow containing the values to update.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProductSuppliers)
        ' Same statement as the typed overload, but the values come from drRow. The connection
        ' must be open, and it is left open.
        Using _PerformanceTrace As New TraceObject()
            Try
                ' Compose SQL statement.
                Dim strSQL As String
                strSQL = "" _
                    & "UPDATE [ProductSuppliers]" _
                    & " SET [fldProductCode] = @fldProductCode, [fldSupplierCode] = @fldSupplierCode, [ProductSuppliersOrder] = @ProductSuppliersOrder, [ProductSuppliersCode] = @ProductSuppliersCode, [ProductSuppliersIsActive] = @ProductSuppliersIsActive" _
                    & " WHERE [ProductSuppliersID] = @ProductSuppliersID"

                ' Create the command.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Create SQL parameters and set their values.
                    scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductSuppliersID)
                    ' Row values are passed as they are, so null columns already hold DBNull and
                    ' need no mapping. The ID parameter above is read from the row's current
                    ' version, so if that column was edited, the WHERE targets the new ID rather
                    ' than the original one.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldProductCode)
                    scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierCode)
                    scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = drRow(FieldNameProductSuppliersOrder)
                    scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductSuppliersCode)
                    scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = drRow(FieldNameProductSuppliersIsActive)

                    ' Execute the command.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>Update an existing record in table "ProductSuppliers".</summary>
    ''' <param name="scConnection">SqlConnection: The connection instance.</param>
    ''' <param name="guidProductSuppliersID">Guid: Value for field ProductSuppliersID.</param>
    ''' <param name="aspParams">Array of SqlParameters: Columns to be updated and their value. Parameter name must be equal to the column name but start with an at sign (@).</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid, ParamArray aspParams() As SqlParameter)
        ' Updates only the columns named by aspParams and leaves the others untouched. The
        ' connection must be open, and it stays open.
        Using _PerformanceTrace As New TraceObject()
            ' Build array of parameter names.
            Dim strSQL As String
            Dim aspList As New List(Of String)
            Try
                ' Each parameter name minus its leading at sign becomes a column in the SET list.
                ' Example: "@ProductSuppliersCode" yields "[ProductSuppliersCode] =
                ' @ProductSuppliersCode". With no parameters the SET list is empty and the server
                ' rejects the statement, which reaches the caller as the wrapped
                ' ApplicationException below.
                For Each spParam As SqlParameter In aspParams
                    ' This ApplicationException is raised inside the Try, so the general Catch
                    ' wraps it once more, prefixed with "clsDbProductSuppliers.Update".
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aspList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Compose SQL statement.
                strSQL = "" _
                    & "UPDATE [ProductSuppliers]" _
                    & " SET " & String.Join(", ", aspList.ToArray) _
                    & " WHERE [ProductSuppliersID] = @ProductSuppliersID"

                ' Create the command.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Create SQL parameters and set their values.
                    scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
                    ' The caller's SqlParameter objects are added as they are. AddRange throws if
                    ' any of them is still held by another command's parameter collection, so each
                    ' call needs its own instances.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Execute the command.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>Update an existing record in table "ProductSuppliers".</summary>
    ''' <param name="scConnection">SqlConnection: The connection instance.</param>
    ''' <param name="stTransaction">SqlTransaction: The transaction instance.</param>
    ''' <param name="guidProductSuppliersID">Guid: Value for field ProductSuppliersID.</param>
    ''' <param name="strfldProductCode">String: Value for field fldProductCode.</param>
    ''' <param name="strfldSupplierCode">String: Value for field fldSupplierCode.</param>
    ''' <param name="intProductSuppliersOrder">Integer?: Value for field ProductSuppliersOrder.</param>
    ''' <param name="strProductSuppliersCode">String: Value for field ProductSuppliersCode.</param>
    ''' <param name="blnProductSuppliersIsActive">Boolean?: Value for field ProductSuppliersIsActive.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As Guid, ByVal strfldProductCode As String, ByVal strfldSupplierCode As String, ByVal intProductSuppliersOrder As Integer?, ByVal strProductSuppliersCode As String, ByVal blnProductSuppliersIsActive As Boolean?)
        ' The command is given stTransaction because SqlClient refuses to run a command without it
        ' while the connection has a pending local transaction. Commit or rollback is the caller's
        ' responsibility.
        Using _PerformanceTrace As New TraceObject()
            Try
                ' Compose SQL statement.
                Dim strSQL As String
                strSQL = "" _
                    & "UPDATE [ProductSuppliers]" _
                    & " SET [fldProductCode] = @fldProductCode, [fldSupplierCode] = @fldSupplierCode, [ProductSuppliersOrder] = @ProductSuppliersOrder, [ProductSuppliersCode] = @ProductSuppliersCode, [ProductSuppliersIsActive] = @ProductSuppliersIsActive" _
                    & " WHERE [ProductSuppliersID] = @ProductSuppliersID"

                ' Create the command.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Create SQL parameters and set their values.
                    scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
                    ' Nothing must become DBNull here as well. A parameter left at Nothing counts
                    ' as missing, and execution fails.
                    If strfldProductCode Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = strfldProductCode
                    End If
                    If strfldSupplierCode Is Nothing Then
                        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = strfldSupplierCode
                    End If
                    If Not intProductSuppliersOrder.HasValue Then
                        scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = intProductSuppliersOrder
                    End If
                    If strProductSuppliersCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = strProductSuppliersCode
                    End If
                    If Not blnProductSuppliersIsActive.HasValue Then
                        scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = blnProductSuppliersIsActive
                    End If

                    ' Execute the command.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>Update an existing record in table "ProductSuppliers".</summary>
    ''' <param name="scConnection">SqlConnection: The connection instance.</param>
    ''' <param name="stTransaction">SqlTransaction: The transaction instance.</param>
    ''' <param name="drRow">clsDrProductSuppliers: DataRow containing the values to update.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrProductSuppliers)
        ' stTransaction must be the transaction currently pending on scConnection, or execution
        ' throws.
        Using _PerformanceTrace As New TraceObject()
            Try
                ' Compose SQL statement.
                Dim strSQL As String
                strSQL = "" _
                    & "UPDATE [ProductSuppliers]" _
                    & " SET [fldProductCode] = @fldProductCode, [fldSupplierCode] = @fldSupplierCode, [ProductSuppliersOrder] = @ProductSuppliersOrder, [ProductSuppliersCode] = @ProductSuppliersCode, [ProductSuppliersIsActive] = @ProductSuppliersIsActive" _
                    & " WHERE [ProductSuppliersID] = @ProductSuppliersID"

                ' Create the command.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Create SQL parameters and set their values.
                    scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductSuppliersID)
                    ' Values are passed straight from the row, with DBNull for null columns. The
                    ' ID is the row's current value, so an edited ID changes which record is
                    ' updated.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldProductCode)
                    scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierCode)
                    scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = drRow(FieldNameProductSuppliersOrder)
                    scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductSuppliersCode)
                    scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = drRow(FieldNameProductSuppliersIsActive)

                    ' Execute the command.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>Update an existing record in table "ProductSuppliers".</summary>
    ''' <param name="scConnection">SqlConnection: The connection instance.</param>
    ''' <param name="stTransaction">SqlTransaction: The transaction instance.</param>
    ''' <param name="guidProductSuppliersID">Guid: Value for field ProductSuppliersID.</param>
    ''' <param name="aspParams">Array of SqlParameters: Columns to be updated and their value. Parameter name must be equal to the column name but start with an at sign (@).</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As Guid, ParamArray aspParams() As SqlParameter)
        ' stTransaction must belong to scConnection. Only the columns named by aspParams change.
        Using _PerformanceTrace As New TraceObject()
            ' Build array of parameter names.
            Dim strSQL As String
            Dim aspList As New List(Of String)
            Try
                ' Same SET-list rule as the overload without a transaction: "@fldSupplierCode"
                ' yields "[fldSupplierCode] = @fldSupplierCode". An empty ParamArray gives an
                ' empty SET list, which the server rejects.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aspList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Compose SQL statement.
                strSQL = "" _
                    & "UPDATE [ProductSuppliers]" _
                    & " SET " & String.Join(", ", aspList.ToArray) _
                    & " WHERE [ProductSuppliersID] = @ProductSuppliersID"

                ' Create the command.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Create SQL parameters and set their values.
                    scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
                    ' AddRange throws if a passed parameter still belongs to another command's
                    ' collection, so pass fresh instances on each call.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Execute the command.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    ''' <summary>Return the first record from table "ProductSuppliers".</summary>
    ''' <returns>clsDrProductSuppliers: A DataRow containing the values from the table, if there is at least one row. Nothing otherwise.</returns>
    Friend Shared Function GetDataRow() As clsDrProductSuppliers
        ' Opens its own connection from g_strConnectionString, so it never takes part in a
        ' caller's transaction. The result stays Nothing when the table is empty.
        Using _PerformanceTrace As New TraceObject()
            GetDataRow = Nothing
            Try
                ' Compose SQL statement.
                Dim strSQL As String
                strSQL = "" _
                    & "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]" _
                    & " FROM [ProductSuppliers]"

                ' Establish a SqlConnection to fill the DataTable.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create the command.
                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add the DataTable DataAdapter.
                        Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' Add the DataTable to the dataset and fill it.
                            Using dtDataTable As clsDtProductSuppliers = New clsDtProductSuppliers
                                daDataAdapter.Fill(dtDataTable)

                                ' If at least one record was returned...
                                If dtDataTable.Rows.Count > 0 Then
                                    ' The SELECT has no ORDER BY, so when several rows exist SQL
                                    ' Server does not define which one comes first. All rows are
                                    ' transferred and filled before only this one is kept.
                                    GetDataRow = dtDataTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Function
    ''' <summary>Return the first record that satisfies the filter conditions.</summary>
    ''' <param name="aspParams">Array of SqlParameters: Columns to be used as filter criteria and their values. Parameter name must be equal to the column name but start with an at sign (@).</param>
    ''' <returns>clsDrProductSuppliers: A DataRow containing the values from the table, if there is at least one row. Nothing otherwise.</returns>
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrProductSuppliers
        ' Uses its own connection and therefore ignores any caller transaction. Parameter names
        ' must start with "@" and otherwise match column names.
        Using _PerformanceTrace As New TraceObject()
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                ' Add parameters to SQL statement.
                Dim aspList As New List(Of String)
                strSQL = "" _
                    & "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]" _
                    & " FROM [ProductSuppliers]"
                ' Filters are joined with AND. With no parameters there is no WHERE clause, and
                ' the first row of the whole table is returned. Trim strips at signs from both
                ' ends of the name, whereas TrimStart in Update strips only leading ones. Example:
                ' "@fldSupplierCode" yields "[fldSupplierCode] = @fldSupplierCode".
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A parameter whose Value is DBNull produces an "= NULL" test, which matches
                    ' no row under the default ANSI_NULLS setting. Such a filter therefore returns
                    ' Nothing.
                    aspList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aspList.Count > 0 Then strSQL &= " WHERE " & Join(aspList.ToArray, " AND ")

                ' Establish a SqlConnection to fill the DataTable.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create the command.
                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add the parameter values.
                        scCommand.Parameters.AddRange(aspParams)

                        ' Add the DataTable DataAdapter.
                        Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' Add the DataTable to the dataset and fill it.
                            Using dtDataTable As clsDtProductSuppliers = New clsDtProductSuppliers
                                daDataAdapter.Fill(dtDataTable)

                                ' If at least one record was returned...
                                If dtDataTable.Rows.Count > 0 Then
                                    ' With several matches, which row comes first is not defined,
                                    ' because there is no ORDER BY. Every matching row is still
                                    ' read into the table.
                                    GetDataRow = dtDataTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Function
    ''' <summary>Return the first record that satisfies the LIKE conditions.</summary>
    ''' <param name="aspParams">Array of SqlParameters: Columns to be used as filter criteria and their value. Parameter name must be equal to the column name but start with an at sign (@).</param>
    ''' <returns>clsDrProductSuppliers: A DataRow containing the values from the table, if there is at least one row. Nothing otherwise.</returns>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrProductSuppliers
        ' Uses its own connection. An error raised here is reported with the "GetDataRow" prefix.
        Using _PerformanceTrace As New TraceObject()
            GetDataRowLike = Nothing
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                ' Add parameters to SQL statement.
                Dim aspList As New List(Of String)
                strSQL = "" _
                    & "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]" _
                    & " FROM [ProductSuppliers]"
                ' Only String values are compared with LIKE, and the caller supplies any % or _
                ' wildcards. Every other value, including DBNull, is compared with =. Example:
                ' @fldProductCode = "AB%" matches codes starting with AB, while
                ' @ProductSuppliersIsActive = True is an equality test.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        aspList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aspList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' No parameters means no WHERE clause, so the first row of the whole table is
                ' returned.
                If aspList.Count > 0 Then strSQL &= " WHERE " & Join(aspList.ToArray, " AND ")

                ' Establish a SqlConnection to fill the DataTable.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create the command.
                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add the parameter values.
                        scCommand.Parameters.AddRange(aspParams)

                        ' Add the DataTable DataAdapter.
                        Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' Add the DataTable to the dataset and fill it.
                            Using dtDataTable As clsDtProductSuppliers = New clsDtProductSuppliers
                                daDataAdapter.Fill(dtDataTable)

                                ' If at least one record was returned...
                                If dtDataTable.Rows.Count > 0 Then
                                    ' With several matches there is no ORDER BY to decide which
                                    ' row is returned. Every match is still read into the table.
                                    GetDataRowLike = dtDataTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Function
    ''' <summary>Return the record identified by the parameter.</summary>
    ''' <param name="guidProductSuppliersID">Guid.</param>
    ''' <returns>clsDrProductSuppliers: A DataRow containing the values from the table, if there is a matching row. Nothing otherwise.</returns>
    Friend Shared Function GetDataRow(ByVal guidProductSuppliersID As Guid) As clsDrProductSuppliers
        ' Uses its own connection and returns Nothing when no row has this ID.
        Using _PerformanceTrace As New TraceObject()
            GetDataRow = Nothing
            Try
                ' Compose SQL statement.
                Dim strSQL As String
                strSQL = "" _
                    & "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]" _
                    & " FROM [ProductSuppliers]" _
                    & " WHERE [ProductSuppliersID] = @ProductSuppliersID"

                ' Establish a SqlConnection to fill the DataTable.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create the command.
                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        ' AddWithValue infers the UniqueIdentifier type from the Guid value.
                        scCommand.CommandTimeout = 60

                        ' Add the parameter values.
                        scCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

                        ' Add the DataTable DataAdapter.
                        Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' Add the DataTable to the dataset and fill it.
                            Using dtDataTable As clsDtProductSuppliers = New clsDtProductSuppliers
                                daDataAdapter.Fill(dtDataTable)

                                ' If at least one record was returned...
                                If dtDataTable.Rows.Count > 0 Then
                                    ' At most one row is expected for an ID, so taking row 0 does
                                    ' not depend on ordering.
                                    GetDataRow = dtDataTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Function

    ''' <summary>Return all records from table "ProductSuppliers".</summary>
    ''' <returns>clsDtProductSuppliers: DataTable containing the values from the matching rows.</returns>
    Friend Shared Function GetDataTable() As clsDtProductSuppliers
        ' Reads every row through its own connection, with no filter and no defined order.
        Using _PerformanceTrace As New TraceObject()
            ' Compose SQL statement.
            Dim strSQL As String
            Try
                strSQL = "" _
                    & "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]" _
                    & " FROM [ProductSuppliers]"

                ' Establish a SqlConnection to fill the DataTable.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create the command.
                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add the DataTable DataAdapter.
                        Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' Add the DataTable to the dataset and fill it.
                            GetDataTable = New clsDtProductSuppliers
                            ' A new table is filled every time, so an empty ProductSuppliers table
                            ' yields an empty table, not Nothing.
                            daDataAdapter.Fill(GetDataTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Function
    ''' <summary>Return all records from table "ProductSuppliers".</summary>
    ''' <param name="strOrderBy">String: Table column names to sort by, separated by comma. Append " DESC" to any column to sort descending.</param>
    ''' <returns>clsDtProductSuppliers: DataTable containing the values from the matching rows.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtProductSuppliers
        ' Like GetDataTable, but the rows are sorted by strOrderBy once it has passed the check
        ' below. Nothing or an empty sort string is rejected rather than treated as unsorted.
        Using _PerformanceTrace As New TraceObject()
            ' Compose SQL statement.
            Dim strSQL As String
            Try
                ' Accept only known column names, each optionally followed by ASC or DESC.
                Dim astrValidColumns() As String = {FieldNameProductSuppliersID, FieldNamefldProductCode, FieldNamefldSupplierCode, FieldNameProductSuppliersOrder, FieldNameProductSuppliersCode, FieldNameProductSuppliersIsActive}
                ' strOrderBy is appended to the SQL text unchanged in the ORDER BY below, so this
                ' check has to run first. Each comma-separated item must be a known column name,
                ' optionally followed by one direction word. Nothing or an empty string splits
                ' into one empty item and is rejected, and so is a trailing comma. Example:
                ' "fldProductCode DESC, [ProductSuppliersOrder]" passes, while "fldProductCode
                ' DESC NULLS" fails on its word count.
                For Each strSortItem As String In If(strOrderBy, "").Split(","c)
                    Dim astrWords() As String = strSortItem.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    ' Column names are compared without regard to case and with square brackets
                    ' stripped, but only for the check. The server receives the caller's own
                    ' spelling and brackets. Direction words are upper-cased before matching, so
                    ' "desc" is accepted.
                    If astrWords.Length < 1 OrElse astrWords.Length > 2 _
                        OrElse Not astrValidColumns.Contains(astrWords(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase) _
                        OrElse (astrWords.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrWords(1).ToUpperInvariant)) Then
                        ' This is thrown inside the Try, so the caller gets it wrapped again with
                        ' the "clsDbProductSuppliers.GetDataTable" prefix.
                        Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                    End If
                Next

                strSQL = "" _
                    & "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]" _
                    & " FROM [ProductSuppliers]" _
                    & " ORDER BY " & strOrderBy

                ' Establish a SqlConnection to fill the DataTable.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create the command.
                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add the DataTable DataAdapter.
                        Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' Add the DataTable to the dataset and fill it.
                            GetDataTableSort = New clsDtProductSuppliers
                            ' When there are no rows the result is an empty table, not Nothing.
                            ' Rows come back in the validated ORDER BY sequence.
                            daDataAdapter.Fill(GetDataTableSort)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exSQL As System.Threading.ThreadAbortException
                _PerformanceTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                _PerformanceTrace.Exception(exSQL)
                Throw New System.ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Function

End Class
