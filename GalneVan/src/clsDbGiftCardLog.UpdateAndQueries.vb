' Writes and reads rows of the GiftCardLog table through ADO.NET. The Update overloads run on a
' connection the caller supplies and has already opened, optionally inside a transaction. They set
' the row chosen by its GiftCardLogID from separate values, from a typed row, or from caller-built
' SqlParameter objects that also decide which columns are written. The GetDataRow, GetDataRowLike,
' GetDataTable and GetDataTableSort functions open their own connection from
' g_strConnectionString, fill a typed clsDtGiftCardLog through a SqlDataAdapter, and return either
' its first row or the whole table. Every method runs inside a modPerformance.TraceObject and
' hands any exception to it; a ThreadAbortException is rethrown unchanged, and anything else is
' wrapped in an ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbGiftCardLog

#Region "Constants"

#End Region

#Region "Update"

    ''' <summary>
    ''' Writes every non-key column of one GiftCardLog row, chosen by guidGiftCardLogID, from
    ''' separate values. The caller owns scConnection and must have it open; this method neither
    ''' opens nor closes it. If no row has that ID, the UPDATE changes nothing and no error is
    ''' raised, because the count returned by ExecuteNonQuery is not checked.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal guidGiftCardLogID As Guid, _
                             ByVal intGiftCardID As Integer, _
                             ByVal dtTimestampUTC As Date, _
                             ByVal strOperation As String, _
                             ByVal decAmountAdded As Nullable(Of Decimal), _
                             ByVal decAmountDeducted As Nullable(Of Decimal), _
                             ByVal decNewBalance As Decimal, _
                             ByVal strSiteName As String)

        ' The trace object lives for the whole call and is disposed on every exit path, including
        ' after a rethrow. Both catch blocks report the exception to it before leaving.
        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Try
                ' All seven non-key columns are written every time. A caller that wants to change
                ' one column must still pass the current values of the others, or use the
                ' ParamArray overload.
                Dim strSQL As String = "UPDATE [GiftCardLog] " & _
                                       "SET [GiftCardID] = @GiftCardID, " & _
                                       "[TimestampUTC] = @TimestampUTC, " & _
                                       "[Operation] = @Operation, " & _
                                       "[AmountAdded] = @AmountAdded, " & _
                                       "[AmountDeducted] = @AmountDeducted, " & _
                                       "[NewBalance] = @NewBalance, " & _
                                       "[SiteName] = @SiteName " & _
                                       "WHERE [GiftCardLogID] = @GiftCardLogID"

                Using cmdCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    ' Allows sixty seconds before the command times out, instead of the
                    ' thirty-second SqlCommand default.
                    cmdCommand.CommandTimeout = 60
                    ' Each parameter gets an explicit SqlDbType rather than an inferred one. The
                    ' key is sent as uniqueidentifier and the timestamp as datetime2, not the
                    ' narrower datetime that a Date value would otherwise map to.
                    cmdCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                    cmdCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                    cmdCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = dtTimestampUTC
                    cmdCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = strOperation

                    ' ADO.NET treats a SqlParameter whose Value is Nothing as not supplied, and
                    ' the command then fails. An empty Nullable is therefore turned into
                    ' DBNull.Value so that SQL NULL is stored. For example, decAmountAdded =
                    ' Nothing with decAmountDeducted = 12.50 writes NULL to AmountAdded and 12.50
                    ' to AmountDeducted.
                    If Not decAmountAdded.HasValue Then
                        cmdCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        ' Assigning a Nullable that has a value boxes its underlying Decimal, so
                        ' the parameter receives a plain Decimal.
                        cmdCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = decAmountAdded
                    End If

                    If Not decAmountDeducted.HasValue Then
                        cmdCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = decAmountDeducted
                    End If

                    cmdCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = decNewBalance
                    ' A site name of Nothing is stored as SQL NULL for the same reason as the
                    ' amounts. An empty string is stored as an empty string, not as NULL.
                    If (strSiteName Is Nothing) Then
                        cmdCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = strSiteName
                    End If

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown as it is. It is not wrapped like other
                ' errors, so it keeps its meaning for the runtime.
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                ' Any other failure, including SQL errors and timeouts, becomes an
                ' ApplicationException. Its message starts with the method and table names, and
                ' its InnerException holds the original, so callers can still reach the
                ' SqlException details.
                Throw New ApplicationException("clsDbGiftCardLog.Update: " & _
                                               "Error updating record in table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Runs the same UPDATE as the value overload, but takes each value from a typed row keyed by
    ''' the class's FieldName constants. The row's own GiftCardLogID picks the record to change.
    ''' Values are copied as they stand, so a DBNull already in the row reaches the server as SQL
    ''' NULL without the HasValue branches the value overload needs.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal drRow As clsDbGiftCardLog.clsDrGiftCardLog)

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Try
                Dim strSQL As String = "UPDATE [GiftCardLog] " & _
                                       "SET [GiftCardID] = @GiftCardID, " & _
                                       "[TimestampUTC] = @TimestampUTC, " & _
                                       "[Operation] = @Operation, " & _
                                       "[AmountAdded] = @AmountAdded, " & _
                                       "[AmountDeducted] = @AmountDeducted, " & _
                                       "[NewBalance] = @NewBalance, " & _
                                       "[SiteName] = @SiteName " & _
                                       "WHERE [GiftCardLogID] = @GiftCardLogID"

                Using cmdCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The row indexer returns Object, which goes straight into Value. Conversion
                    ' to the declared SqlDbType happens when the command executes, so a value of
                    ' the wrong kind fails there and is wrapped by the outer catch.
                    cmdCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameGiftCardLogID)
                    cmdCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
                    cmdCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = drRow(FieldNameTimestampUTC)
                    cmdCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = drRow(FieldNameOperation)
                    cmdCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = drRow(FieldNameAmountAdded)
                    cmdCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = drRow(FieldNameAmountDeducted)
                    cmdCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = drRow(FieldNameNewBalance)
                    cmdCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = drRow(FieldNameSiteName)

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.Update: " & _
                                               "Error updating record in table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

        End Using
    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal guidGiftCardLogID As Guid, _
                             ByVal ParamArray aspParams As SqlParameter())

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Try
                ' Build list of fields to be updated
                Dim listUpdateFields As List(Of String) = New List(Of String)
                ' With an empty ParamArray the SET clause is empty. The server then rejects the
                ' statement, and the error comes back wrapped in the ApplicationException from the
                ' outer catch.
                For Each spCurrent As SqlParameter In aspParams
                    ' The check runs inside the Try, so a bad name also comes back wrapped in the
                    ' outer ApplicationException. Nothing has been sent to the server by that
                    ' point.
                    If (Not spCurrent.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & spCurrent.ParameterName)
                    End If

                    ' TrimStart removes every leading '@'. For example, "@SiteName" yields the
                    ' column text [SiteName], while the placeholder on the right keeps the full
                    ' parameter name.
                    listUpdateFields.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
                Next

                ' Build SQL string
                Dim strSQL As String = "UPDATE [GiftCardLog] " & _
                                       "SET " & String.Join(", ", listUpdateFields.ToArray) & " " & _
                                       "WHERE [GiftCardLogID] = @GiftCardLogID"

                Using cmdCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' The key parameter is added separately, so aspParams carries only the columns
                    ' to set and is never part of the WHERE clause.
                    cmdCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                    ' The caller's SqlParameter objects are added themselves, not copies. ADO.NET
                    ' lets a parameter belong to only one collection at a time, so these instances
                    ' cannot be added to another command's collection afterwards.
                    cmdCommand.Parameters.AddRange(aspParams)

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.Update: " & _
                                               "Error updating record in table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Transaction variant of the first overload, with the same statement and the same null
    ''' handling. The command is enlisted in stTransaction, which must belong to scConnection:
    ''' SqlCommand refuses to run on a connection with a pending local transaction unless it is
    ''' given that transaction. The change stays uncommitted until the caller commits or rolls back.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal guidGiftCardLogID As Guid, _
                             ByVal intGiftCardID As Integer, _
                             ByVal dtTimestampUTC As Date, _
                             ByVal strOperation As String, _
                             ByVal decAmountAdded As Nullable(Of Decimal), _
                             ByVal decAmountDeducted As Nullable(Of Decimal), _
                             ByVal decNewBalance As Decimal, _
                             ByVal strSiteName As String)

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Try
                Dim strSQL As String = "UPDATE [GiftCardLog] " & _
                                       "SET [GiftCardID] = @GiftCardID, " & _
                                       "[TimestampUTC] = @TimestampUTC, " & _
                                       "[Operation] = @Operation, " & _
                                       "[AmountAdded] = @AmountAdded, " & _
                                       "[AmountDeducted] = @AmountDeducted, " & _
                                       "[NewBalance] = @NewBalance, " & _
                                       "[SiteName] = @SiteName " & _
                                       "WHERE [GiftCardLogID] = @GiftCardLogID"

                ' The three-argument constructor sets both the Connection and the Transaction of
                ' the command in one step.
                Using cmdCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                    cmdCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                    cmdCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = dtTimestampUTC
                    cmdCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = strOperation

                    ' As in the non-transaction overload, empty Nullables become DBNull.Value so
                    ' that NULL is stored instead of the parameter counting as not supplied.
                    If Not decAmountAdded.HasValue Then
                        cmdCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = decAmountAdded
                    End If

                    If Not decAmountDeducted.HasValue Then
                        cmdCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = decAmountDeducted
                    End If

                    cmdCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = decNewBalance
                    If (strSiteName Is Nothing) Then
                        cmdCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = strSiteName
                    End If

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.Update: " & _
                                               "Error updating record in table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Transaction variant of the typed-row overload. Values are copied from the row unchanged, and
    ''' the command joins stTransaction, so nothing is visible to other connections until the caller
    ''' commits.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal drRow As clsDbGiftCardLog.clsDrGiftCardLog)

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Try
                Dim strSQL As String = "UPDATE [GiftCardLog] " & _
                                       "SET [GiftCardID] = @GiftCardID, " & _
                                       "[TimestampUTC] = @TimestampUTC, " & _
                                       "[Operation] = @Operation, " & _
                                       "[AmountAdded] = @AmountAdded, " & _
                                       "[AmountDeducted] = @AmountDeducted, " & _
                                       "[NewBalance] = @NewBalance, " & _
                                       "[SiteName] = @SiteName " & _
                                       "WHERE [GiftCardLogID] = @GiftCardLogID"

                ' Enlisting here is required whenever scConnection has an open local transaction;
                ' without it ExecuteNonQuery throws before reaching the server.
                Using cmdCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameGiftCardLogID)
                    cmdCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
                    cmdCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = drRow(FieldNameTimestampUTC)
                    cmdCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = drRow(FieldNameOperation)
                    cmdCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = drRow(FieldNameAmountAdded)
                    cmdCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = drRow(FieldNameAmountDeducted)
                    cmdCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = drRow(FieldNameNewBalance)
                    cmdCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = drRow(FieldNameSiteName)

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.Update: " & _
                                               "Error updating record in table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Transaction variant of the ParamArray overload. A ParamArray must be the last parameter, so
    ''' the transaction and key come first. The SET list is built from the parameter names exactly
    ''' as in the non-transaction version.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal guidGiftCardLogID As Guid, _
                             ByVal ParamArray aspParams As SqlParameter())

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Try
                ' Build list of fields to be updated
                Dim listUpdateFields As List(Of String) = New List(Of String)
                ' Each parameter name is validated and turned into a "[Column] = @Column" pair in
                ' the order the caller passed them.
                For Each spCurrent As SqlParameter In aspParams
                    If (Not spCurrent.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & spCurrent.ParameterName)
                    End If

                    listUpdateFields.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
                Next

                ' Build SQL string
                Dim strSQL As String = "UPDATE [GiftCardLog] " & _
                                       "SET " & String.Join(", ", listUpdateFields.ToArray) & " " & _
                                       "WHERE [GiftCardLogID] = @GiftCardLogID"

                ' The dynamic statement runs inside the caller's transaction, so a partial column
                ' update can still be rolled back together with other work.
                Using cmdCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                    cmdCommand.Parameters.AddRange(aspParams)

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.Update: " & _
                                               "Error updating record in table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

        End Using
    End Sub

#End Region

#Region "GetDataRow / GetDataRowLike"

    ''' <summary>
    ''' Reads the whole GiftCardLog table and returns its first row, or Nothing when the table is
    ''' empty. The query has no WHERE or ORDER BY, so every row is transferred and the server
    ''' decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDbGiftCardLog.clsDrGiftCardLog

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Dim drResult As clsDbGiftCardLog.clsDrGiftCardLog = Nothing

            Try
                Dim strSQL As String = "SELECT [GiftCardLogID], " & _
                                       "[GiftCardID], " & _
                                       "[TimestampUTC], " & _
                                       "[Operation], " & _
                                       "[AmountAdded], " & _
                                       "[AmountDeducted], " & _
                                       "[NewBalance], " & _
                                       "[SiteName] " & _
                                       "FROM [GiftCardLog]"

                ' Unlike Update, the read methods own their connection. Each opens a new one from
                ' g_strConnectionString, and the Using disposes it even when Fill throws, so the
                ' explicit Close covers only the normal path.
                Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' Open database connection
                    cnConnection.Open()

                    Using cmdCommand As SqlCommand = New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daData As SqlDataAdapter = New SqlDataAdapter(cmdCommand)
                            Using dtTable As clsDbGiftCardLog.clsDtGiftCardLog = New clsDbGiftCardLog.clsDtGiftCardLog
                                ' Fill maps the result columns onto the typed table's columns by
                                ' name, so the SELECT list and the typed table must use the same
                                ' column names.
                                daData.Fill(dtTable)
                                ' Only the first row is handed back. When Fill returns no rows,
                                ' drResult stays Nothing and that Nothing is the result, not an
                                ' exception.
                                If (dtTable.Rows.Count > 0) Then
                                    drResult = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' Close the connection
                    cnConnection.Close()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: " & _
                                               "Error retrieving data from table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

            ' Reached only when no exception was thrown, because both catch blocks rethrow.
            Return drResult
        End Using
    End Function

    Friend Shared Function GetDataRow( _
                        ByVal ParamArray aspParams As SqlParameter()) As clsDbGiftCardLog.clsDrGiftCardLog

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Dim drResult As clsDbGiftCardLog.clsDrGiftCardLog = Nothing

            Try
                Dim listQueryFields As List(Of String) = New List(Of String)

                Dim strSQL As String = "SELECT [GiftCardLogID], " & _
                                       "[GiftCardID], " & _
                                       "[TimestampUTC], " & _
                                       "[Operation], " & _
                                       "[AmountAdded], " & _
                                       "[AmountDeducted], " & _
                                       "[NewBalance], " & _
                                       "[SiteName] " & _
                                       "FROM [GiftCardLog]"

                ' Build list of query fields
                For Each spCurrent As SqlParameter In aspParams
                    ' A missing '@' is caught before any connection is opened, and the error is
                    ' wrapped by the outer catch.
                    If (Not spCurrent.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & spCurrent.ParameterName)
                    End If

                    ' Trim removes '@' from both ends of the name, so "@GiftCardID" becomes
                    ' GiftCardID. The result must match a GiftCardLog column.
                    listQueryFields.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                Next

                ' Add WHERE condition to SQL string if there are any query fields
                If (listQueryFields.Count > 0) Then
                    ' Join here is the Visual Basic Strings.Join, which concatenates the
                    ' conditions with the separator in the same way as String.Join.
                    strSQL &= " WHERE " & Join(listQueryFields.ToArray, " AND ")
                End If

                Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' Open database connection
                    cnConnection.Open()

                    Using cmdCommand As SqlCommand = New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        ' The parameters are attached only after the SQL text is built from their
                        ' names, so every placeholder in the WHERE clause has a matching value in
                        ' the collection.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daData As SqlDataAdapter = New SqlDataAdapter(cmdCommand)
                            Using dtTable As clsDbGiftCardLog.clsDtGiftCardLog = New clsDbGiftCardLog.clsDtGiftCardLog
                                daData.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    drResult = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' Close the connection
                    cnConnection.Close()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: " & _
                                               "Error retrieving data from table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

            Return drResult
        End Using
    End Function

    Friend Shared Function GetDataRowLike( _
                        ByVal ParamArray aspParams As SqlParameter()) As clsDbGiftCardLog.clsDrGiftCardLog

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Dim drResult As clsDbGiftCardLog.clsDrGiftCardLog = Nothing

            Try
                Dim listQueryFields As List(Of String) = New List(Of String)

                Dim strSQL As String = "SELECT [GiftCardLogID], " & _
                                       "[GiftCardID], " & _
                                       "[TimestampUTC], " & _
                                       "[Operation], " & _
                                       "[AmountAdded], " & _
                                       "[AmountDeducted], " & _
                                       "[NewBalance], " & _
                                       "[SiteName] " & _
                                       "FROM [GiftCardLog]"

                ' Build list of query fields
                For Each spCurrent As SqlParameter In aspParams
                    If (Not spCurrent.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & spCurrent.ParameterName)
                    End If

                    ' The choice depends on the .NET type of Value, not on SqlDbType. A parameter
                    ' declared as NVarChar whose Value is Nothing or DBNull is not a String, so it
                    ' still gets '='.
                    If (TypeOf spCurrent.Value Is String) Then
                        listQueryFields.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        listQueryFields.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next

                ' Add WHERE condition to SQL string if there are any query fields
                If (listQueryFields.Count > 0) Then
                    strSQL &= " WHERE " & Join(listQueryFields.ToArray, " AND ")
                End If

                Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' Open database connection
                    cnConnection.Open()

                    Using cmdCommand As SqlCommand = New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daData As SqlDataAdapter = New SqlDataAdapter(cmdCommand)
                            Using dtTable As clsDbGiftCardLog.clsDtGiftCardLog = New clsDbGiftCardLog.clsDtGiftCardLog
                                daData.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    drResult = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' Close the connection
                    cnConnection.Close()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: " & _
                                               "Error retrieving data from table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Fetches the row whose GiftCardLogID equals the argument, or returns Nothing when no row has
    ''' that ID. This is the only read that opens its own connection for a single key.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidGiftCardLogID As Guid) As clsDbGiftCardLog.clsDrGiftCardLog

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Dim drResult As clsDbGiftCardLog.clsDrGiftCardLog = Nothing

            Try
                Dim strSQL As String = "SELECT [GiftCardLogID], " & _
                                       "[GiftCardID], " & _
                                       "[TimestampUTC], " & _
                                       "[Operation], " & _
                                       "[AmountAdded], " & _
                                       "[AmountDeducted], " & _
                                       "[NewBalance], " & _
                                       "[SiteName] " & _
                                       "FROM [GiftCardLog] " & _
                                       "WHERE [GiftCardLogID] = @GiftCardLogID"

                Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' Open database connection
                    cnConnection.Open()

                    Using cmdCommand As SqlCommand = New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        ' AddWithValue infers uniqueidentifier from the Guid type, so no explicit
                        ' SqlDbType is needed here.
                        cmdCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                        Using daData As SqlDataAdapter = New SqlDataAdapter(cmdCommand)
                            Using dtTable As clsDbGiftCardLog.clsDtGiftCardLog = New clsDbGiftCardLog.clsDtGiftCardLog
                                daData.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    drResult = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' Close the connection
                    cnConnection.Close()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: " & _
                                               "Error retrieving data from table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

            Return drResult
        End Using
    End Function

