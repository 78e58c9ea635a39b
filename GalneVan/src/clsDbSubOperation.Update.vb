' Writes changes to rows of the SubOperation table and reads back one row, all through
' parameterized SqlClient commands. Updates come in three shapes: every column passed as an
' argument, every column taken from a typed row, or only the columns the caller supplies as
' SqlParameter objects. Each shape has one overload that runs on the caller's open connection and
' one that also enlists the command in the caller's transaction. GetDataRow opens and closes its
' own connection from g_strConnectionString. Every method passes a failure to its TraceObject and
' rethrows it wrapped in ApplicationException, except ThreadAbortException, which is rethrown
' unchanged.
Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbSubOperation

#Region " Field name constants "

#End Region


#Region "Update method"
    ''' <summary>
    ''' Overwrites all thirteen non-key columns of the row whose fldSubOperationID equals
    ''' lngfldSubOperationID. The connection must already be open, because ExecuteNonQuery does not
    ''' open it. Nullable arguments left without a value and string arguments that are Nothing
    ''' become SQL NULL in their columns.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldSubOperationID As Long, ByVal dtfldSubOperationDate As DateTime, ByVal decfldSubOperationWeight As Decimal, ByVal shtfldOperatorCode As Short, ByVal intfldProductTypeID As Integer, ByVal lngfldSubOperationTransactionID As Long?, ByVal lngfldSubOperationKillNumber As Long?, ByVal lngfldSubOperationProductEAN As Long?, ByVal blnfldSubOperationProcessed As Boolean?, ByVal intfldSubOperationCount As Integer?, ByVal blnfldSubOperationExported As Boolean?, ByVal strfldSubOperationProductCode As String, ByVal strSubOperationMachineName As String, ByVal strSubOperationNotes As String)
        ' The Using block disposes the trace object when the method ends, including when one of
        ' the Catch blocks below rethrows.
        Using ta As New TraceObject()
            Try
                ' The key appears only in the WHERE clause, so this statement can never change a
                ' row's fldSubOperationID.
                Dim strSQL As String = "UPDATE [SubOperation] SET [fldSubOperationDate] = @fldSubOperationDate, [fldSubOperationWeight] = @fldSubOperationWeight, [fldOperatorCode] = @fldOperatorCode, [fldProductTypeID] = @fldProductTypeID, [fldSubOperationTransactionID] = @fldSubOperationTransactionID, [fldSubOperationKillNumber] = @fldSubOperationKillNumber, [fldSubOperationProductEAN] = @fldSubOperationProductEAN, [fldSubOperationProcessed] = @fldSubOperationProcessed, [fldSubOperationCount] = @fldSubOperationCount, [fldSubOperationExported] = @fldSubOperationExported, [fldSubOperationProductCode] = @fldSubOperationProductCode, [SubOperationMachineName] = @SubOperationMachineName, [SubOperationNotes] = @SubOperationNotes WHERE [fldSubOperationID] = @fldSubOperationID"
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    ' Allows 60 seconds instead of the SqlClient default of 30; on a timeout the
                    ' SqlException reaches the general handler below and is wrapped.
                    cmdToExecute.CommandTimeout = 60

                    ' SqlClient binds text-command parameters by name, so the order they are added
                    ' in does not have to match their order in the SQL.
                    cmdToExecute.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                    ' SqlDbType.DateTime cannot hold values below the SQL datetime minimum, so a
                    ' value such as DateTime.MinValue makes the command fail.
                    cmdToExecute.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                    ' The Money type keeps four decimal places, so the weight is stored with at
                    ' most four digits after the point.
                    cmdToExecute.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                    cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmdToExecute.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    ' A parameter whose Value is Nothing counts as not supplied and the command
                    ' fails, so a missing value has to be sent as DBNull.Value. For example,
                    ' Nothing stores NULL in fldSubOperationTransactionID, and 42 stores 42.
                    If Not lngfldSubOperationTransactionID.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                    End If
                    If Not lngfldSubOperationKillNumber.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                    End If
                    If Not lngfldSubOperationProductEAN.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                    End If
                    ' The Boolean? flags follow the same pattern: True is sent as bit 1, False as
                    ' 0, and Nothing as NULL.
                    If Not blnfldSubOperationProcessed.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                    End If
                    If Not intfldSubOperationCount.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                    End If
                    If Not blnfldSubOperationExported.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                    End If
                    ' Only Nothing becomes NULL. Any other string, including a zero-length one, is
                    ' stored as given. The product code is sent as non-Unicode VarChar, unlike the
                    ' two NVarChar columns below.
                    If strfldSubOperationProductCode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = strfldSubOperationProductCode
                    End If
                    ' NVarChar keeps Unicode text for the machine name and notes. Its size is
                    ' taken from the string that is passed.
                    If strSubOperationMachineName Is Nothing Then
                        cmdToExecute.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = strSubOperationMachineName
                    End If
                    If strSubOperationNotes Is Nothing Then
                        cmdToExecute.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = strSubOperationNotes
                    End If

                    ' The affected-row count is discarded, so an ID that matches no row completes
                    ' without any error.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler so that it is traced
                ' and rethrown as is, not wrapped in ApplicationException.
                ta.Exception(ex)
                Throw
            Catch ex As Exception
                ta.Exception(ex)
                ' The original exception becomes InnerException, and its message is appended after
                ' the method prefix, so the caller still has the SqlException details.
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same UPDATE as the argument overload, but reads each value, including the key, from
    ''' the typed row through the column-name constants. If drRow is Nothing, the resulting
    ''' NullReferenceException is wrapped by the general handler.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSubOperation)
        Using ta As New TraceObject()
            Try
                Dim strSQL As String = "UPDATE [SubOperation] SET [fldSubOperationDate] = @fldSubOperationDate, [fldSubOperationWeight] = @fldSubOperationWeight, [fldOperatorCode] = @fldOperatorCode, [fldProductTypeID] = @fldProductTypeID, [fldSubOperationTransactionID] = @fldSubOperationTransactionID, [fldSubOperationKillNumber] = @fldSubOperationKillNumber, [fldSubOperationProductEAN] = @fldSubOperationProductEAN, [fldSubOperationProcessed] = @fldSubOperationProcessed, [fldSubOperationCount] = @fldSubOperationCount, [fldSubOperationExported] = @fldSubOperationExported, [fldSubOperationProductCode] = @fldSubOperationProductCode, [SubOperationMachineName] = @SubOperationMachineName, [SubOperationNotes] = @SubOperationNotes WHERE [fldSubOperationID] = @fldSubOperationID"
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60

                    ' The row's current value for the key chooses which database row is changed.
                    cmdToExecute.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationID)
                    cmdToExecute.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSubOperationDate)
                    cmdToExecute.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow(FieldNamefldSubOperationWeight)
                    cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmdToExecute.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    ' No HasValue checks are needed here: a column holding DBNull in the row
                    ' passes that DBNull straight into the parameter and stores NULL.
                    cmdToExecute.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationTransactionID)
                    cmdToExecute.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationKillNumber)
                    cmdToExecute.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationProductEAN)
                    cmdToExecute.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationProcessed)
                    cmdToExecute.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow(FieldNamefldSubOperationCount)
                    cmdToExecute.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationExported)
                    ' As in the argument overload, the product code is typed VarChar while machine
                    ' name and notes are NVarChar.
                    cmdToExecute.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSubOperationProductCode)
                    cmdToExecute.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationMachineName)
                    cmdToExecute.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationNotes)

                    ' As above, a key that matches no database row leaves the table unchanged and
                    ' raises no error.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ta.Exception(ex)
                Throw
            Catch ex As Exception
                ta.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns named by the caller's parameters. Each parameter name, minus its
    ''' leading @, has to equal a column name, and the caller sets each parameter's type and value.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldSubOperationID As Long, ByVal ParamArray aspParams() As SqlParameter)
        Using ta As New TraceObject()
            Dim alstFields As New List(Of String)
            Try
                ' For the parameters @fldSubOperationProcessed and @fldSubOperationCount, the list
                ' becomes "[fldSubOperationProcessed] = @fldSubOperationProcessed" and
                ' "[fldSubOperationCount] = @fldSubOperationCount".
                For Each spCur As SqlParameter In aspParams
                    ' A name without @ stops the method before any SQL is sent. The general
                    ' handler then wraps this ApplicationException, so its text follows the Update
                    ' error prefix.
                    If Not spCur.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCur.ParameterName)
                    alstFields.Add("[" & spCur.ParameterName.TrimStart("@"c) & "] = " & spCur.ParameterName)
                Next
                ' With the two parameters above, this gives "UPDATE [SubOperation] SET
                ' [fldSubOperationProcessed] = @fldSubOperationProcessed, [fldSubOperationCount] =
                ' @fldSubOperationCount WHERE [fldSubOperationID] = @fldSubOperationID". With no
                ' parameters the SET list is empty, the server rejects the statement, and the
                ' error comes back wrapped.
                Dim strSQL As String = "UPDATE [SubOperation] SET " & String.Join(", ", alstFields.ToArray) & " WHERE [fldSubOperationID] = @fldSubOperationID"
                Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60

                    ' The key parameter is added here because the caller's list only supplies the
                    ' SET columns.
                    cmdToExecute.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                    ' The caller's own SqlParameter objects are attached to this command as they
                    ' are, with their types and values.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ta.Exception(ex)
                Throw
            Catch ex As Exception
                ta.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region


