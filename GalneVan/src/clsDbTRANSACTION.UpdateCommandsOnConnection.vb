' Writes one row of the TRANSACTION table back to SQL Server by its fldTransactionID. Four Update
' overloads differ only in where the values come from and whether a SqlTransaction is attached.
' Three of them send one fixed UPDATE that overwrites all 24 non-key columns. The ParamArray
' overload builds its SET list from the parameters the caller hands in, so it touches only those
' columns. No overload opens or closes the connection, so the caller must pass an open
' SqlConnection and keeps ownership of it. Each overload runs inside a modPerformance.TraceObject,
' reports failures to it and rethrows them in the same ApplicationException wrapper, but lets
' ThreadAbortException through unwrapped.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION

    ''' <summary>Updates a record in the TRANSACTION table.</summary>
    Friend Shared Sub Update(scConnection As SqlConnection,
                lngfldTransactionID As Int64,
                strfldProductCode As String,
                strfldGradeCode As String,
                blnfldTransactionFresh As Boolean,
                strfldPackageCode As String,
                dtfldTransactionDateTime As Date,
                intfldTransactionExpiryOffset As Int32,
                dtfldTransactionExpiryDate As Date,
                intfldTransactionPieces As Nullable(Of Int32),
                decfldTransactionNetWeight As Decimal,
                blnfldTransactionExport As Boolean,
                shtfldOperatorCode As Int16,
                blnfldTransactionCarton As Boolean,
                lngfldProductEAN As Nullable(Of Int64),
                lngfldTransactionStateID As Nullable(Of Int64),
                blnfldTransactionSold As Nullable(Of Boolean),
                strfldTransactionPC As String,
                lngfldBatchID As Nullable(Of Int64),
                blnfldTrasnactionMark As Nullable(Of Boolean),
                strfldTrasnactionNote As String,
                strfldTransactionSupplier As String,
                decfldTransactionTareWeight As Nullable(Of Decimal),
                decfldTransactionPrice As Nullable(Of Decimal),
                strfldTransactionCustomer As String,
                strfldExternalSerial As String)
        ' The tracer is disposed when the Using block ends, on success or failure. Because the Try
        ' sits inside the Using, the tracer is still alive when the Catch blocks call its
        ' Exception method.
        Using objPerformanceTracer As New modPerformance.TraceObject()
            ' Only failures raised inside this Try, from building the command to executing it,
            ' reach the tracer and the wrapper. A failure while creating the tracer itself escapes
            ' unwrapped.
            Try
                ' The SQL text is a constant and every value travels as a named parameter, so the
                ' statement string is the same on every call. Each @name here must match exactly
                ' one Parameters.Add below. A placeholder without a matching parameter makes SQL
                ' Server reject the batch, which then surfaces as the wrapped
                ' ApplicationException.
                Const strEXCLUDE_QUERY As String = "UPDATE [TRANSACTION] SET " &
                                                   "[fldProductCode] = @fldProductCode, " &
                                                   "[fldGradeCode] = @fldGradeCode, " &
                                                   "[fldTransactionFresh] = @fldTransactionFresh, " &
                                                   "[fldPackageCode] = @fldPackageCode, " &
                                                   "[fldTransactionDateTime] = @fldTransactionDateTime, " &
                                                   "[fldTransactionExpiryOffset] = @fldTransactionExpiryOffset, " &
                                                   "[fldTransactionExpiryDate] = @fldTransactionExpiryDate, " &
                                                   "[fldTransactionPieces] = @fldTransactionPieces, " &
                                                   "[fldTransactionNetWeight] = @fldTransactionNetWeight, " &
                                                   "[fldTransactionExport] = @fldTransactionExport, " &
                                                   "[fldOperatorCode] = @fldOperatorCode, " &
                                                   "[fldTransactionCarton] = @fldTransactionCarton, " &
                                                   "[fldProductEAN] = @fldProductEAN, " &
                                                   "[fldTransactionStateID] = @fldTransactionStateID, " &
                                                   "[fldTransactionSold] = @fldTransactionSold, " &
                                                   "[fldTransactionPC] = @fldTransactionPC, " &
                                                   "[fldBatchID] = @fldBatchID, " &
                                                   "[fldTrasnactionMark] = @fldTrasnactionMark, " &
                                                   "[fldTrasnactionNote] = @fldTrasnactionNote, " &
                                                   "[fldTransactionSupplier] = @fldTransactionSupplier, " &
                                                   "[fldTransactionTareWeight] = @fldTransactionTareWeight, " &
                                                   "[fldTransactionPrice] = @fldTransactionPrice, " &
                                                   "[fldTransactionCustomer] = @fldTransactionCustomer, " &
                                                   "[fldExternalSerial] = @fldExternalSerial " &
                                                   "WHERE [fldTransactionID] = @fldTransactionID"

                ' No SqlTransaction is passed here. SqlClient refuses to run such a command while
                ' scConnection has a pending local transaction, so that case needs the overload
                ' taking stTransaction further down.
                Using cmCommand As New SqlCommand(strEXCLUDE_QUERY, scConnection)
                    ' CommandTimeout is in seconds. An UPDATE still waiting after 5 seconds, for
                    ' example one blocked by another session's lock, is cancelled with a
                    ' SqlException, and the generic Catch reports it.
                    cmCommand.CommandTimeout = 5
                    ' Parameters are matched to the SQL by name, not by position, so the key can
                    ' be added first even though it appears last in the statement.
                    cmCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                    ' The product, grade and package codes are assigned without a Nothing check,
                    ' unlike the optional strings further down, so they are sent exactly as the
                    ' caller passes them. VarChar sends non-Unicode text, so characters outside
                    ' the database code page may not be stored as given.
                    cmCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                    ' Bit accepts the Boolean directly: True is stored as 1 and False as 0.
                    cmCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                    cmCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                    ' SqlDbType.DateTime maps to SQL datetime. That type rounds times to steps of
                    ' about 3 ms and cannot hold values as early as Date.MinValue, so an
                    ' unassigned Date argument fails at execution instead of being stored.
                    cmCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                    cmCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                    cmCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate

                    ' A Nullable with no value compares as Nothing. It is replaced by DBNull.Value
                    ' because SqlClient does not write NULL for a plain Nothing value. When
                    ' HasValue is True the boxed Int32 is sent, so 12 pieces arrive as 12.
                    If intfldTransactionPieces Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                    End If

                    ' Money keeps four decimal places, so a net weight of 1.23456 is stored with
                    ' only four digits after the point. The same applies to tare weight and price
                    ' below.
                    cmCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                    cmCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                    ' SmallInt matches the Int16 argument, so every operator code from -32768 to
                    ' 32767 fits without conversion.
                    cmCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton

                    ' This and the following optional fields follow the same pattern: a missing
                    ' value becomes DBNull.Value and the column is set to SQL NULL, not left
                    ' unchanged. The statement always writes every listed column.
                    If lngfldProductEAN Is Nothing Then
                        cmCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                    End If

                    If lngfldTransactionStateID Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    End If

                    ' The nullable Boolean has three states here: True and False become bit 1 and
                    ' 0, and no value becomes NULL.
                    If blnfldTransactionSold Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                    End If

                    ' Strings are tested with Is Nothing, not String.IsNullOrEmpty. An empty
                    ' string is therefore written as an empty VarChar value, and only Nothing
                    ' becomes NULL.
                    If strfldTransactionPC Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                    End If

                    If lngfldBatchID Is Nothing Then
                        cmCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                    End If

                    If blnfldTrasnactionMark Is Nothing Then
                        cmCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                    End If

                    If strfldTrasnactionNote Is Nothing Then
                        cmCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                    End If

                    If strfldTransactionSupplier Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                    End If

                    If decfldTransactionTareWeight Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                    End If

                    If decfldTransactionPrice Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                    End If

                    If strfldTransactionCustomer Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                    End If

                    ' NVarChar keeps Unicode text. fldExternalSerial is the only column in this
                    ' statement sent that way; every other string goes as VarChar.
                    If strfldExternalSerial Is Nothing Then
                        cmCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                    End If

                    ' The affected-row count returned by ExecuteNonQuery is discarded. An ID that
                    ' matches no row updates zero rows and the method returns normally.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                ' This Catch comes first because Catch clauses are tried in order; otherwise the
                ' general handler below would wrap the abort. The abort is still passed to the
                ' tracer, and the bare Throw rethrows the original exception with its stack trace.
                objPerformanceTracer.Exception(exError)
                Throw
            Catch exError As Exception
                ' Any other failure is reported to the tracer and then wrapped: server errors,
                ' timeouts, or a connection that was never opened. The caller sees the fixed
                ' prefix followed by the original Message, and the original exception stays
                ' reachable as InnerException.
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.Update: Error updating record in table ""TRANSACTION"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>Updates a record in the TRANSACTION table.</summary>
    Friend Shared Sub Update(scConnection As SqlConnection,
                drRow As clsDbTRANSACTION.clsDrTRANSACTION)
        ' Same traced, wrapped-exception structure as the typed overload, but every value is read
        ' from a row object instead of from arguments.
        Using objPerformanceTracer As New modPerformance.TraceObject()
            Try
                ' This statement text is identical to the other two full-column overloads. A
                ' column added or renamed has to change in all three constants and in each
                ' parameter list.
                Const strEXCLUDE_QUERY As String = "UPDATE [TRANSACTION] SET " &
                                                   "[fldProductCode] = @fldProductCode, " &
                                                   "[fldGradeCode] = @fldGradeCode, " &
                                                   "[fldTransactionFresh] = @fldTransactionFresh, " &
                                                   "[fldPackageCode] = @fldPackageCode, " &
                                                   "[fldTransactionDateTime] = @fldTransactionDateTime, " &
                                                   "[fldTransactionExpiryOffset] = @fldTransactionExpiryOffset, " &
                                                   "[fldTransactionExpiryDate] = @fldTransactionExpiryDate, " &
                                                   "[fldTransactionPieces] = @fldTransactionPieces, " &
                                                   "[fldTransactionNetWeight] = @fldTransactionNetWeight, " &
                                                   "[fldTransactionExport] = @fldTransactionExport, " &
                                                   "[fldOperatorCode] = @fldOperatorCode, " &
                                                   "[fldTransactionCarton] = @fldTransactionCarton, " &
                                                   "[fldProductEAN] = @fldProductEAN, " &
                                                   "[fldTransactionStateID] = @fldTransactionStateID, " &
                                                   "[fldTransactionSold] = @fldTransactionSold, " &
                                                   "[fldTransactionPC] = @fldTransactionPC, " &
                                                   "[fldBatchID] = @fldBatchID, " &
                                                   "[fldTrasnactionMark] = @fldTrasnactionMark, " &
                                                   "[fldTrasnactionNote] = @fldTrasnactionNote, " &
                                                   "[fldTransactionSupplier] = @fldTransactionSupplier, " &
                                                   "[fldTransactionTareWeight] = @fldTransactionTareWeight, " &
                                                   "[fldTransactionPrice] = @fldTransactionPrice, " &
                                                   "[fldTransactionCustomer] = @fldTransactionCustomer, " &
                                                   "[fldExternalSerial] = @fldExternalSerial " &
                                                   "WHERE [fldTransactionID] = @fldTransactionID"

                Using cmCommand As New SqlCommand(strEXCLUDE_QUERY, scConnection)
                    cmCommand.CommandTimeout = 5
                    ' Each value is read through drRow's indexer with a FieldName constant and
                    ' assigned as-is. This overload has no Nothing-to-DBNull step, so whatever the
                    ' row returns for an empty column is what SqlClient receives.
                    cmCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionID)
                    cmCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
                    cmCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
                    cmCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
                    cmCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
                    cmCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
                    cmCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
                    cmCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
                    ' Unlike the typed overloads, optional columns such as pieces, EAN, batch or
                    ' price get no special handling here. They use the same single-line assignment
                    ' as the mandatory fields.
                    cmCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
                    cmCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)
                    cmCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)
                    cmCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)
                    cmCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)
                    cmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
                    cmCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)
                    cmCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)
                    cmCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)
                    cmCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)
                    cmCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)
                    cmCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)
                    cmCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
                    cmCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
                    cmCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
                    ' The declared SqlDbType governs how the row's value is converted. A value
                    ' that cannot convert to that type, such as text in a Bit column, fails at
                    ' ExecuteNonQuery and is reported as the wrapped ApplicationException.
                    cmCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)

                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exError)
                Throw
            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.Update: Error updating record in table ""TRANSACTION"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>Updates a record in the TRANSACTION table.</summary>
    Friend Shared Sub Update(scConnection As SqlConnection,
                lngfldTransactionID As Int64,
                ParamArray aspParams() As SqlParameter)
        ' Partial update: only the columns the caller names are written, and the rest of the row
        ' keeps its stored values.
        Using objPerformanceTracer As New modPerformance.TraceObject()
            Dim strQuery As String
            ' Collects one "[column] = @column" fragment per caller parameter, in the order the
            ' parameters were given.
            Dim lstFields As New List(Of String)

            Try
                ' If aspParams is an explicit Nothing rather than an empty ParamArray, this For
                ' Each throws a NullReferenceException, which the generic Catch wraps.
                For Each spParam As SqlParameter In aspParams
                    ' The check runs inside the Try, so its ApplicationException is caught below
                    ' and wrapped again. The result reads like "clsDbTRANSACTION.Update: Error
                    ' updating record in table "TRANSACTION": Parameter name missing leading '@'.
                    ' Parameter: fldPrice".
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name is the parameter name minus its leading '@', so
                    ' "@fldTransactionPrice" yields "[fldTransactionPrice] =
                    ' @fldTransactionPrice". Parameter names must therefore equal real column
                    ' names. TrimStart removes every leading '@', so "@@x" would produce "[x] =
                    ' @@x".
                    lstFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Two parameters give "... SET [a] = @a, [b] = @b WHERE [fldTransactionID] =
                ' @fldTransactionID". With an empty array the SET list is empty, giving "UPDATE
                ' [TRANSACTION] SET  WHERE ...", which SQL Server rejects as a syntax error, so at
                ' least one parameter is needed.
                strQuery = "UPDATE [TRANSACTION] SET " & String.Join(", ", lstFields.ToArray) & " WHERE [fldTransactionID] = @fldTransactionID"

                ' Unlike the fixed-text overloads, the SQL text here changes with the number and
                ' names of the parameters passed.
                Using cmCommand As New SqlCommand(strQuery, scConnection)
                    cmCommand.CommandTimeout = 5
                    ' The key parameter is added here, so callers should not pass their own
                    ' "@fldTransactionID". It would also add the key column to the SET list and
                    ' leave the command with two parameters of that name.
                    cmCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                    ' AddRange adds the caller's own SqlParameter objects, so their SqlDbType,
                    ' Size and Value are used exactly as set, and a value meant as NULL must
                    ' already be DBNull.Value. A SqlParameter can belong to only one
                    ' SqlParameterCollection at a time, so the same objects cannot go to another
                    ' command while this one holds them.
                    cmCommand.Parameters.AddRange(aspParams)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exError)
                Throw
            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.Update: Error updating record in table ""TRANSACTION"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>Updates a record in the TRANSACTION table.</summary>
    Friend Shared Sub Update(scConnection As SqlConnection,
                stTransaction As SqlTransaction,
                lngfldTransactionID As Int64,
                strfldProductCode As String,
                strfldGradeCode As String,
                blnfldTransactionFresh As Boolean,
                strfldPackageCode As String,
                dtfldTransactionDateTime As Date,
                intfldTransactionExpiryOffset As Int32,
                dtfldTransactionExpiryDate As Date,
                intfldTransactionPieces As Nullable(Of Int32),
                decfldTransactionNetWeight As Decimal,
                blnfldTransactionExport As Boolean,
                shtfldOperatorCode As Int16,
                blnfldTransactionCarton As Boolean,
                lngfldProductEAN As Nullable(Of Int64),
                lngfldTransactionStateID As Nullable(Of Int64),
                blnfldTransactionSold As Nullable(Of Boolean),
                strfldTransactionPC As String,
                lngfldBatchID As Nullable(Of Int64),
                blnfldTrasnactionMark As Nullable(Of Boolean),
                strfldTrasnactionNote As String,
                strfldTransactionSupplier As String,
                decfldTransactionTareWeight As Nullable(Of Decimal),
                decfldTransactionPrice As Nullable(Of Decimal),
                strfldTransactionCustomer As String,
                strfldExternalSerial As String)
        ' Same full-column update as the first overload, but the command is enlisted in the
        ' caller's SqlTransaction. The change becomes permanent only when the caller commits.
        Using objPerformanceTracer As New modPerformance.TraceObject()
            Try
                Const strEXCLUDE_QUERY As String = "UPDATE [TRANSACTION] SET " &
                                                   "[fldProductCode] = @fldProductCode, " &
                                                   "[fldGradeCode] = @fldGradeCode, " &
                                                   "[fldTransactionFresh] = @fldTransactionFresh, " &
                                                   "[fldPackageCode] = @fldPackageCode, " &
                                                   "[fldTransactionDateTime] = @fldTransactionDateTime, " &
                                                   "[fldTransactionExpiryOffset] = @fldTransactionExpiryOffset, " &
                                                   "[fldTransactionExpiryDate] = @fldTransactionExpiryDate, " &
                                                   "[fldTransactionPieces] = @fldTransactionPieces, " &
                                                   "[fldTransactionNetWeight] = @fldTransactionNetWeight, " &
                                                   "[fldTransactionExport] = @fldTransactionExport, " &
                                                   "[fldOperatorCode] = @fldOperatorCode, " &
                                                   "[fldTransactionCarton] = @fldTransactionCarton, " &
                                                   "[fldProductEAN] = @fldProductEAN, " &
                                                   "[fldTransactionStateID] = @fldTransactionStateID, " &
                                                   "[fldTransactionSold] = @fldTransactionSold, " &
                                                   "[fldTransactionPC] = @fldTransactionPC, " &
                                                   "[fldBatchID] = @fldBatchID, " &
                                                   "[fldTrasnactionMark] = @fldTrasnactionMark, " &
                                                   "[fldTrasnactionNote] = @fldTrasnactionNote, " &
                                                   "[fldTransactionSupplier] = @fldTransactionSupplier, " &
                                                   "[fldTransactionTareWeight] = @fldTransactionTareWeight, " &
                                                   "[fldTransactionPrice] = @fldTransactionPrice, " &
                                                   "[fldTransactionCustomer] = @fldTransactionCustomer, " &
                                                   "[fldExternalSerial] = @fldExternalSerial " &
                                                   "WHERE [fldTransactionID] = @fldTransactionID"

                ' stTransaction must have been started on scConnection; SqlClient rejects a
                ' command whose transaction belongs to a different connection.
                Using cmCommand As New SqlCommand(strEXCLUDE_QUERY, scConnection, stTransaction)
                    ' The 5-second limit applies to this statement alone, not to the surrounding
                    ' transaction as a whole.
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                    cmCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                    cmCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                    cmCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                    cmCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                    cmCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                    cmCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate

                    ' Null handling for this and the later optional fields is the same as in the
                    ' first overload: no value becomes DBNull.Value.
                    If intfldTransactionPieces Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                    End If

                    cmCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                    cmCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                    cmCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton

                    If lngfldProductEAN Is Nothing Then
                        cmCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                    End If

                    If lngfldTransactionStateID Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    End If

                    If blnfldTransactionSold Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                    End If

                    If strfldTransactionPC Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                    End If

                    If lngfldBatchID Is Nothing Then
                        cmCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                    End If

                    If blnfldTrasnactionMark Is Nothing Then
                        cmCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                    End If

                    If strfldTrasnactionNote Is Nothing Then
                        cmCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                    End If

                    If strfldTransactionSupplier Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                    End If

                    If decfldTransactionTareWeight Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                    End If

                    If decfldTransactionPrice Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                    End If

                    If strfldTransactionCustomer Is Nothing Then
                        cmCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                    End If

                    ' As in the first overload, fldExternalSerial is the only value sent as
                    ' NVarChar.
                    If strfldExternalSerial Is Nothing Then
                        cmCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                    End If

                    ' The updated row stays locked by stTransaction until the caller commits or
                    ' rolls back, so other sessions touching that row may wait until then.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exError)
                Throw
            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                ' Wrapping the error does not end stTransaction. Rolling back or committing after
                ' a failure is left to the caller.
                Throw New ApplicationException("clsDbTRANSACTION.Update: Error updating record in table ""TRANSACTION"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

End Class
