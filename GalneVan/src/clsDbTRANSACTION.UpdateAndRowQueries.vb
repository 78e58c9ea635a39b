' Reads and writes rows of the SQL Server table [TRANSACTION] through the typed table
' clsDtTRANSACTION and its row type clsDrTRANSACTION. The two Update methods run on a connection
' and transaction supplied by the caller. Every GetDataRow, GetDataRowLike and GetDataTable method
' opens its own connection from g_strConnectionString and closes it before returning. The
' parameter-array methods build their SET or WHERE lists from the parameter names, so each name
' must be '@' followed by the exact column name. Each method reports a failure to its
' modPerformance.TraceObject and rethrows it: ThreadAbortException unchanged, anything else
' wrapped in an ApplicationException that keeps the original as inner exception.
#Region "Imports"

Imports System.Data.SqlClient

#End Region

Partial Public NotInheritable Class clsDbTRANSACTION

#Region "Constants"

#End Region

#Region "Update"

    ''' <summary>
    ''' Writes all 24 non-key columns of drRow back to the row whose fldTransactionID equals drRow's
    ''' own ID. The caller must pass an open connection. stTransaction must be the transaction
    ''' pending on that connection, or Nothing when none is, because SqlCommand refuses to run on a
    ''' connection whose pending transaction it was not given. Nothing is committed or rolled back
    ''' here; that stays with the caller.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbTRANSACTION.clsDrTRANSACTION)

        ' The trace object is disposed when the method leaves, whether it returns or throws, and
        ' any exception is passed to its Exception method before being rethrown.
        Using ptTracePerformance As New modPerformance.TraceObject
            Try
                ' The SET list covers every column except fldTransactionID, which is used only as
                ' the key in the WHERE clause; each @name in the text must have exactly one
                ' matching parameter added below.
                Const strSQL As String = "UPDATE [TRANSACTION] " & _
                      "SET [fldProductCode] = @fldProductCode, [fldGradeCode] = @fldGradeCode, [fldTransactionFresh] = @fldTransactionFresh, [fldPackageCode] = @fldPackageCode, [fldTransactionDateTime] = @fldTransactionDateTime, [fldTransactionExpiryOffset] = @fldTransactionExpiryOffset, [fldTransactionExpiryDate] = @fldTransactionExpiryDate, [fldTransactionPieces] = @fldTransactionPieces, [fldTransactionNetWeight] = @fldTransactionNetWeight, [fldTransactionExport] = @fldTransactionExport, [fldOperatorCode] = @fldOperatorCode, [fldTransactionCarton] = @fldTransactionCarton, [fldProductEAN] = @fldProductEAN, [fldTransactionStateID] = @fldTransactionStateID, [fldTransactionSold] = @fldTransactionSold, [fldTransactionPC] = @fldTransactionPC, [fldBatchID] = @fldBatchID, [fldTrasnactionMark] = @fldTrasnactionMark, [fldTrasnactionNote] = @fldTrasnactionNote, [fldTransactionSupplier] = @fldTransactionSupplier, [fldTransactionTareWeight] = @fldTransactionTareWeight, [fldTransactionPrice] = @fldTransactionPrice, [fldTransactionCustomer] = @fldTransactionCustomer, [fldExternalSerial] = @fldExternalSerial " & _
                      "WHERE [fldTransactionID] = @fldTransactionID"
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Five seconds, the same limit every command in this file uses; a statement
                    ' still running after that raises a timeout SqlException, which reaches the
                    ' caller wrapped by the general Catch.
                    cmCommand.CommandTimeout = 5
                    ' Values are copied straight from the row, so a DBNull in a nullable column
                    ' writes NULL; the explicit SqlDbType fixes the server type instead of letting
                    ' it be inferred from the .NET value.
                    cmCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldTransactionID)
                    cmCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                    cmCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldGradeCode)
                    cmCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionFresh)
                    cmCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldPackageCode)
                    cmCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldTransactionDateTime)
                    cmCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow.Item(FieldNamefldTransactionExpiryOffset)
                    cmCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldTransactionExpiryDate)
                    cmCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow.Item(FieldNamefldTransactionPieces)
                    cmCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionNetWeight)
                    cmCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionExport)
                    cmCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                    cmCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionCarton)
                    cmCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductEAN)
                    cmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldTransactionStateID)
                    cmCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTransactionSold)
                    cmCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionPC)
                    cmCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldBatchID)
                    cmCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow.Item(FieldNamefldTrasnactionMark)
                    cmCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTrasnactionNote)
                    cmCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionSupplier)
                    cmCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionTareWeight)
                    cmCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow.Item(FieldNamefldTransactionPrice)
                    cmCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldTransactionCustomer)
                    cmCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldExternalSerial)

                    ' The affected-row count is discarded, so an ID that matches no row completes
                    ' without error and changes nothing.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so that Throw
                ' rethrows it with its own type and stack instead of wrapping it like other
                ' errors.
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                ' The method and table name are prefixed to the original message, and the original
                ' exception stays reachable as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.Update: Error updating record in table ""TRANSACTION"": " & exError.Message, exError)
            End Try
        End Using

    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionID As Long, ByVal ParamArray aspParams() As SqlParameter)

        Using ptTracePerformance As New modPerformance.TraceObject
            Dim strSQL As String
            Dim lstColumns As New List(Of String)
            Try
                ' With no parameters the SET list is empty, the text is not valid SQL, and the
                ' server's error comes back wrapped in an ApplicationException.
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        ' This check runs inside the Try, so its ApplicationException is caught by
                        ' the general handler and arrives wrapped in a second
                        ' ApplicationException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart drops only leading '@' characters; the rest of the name goes
                    ' between brackets as it stands, so it must match a column of [TRANSACTION]
                    ' exactly.
                    lstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The key condition is appended after the caller's assignments, so the row that is
                ' updated depends only on lngfldTransactionID.
                strSQL = "UPDATE [TRANSACTION] SET " & String.Join(", ", lstColumns.ToArray) & " WHERE [fldTransactionID] = @fldTransactionID"
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 5
                    ' The key parameter is named @fldTransactionID to match the WHERE clause built
                    ' above.
                    cmCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                    ' AddRange attaches the caller's own SqlParameter objects, and a SqlParameter
                    ' already held by another command's collection is rejected, so each call needs
                    ' parameter objects that have not been added elsewhere.
                    cmCommand.Parameters.AddRange(aspParams)

                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.Update: Error updating record in table ""TRANSACTION"": " & exError.Message, exError)
            End Try
        End Using

    End Sub