#Region "Update in Transaction methods"
    ''' <summary>
    ''' Works the same as the first argument overload, but the command runs inside stTransaction.
    ''' The row change is therefore kept or undone together with whatever else that transaction
    ''' does. SqlClient requires this form when the connection already has a pending local
    ''' transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSubOperationID As Long, ByVal dtfldSubOperationDate As DateTime, ByVal decfldSubOperationWeight As Decimal, ByVal shtfldOperatorCode As Short, ByVal intfldProductTypeID As Integer, ByVal lngfldSubOperationTransactionID As Long?, ByVal lngfldSubOperationKillNumber As Long?, ByVal lngfldSubOperationProductEAN As Long?, ByVal blnfldSubOperationProcessed As Boolean?, ByVal intfldSubOperationCount As Integer?, ByVal blnfldSubOperationExported As Boolean?, ByVal strfldSubOperationProductCode As String, ByVal strSubOperationMachineName As String, ByVal strSubOperationNotes As String)
        Using ta As New TraceObject()
            Try
                Dim strSQL As String = "UPDATE [SubOperation] SET [fldSubOperationDate] = @fldSubOperationDate, [fldSubOperationWeight] = @fldSubOperationWeight, [fldOperatorCode] = @fldOperatorCode, [fldProductTypeID] = @fldProductTypeID, [fldSubOperationTransactionID] = @fldSubOperationTransactionID, [fldSubOperationKillNumber] = @fldSubOperationKillNumber, [fldSubOperationProductEAN] = @fldSubOperationProductEAN, [fldSubOperationProcessed] = @fldSubOperationProcessed, [fldSubOperationCount] = @fldSubOperationCount, [fldSubOperationExported] = @fldSubOperationExported, [fldSubOperationProductCode] = @fldSubOperationProductCode, [SubOperationMachineName] = @SubOperationMachineName, [SubOperationNotes] = @SubOperationNotes WHERE [fldSubOperationID] = @fldSubOperationID"
                ' The third constructor argument enlists the command, and the transaction has to
                ' belong to scConnection.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    cmdToExecute.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                    cmdToExecute.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                    cmdToExecute.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                    cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmdToExecute.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    If Not lngfldSubOperationTransactionID.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                    End If
                    If Not lngfldSubOperationKillNumber.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                    End If
                    If Not lngfldSubOperationProductEAN.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                    End If
                    If Not blnfldSubOperationProcessed.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                    End If
                    If Not intfldSubOperationCount.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                    End If
                    If Not blnfldSubOperationExported.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                    End If
                    If strfldSubOperationProductCode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = strfldSubOperationProductCode
                    End If
                    If strSubOperationMachineName Is Nothing Then
                        cmdToExecute.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = strSubOperationMachineName
                    End If
                    If strSubOperationNotes Is Nothing Then
                        cmdToExecute.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = strSubOperationNotes
                    End If

                    ' No commit or rollback happens here. The caller ends the transaction, and
                    ' after a failure the transaction stays open for the caller to roll back.
                    cmdToExecute.ExecuteNonQuery()

                End Using
            Catch ex As Threading.ThreadAbortException
                ta.Exception(ex)
                Throw
            Catch ex As Exception
                ta.Exception(ex)
                ' The transaction is not touched before the wrapped exception leaves the method.
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Sends the typed row's values, including its key, in the same way as the row overload, but
    ''' inside stTransaction. The caller must pass a transaction begun on scConnection and must
    ''' commit it before the change becomes permanent.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSubOperation)
        Using ta As New TraceObject()
            Try
                Dim strSQL As String = "UPDATE [SubOperation] SET [fldSubOperationDate] = @fldSubOperationDate, [fldSubOperationWeight] = @fldSubOperationWeight, [fldOperatorCode] = @fldOperatorCode, [fldProductTypeID] = @fldProductTypeID, [fldSubOperationTransactionID] = @fldSubOperationTransactionID, [fldSubOperationKillNumber] = @fldSubOperationKillNumber, [fldSubOperationProductEAN] = @fldSubOperationProductEAN, [fldSubOperationProcessed] = @fldSubOperationProcessed, [fldSubOperationCount] = @fldSubOperationCount, [fldSubOperationExported] = @fldSubOperationExported, [fldSubOperationProductCode] = @fldSubOperationProductCode, [SubOperationMachineName] = @SubOperationMachineName, [SubOperationNotes] = @SubOperationNotes WHERE [fldSubOperationID] = @fldSubOperationID"
                ' Enlists the command in the caller's transaction, exactly as the argument-based
                ' transaction overload does.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    cmdToExecute.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationID)
                    cmdToExecute.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSubOperationDate)
                    cmdToExecute.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow(FieldNamefldSubOperationWeight)
                    cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmdToExecute.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    cmdToExecute.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationTransactionID)
                    cmdToExecute.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationKillNumber)
                    cmdToExecute.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationProductEAN)
                    cmdToExecute.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationProcessed)
                    cmdToExecute.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow(FieldNamefldSubOperationCount)
                    cmdToExecute.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationExported)
                    cmdToExecute.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSubOperationProductCode)
                    cmdToExecute.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationMachineName)
                    cmdToExecute.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationNotes)


                    ' Whether the update is kept depends on the caller committing stTransaction
                    ' afterwards.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ta.Exception(ex)
                Throw
            Catch ex As Exception
                ta.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Builds the partial SET list from the caller's parameters in the same way as the
    ''' non-transaction overload, then runs it inside stTransaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSubOperationID As Long, ByVal ParamArray aspParams() As SqlParameter)
        Using ta As New TraceObject()
            Dim alstFields As New List(Of String)
            Try
                For Each spCur As SqlParameter In aspParams
                    ' The @ check runs on every parameter before the command exists, so a bad name
                    ' sends nothing on the transaction.
                    If Not spCur.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCur.ParameterName)
                    alstFields.Add("[" & spCur.ParameterName.TrimStart("@"c) & "] = " & spCur.ParameterName)
                Next
                ' For a single parameter @SubOperationNotes, the statement is "UPDATE
                ' [SubOperation] SET [SubOperationNotes] = @SubOperationNotes WHERE
                ' [fldSubOperationID] = @fldSubOperationID".
                Dim strSQL As String = "UPDATE [SubOperation] SET " & String.Join(", ", alstFields.ToArray) & " WHERE [fldSubOperationID] = @fldSubOperationID"
                Using cmdToExecute As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    cmdToExecute.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                    ' The key is added first, then the caller's parameters; binding is by name, so
                    ' the order has no effect.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' A key with no matching row changes nothing and raises no error, and the
                    ' transaction stays usable.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ta.Exception(ex)
                Throw
            Catch ex As Exception
                ta.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region


