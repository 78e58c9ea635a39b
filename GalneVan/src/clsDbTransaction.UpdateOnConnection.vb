' Rewrites one row of the [Transaction] table, picked by fldTransactionID, through four overloads
' of the shared Update method. Two overloads take every column as a typed argument, one with and
' one without a SqlTransaction. One reads the values from a row object. One builds its SET list
' from SqlParameters supplied by the caller. Each overload builds the UPDATE text, creates a
' SqlCommand on the caller's connection with a 60-second timeout, binds parameters by name and
' runs ExecuteNonQuery. Each wraps its work in a TraceObject, rethrows thread aborts unchanged and
' wraps any other exception in an ApplicationException.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransaction

    ''' <summary>
    ''' Create SQL querystring for updating specific record in database using parameters
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object, which will be used for executing </param>
    ''' <param name="lngfldTransactionID">Value of "fldTransactionID" field, which defines record, which will be updated by this command.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
                             ByVal lngfldTransactionID As Long, _
                             ByVal strfldProductCode As String, _
                             ByVal strfldGradeCode As String, _
                             ByVal blnfldTransactionFresh As Boolean, _
                             ByVal strfldPackageCode As String, _
                             ByVal dtfldTransactionDateTime As DateTime, _
                             ByVal intfldTransactionExpiryOffset As Integer, _
                             ByVal dtfldTransactionExpiryDate As DateTime, _
                             ByVal intfldTransactionPieces As Integer?, _
                             ByVal decfldTransactionNetWeight As Decimal, _
                             ByVal blnfldTransactionExport As Boolean, _
                             ByVal shtfldOperatorCode As Int16, _
                             ByVal blnfldTransactionCarton As Boolean, _
                             ByVal lngfldProductEAN As Long?, _
                             ByVal lngfldTransactionStateID As Long?, _
                             ByVal blnfldTransactionSold As Boolean?, _
                             ByVal strfldTransactionPC As String, _
                             ByVal lngfldBatchID As Long?, _
                             ByVal blnfldTrasnactionMark As Boolean?, _
                             ByVal strfldTrasnactionNote As String, _
                             ByVal strfldTransactionSupplier As String, _
                             ByVal decfldTransactionPrice As Decimal?, _
                             ByVal strfldTransactionCustomer As String, _
                             ByVal decfldTransactionTareWeight As Decimal?, _
                             ByVal strfldExternalSerial As String, _
                             ByVal blnfldIsProcessed As Boolean?, _
                             ByVal decfldTransactionActualWeight As Decimal?)
        'Track function execution time by using Using statement
        Using tcTrace As New TraceObject()
            ' The Try sits inside the Using for tcTrace so that both Catch blocks can still report
            ' through the trace object before it is disposed. The connection is neither opened nor
            ' closed here, so the caller must pass one that is already open and keeps ownership of
            ' it.
            Try
                ' Nothing is returned. The affected-row count from ExecuteNonQuery is discarded,
                ' so an id that matches no row finishes without any error.
                Dim strSQL As String
                ' The statement sets all 26 columns and selects the row only by fldTransactionID,
                ' so each call overwrites every one of them. Arguments for columns that should not
                ' change must carry their current values. Each @name must match the name used in
                ' Parameters.Add below character for character, including the fldTrasnactionMark
                ' and fldTrasnactionNote spellings.
                strSQL = "UPDATE [Transaction]" + _
                         " SET [fldProductCode] = @fldProductCode" + _
                         ", [fldGradeCode] = @fldGradeCode" + _
                         ", [fldTransactionFresh] = @fldTransactionFresh" + _
                         ", [fldPackageCode] = @fldPackageCode" + _
                         ", [fldTransactionDateTime] = @fldTransactionDateTime" + _
                         ", [fldTransactionExpiryOffset] = @fldTransactionExpiryOffset" + _
                         ", [fldTransactionExpiryDate] = @fldTransactionExpiryDate" + _
                         ", [fldTransactionPieces] = @fldTransactionPieces" + _
                         ", [fldTransactionNetWeight] = @fldTransactionNetWeight" + _
                         ", [fldTransactionExport] = @fldTransactionExport" + _
                         ", [fldOperatorCode] = @fldOperatorCode" + _
                         ", [fldTransactionCarton] = @fldTransactionCarton" + _
                         ", [fldProductEAN] = @fldProductEAN" + _
                         ", [fldTransactionStateID] = @fldTransactionStateID" + _
                         ", [fldTransactionSold] = @fldTransactionSold" + _
                         ", [fldTransactionPC] = @fldTransactionPC" + _
                         ", [fldBatchID] = @fldBatchID" + _
                         ", [fldTrasnactionMark] = @fldTrasnactionMark" + _
                         ", [fldTrasnactionNote] = @fldTrasnactionNote" + _
                         ", [fldTransactionSupplier] = @fldTransactionSupplier" + _
                         ", [fldTransactionPrice] = @fldTransactionPrice" + _
                         ", [fldTransactionCustomer] = @fldTransactionCustomer" + _
                         ", [fldTransactionTareWeight] = @fldTransactionTareWeight" + _
                         ", [fldExternalSerial] = @fldExternalSerial" + _
                         ", [fldIsProcessed] = @fldIsProcessed" + _
                         ", [fldTransactionActualWeight] = @fldTransactionActualWeight" + _
                         " WHERE [fldTransactionID] = @fldTransactionID"
                ' create command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The timeout is in seconds and covers only the ExecuteNonQuery of this
                    ' command; it does not change any setting on scConnection.
                    scCommand.CommandTimeout = 60
                    ' SqlClient binds parameters by name, so these Add calls need not follow the
                    ' order of the SET list. A name used in strSQL but never added makes the
                    ' server reject the statement for an unsupplied parameter.
                    scCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                    ' No Size is set on VarChar parameters, so SqlClient takes the length from the
                    ' string value when the command runs.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    scCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                    ' A Bit parameter sends True as 1 and False as 0.
                    scCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                    scCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                    ' The SQL datetime type has a narrower range and coarser time resolution than
                    ' .NET DateTime. A value outside that range fails when the command runs and
                    ' reaches the caller inside the ApplicationException below.
                    scCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                    scCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                    scCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                    ' Optional columns all follow this pattern: a Nullable without a value is sent
                    ' as DBNull.Value, which writes SQL NULL. For example, intfldTransactionPieces
                    ' = Nothing stores NULL, while a value of 12 stores 12.
                    If Not intfldTransactionPieces.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Assigning the Nullable to the Object-typed Value boxes the underlying
                        ' Integer, so the parameter receives the plain number 12, not a Nullable
                        ' wrapper.
                        scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                    End If
                    ' The money SQL type keeps four decimal places, so finer fractions of the net
                    ' weight are not kept by this parameter.
                    scCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                    scCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                    ' Int16 and smallint share the range -32768 to 32767, so every operator code
                    ' that fits the argument also fits the parameter.
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
                    ' The EAN travels as a 64-bit BigInt; no value means NULL.
                    If Not lngfldProductEAN.HasValue Then
                        scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                    End If
                    ' The state id, like the EAN, is optional and becomes NULL when it has no
                    ' value.
                    If Not lngfldTransactionStateID.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    End If
                    ' A Boolean? has three outcomes here: no value writes NULL, True writes 1 and
                    ' False writes 0.
                    If Not blnfldTransactionSold.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                    End If
                    ' Strings are tested with Is Nothing instead of HasValue. Only Nothing becomes
                    ' NULL; any other string, including one with no characters, is written as
                    ' given.
                    If strfldTransactionPC Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                    End If
                    If Not lngfldBatchID.HasValue Then
                        scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                    End If
                    ' The column and parameter names keep the fldTrasnaction spelling; changing it
                    ' on one side only breaks the binding.
                    If Not blnfldTrasnactionMark.HasValue Then
                        scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                    End If
                    If strfldTrasnactionNote Is Nothing Then
                        scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                    End If
                    If strfldTransactionSupplier Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                    End If
                    ' Price has no value → NULL; otherwise the decimal is sent as money, with the
                    ' same four-place limit as the net weight.
                    If Not decfldTransactionPrice.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                    End If
                    If strfldTransactionCustomer Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                    End If
                    If Not decfldTransactionTareWeight.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                    End If
                    ' This string goes as NVarChar, so it is sent as Unicode text, while the other
                    ' string parameters are sent as non-Unicode VarChar.
                    If strfldExternalSerial Is Nothing Then
                        scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                    End If
                    If Not blnfldIsProcessed.HasValue Then
                        scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = blnfldIsProcessed
                    End If
                    ' The actual weight uses Decimal, not the Money used for the other weights.
                    ' With no Precision or Scale set, SqlClient takes both from the value, so
                    ' 12.345 goes out with scale 3.
                    If Not decfldTransactionActualWeight.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        ' This is the last binding; all 27 names in strSQL, the key plus 26
                        ' columns, now have a parameter before ExecuteNonQuery runs.
                        scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = decfldTransactionActualWeight
                    End If

                    ' execute query
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrException As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, not wrapped. The runtime raises
                ' a ThreadAbortException again at the end of any catch block anyway, so wrapping
                ' it would not stop the abort.
                tcTrace.Exception(thrException)
                ' Throw without an operand keeps the original exception and its stack trace.
                Throw
            Catch Exception As Exception
                ' Any other failure lands here, such as a closed connection, a timeout, a
                ' conversion error or a server error. The trace object receives the original
                ' before it is wrapped.
                tcTrace.Exception(Exception)
                ' The new message puts the method and table name before the original message and
                ' keeps the original as InnerException, so SqlException details remain reachable
                ' there.
                Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " + Exception.Message, Exception)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create SQL querystring for updating specific record in database using field with value from DataRow object
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object, which will be used for executing </param>
    ''' <param name="drRow">DataRow object, from which values will be taken for this SQL command.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDbTransaction.clsDrTransaction)
        'Track function execution time by using Using statement
        Using tcTrace As New TraceObject()
            ' The flow matches the typed overload, but the values come from drRow through the
            ' FieldName constants on clsDbTransaction, so those constants must name columns the
            ' row holds.
            Try
                ' The row overload builds its statement the same way, and its result is also only
                ' a side effect on the table; nothing is written back into drRow.
                Dim strSQL As String
                ' The text is identical to the other two full-row overloads. A column added to or
                ' removed from one must change in all three, together with its parameter binding.
                strSQL = "UPDATE [Transaction]" + _
                         " SET [fldProductCode] = @fldProductCode" + _
                         ", [fldGradeCode] = @fldGradeCode" + _
                         ", [fldTransactionFresh] = @fldTransactionFresh" + _
                         ", [fldPackageCode] = @fldPackageCode" + _
                         ", [fldTransactionDateTime] = @fldTransactionDateTime" + _
                         ", [fldTransactionExpiryOffset] = @fldTransactionExpiryOffset" + _
                         ", [fldTransactionExpiryDate] = @fldTransactionExpiryDate" + _
                         ", [fldTransactionPieces] = @fldTransactionPieces" + _
                         ", [fldTransactionNetWeight] = @fldTransactionNetWeight" + _
                         ", [fldTransactionExport] = @fldTransactionExport" + _
                         ", [fldOperatorCode] = @fldOperatorCode" + _
                         ", [fldTransactionCarton] = @fldTransactionCarton" + _
                         ", [fldProductEAN] = @fldProductEAN" + _
                         ", [fldTransactionStateID] = @fldTransactionStateID" + _
                         ", [fldTransactionSold] = @fldTransactionSold" + _
                         ", [fldTransactionPC] = @fldTransactionPC" + _
                         ", [fldBatchID] = @fldBatchID" + _
                         ", [fldTrasnactionMark] = @fldTrasnactionMark" + _
                         ", [fldTrasnactionNote] = @fldTrasnactionNote" + _
                         ", [fldTransactionSupplier] = @fldTransactionSupplier" + _
                         ", [fldTransactionPrice] = @fldTransactionPrice" + _
                         ", [fldTransactionCustomer] = @fldTransactionCustomer" + _
                         ", [fldTransactionTareWeight] = @fldTransactionTareWeight" + _
                         ", [fldExternalSerial] = @fldExternalSerial" + _
                         ", [fldIsProcessed] = @fldIsProcessed" + _
                         ", [fldTransactionActualWeight] = @fldTransactionActualWeight" + _
                         " WHERE [fldTransactionID] = @fldTransactionID"
                ' create command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The row overload uses the same 60-second limit as the other overloads.
                    scCommand.CommandTimeout = 60
                    ' The key is read from the same row that supplies the new values, so the row
                    ' must carry the id of the record to overwrite.
                    scCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = drRow(clsDbTransaction.FieldNamefldTransactionID)
                    ' Values go from the row into Value as Object with no HasValue or Nothing
                    ' tests, so nulls reach SQL in whatever form the row holds them. A value that
                    ' cannot convert to the SqlDbType given here fails when the command runs.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(clsDbTransaction.FieldNamefldProductCode)
                    scCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(clsDbTransaction.FieldNamefldGradeCode)
                    scCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(clsDbTransaction.FieldNamefldTransactionFresh)
                    scCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(clsDbTransaction.FieldNamefldPackageCode)
                    scCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(clsDbTransaction.FieldNamefldTransactionDateTime)
                    scCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(clsDbTransaction.FieldNamefldTransactionExpiryOffset)
                    scCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(clsDbTransaction.FieldNamefldTransactionExpiryDate)
                    ' Unlike the typed overloads, Pieces has no branch here; the row's value, null
                    ' or not, is bound directly.
                    scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(clsDbTransaction.FieldNamefldTransactionPieces)
                    ' The row's net weight is bound as money, so the four-decimal limit applies
                    ' here too.
                    scCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow(clsDbTransaction.FieldNamefldTransactionNetWeight)
                    scCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow(clsDbTransaction.FieldNamefldTransactionExport)
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(clsDbTransaction.FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow(clsDbTransaction.FieldNamefldTransactionCarton)
                    ' The EAN, state id and batch id are bound as BigInt, so the row's values must
                    ' convert to a 64-bit integer.
                    scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow(clsDbTransaction.FieldNamefldProductEAN)
                    scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(clsDbTransaction.FieldNamefldTransactionStateID)
                    scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow(clsDbTransaction.FieldNamefldTransactionSold)
                    ' VarChar parameters bound from the row also take their size from the value at
                    ' execution.
                    scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow(clsDbTransaction.FieldNamefldTransactionPC)
                    scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow(clsDbTransaction.FieldNamefldBatchID)
                    scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow(clsDbTransaction.FieldNamefldTrasnactionMark)
                    scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow(clsDbTransaction.FieldNamefldTrasnactionNote)
                    scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow(clsDbTransaction.FieldNamefldTransactionSupplier)
                    scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(clsDbTransaction.FieldNamefldTransactionPrice)
                    scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(clsDbTransaction.FieldNamefldTransactionCustomer)
                    scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(clsDbTransaction.FieldNamefldTransactionTareWeight)
                    ' The external serial is Unicode NVarChar here as well, matching the other
                    ' overloads.
                    scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(clsDbTransaction.FieldNamefldExternalSerial)
                    scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = drRow(clsDbTransaction.FieldNamefldIsProcessed)
                    ' The Decimal parameter again has no Precision or Scale, so both follow the
                    ' value read from the row.
                    scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = drRow(clsDbTransaction.FieldNamefldTransactionActualWeight)

                    ' execute query
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrException As System.Threading.ThreadAbortException
                ' The thread-abort handling matches the first overload: the exception is logged,
                ' then rethrown as is.
                tcTrace.Exception(thrException)
                ' Rethrowing keeps the abort's original stack trace.
                Throw
            Catch Exception As Exception
                ' Failures reading drRow and failures on the server both arrive here, because the
                ' row is read inside the Try.
                tcTrace.Exception(Exception)
                ' The wrapped message is the same in every overload, so it does not show which
                ' overload failed; the inner exception's stack trace does.
                Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " + Exception.Message, Exception)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create SQL querystring for updating specific record in database using customized parameters
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object, which will be used for executing </param>
    ''' <param name="lngfldTransactionID">Value of "fldTransactionID" field, which defines record, which will be updated by this command.</param>
    ''' <param name="aspParams">Array of customized SQL parameters. Each parameter name must start with "@"; the name without "@" is used as field name.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
                             ByVal lngfldTransactionID As Long, _
                             ByVal ParamArray aspParams As SqlClient.SqlParameter())
        'Track function execution time by using Using statement
        Using tcTrace As New TraceObject()
            ' strSQL is built from the supplied parameters instead of a fixed list, so only the
            ' columns the caller names are changed; all others keep their stored values.
            Dim strSQL As String
            ' The list holds one "[column] = @name" fragment per parameter, in the order the
            ' caller passed them.
            Dim lstFields As New List(Of String)

            ' Name checking, SQL building and execution all sit in one Try, so a bad name is
            ' reported the same way as a database error.
            Try
                ' An empty ParamArray leaves lstFields empty and produces "SET  WHERE", which the
                ' server rejects. That error comes back wrapped like any other.
                For Each spParameter As SqlParameter In aspParams
                    ' All names are checked before the command is created, so one bad name stops
                    ' the call before anything is sent to the server.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        ' This exception is thrown inside the Try, so the general Catch below
                        ' wraps it again. The caller sees the "Error updating record" prefix
                        ' followed by this message, with this exception as InnerException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParameter.ParameterName)
                    Else
                        ' TrimStart removes every leading '@', so "@fldGradeCode" becomes
                        ' "[fldGradeCode] = @fldGradeCode". Because the column name comes from the
                        ' parameter name, each parameter must be named after the column it sets.
                        lstFields.Add("[" + spParameter.ParameterName.TrimStart("@"c) + "]" + " = " + spParameter.ParameterName)
                    End If
                Next

                ' With parameters @fldGradeCode and @fldIsProcessed, the result is "UPDATE
                ' [Transaction] SET [fldGradeCode] = @fldGradeCode, [fldIsProcessed] =
                ' @fldIsProcessed WHERE [fldTransactionID] = @fldTransactionID".
                strSQL = "UPDATE [Transaction]" + " SET " + String.Join(", ", lstFields.ToArray()) + " WHERE [fldTransactionID]" + " = @fldTransactionID"

                ' create command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The custom-parameter overload keeps the same 60-second limit as the
                    ' fixed-column overloads.
                    scCommand.CommandTimeout = 60
                    ' The method adds the key parameter itself, so callers pass only the columns
                    ' to set.
                    scCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                    ' The supplied parameters are used exactly as built, with their own SqlDbType,
                    ' Size and Value. SqlClient lets a SqlParameter belong to only one collection,
                    ' so a parameter still held by another command's collection is rejected with
                    ' an ArgumentException.
                    scCommand.Parameters.AddRange(aspParams)

                    ' execute query
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrException As System.Threading.ThreadAbortException
                ' Here too a thread abort is reported and passed on unchanged.
                tcTrace.Exception(thrException)
                ' The abort continues with its original stack trace.
                Throw
            Catch Exception As Exception
                ' This also catches the missing-'@' ApplicationException thrown above, so it is
                ' wrapped a second time.
                tcTrace.Exception(Exception)
                ' The message format matches the other overloads, so callers can handle all of
                ' them the same way.
                Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " + Exception.Message, Exception)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create SQL querystring for updating specific record in database using SQL transaction and parameters
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object, which will be used for executing </param>
    ''' <param name="stTransaction">SqlTransaction object, which will be used for executing </param>
    ''' <param name="lngfldTransactionID">Value of "fldTransactionID" field, which defines record, which will be updated by this command.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
                             ByVal stTransaction As SqlClient.SqlTransaction, _
                             ByVal lngfldTransactionID As Long, _
                             ByVal strfldProductCode As String, _
                             ByVal strfldGradeCode As String, _
                             ByVal blnfldTransactionFresh As Boolean, _
                             ByVal strfldPackageCode As String, _
                             ByVal dtfldTransactionDateTime As DateTime, _
                             ByVal intfldTransactionExpiryOffset As Integer, _
                             ByVal dtfldTransactionExpiryDate As DateTime, _
                             ByVal intfldTransactionPieces As Integer?, _
                             ByVal decfldTransactionNetWeight As Decimal, _
                             ByVal blnfldTransactionExport As Boolean, _
                             ByVal shtfldOperatorCode As Int16, _
                             ByVal blnfldTransactionCarton As Boolean, _
                             ByVal lngfldProductEAN As Long?, _
                             ByVal lngfldTransactionStateID As Long?, _
                             ByVal blnfldTransactionSold As Boolean?, _
                             ByVal strfldTransactionPC As String, _
                             ByVal lngfldBatchID As Long?, _
                             ByVal blnfldTrasnactionMark As Boolean?, _
                             ByVal strfldTrasnactionNote As String, _
                             ByVal strfldTransactionSupplier As String, _
                             ByVal decfldTransactionPrice As Decimal?, _
                             ByVal strfldTransactionCustomer As String, _
                             ByVal decfldTransactionTareWeight As Decimal?, _
                             ByVal strfldExternalSerial As String, _
                             ByVal blnfldIsProcessed As Boolean?, _
                             ByVal decfldTransactionActualWeight As Decimal?)
        'Track function execution time by using Using statement
        Using tcTrace As New TraceObject()
            ' This overload differs from the first only in passing stTransaction to the
            ' SqlCommand, so the update runs inside the caller's transaction. Commit and rollback
            ' stay with the caller. SqlClient rejects a command without its Transaction set while
            ' the connection has a pending local transaction, so updates made during one must use
            ' this overload. stTransaction must belong to scConnection.
            Try
                ' The statement text is kept in a local and used only for the command below.
                Dim strSQL As String
                ' The text is the same as in the first overload, so any column change must be made
                ' in both, and in the row overload too.
                strSQL = "UPDATE [Transaction]" + _
                         " SET [fldProductCode] = @fldProductCode" + _
                         ", [fldGradeCode] = @fldGradeCode" + _
                         ", [fldTransactionFresh] = @fldTransactionFresh" + _
                         ", [fldPackageCode] = @fldPackageCode" + _
                         ", [fldTransactionDateTime] = @fldTransactionDateTime" + _
                         ", [fldTransactionExpiryOffset] = @fldTransactionExpiryOffset" + _
                         ", [fldTransactionExpiryDate] = @fldTransactionExpiryDate" + _
                         ", [fldTransactionPieces] = @fldTransactionPieces" + _
                         ", [fldTransactionNetWeight] = @fldTransactionNetWeight" + _
                         ", [fldTransactionExport] = @fldTransactionExport" + _
                         ", [fldOperatorCode] = @fldOperatorCode" + _
                         ", [fldTransactionCarton] = @fldTransactionCarton" + _
                         ", [fldProductEAN] = @fldProductEAN" + _
                         ", [fldTransactionStateID] = @fldTransactionStateID" + _
                         ", [fldTransactionSold] = @fldTransactionSold" + _
                         ", [fldTransactionPC] = @fldTransactionPC" + _
                         ", [fldBatchID] = @fldBatchID" + _
                         ", [fldTrasnactionMark] = @fldTrasnactionMark" + _
                         ", [fldTrasnactionNote] = @fldTrasnactionNote" + _
                         ", [fldTransactionSupplier] = @fldTransactionSupplier" + _
                         ", [fldTransactionPrice] = @fldTransactionPrice" + _
                         ", [fldTransactionCustomer] = @fldTransactionCustomer" + _
                         ", [fldTransactionTareWeight] = @fldTransactionTareWeight" + _
                         ", [fldExternalSerial] = @fldExternalSerial" + _
                         ", [fldIsProcessed] = @fldIsProcessed" + _
                         ", [fldTransactionActualWeight] = @fldTransactionActualWeight" + _
                         " WHERE [fldTransactionID] = @fldTransactionID"
                ' create command object
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout applies to this statement only; it does not limit the
                    ' surrounding transaction.
                    scCommand.CommandTimeout = 60
                    ' Parameters bind by name here exactly as in the first overload.
                    scCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    scCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                    scCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                    scCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                    scCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                    scCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                    scCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                    ' No Pieces value → DBNull.Value → NULL, the same mapping as in the first
                    ' overload.
                    If Not intfldTransactionPieces.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                    End If
                    ' The net weight is sent as money with four decimal places, the same as in the
                    ' first overload.
                    scCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                    scCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                    ' The smallint parameter accepts the full Int16 range of the argument.
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
                    If Not lngfldProductEAN.HasValue Then
                        scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                    End If
                    If Not lngfldTransactionStateID.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    End If
                    If Not blnfldTransactionSold.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                    End If
                    ' Only Nothing becomes NULL for the strings; other strings are stored as
                    ' given.
                    If strfldTransactionPC Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                    End If
                    If Not lngfldBatchID.HasValue Then
                        scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                    End If
                    If Not blnfldTrasnactionMark.HasValue Then
                        scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                    End If
                    If strfldTrasnactionNote Is Nothing Then
                        scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                    End If
                    If strfldTransactionSupplier Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                    End If
                    If Not decfldTransactionPrice.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                    End If
                    If strfldTransactionCustomer Is Nothing Then
                        scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                    End If
                    If Not decfldTransactionTareWeight.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                    End If
                    ' The external serial is again the one Unicode NVarChar parameter.
                    If strfldExternalSerial Is Nothing Then
                        scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                    End If
                    If Not blnfldIsProcessed.HasValue Then
                        scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = blnfldIsProcessed
                    End If
                    ' The actual weight is Decimal with precision and scale taken from the value,
                    ' the same as in the first overload.
                    If Not decfldTransactionActualWeight.HasValue Then
                        scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = decfldTransactionActualWeight
                    End If

                    ' execute query
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrException As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown; this method does not roll back
                ' stTransaction.
                tcTrace.Exception(thrException)
                ' The transaction is left as it is, so the caller decides whether to roll it back.
                Throw
            Catch Exception As Exception
                ' No rollback happens here either; the caller that owns stTransaction must end it
                ' after catching the wrapped exception.
                tcTrace.Exception(Exception)
                ' The original exception stays in InnerException, so a caller can tell a server
                ' error from a conversion or timeout failure before ending the transaction.
                Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " + Exception.Message, Exception)
            End Try
        End Using
    End Sub

End Class
