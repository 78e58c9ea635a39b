' Writes one SubOperation row over an open SqlConnection, from either loose values or a
' clsDrSubOperation row, with the key either assigned by the server or supplied, and in one
' variant inside a caller's SqlTransaction. Every variant runs a parameterised INSERT with a
' 60-second timeout; those leaving the key to the server then run SELECT @@Identity on the same
' connection and return the key or write it into the row. Opening, committing and closing stay
' with the caller. Failures go to a TraceObject, after which ThreadAbortException is rethrown
' unchanged and anything else is wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSubOperation

    ''' <summary>
    ''' Inserts a row whose key is generated by the database and returns that key as Int64. The four
    ''' non-nullable arguments are always bound as values, and each Nullable or String argument
    ''' becomes SQL NULL when it is Nothing. scConnection must already be open, because SqlCommand
    ''' does not open it; a closed connection raises InvalidOperationException, which the general
    ''' Catch wraps in an ApplicationException.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, _
                                  ByVal dtfldSubOperationDate As DateTime, _
                                  ByVal decfldSubOperationWeight As Decimal, _
                                  ByVal shtfldOperatorCode As Int16, _
                                  ByVal intfldProductTypeID As Int32, _
                                  ByVal lngfldSubOperationTransactionID As Nullable(Of Int64), _
                                  ByVal lngfldSubOperationKillNumber As Nullable(Of Int64), _
                                  ByVal lngfldSubOperationProductEAN As Nullable(Of Int64), _
                                  ByVal blnfldSubOperationProcessed As Nullable(Of Boolean), _
                                  ByVal intfldSubOperationCount As Nullable(Of Int32), _
                                  ByVal blnfldSubOperationExported As Nullable(Of Boolean), _
                                  ByVal strfldSubOperationProductCode As String, _
                                  ByVal strSubOperationMachineName As String, _
                                  ByVal strSubOperationNotes As String _
                                  ) As Int64
        'Insert new row to table
        Using objPerfTraceObject As New TraceObject

            ' The Try spans both the INSERT and the identity query, so a failure in either is
            ' traced and reported the same way; the TraceObject outlives the Try because the outer
            ' Using ends after it.
            Try
                ' The column list and the VALUES list pair up by position, so they must keep the
                ' same order and count; fldSubOperationID is left out so the server assigns it. A
                ' new column means extending both lists and binding one more parameter below: a
                ' placeholder with no bound parameter fails with an undeclared-variable error, and
                ' lists of unequal length fail with a column count mismatch.
                Dim strSqlStmt As String = "INSERT INTO [SubOperation] (" & _
                                                    "[fldSubOperationDate], " & _
                                                    "[fldSubOperationWeight], " & _
                                                    "[fldOperatorCode], " & _
                                                    "[fldProductTypeID], " & _
                                                    "[fldSubOperationTransactionID], " & _
                                                    "[fldSubOperationKillNumber], " & _
                                                    "[fldSubOperationProductEAN], " & _
                                                    "[fldSubOperationProcessed], " & _
                                                    "[fldSubOperationCount], " & _
                                                    "[fldSubOperationExported], " & _
                                                    "[fldSubOperationProductCode], " & _
                                                    "[SubOperationMachineName], " & _
                                                    "[SubOperationNotes]" & _
                                                ") VALUES (" & _
                                                    "@fldSubOperationDate, " & _
                                                    "@fldSubOperationWeight, " & _
                                                    "@fldOperatorCode, " & _
                                                    "@fldProductTypeID, " & _
                                                    "@fldSubOperationTransactionID, " & _
                                                    "@fldSubOperationKillNumber, " & _
                                                    "@fldSubOperationProductEAN, " & _
                                                    "@fldSubOperationProcessed, " & _
                                                    "@fldSubOperationCount, " & _
                                                    "@fldSubOperationExported, " & _
                                                    "@fldSubOperationProductCode, " & _
                                                    "@SubOperationMachineName, " & _
                                                    "@SubOperationNotes)"

                ' The command runs on the caller's connection; its Using disposes only the
                ' command, leaving scConnection open for the identity query that follows and for
                ' the caller.
                Using scCommand As New SqlCommand(strSqlStmt, scConnection)
                    ' Sixty seconds replaces the SqlClient default of 30; a statement that runs
                    ' longer raises a SqlException, which is wrapped below.
                    scCommand.CommandTimeout = 60

                    ' SqlClient binds by parameter name, so the Add order need not match the SQL,
                    ' but each name must match its placeholder exactly. The SQL datetime type
                    ' covers a narrower range than .NET DateTime, so a value such as
                    ' DateTime.MinValue fails on execution and surfaces as the wrapped
                    ' ApplicationException.
                    scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                    ' The weight is sent as Money, a SQL type with four decimal places, so finer
                    ' fractions of the Decimal argument are not kept.
                    scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                    ' SmallInt and Int match Int16 and Int32 exactly, so any argument value fits
                    ' its parameter type.
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

                    ' A Nullable without a value compares Is Nothing. It is sent as DBNull.Value
                    ' because SqlClient treats a parameter whose Value is Nothing as not supplied,
                    ' and the statement would then fail instead of storing NULL.
                    If lngfldSubOperationTransactionID Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        ' With a value present, the Nullable is sent as its plain Int64. The same
                        ' Nothing-or-value pattern repeats for each optional column below, so a
                        ' new optional column needs both branches.
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                    End If
                    If lngfldSubOperationKillNumber Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                    End If
                    If lngfldSubOperationProductEAN Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                    End If
                    ' For Bit, True is stored as 1 and False as 0, while Nothing gives NULL, so
                    ' this argument carries three states.
                    If blnfldSubOperationProcessed Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                    End If
                    If intfldSubOperationCount Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                    End If
                    If blnfldSubOperationExported Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                    End If
                    ' The product code is sent as VarChar, a non-Unicode type, while the machine
                    ' name and notes below use NVarChar, so characters outside the database code
                    ' page can be altered in this column only. No Size is set, so SqlClient
                    ' derives it from each string's length.
                    If strfldSubOperationProductCode Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = strfldSubOperationProductCode
                    End If

                    ' Only a Nothing reference becomes NULL here; any other string is sent as
                    ' given.
                    If strSubOperationMachineName Is Nothing Then
                        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = strSubOperationMachineName
                    End If

                    If strSubOperationNotes Is Nothing Then
                        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = strSubOperationNotes
                    End If

                    ' The rows-affected count is discarded; success is judged only by the absence
                    ' of an exception.
                    scCommand.ExecuteNonQuery()
                End Using

                ' @@Identity reports the last identity value created in this session, so the query
                ' must run on the same connection and right after the INSERT; on another
                ' connection it would report that session's value instead.
                Using scIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scIdentityCommand.CommandTimeout = 60
                    ' @@Identity comes back as a numeric value that CType narrows to Int64; if the
                    ' session has produced no identity value, the result is DBNull and CType
                    ' throws, which the general Catch wraps. Returning from inside the Using
                    ' blocks still disposes the command and the TraceObject.
                    Return CType(scIdentityCommand.ExecuteScalar(), Int64)
                End Using


            Catch ex As System.Threading.ThreadAbortException
                ' This Catch must stay ahead of the general one, which would otherwise wrap the
                ' abort; the bare Throw keeps the original exception and its stack trace.
                objPerfTraceObject.Exception(ex)
                'This exception is rised if Abort method is invoked
                ' Do not throw an application exception
                Throw
            Catch ex As Exception
                ' Every other failure, from a SqlException to a conversion error, is recorded on
                ' the TraceObject before being wrapped.
                objPerfTraceObject.Exception(ex)
                ' The original exception stays reachable as InnerException, and its message is
                ' appended to the method and table name, so callers catching ApplicationException
                ' still see the underlying cause.
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts a row whose fldSubOperationID is chosen by the caller, so nothing is returned and no
    ''' identity query runs. A key that already exists, or an explicit value for an identity column
    ''' while IDENTITY_INSERT is off in this session, makes the server reject the row, and the error
    ''' comes back wrapped in an ApplicationException. Binding and null handling otherwise match the
    ''' server-key overload above.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
                             ByVal lngfldSubOperationID As Int64, _
                                                  ByVal dtfldSubOperationDate As DateTime, _
                                                  ByVal decfldSubOperationWeight As Decimal, _
                                                  ByVal shtfldOperatorCode As Int16, _
                                                  ByVal intfldProductTypeID As Int32, _
                                                  ByVal lngfldSubOperationTransactionID As Nullable(Of Int64), _
                                                  ByVal lngfldSubOperationKillNumber As Nullable(Of Int64), _
                                                  ByVal lngfldSubOperationProductEAN As Nullable(Of Int64), _
                                                  ByVal blnfldSubOperationProcessed As Nullable(Of Boolean), _
                                                  ByVal intfldSubOperationCount As Nullable(Of Int32), _
                                                  ByVal blnfldSubOperationExported As Nullable(Of Boolean), _
                                                  ByVal strfldSubOperationProductCode As String, _
                                                  ByVal strSubOperationMachineName As String, _
                                                  ByVal strSubOperationNotes As String _
                           )
        'Insert new row to table
        Using objPerfTraceObject As New TraceObject

            ' The Try covers only the INSERT here, since there is no follow-up query.
            Try
                ' fldSubOperationID leads both lists, so the two lists still pair up position by
                ' position with the key first.
                Dim strSqlStmt As String = "INSERT INTO [SubOperation] (" & _
                                                    "[fldSubOperationID], " & _
                                                    "[fldSubOperationDate], " & _
                                                    "[fldSubOperationWeight], " & _
                                                    "[fldOperatorCode], " & _
                                                    "[fldProductTypeID], " & _
                                                    "[fldSubOperationTransactionID], " & _
                                                    "[fldSubOperationKillNumber], " & _
                                                    "[fldSubOperationProductEAN], " & _
                                                    "[fldSubOperationProcessed], " & _
                                                    "[fldSubOperationCount], " & _
                                                    "[fldSubOperationExported], " & _
                                                    "[fldSubOperationProductCode], " & _
                                                    "[SubOperationMachineName], " & _
                                                    "[SubOperationNotes]" & _
                                                ") VALUES (" & _
                                                    "@fldSubOperationID, " & _
                                                    "@fldSubOperationDate, " & _
                                                    "@fldSubOperationWeight, " & _
                                                    "@fldOperatorCode, " & _
                                                    "@fldProductTypeID, " & _
                                                    "@fldSubOperationTransactionID, " & _
                                                    "@fldSubOperationKillNumber, " & _
                                                    "@fldSubOperationProductEAN, " & _
                                                    "@fldSubOperationProcessed, " & _
                                                    "@fldSubOperationCount, " & _
                                                    "@fldSubOperationExported, " & _
                                                    "@fldSubOperationProductCode, " & _
                                                    "@SubOperationMachineName, " & _
                                                    "@SubOperationNotes)"

                Using scCommand As New SqlCommand(strSqlStmt, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The key is bound as BigInt to match the Int64 argument; it is not checked
                    ' here for being positive or unused.
                    scCommand.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                    scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                    scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

                    ' Optional columns follow the same rule as in the first overload: Nothing is
                    ' replaced by DBNull.Value so the statement stores NULL rather than failing on
                    ' an unsupplied parameter.
                    If lngfldSubOperationTransactionID Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                    End If
                    If lngfldSubOperationKillNumber Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                    End If
                    If lngfldSubOperationProductEAN Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                    End If
                    If blnfldSubOperationProcessed Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                    End If
                    If intfldSubOperationCount Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                    End If
                    If blnfldSubOperationExported Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                    End If
                    ' As above, the product code goes as VarChar while the machine name and notes
                    ' go as NVarChar.
                    If strfldSubOperationProductCode Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = strfldSubOperationProductCode
                    End If

                    If strSubOperationMachineName Is Nothing Then
                        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = strSubOperationMachineName
                    End If

                    If strSubOperationNotes Is Nothing Then
                        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = strSubOperationNotes
                    End If

                    ' This is the only database call in the method; the caller learns of success
                    ' only by the absence of an exception.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objPerfTraceObject.Exception(ex)
                'This exception is rised if Abort method is invoked
                ' Do not throw an application exception
                Throw
            Catch ex As Exception
                objPerfTraceObject.Exception(ex)
                ' Wrapped with the same message text as the first overload; the inner exception
                ' carries the server's detail, such as a duplicate key.
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the values held in drRow, lets the server assign the key, and then stores that key
    ''' back into drRow's fldSubOperationID item, so the caller reads the new key from the row
    ''' rather than from a return value. Each value is read from the row by column name.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, _
                                  ByVal drRow As clsDrSubOperation)
        'Insert new row to table
        Using objPerfTraceObject As New TraceObject

            ' Both the INSERT and the key write-back sit in this Try, so if the identity query
            ' fails, the row is already in the table while drRow keeps its previous key value.
            Try
                ' The column list excludes fldSubOperationID, as in the first overload, so any key
                ' value already present in drRow is not sent.
                Dim strSqlStmt As String = "INSERT INTO [SubOperation] (" & _
                                                    "[fldSubOperationDate], " & _
                                                    "[fldSubOperationWeight], " & _
                                                    "[fldOperatorCode], " & _
                                                    "[fldProductTypeID], " & _
                                                    "[fldSubOperationTransactionID], " & _
                                                    "[fldSubOperationKillNumber], " & _
                                                    "[fldSubOperationProductEAN], " & _
                                                    "[fldSubOperationProcessed], " & _
                                                    "[fldSubOperationCount], " & _
                                                    "[fldSubOperationExported], " & _
                                                    "[fldSubOperationProductCode], " & _
                                                    "[SubOperationMachineName], " & _
                                                    "[SubOperationNotes]" & _
                                                ") VALUES (" & _
                                                    "@fldSubOperationDate, " & _
                                                    "@fldSubOperationWeight, " & _
                                                    "@fldOperatorCode, " & _
                                                    "@fldProductTypeID, " & _
                                                    "@fldSubOperationTransactionID, " & _
                                                    "@fldSubOperationKillNumber, " & _
                                                    "@fldSubOperationProductEAN, " & _
                                                    "@fldSubOperationProcessed, " & _
                                                    "@fldSubOperationCount, " & _
                                                    "@fldSubOperationExported, " & _
                                                    "@fldSubOperationProductCode, " & _
                                                    "@SubOperationMachineName, " & _
                                                    "@SubOperationNotes)"

                ' Both commands use scConnection, as the session-scoped identity query requires.
                Using scCommand As New SqlCommand(strSqlStmt, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Values go in exactly as drRow.Item returns them, with no Nothing-to-DBNull
                    ' step here, so a missing value must already be DBNull.Value or SqlClient
                    ' treats the parameter as not supplied. Because Value is typed Object, a row
                    ' value of the wrong type fails only at execution, inside the Try.
                    scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldSubOperationDate)
                    scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldSubOperationWeight)
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductTypeID)
                    scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSubOperationTransactionID)
                    scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSubOperationKillNumber)
                    scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSubOperationProductEAN)
                    ' Bit, Int and BigInt parameters convert the boxed row values during
                    ' execution; for example, a Boolean True arrives as 1.
                    scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSubOperationProcessed)
                    scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow.Item(FieldNamefldSubOperationCount)
                    scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSubOperationExported)
                    ' The product code again goes as non-Unicode VarChar, while the next two
                    ' values go as NVarChar.
                    scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSubOperationProductCode)
                    scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow.Item(FieldNameSubOperationMachineName)
                    scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow.Item(FieldNameSubOperationNotes)

                    ' The rows-affected count is ignored, as in the other variants.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Must run on scConnection straight after the INSERT, because @@Identity is scoped
                ' to the session.
                Using scIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scIdentityCommand.CommandTimeout = 60
                    ' The scalar is stored unconverted, so the row item receives @@Identity's
                    ' numeric result, or DBNull if no identity value exists, rather than an Int64.
                    drRow.Item(FieldNamefldSubOperationID) = scIdentityCommand.ExecuteScalar()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' As elsewhere, the abort is traced and rethrown unwrapped.
                objPerfTraceObject.Exception(ex)
                'This exception is rised if Abort method is invoked
                ' Do not throw an application exception
                Throw
            Catch ex As Exception
                objPerfTraceObject.Exception(ex)
                ' The message names InsertAutoKeys, so log text distinguishes this path from the
                ' value-based overloads.
                Throw New ApplicationException("clsDbSubOperation.InsertAutoKeys: Error inserting record to table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts drRow as it stands, including its own fldSubOperationID, and writes nothing back to
    ''' the row. The duplicate-key and identity-column rules of the caller-key Insert overload apply
    ''' here too.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
                         ByVal drRow As clsDrSubOperation)
        'Insert new row to table
        Using objPerfTraceObject As New TraceObject

            ' The Try covers the single INSERT.
            Try
                ' Both lists start with fldSubOperationID, and the rest mirror InsertAutoKeys.
                Dim strSqlStmt As String = "INSERT INTO [SubOperation] (" & _
                                                    "[fldSubOperationID], " & _
                                                    "[fldSubOperationDate], " & _
                                                    "[fldSubOperationWeight], " & _
                                                    "[fldOperatorCode], " & _
                                                    "[fldProductTypeID], " & _
                                                    "[fldSubOperationTransactionID], " & _
                                                    "[fldSubOperationKillNumber], " & _
                                                    "[fldSubOperationProductEAN], " & _
                                                    "[fldSubOperationProcessed], " & _
                                                    "[fldSubOperationCount], " & _
                                                    "[fldSubOperationExported], " & _
                                                    "[fldSubOperationProductCode], " & _
                                                    "[SubOperationMachineName], " & _
                                                    "[SubOperationNotes]" & _
                                                ") VALUES (" & _
                                                    "@fldSubOperationID, " & _
                                                    "@fldSubOperationDate, " & _
                                                    "@fldSubOperationWeight, " & _
                                                    "@fldOperatorCode, " & _
                                                    "@fldProductTypeID, " & _
                                                    "@fldSubOperationTransactionID, " & _
                                                    "@fldSubOperationKillNumber, " & _
                                                    "@fldSubOperationProductEAN, " & _
                                                    "@fldSubOperationProcessed, " & _
                                                    "@fldSubOperationCount, " & _
                                                    "@fldSubOperationExported, " & _
                                                    "@fldSubOperationProductCode, " & _
                                                    "@SubOperationMachineName, " & _
                                                    "@SubOperationNotes)"

                ' No transaction is attached to this command, so if scConnection has a pending
                ' local transaction, SqlClient refuses to run it; the transactional Insert
                ' overload exists for that case.
                Using scCommand As New SqlCommand(strSqlStmt, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The key is read from the row like every other value, so drRow must carry it
                    ' before the call.
                    scCommand.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSubOperationID)
                    scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldSubOperationDate)
                    scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldSubOperationWeight)
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductTypeID)
                    scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSubOperationTransactionID)
                    scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSubOperationKillNumber)
                    scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSubOperationProductEAN)
                    ' As in InsertAutoKeys, nulls must already be DBNull.Value in the row.
                    scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSubOperationProcessed)
                    scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow.Item(FieldNamefldSubOperationCount)
                    scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSubOperationExported)
                    scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSubOperationProductCode)
                    scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow.Item(FieldNameSubOperationMachineName)
                    scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow.Item(FieldNameSubOperationNotes)

                    ' Success is signalled only by returning without an exception.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' The abort is traced and rethrown before the general handler can wrap it.
                objPerfTraceObject.Exception(ex)
                'This exception is rised if Abort method is invoked
                ' Do not throw an application exception
                Throw
            Catch ex As Exception
                ' Other failures, such as a duplicate key, are traced and then wrapped, with the
                ' original kept as InnerException.
                objPerfTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Works like the first Insert, but both the INSERT and the identity query are enlisted in
    ''' stTransaction, which must belong to scConnection and still be pending. Committing or rolling
    ''' back is left to the caller, and a rollback does not give back the returned key, since SQL
    ''' Server does not reuse identity values consumed by a rolled-back insert.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, _
                                  ByVal stTransaction As SqlTransaction, _
                                  ByVal dtfldSubOperationDate As DateTime, _
                                  ByVal decfldSubOperationWeight As Decimal, _
                                  ByVal shtfldOperatorCode As Int16, _
                                  ByVal intfldProductTypeID As Int32, _
                                  ByVal lngfldSubOperationTransactionID As Nullable(Of Int64), _
                                  ByVal lngfldSubOperationKillNumber As Nullable(Of Int64), _
                                  ByVal lngfldSubOperationProductEAN As Nullable(Of Int64), _
                                  ByVal blnfldSubOperationProcessed As Nullable(Of Boolean), _
                                  ByVal intfldSubOperationCount As Nullable(Of Int32), _
                                  ByVal blnfldSubOperationExported As Nullable(Of Boolean), _
                                  ByVal strfldSubOperationProductCode As String, _
                                  ByVal strSubOperationMachineName As String, _
                                  ByVal strSubOperationNotes As String _
                                  ) As Int64
        'Insert new row to table
        Using objPerfTraceObject As New TraceObject

            ' Failures inside the Try are wrapped, but the transaction is not rolled back here; it
            ' stays open for the caller to end.
            Try
                ' The statement text is identical to the first overload; only the command
                ' construction below differs.
                Dim strSqlStmt As String = "INSERT INTO [SubOperation] (" & _
                                                    "[fldSubOperationDate], " & _
                                                    "[fldSubOperationWeight], " & _
                                                    "[fldOperatorCode], " & _
                                                    "[fldProductTypeID], " & _
                                                    "[fldSubOperationTransactionID], " & _
                                                    "[fldSubOperationKillNumber], " & _
                                                    "[fldSubOperationProductEAN], " & _
                                                    "[fldSubOperationProcessed], " & _
                                                    "[fldSubOperationCount], " & _
                                                    "[fldSubOperationExported], " & _
                                                    "[fldSubOperationProductCode], " & _
                                                    "[SubOperationMachineName], " & _
                                                    "[SubOperationNotes]" & _
                                                ") VALUES (" & _
                                                    "@fldSubOperationDate, " & _
                                                    "@fldSubOperationWeight, " & _
                                                    "@fldOperatorCode, " & _
                                                    "@fldProductTypeID, " & _
                                                    "@fldSubOperationTransactionID, " & _
                                                    "@fldSubOperationKillNumber, " & _
                                                    "@fldSubOperationProductEAN, " & _
                                                    "@fldSubOperationProcessed, " & _
                                                    "@fldSubOperationCount, " & _
                                                    "@fldSubOperationExported, " & _
                                                    "@fldSubOperationProductCode, " & _
                                                    "@SubOperationMachineName, " & _
                                                    "@SubOperationNotes)"

                ' Passing stTransaction is required: SqlClient refuses to run a command on a
                ' connection with a pending local transaction unless the command is enlisted in
                ' it.
                Using scCommand As New SqlCommand(strSqlStmt, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Binding and NULL handling below repeat the first overload line for line.
                    scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                    scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

                    ' Nothing again becomes DBNull.Value, so an absent optional value is stored as
                    ' NULL inside the transaction.
                    If lngfldSubOperationTransactionID Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                    End If
                    If lngfldSubOperationKillNumber Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                    End If
                    If lngfldSubOperationProductEAN Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                    End If
                    If blnfldSubOperationProcessed Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                    End If
                    If intfldSubOperationCount Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                    End If
                    If blnfldSubOperationExported Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                    End If
                    ' The product code stays VarChar here as well, unlike the NVarChar machine
                    ' name and notes.
                    If strfldSubOperationProductCode Is Nothing Then
                        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = strfldSubOperationProductCode
                    End If

                    If strSubOperationMachineName Is Nothing Then
                        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = strSubOperationMachineName
                    End If

                    If strSubOperationNotes Is Nothing Then
                        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = strSubOperationNotes
                    End If

                    ' The new row is not permanent until the caller commits stTransaction.
                    scCommand.ExecuteNonQuery()

                End Using

                ' The identity query also needs stTransaction, for the same reason as the INSERT,
                ' and it reads the value generated by that INSERT in this session.
                Using scIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scIdentityCommand.CommandTimeout = 60
                    ' The same Int64 narrowing as the first overload applies, and a DBNull result
                    ' throws inside the Try.
                    Return CType(scIdentityCommand.ExecuteScalar(), Int64)
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' The abort is traced and rethrown, and the transaction is left for the caller to
                ' handle.
                objPerfTraceObject.Exception(ex)
                'This exception is rised if Abort method is invoked
                ' Do not throw an application exception
                Throw
            Catch ex As Exception
                ' Any other failure is traced before being wrapped; the transaction remains
                ' pending.
                objPerfTraceObject.Exception(ex)
                ' The original exception is kept as InnerException, so a caller deciding whether
                ' to roll back can inspect the server's error.
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