#End Region

#Region "Populate Data Row"


    ''' <summary>
    ''' Returns the first row the server sends for an unfiltered SELECT of the whole table, or
    ''' Nothing when the table is empty. With no ORDER BY, which row comes first is left to the
    ''' server. Every row is loaded into dtData even though only one is kept.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrTRANSACTION

        Using ptTracePerformance As New modPerformance.TraceObject

            Dim drData As clsDrTRANSACTION = Nothing

            Try
                ' This column list is repeated in each SELECT in this class; keep all copies in
                ' step when the table changes.
                Const strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                      "FROM [TRANSACTION]"
                ' The connection is opened here and released by the Using block. The explicit
                ' Close below runs only on success, and the Using still disposes the connection
                ' when Open or Fill throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5

                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Using dtData As New clsDtTRANSACTION
                                ' Fill matches result columns to the table's columns by name and
                                ' adds one row per record returned.
                                daAdapter.Fill(dtData)

                                ' An empty result leaves drData as Nothing, so callers must test
                                ' for Nothing before reading fields.
                                If dtData.Rows.Count > 0 Then
                                    drData = dtData.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)
            End Try

            ' Reached only when no exception occurred, because both Catch blocks rethrow.
            Return drData

        End Using

    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrTRANSACTION

        Using ptTracePerformance As New modPerformance.TraceObject

            Dim drData As clsDrTRANSACTION = Nothing

            Try
                Dim strSQL As String
                Dim lstColumns As New List(Of String)
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                      "FROM [TRANSACTION]"
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name to get the column. A parameter
                    ' whose value is DBNull.Value yields '[column] = NULL', which matches no row
                    ' under SQL Server's default ANSI_NULLS behaviour.
                    lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstColumns.Count > 0 Then
                    ' The Visual Basic Join function gives the same text String.Join would, with
                    ' the conditions separated by ' AND '.
                    strSQL &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5
                        ' The parameters are attached only after the SQL text has been built from
                        ' their names; as in Update, each SqlParameter can belong to only one
                        ' command's collection.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Using dtData As New clsDtTRANSACTION
                                daAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    drData = dtData.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)
            End Try

            Return drData

        End Using

    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrTRANSACTION

        Using ptTracePerformance As New modPerformance.TraceObject

            Dim drData As clsDrTRANSACTION = Nothing

            Try
                Dim strSQL As String
                Dim lstColumns As New List(Of String)
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                      "FROM [TRANSACTION]"
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test checks the runtime type of Value, not the parameter's SqlDbType, so
                    ' a VarChar parameter whose value is Nothing or DBNull takes the '=' branch.
                    If TypeOf spParam.Value Is String Then
                        lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Using dtData As New clsDtTRANSACTION
                                daAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    drData = dtData.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)
            End Try

            Return drData

        End Using

    End Function

    ''' <summary>
    ''' Fetches the row with the given fldTransactionID, or Nothing when no row has it.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal lngfldTransactionID As Long) As clsDrTRANSACTION

        Using ptTracePerformance As New modPerformance.TraceObject

            Dim drData As clsDrTRANSACTION = Nothing

            Try
                ' Only the first returned row is kept, however many rows share the ID.
                Const strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                      "FROM [TRANSACTION] " & _
                      "WHERE [fldTransactionID] = @fldTransactionID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5
                        ' AddWithValue infers BigInt from the Long argument, the same type the
                        ' Update methods give this column explicitly.
                        cmCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Using dtData As New clsDtTRANSACTION
                                daAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    drData = dtData.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)
            End Try

            Return drData

        End Using

    End Function