#End Region

#Region "GetDataTable / GetDataTableSort"

    ''' <summary>
    ''' Returns all rows in a new typed table that the caller then owns. The table is created
    ''' outside any Using so it survives the method, unlike the temporary tables in the GetDataRow
    ''' functions. An empty GiftCardLog table yields an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDbGiftCardLog.clsDtGiftCardLog

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Dim dtResult As clsDbGiftCardLog.clsDtGiftCardLog

            Try
                Dim strSQL As String = "SELECT [GiftCardLogID], " & _
                                       "[GiftCardID], " & _
                                       "[TimestampUTC], " & _
                                       "[Operation], " & _
                                       "[AmountAdded], " & _
                                       "[AmountDeducted], " & _
                                       "[NewBalance], " & _
                                       "[SiteName] " & _
                                       "FROM [GiftCardLog]"

                Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' Open database connection
                    cnConnection.Open()

                    Using cmdCommand As SqlCommand = New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daData As SqlDataAdapter = New SqlDataAdapter(cmdCommand)
                            ' The table is created only once the adapter exists, so dtResult is
                            ' assigned whenever the method reaches its return.
                            dtResult = New clsDbGiftCardLog.clsDtGiftCardLog
                            daData.Fill(dtResult)
                        End Using
                    End Using

                    ' Close the connection
                    cnConnection.Close()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: " & _
                                               "Error retrieving data from table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

            ' Assigning to the function name sets the return value. This line runs only after a
            ' successful Fill, because errors leave through the rethrowing catch blocks.
            GetDataTable = dtResult
        End Using
    End Function

    ''' <summary>
    ''' Returns the same data as GetDataTable, sorted by strOrderBy. The sort text is concatenated
    ''' into the SQL rather than sent as a parameter, because ORDER BY cannot take column names as
    ''' parameters. Each comma-separated part must therefore match the pattern below before any
    ''' connection is opened.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDbGiftCardLog.clsDtGiftCardLog

        Using prfMetric As modPerformance.TraceObject = New modPerformance.TraceObject

            Dim dtResult As clsDbGiftCardLog.clsDtGiftCardLog

            Try
                ' Only allow known column names with an optional sort direction
                For Each strOrderPart As String In strOrderBy.Split(","c)
                    If Not Regex.IsMatch(strOrderPart, _
                                         "^\s*\[?(GiftCardLogID|GiftCardID|TimestampUTC|Operation|AmountAdded|AmountDeducted|NewBalance|SiteName)\]?(\s+(ASC|DESC))?\s*$", _
                                         RegexOptions.IgnoreCase) Then
                        ' Thrown inside the Try, so the caller receives it as the InnerException
                        ' of the wrapping ApplicationException.
                        Throw New ApplicationException("Invalid sort order: " & strOrderPart)
                    End If
                Next

                Dim strSQL As String = "SELECT [GiftCardLogID], " & _
                                       "[GiftCardID], " & _
                                       "[TimestampUTC], " & _
                                       "[Operation], " & _
                                       "[AmountAdded], " & _
                                       "[AmountDeducted], " & _
                                       "[NewBalance], " & _
                                       "[SiteName] " & _
                                       "FROM [GiftCardLog] " & _
                                       "ORDER BY " & strOrderBy

                Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' Open database connection
                    cnConnection.Open()

                    Using cmdCommand As SqlCommand = New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daData As SqlDataAdapter = New SqlDataAdapter(cmdCommand)
                            dtResult = New clsDbGiftCardLog.clsDtGiftCardLog
                            ' The rows arrive in the order given by the validated ORDER BY text,
                            ' and the typed table keeps that order in its Rows collection.
                            daData.Fill(dtResult)
                        End Using
                    End Using

                    ' Close the connection
                    cnConnection.Close()
                End Using

            Catch thrEx As Threading.ThreadAbortException
                prfMetric.Exception(thrEx)
                Throw

            Catch exError As Exception
                prfMetric.Exception(exError)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: " & _
                                               "Error retrieving data from table ""GiftCardLog"": " & _
                                               exError.Message, _
                                               exError)
            End Try

            ' Like GetDataTable, this returns the filled table only after Fill succeeds; any error
            ' leaves through the rethrowing catch blocks.
            GetDataTableSort = dtResult
        End Using
    End Function

#End Region

End Class
