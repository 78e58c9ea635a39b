' Writes rows of the Transaction table to SQL Server with parameterized commands, in four ways: an
' insert that keeps the caller's own key value, a full update from typed arguments, a full update
' from a row object, and a partial update built from caller-supplied parameters. The insert runs
' on a connection and transaction the caller owns, so it commits or rolls back with the caller's
' other work. Each update opens and closes its own connection from g_strConnectionString, so it
' stays outside any transaction the caller holds. Every method hands a failure to a TraceObject,
' rethrows thread aborts unchanged, and wraps any other error in an ApplicationException that
' keeps the original as inner exception.
Imports Valtatia.Logging
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransaction

    ''' <summary>
    ''' Inserts one row with every column, including fldTransactionID, copied from drRow, so the new
    ''' record keeps the key it already carries instead of getting one generated by the server. The
    ''' caller owns scConnection and stTransaction: the connection must already be open, and the
    ''' insert only becomes permanent when the caller commits. It is not closed or disposed here, so
    ''' several rows can share one transaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbTransaction.clsDrTransaction)
        ' The trace object lives for the whole call and is disposed on every exit path, and both
        ' catch blocks report to it before rethrowing.
        Using pt As New TraceObject
            Try
                ' SQL Server rejects an explicit value for an identity column unless
                ' IDENTITY_INSERT is ON for that table in the session, so the batch turns it on,
                ' inserts, and turns it off again. SQL Server allows only one table per session to
                ' have it ON, so switching it off keeps later work on this connection free to use
                ' the setting. Columns and VALUES placeholders pair up by position, 27 of each, so
                ' any added or removed column must change both lists in the same place. The
                ' literal placeholder names must equal the parameter names built from the
                ' FieldName constants below.
                Dim strQuery As String = _
                    "SET IDENTITY_INSERT [Transaction] ON; INSERT INTO [Transaction] (" & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight]) " & _
                    "VALUES (" & _
                        "@fldTransactionID, " & _
                        "@fldProductCode, " & _
                        "@fldGradeCode, " & _
                        "@fldTransactionFresh, " & _
                        "@fldPackageCode, " & _
                        "@fldTransactionDateTime, " & _
                        "@fldTransactionExpiryOffset, " & _
                        "@fldTransactionExpiryDate, " & _
                        "@fldTransactionPieces, " & _
                        "@fldTransactionNetWeight, " & _
                        "@fldTransactionExport, " & _
                        "@fldOperatorCode, " & _
                        "@fldTransactionCarton, " & _
                        "@fldProductEAN, " & _
                        "@fldTransactionStateID, " & _
                        "@fldTransactionSold, " & _
                        "@fldTransactionPC, " & _
                        "@fldBatchID, " & _
                        "@fldTrasnactionMark, " & _
                        "@fldTrasnactionNote, " & _
                        "@fldTransactionSupplier, " & _
                        "@fldTransactionPrice, " & _
                        "@fldTransactionCustomer, " & _
                        "@fldTransactionTareWeight, " & _
                        "@fldExternalSerial, " & _
                        "@fldIsProcessed, " & _
                        "@fldTransactionActualWeight); SET IDENTITY_INSERT [Transaction] OFF"
                ' The command is bound to the caller's transaction as well as its connection.
                ' SqlClient refuses to execute a command on a connection that has a pending local
                ' transaction unless the command carries that transaction.
                Using cmm As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of 30, before the call gives up
                    ' and throws.
                    cmm.CommandTimeout = 60
                    ' Each value is taken from the row exactly as its indexer returns it, with no
                    ' null mapping as in the typed Update. The declared SqlDbType fixes the server
                    ' type, so a value that cannot convert, such as text for a BigInt, fails at
                    ' execution and reaches the general catch.
                    cmm.Parameters.Add("@" & FieldNamefldTransactionID, SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionID)
                    cmm.Parameters.Add("@" & FieldNamefldProductCode, SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
                    cmm.Parameters.Add("@" & FieldNamefldGradeCode, SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionFresh, SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
                    cmm.Parameters.Add("@" & FieldNamefldPackageCode, SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionDateTime, SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionExpiryOffset, SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionExpiryDate, SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionPieces, SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionNetWeight, SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionExport, SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)
                    cmm.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionCarton, SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)
                    cmm.Parameters.Add("@" & FieldNamefldProductEAN, SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionStateID, SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionSold, SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionPC, SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)
                    cmm.Parameters.Add("@" & FieldNamefldBatchID, SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)
                    cmm.Parameters.Add("@" & FieldNamefldTrasnactionMark, SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)
                    cmm.Parameters.Add("@" & FieldNamefldTrasnactionNote, SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionSupplier, SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionPrice, SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionCustomer, SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
                    cmm.Parameters.Add("@" & FieldNamefldTransactionTareWeight, SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
                    ' This is the only Unicode string parameter; the other string columns are sent
                    ' as VarChar. Changing a column's database type means changing the matching
                    ' SqlDbType here and in every Update.
                    cmm.Parameters.Add("@" & FieldNamefldExternalSerial, SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)
                    cmm.Parameters.Add("@" & FieldNamefldIsProcessed, SqlDbType.Bit).Value = drRow(FieldNamefldIsProcessed)
                    ' Actual weight goes as Decimal while net and tare weight go as Money,
                    ' matching the differing column types, so the two kinds of weight are not
                    ' interchangeable when adding columns.
                    cmm.Parameters.Add("@" & FieldNamefldTransactionActualWeight, SqlDbType.Decimal).Value = drRow(FieldNamefldTransactionActualWeight)
                    ' The affected-row count is discarded. A duplicate key or other constraint
                    ' violation surfaces as a SqlException and is wrapped below.
                    cmm.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is caught ahead of the general handler so it is logged and
                ' rethrown as is. If it reached the general catch instead, it would be wrapped in
                ' an ApplicationException.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' The wrapped message carries the original text and the inner exception keeps the
                ' SqlException details. Callers that roll back on failure see it as the signal to
                ' do so.
                Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row whose fldTransactionID equals lngfldTransactionID
    ''' with the given arguments. Nullable arguments and the optional strings become SQL NULL when
    ''' empty. strfldProductCode, strfldGradeCode and strfldPackageCode have no such mapping, so
    ''' they must not be Nothing. SqlClient treats a parameter whose Value is Nothing as not
    ''' supplied, and the server then rejects the statement.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldTransactionID As Int64, ByVal strfldProductCode As String, ByVal strfldGradeCode As String, 
                                    ByVal blnfldTransactionFresh As Boolean, ByVal strfldPackageCode As String, 
                                    ByVal dtfldTransactionDateTime As DateTime, ByVal intfldTransactionExpiryOffset As Integer, 
                                    ByVal dtfldTransactionExpiryDate As DateTime, ByVal intfldTransactionPieces As Integer?, ByVal decfldTransactionNetWeight As Decimal, 
                                    ByVal blnfldTransactionExport As Boolean, ByVal shtfldOperatorCode As Int16, 
                                    ByVal blnfldTransactionCarton As Boolean, ByVal lngfldProductEAN As Int64?, 
                                    ByVal lngfldTransactionStateID As Int64?, ByVal blnfldTransactionSold As Boolean?, 
                                    ByVal strfldTransactionPC As String, ByVal lngfldBatchID As Int64?, 
                                    ByVal blnfldTrasnactionMark As Boolean?, ByVal strfldTrasnactionNote As String, 
                                    ByVal strfldTransactionSupplier As String, ByVal decfldTransactionPrice As Decimal?, 
                                    ByVal strfldTransactionCustomer As String, ByVal decfldTransactionTareWeight As Decimal?, 
                                    ByVal strfldExternalSerial As String, ByVal blnfldIsProcessed As Boolean?, 
                                    ByVal decfldTransactionActualWeight As Decimal?)

        ' The tracing and error wrapping follow the same pattern as InsertManualKeys.
        Using pt As New TraceObject
            Try
                ' fldTransactionID appears only in the WHERE clause, so the key itself is never
                ' changed. Placeholders are built from the same FieldName constants used when
                ' adding the parameters below, so the names match without repeating literal text.
                Dim strQuery As String = _
                    "UPDATE [Transaction] SET " & _
                        "[fldProductCode] = @" & FieldNamefldProductCode & ", " & _
                        "[fldGradeCode] = @" & FieldNamefldGradeCode & ", " & _
                        "[fldTransactionFresh] = @" & FieldNamefldTransactionFresh & ", " & _
                        "[fldPackageCode] = @" & FieldNamefldPackageCode & ", " & _
                        "[fldTransactionDateTime] = @" & FieldNamefldTransactionDateTime & ", " & _
                        "[fldTransactionExpiryOffset] = @" & FieldNamefldTransactionExpiryOffset & ", " & _
                        "[fldTransactionExpiryDate] = @" & FieldNamefldTransactionExpiryDate & ", " & _
                        "[fldTransactionPieces] = @" & FieldNamefldTransactionPieces & ", " & _
                        "[fldTransactionNetWeight] = @" & FieldNamefldTransactionNetWeight & ", " & _
                        "[fldTransactionExport] = @" & FieldNamefldTransactionExport & ", " & _
                        "[fldOperatorCode] = @" & FieldNamefldOperatorCode & ", " & _
                        "[fldTransactionCarton] = @" & FieldNamefldTransactionCarton & ", " & _
                        "[fldProductEAN] = @" & FieldNamefldProductEAN & ", " & _
                        "[fldTransactionStateID] = @" & FieldNamefldTransactionStateID & ", " & _
                        "[fldTransactionSold] = @" & FieldNamefldTransactionSold & ", " & _
                        "[fldTransactionPC] = @" & FieldNamefldTransactionPC & ", " & _
                        "[fldBatchID] = @" & FieldNamefldBatchID & ", " & _
                        "[fldTrasnactionMark] = @" & FieldNamefldTrasnactionMark & ", " & _
                        "[fldTrasnactionNote] = @" & FieldNamefldTrasnactionNote & ", " & _
                        "[fldTransactionSupplier] = @" & FieldNamefldTransactionSupplier & ", " & _
                        "[fldTransactionPrice] = @" & FieldNamefldTransactionPrice & ", " & _
                        "[fldTransactionCustomer] = @" & FieldNamefldTransactionCustomer & ", " & _
                        "[fldTransactionTareWeight] = @" & FieldNamefldTransactionTareWeight & ", " & _
                        "[fldExternalSerial] = @" & FieldNamefldExternalSerial & ", " & _
                        "[fldIsProcessed] = @" & FieldNamefldIsProcessed & ", " & _
                        "[fldTransactionActualWeight] = @" & FieldNamefldTransactionActualWeight & " " & _
                    "WHERE [fldTransactionID] = @" & FieldNamefldTransactionID
                ' A fresh connection from g_strConnectionString is opened for this one statement
                ' and released by the Using block even when a step throws. The update therefore
                ' commits on its own and takes no part in a transaction the caller may have open
                ' elsewhere.
                Using cnn As New SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmm As New SqlClient.SqlCommand(strQuery, cnn)
                        cmm.CommandTimeout = 60
                        ' The key binds the WHERE clause, so an ID with no matching row updates
                        ' nothing and raises no error.
                        cmm.Parameters.Add("@" & FieldNamefldTransactionID, SqlDbType.BigInt).Value = lngfldTransactionID
                        ' These values are assigned directly. For example, a product code of "" is
                        ' stored as an empty string, while Nothing leaves the parameter without a
                        ' value and the command fails.
                        cmm.Parameters.Add("@" & FieldNamefldProductCode, SqlDbType.VarChar).Value = strfldProductCode
                        cmm.Parameters.Add("@" & FieldNamefldGradeCode, SqlDbType.VarChar).Value = strfldGradeCode
                        cmm.Parameters.Add("@" & FieldNamefldTransactionFresh, SqlDbType.Bit).Value = blnfldTransactionFresh
                        cmm.Parameters.Add("@" & FieldNamefldPackageCode, SqlDbType.VarChar).Value = strfldPackageCode
                        cmm.Parameters.Add("@" & FieldNamefldTransactionDateTime, SqlDbType.DateTime).Value = dtfldTransactionDateTime
                        cmm.Parameters.Add("@" & FieldNamefldTransactionExpiryOffset, SqlDbType.Int).Value = intfldTransactionExpiryOffset
                        cmm.Parameters.Add("@" & FieldNamefldTransactionExpiryDate, SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                        ' A nullable argument without a value is sent as DBNull.Value to store SQL
                        ' NULL. Leaving the Nothing in place would make SqlClient omit the
                        ' parameter value. For example, Nothing for pieces clears the column, and
                        ' 12 stores 12.
                        If Not intfldTransactionPieces.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionPieces, SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionPieces, SqlDbType.Int).Value = intfldTransactionPieces
                        End If
                        ' Net weight is non-nullable here and always gets a value; Money holds
                        ' four decimal places, so a finer fraction is rounded by the server.
                        cmm.Parameters.Add("@" & FieldNamefldTransactionNetWeight, SqlDbType.Money).Value = decfldTransactionNetWeight
                        cmm.Parameters.Add("@" & FieldNamefldTransactionExport, SqlDbType.Bit).Value = blnfldTransactionExport
                        cmm.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = shtfldOperatorCode
                        cmm.Parameters.Add("@" & FieldNamefldTransactionCarton, SqlDbType.Bit).Value = blnfldTransactionCarton
                        If Not lngfldProductEAN.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldProductEAN, SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldProductEAN, SqlDbType.BigInt).Value = lngfldProductEAN
                        End If
                        If Not lngfldTransactionStateID.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionStateID, SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionStateID, SqlDbType.BigInt).Value = lngfldTransactionStateID
                        End If
                        If Not blnfldTransactionSold.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionSold, SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionSold, SqlDbType.Bit).Value = blnfldTransactionSold
                        End If
                        ' Only Nothing becomes NULL. An empty string is a real value and is stored
                        ' as an empty string, so callers wanting NULL must pass Nothing.
                        If strfldTransactionPC Is Nothing Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionPC, SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionPC, SqlDbType.VarChar).Value = strfldTransactionPC
                        End If
                        If Not lngfldBatchID.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldBatchID, SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldBatchID, SqlDbType.BigInt).Value = lngfldBatchID
                        End If
                        If Not blnfldTrasnactionMark.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldTrasnactionMark, SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTrasnactionMark, SqlDbType.Bit).Value = blnfldTrasnactionMark
                        End If
                        If strfldTrasnactionNote Is Nothing Then
                            cmm.Parameters.Add("@" & FieldNamefldTrasnactionNote, SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTrasnactionNote, SqlDbType.VarChar).Value = strfldTrasnactionNote
                        End If
                        If strfldTransactionSupplier Is Nothing Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionSupplier, SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionSupplier, SqlDbType.VarChar).Value = strfldTransactionSupplier
                        End If
                        ' Price, like tare weight below, goes as Money when present and NULL when
                        ' absent, following the same HasValue test as the other nullable
                        ' arguments.
                        If Not decfldTransactionPrice.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionPrice, SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionPrice, SqlDbType.Money).Value = decfldTransactionPrice
                        End If
                        If strfldTransactionCustomer Is Nothing Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionCustomer, SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionCustomer, SqlDbType.VarChar).Value = strfldTransactionCustomer
                        End If
                        If Not decfldTransactionTareWeight.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionTareWeight, SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionTareWeight, SqlDbType.Money).Value = decfldTransactionTareWeight
                        End If
                        ' The external serial is the only Unicode parameter, with the same
                        ' Nothing-to-NULL rule as the other strings.
                        If strfldExternalSerial Is Nothing Then
                            cmm.Parameters.Add("@" & FieldNamefldExternalSerial, SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldExternalSerial, SqlDbType.NVarChar).Value = strfldExternalSerial
                        End If
                        If Not blnfldIsProcessed.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldIsProcessed, SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldIsProcessed, SqlDbType.Bit).Value = blnfldIsProcessed
                        End If
                        ' The last nullable value, sent as Decimal without an explicit precision
                        ' or scale, so the value's own digits decide what is sent.
                        If Not decfldTransactionActualWeight.HasValue Then
                            cmm.Parameters.Add("@" & FieldNamefldTransactionActualWeight, SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            cmm.Parameters.Add("@" & FieldNamefldTransactionActualWeight, SqlDbType.Decimal).Value = decfldTransactionActualWeight
                        End If
                        ' The count of updated rows is ignored, so a caller cannot tell from this
                        ' method whether the ID existed.
                        cmm.ExecuteNonQuery()
                    End Using
                    ' Closing here ends the connection on the normal path; the enclosing Using
                    ' still releases it if ExecuteNonQuery throws.
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are kept separate from the general handler so they keep their type
                ' instead of being wrapped.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' The wrapped message names the Update operation and table; the inner exception
                ' keeps the database error for diagnosis.
                Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs the same full overwrite as the typed overload, but reads every value, including the
    ''' key, from drRow. Nothing is converted, so each column receives exactly what the row holds,
    ''' and it runs on its own connection like the typed overload.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrTransaction)

        ' The same trace-and-wrap structure as the other overloads applies here.
        Using pt As New TraceObject
            Try
                ' The SQL text matches the typed overload character for character, so a column
                ' change must be made in both places.
                Dim strQuery As String = _
                    "UPDATE [Transaction] SET " & _
                        "[fldProductCode] = @" & FieldNamefldProductCode & ", " & _
                        "[fldGradeCode] = @" & FieldNamefldGradeCode & ", " & _
                        "[fldTransactionFresh] = @" & FieldNamefldTransactionFresh & ", " & _
                        "[fldPackageCode] = @" & FieldNamefldPackageCode & ", " & _
                        "[fldTransactionDateTime] = @" & FieldNamefldTransactionDateTime & ", " & _
                        "[fldTransactionExpiryOffset] = @" & FieldNamefldTransactionExpiryOffset & ", " & _
                        "[fldTransactionExpiryDate] = @" & FieldNamefldTransactionExpiryDate & ", " & _
                        "[fldTransactionPieces] = @" & FieldNamefldTransactionPieces & ", " & _
                        "[fldTransactionNetWeight] = @" & FieldNamefldTransactionNetWeight & ", " & _
                        "[fldTransactionExport] = @" & FieldNamefldTransactionExport & ", " & _
                        "[fldOperatorCode] = @" & FieldNamefldOperatorCode & ", " & _
                        "[fldTransactionCarton] = @" & FieldNamefldTransactionCarton & ", " & _
                        "[fldProductEAN] = @" & FieldNamefldProductEAN & ", " & _
                        "[fldTransactionStateID] = @" & FieldNamefldTransactionStateID & ", " & _
                        "[fldTransactionSold] = @" & FieldNamefldTransactionSold & ", " & _
                        "[fldTransactionPC] = @" & FieldNamefldTransactionPC & ", " & _
                        "[fldBatchID] = @" & FieldNamefldBatchID & ", " & _
                        "[fldTrasnactionMark] = @" & FieldNamefldTrasnactionMark & ", " & _
                        "[fldTrasnactionNote] = @" & FieldNamefldTrasnactionNote & ", " & _
                        "[fldTransactionSupplier] = @" & FieldNamefldTransactionSupplier & ", " & _
                        "[fldTransactionPrice] = @" & FieldNamefldTransactionPrice & ", " & _
                        "[fldTransactionCustomer] = @" & FieldNamefldTransactionCustomer & ", " & _
                        "[fldTransactionTareWeight] = @" & FieldNamefldTransactionTareWeight & ", " & _
                        "[fldExternalSerial] = @" & FieldNamefldExternalSerial & ", " & _
                        "[fldIsProcessed] = @" & FieldNamefldIsProcessed & ", " & _
                        "[fldTransactionActualWeight] = @" & FieldNamefldTransactionActualWeight & " " & _
                    "WHERE [fldTransactionID] = @" & FieldNamefldTransactionID
                ' The connection is private to this call, so the update is committed on its own
                ' and runs outside any transaction the caller holds.
                Using cnn As New SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmm As New SqlClient.SqlCommand(strQuery, cnn)
                        cmm.CommandTimeout = 60
                        ' The key is read from the row, so the row must carry the ID of an
                        ' existing record or the statement updates nothing.
                        cmm.Parameters.Add("@" & FieldNamefldTransactionID, SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionID)
                        cmm.Parameters.Add("@" & FieldNamefldProductCode, SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
                        cmm.Parameters.Add("@" & FieldNamefldGradeCode, SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionFresh, SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
                        cmm.Parameters.Add("@" & FieldNamefldPackageCode, SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionDateTime, SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionExpiryOffset, SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionExpiryDate, SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
                        ' Unlike the typed overload there is no HasValue or Is Nothing test here.
                        ' The row's own value, whatever it is, is what the server receives for
                        ' each nullable column.
                        cmm.Parameters.Add("@" & FieldNamefldTransactionPieces, SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionNetWeight, SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionExport, SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)
                        cmm.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionCarton, SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)
                        cmm.Parameters.Add("@" & FieldNamefldProductEAN, SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionStateID, SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionSold, SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionPC, SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)
                        cmm.Parameters.Add("@" & FieldNamefldBatchID, SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)
                        cmm.Parameters.Add("@" & FieldNamefldTrasnactionMark, SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)
                        cmm.Parameters.Add("@" & FieldNamefldTrasnactionNote, SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionSupplier, SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionPrice, SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionCustomer, SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionTareWeight, SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
                        cmm.Parameters.Add("@" & FieldNamefldExternalSerial, SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)
                        cmm.Parameters.Add("@" & FieldNamefldIsProcessed, SqlDbType.Bit).Value = drRow(FieldNamefldIsProcessed)
                        cmm.Parameters.Add("@" & FieldNamefldTransactionActualWeight, SqlDbType.Decimal).Value = drRow(FieldNamefldTransactionActualWeight)
                        ' A zero row count is ignored here as well.
                        cmm.ExecuteNonQuery()
                    End Using
                    ' The explicit close covers the normal path, and the Using block covers
                    ' exceptions.
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' The abort is logged, then rethrown unwrapped.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' Any other failure is wrapped with the same message text as the typed overload,
                ' so the two overloads cannot be told apart from the message alone.
                Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns named by the supplied parameters on the row with key
    ''' lngfldTransactionID. Each parameter's name, minus its leading "@", is used as the column
    ''' name, so callers choose both the columns and their SqlDbType and value. For NULL, a
    ''' parameter's Value must be DBNull.Value.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldTransactionID As Int64, ByVal ParamArray aspParams() As SqlParameter)
        Using pt As New TraceObject
            Dim strQuery As String
            ' This list collects one "[column] = @name" fragment per parameter, in the order the
            ' parameters were passed.
            Dim lstColumns As New List(Of String)
            Try
                ' Names are checked and turned into SET fragments before any connection is opened,
                ' so a bad name fails without touching the database.
                For Each pm As SqlParameter In aspParams
                    ' This exception is raised inside the Try, so it reaches the general catch and
                    ' comes back out wrapped. The final message reads "clsDbTransaction.Update:
                    ' Error updating record…" followed by this text.
                    If Not pm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pm.ParameterName)
                    End If
                    ' TrimStart strips every leading "@", not just one. For example,
                    ' "@fldTransactionSold" yields "[fldTransactionSold] = @fldTransactionSold",
                    ' so the parameter's name must equal the column name with "@" in front.
                    lstColumns.Add("[" & pm.ParameterName.TrimStart("@"c) & "] = " & pm.ParameterName)
                Next
                ' For example, two parameters produce "SET [a] = @a, [b] = @b". With no parameters
                ' the SET list is empty, so the statement is invalid SQL and fails at execution,
                ' wrapped like any other error. The literal "@fldTransactionID" must equal the
                ' name of the key parameter added below.
                strQuery = "UPDATE [Transaction] SET " & Join(lstColumns.ToArray, ", ") & " WHERE [fldTransactionID] = @fldTransactionID"

                ' The connection opened here belongs to this call only, as in the other Update
                ' overloads.
                Using cnn As New SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmm As New SqlClient.SqlCommand(strQuery, cnn)
                        cmm.CommandTimeout = 60
                        ' The key parameter is added by the method itself, so callers pass only
                        ' the columns to change.
                        cmm.Parameters.Add("@" & FieldNamefldTransactionID, SqlDbType.BigInt).Value = lngfldTransactionID
                        ' The caller's SqlParameter objects are added as they are. A SqlParameter
                        ' can belong to only one parameter collection at a time, so passing one
                        ' that is still attached to another command makes AddRange throw.
                        cmm.Parameters.AddRange(aspParams)
                        ' As in the other overloads, a key with no matching row updates nothing
                        ' and raises no error.
                        cmm.ExecuteNonQuery()
                    End Using
                    ' The explicit close covers the normal path, and the enclosing Using releases
                    ' the connection when an exception is thrown.
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Logged, then rethrown without wrapping so the abort keeps its type.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' This also wraps the missing-"@" validation error raised above, so callers see
                ' every failure of this overload as an ApplicationException.
                Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