#Region "GetDataRow method"
    ''' <summary>
    ''' Returns one SubOperation row as a typed row, or Nothing when the table holds no rows. Unlike
    ''' the update methods, it takes no connection and opens its own.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrSubOperation
        Using ta As New TraceObject()
            Dim drResult As clsDrSubOperation = Nothing
            Try
                ' The query has no WHERE or ORDER BY, so the server decides which row comes first.
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                ' The connection is created from g_strConnectionString and disposed by the Using
                ' block even when the query fails.
                Using cnDb As New SqlConnection(g_strConnectionString)
                    cnDb.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, cnDb)
                        cmdToExecute.CommandTimeout = 60
                        Using daSubOperation As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            Using dtSubOperation As New clsDtSubOperation
                                ' Fill loads every row the query returns into the typed table,
                                ' although only the first one is kept.
                                daSubOperation.Fill(dtSubOperation)
                                ' With zero rows, drResult keeps its initial Nothing. With, say,
                                ' three rows, only Rows(0) is returned.
                                If dtSubOperation.Rows.Count > 0 Then drResult = dtSubOperation.Rows(0)
                            End Using
                        End Using
                    End Using
                    cnDb.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ta.Exception(ex)
                Throw
            Catch ex As Exception
                ta.Exception(ex)
                ' Uses the same wrapping as the update methods, with a GetDataRow prefix so the
                ' caller can tell which operation failed.
                Throw New ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            ' The return sits after the Try, so it is reached only when no exception occurred.
            Return drResult
        End Using
    End Function
#End Region

End Class