#End Region

#Region "Populate Data Table"

    ''' <summary>
    ''' Loads every row of [TRANSACTION] into a new typed table. With no rows it returns an empty
    ''' table, not Nothing. The table is not disposed here, so it stays usable after the method
    ''' returns.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtTRANSACTION

        Using ptTracePerformance As New modPerformance.TraceObject

            Dim dtData As clsDtTRANSACTION

            Try
                Const strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                      "FROM [TRANSACTION]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5

                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            ' A new table is created for each call, so separate calls never share
                            ' rows.
                            dtData = New clsDtTRANSACTION
                            daAdapter.Fill(dtData)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)
            End Try

            ' dtData is assigned only inside the Try, and every failure rethrows, so this line
            ' runs only after a successful Fill.
            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' Same as GetDataTable, but strOrderBy is appended verbatim after ORDER BY. It must be valid
    ''' ORDER BY text such as '[fldTransactionDateTime] DESC, [fldTransactionID]'. An empty string
    ''' leaves nothing after ORDER BY, and the server rejects the statement.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtTRANSACTION

        Using ptTracePerformance As New modPerformance.TraceObject

            Dim dtData As clsDtTRANSACTION

            Try
                Dim strSQL As String
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                      "FROM [TRANSACTION] " & _
                      "ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5

                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dtData = New clsDtTRANSACTION
                            daAdapter.Fill(dtData)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)
            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' Returns every row that matches all parameters with '=' joined by AND, built the same way as
    ''' GetDataRow with parameters. No parameters returns the whole table, and no matches returns an
    ''' empty table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION

        Using ptTracePerformance As New modPerformance.TraceObject

            Dim dtData As clsDtTRANSACTION

            Try
                Dim strSQL As String
                Dim lstColumns As New List(Of String)
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                      "FROM [TRANSACTION]"
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstColumns.Count > 0 Then
                    ' When lstColumns is empty, the unfiltered SELECT runs unchanged.
                    strSQL &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dtData = New clsDtTRANSACTION
                            daAdapter.Fill(dtData)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ptTracePerformance.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                ptTracePerformance.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)
            End Try

            ' Like the other table loaders, this line is reached only after Fill succeeds, so
            ' callers never receive Nothing from this method.
            Return dtData

        End Using

    End Function

#End Region

End Class
