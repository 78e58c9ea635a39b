' Inserts and updates records in the SubOperation table through parameterized SQL statements. The
' three insert routines run on a connection and transaction the caller supplies, so the caller
' decides when the work is committed. The three Update overloads each open their own connection
' from g_strConnectionString and run without a transaction. Values come either from typed
' arguments, where Nothing is mapped to DBNull, or from a clsDrSubOperation row passed as-is.
' Every method runs inside a TraceObject and turns failures into an ApplicationException that
' keeps the original as InnerException; a thread abort is rethrown unchanged. InsertAutoKeys alone
' writes a value back, copying the generated key into the row.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSubOperation
    '--- Field name constants ----------------------------------

    '-------------------------------------------------------------------------------
    ' Insert
    ' 
    ' Inserts a record to the table.
    '-------------------------------------------------------------------------------
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
					ByVal stTransaction As SqlTransaction, _
					ByVal lngfldSubOperationID As Int64, _
					ByVal dtfldSubOperationDate As DateTime, _
					ByVal decfldSubOperationWeight As Decimal, _
					ByVal shtfldOperatorCode As Int16, _
					ByVal intfldProductTypeID As Int32, _
					ByVal lngfldSubOperationTransactionID As Int64?, _
					ByVal lngfldSubOperationKillNumber As Int64?, _
					ByVal lngfldSubOperationProductEAN As Int64?, _
					ByVal blnfldSubOperationProcessed As Boolean?, _
					ByVal intfldSubOperationCount As Int32?, _
					ByVal blnfldSubOperationExported As Boolean?, _
					ByVal strfldSubOperationProductCode As String, _
					ByVal strSubOperationMachineName As String, _
					ByVal strSubOperationNotes As String)

        ' The TraceObject encloses the whole Try, so objProf is still in scope in both catch
        ' blocks and is disposed however the method exits.
        Using objProf As New modPerformance.TraceObject()
            Try

                ' Columns and VALUES placeholders match by position and cover all fourteen
                ' columns, including fldSubOperationID, so the caller chooses the key; a new
                ' column needs an entry in both lists plus a parameter below.
                Dim strSQL As String = "INSERT INTO [SubOperation] (" & _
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
						   "@SubOperationNotes" & _
						   ")"

                ' The command is bound to the caller's connection and transaction. SqlClient
                ' requires a command on a connection with a pending local transaction to carry
                ' that transaction. The connection must already be open because this method never
                ' opens it, and commit or rollback is left to the caller.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Each statement may run up to 60 seconds instead of the SqlClient default of
                    ' 30; a timeout raises a SqlException that the general catch wraps.
                    scCommand.CommandTimeout = 60

                    ' The five non-nullable arguments are always sent as values. Weight goes as
                    ' SQL money and the date as SQL datetime, so a DateTime outside that type's
                    ' range, such as an unset DateTime, fails when the command executes.
                    scCommand.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                    scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                    scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

                    ' Each nullable argument chooses between DBNull and its value. An empty
                    ' Nullable assigned directly would box to Nothing, and SqlClient treats a
                    ' Nothing value as a missing parameter rather than NULL. Example: KillNumber
                    ' Nothing stores NULL, and KillNumber 42 stores 42.
                    If Not lngfldSubOperationTransactionID.HasValue Then
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                    End If

                    If Not lngfldSubOperationKillNumber.HasValue Then
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                    End If

                    If Not lngfldSubOperationProductEAN.HasValue Then
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                    End If

                    If Not blnfldSubOperationProcessed.HasValue Then
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                    End If

                    If Not intfldSubOperationCount.HasValue Then
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                    End If

                    If Not blnfldSubOperationExported.HasValue Then
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                    End If

                    ' String arguments are tested only against Nothing, so NULL is written only
                    ' for a Nothing reference. The declared VarChar sends the product code as
                    ' non-Unicode text, while machine name and notes go as Unicode NVarChar.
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
                    ' The rows-affected count is discarded; a server-side rejection such as a
                    ' constraint violation raises SqlException and goes to the general catch.
                    scCommand.ExecuteNonQuery()
                End Using


            Catch exThread As Threading.ThreadAbortException
				' This clause precedes the general one because VB tries catch clauses in order. An
				' abort is therefore logged and rethrown with its own type instead of being
				' wrapped in ApplicationException.
				objProf.Exception(exThread)
                Throw
            Catch ex As Exception
				objProf.Exception(ex)
                ' Any other failure is logged and rethrown as ApplicationException whose message
                ' names the method and table, with the original exception kept as InnerException
                ' so callers can still inspect SqlException details.
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '-------------------------------------------------------------------------------
    ' InsertAutoKeys
    ' 
    ' Inserts a record to the table, with automatically-generated primary key(s).
    '-------------------------------------------------------------------------------
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbSubOperation.clsDrSubOperation)

        ' Inserts from the row and lets the database produce fldSubOperationID, then stores that
        ' key back into the same row so the caller's row matches the stored record.
        Using objProf As New modPerformance.TraceObject()
            Try

                ' fldSubOperationID is absent from both lists, which relies on the table
                ' generating it; the remaining thirteen columns line up by position with the
                ' VALUES placeholders.
                Dim strSQL As String = "INSERT INTO [SubOperation] (" & _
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
						   "@SubOperationNotes" & _
						   ")"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Row values are assigned without the HasValue/Nothing checks used in Insert,
                    ' so an empty column must already hold DBNull in the row. The SqlDbType given
                    ' for each parameter still governs how the value is converted.
                    scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSubOperationDate)
                    scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow(FieldNamefldSubOperationWeight)
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationTransactionID)
                    scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationKillNumber)
                    scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationProductEAN)
                    scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationProcessed)
                    scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow(FieldNamefldSubOperationCount)
                    scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationExported)
                    scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSubOperationProductCode)
                    scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationMachineName)
                    scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationNotes)
                    scCommand.ExecuteNonQuery()
                End Using

                ' Runs right after the insert on the same connection and in the same transaction,
                ' because @@Identity reports the last identity value generated in that
                ' connection's session. Querying elsewhere, or after a further insert, would
                ' return a different number.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' ExecuteScalar returns the single result as Object, and it is written into
                    ' the row's key field; this is how the caller learns the new ID. If the caller
                    ' later rolls back, the row still holds a key that was never committed.
                    drRow(FieldNamefldSubOperationID) = scCommand.ExecuteScalar()
                End Using

            Catch exThread As Threading.ThreadAbortException
				objProf.Exception(exThread)
                Throw
            Catch ex As Exception
				objProf.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.InsertAutoKeys: Error inserting record to table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '-------------------------------------------------------------------------------
    ' InsertManualKeys
    ' 
    ' Inserts a record to the table, with manually-generated primary key(s).
    '-------------------------------------------------------------------------------
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbSubOperation.clsDrSubOperation)

        ' Performs the same fourteen-column insert as Insert but reads every value, including the
        ' key, from the row, inside the caller's transaction; nothing is written back to the row.
        Using objProf As New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [SubOperation] (" & _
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
						   "@SubOperationNotes" & _
						   ")"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The key is read from the row rather than generated, so the caller must set
                    ' it before calling; this is the only column-list difference from
                    ' InsertAutoKeys.
                    scCommand.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationID)
                    scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSubOperationDate)
                    scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow(FieldNamefldSubOperationWeight)
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationTransactionID)
                    scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationKillNumber)
                    scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationProductEAN)
                    scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationProcessed)
                    scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow(FieldNamefldSubOperationCount)
                    scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationExported)
                    scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSubOperationProductCode)
                    scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationMachineName)
                    scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationNotes)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
				objProf.Exception(exThread)
                Throw
            Catch ex As Exception
				objProf.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '-------------------------------------------------------------------------------
    ' Update
    ' 
    ' Updates a record in the table, based on the primary key.
    '-------------------------------------------------------------------------------
    Friend Shared Sub Update(ByVal lngfldSubOperationID As Int64, _
					ByVal dtfldSubOperationDate As DateTime, _
					ByVal decfldSubOperationWeight As Decimal, _
					ByVal shtfldOperatorCode As Int16, _
					ByVal intfldProductTypeID As Int32, _
					ByVal lngfldSubOperationTransactionID As Int64?, _
					ByVal lngfldSubOperationKillNumber As Int64?, _
					ByVal lngfldSubOperationProductEAN As Int64?, _
					ByVal blnfldSubOperationProcessed As Boolean?, _
					ByVal intfldSubOperationCount As Int32?, _
					ByVal blnfldSubOperationExported As Boolean?, _
					ByVal strfldSubOperationProductCode As String, _
					ByVal strSubOperationMachineName As String, _
					ByVal strSubOperationNotes As String)

        ' Sets every non-key column of the record whose fldSubOperationID matches. Unlike the
        ' insert methods, it opens its own connection and takes no transaction.
        Using objProf As New modPerformance.TraceObject()
            Try

                ' All thirteen non-key columns are overwritten, so Nothing for a nullable argument
                ' clears that column to NULL instead of leaving it unchanged; the ParamArray
                ' overload changes only the columns given.
                Dim strSQL As String = "UPDATE [SubOperation] SET " & _
							"[fldSubOperationDate] = @fldSubOperationDate, " & _
							"[fldSubOperationWeight] = @fldSubOperationWeight, " & _
							"[fldOperatorCode] = @fldOperatorCode, " & _
							"[fldProductTypeID] = @fldProductTypeID, " & _
							"[fldSubOperationTransactionID] = @fldSubOperationTransactionID, " & _
							"[fldSubOperationKillNumber] = @fldSubOperationKillNumber, " & _
							"[fldSubOperationProductEAN] = @fldSubOperationProductEAN, " & _
							"[fldSubOperationProcessed] = @fldSubOperationProcessed, " & _
							"[fldSubOperationCount] = @fldSubOperationCount, " & _
							"[fldSubOperationExported] = @fldSubOperationExported, " & _
							"[fldSubOperationProductCode] = @fldSubOperationProductCode, " & _
							"[SubOperationMachineName] = @SubOperationMachineName, " & _
							"[SubOperationNotes] = @SubOperationNotes " & _
							"WHERE [fldSubOperationID] = @fldSubOperationID"

                ' A fresh connection is opened for each call, so this update commits on its own,
                ' outside any transaction a caller holds on another connection, and is not undone
                ' if that transaction rolls back.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' @fldSubOperationID feeds only the WHERE clause; the key column itself is
                        ' never changed by this statement.
                        scCommand.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                        scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                        scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

                        ' Nullable arguments use the same DBNull mapping as Insert. Example:
                        ' Processed Nothing writes NULL, and Processed False writes 0.
                        If Not lngfldSubOperationTransactionID.HasValue Then
                            scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                        End If

                        If Not lngfldSubOperationKillNumber.HasValue Then
                            scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                        End If

                        If Not lngfldSubOperationProductEAN.HasValue Then
                            scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                        End If

                        If Not blnfldSubOperationProcessed.HasValue Then
                            scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                        End If

                        If Not intfldSubOperationCount.HasValue Then
                            scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                        End If

                        If Not blnfldSubOperationExported.HasValue Then
                            scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                        End If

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
                        ' If no record has the given ID, the statement affects zero rows, and
                        ' because the count is discarded the method returns normally.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Close runs only on the success path; when an exception is thrown, leaving
                    ' the Using block still disposes the connection.
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
				objProf.Exception(exThread)
                Throw
            Catch ex As Exception
				objProf.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    '-------------------------------------------------------------------------------
    ' Update
    ' 
    ' Updates a record in the table, based on the primary key.
    '-------------------------------------------------------------------------------
    Friend Shared Sub Update(ByVal drRow As clsDbSubOperation.clsDrSubOperation)

        ' Runs the same full UPDATE as the argument overload, with every value, including the key
        ' for the WHERE clause, read from the row. The row's key must match an existing record,
        ' for example one filled in by InsertAutoKeys.
        Using objProf As New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "UPDATE [SubOperation] SET " & _
							"[fldSubOperationDate] = @fldSubOperationDate, " & _
							"[fldSubOperationWeight] = @fldSubOperationWeight, " & _
							"[fldOperatorCode] = @fldOperatorCode, " & _
							"[fldProductTypeID] = @fldProductTypeID, " & _
							"[fldSubOperationTransactionID] = @fldSubOperationTransactionID, " & _
							"[fldSubOperationKillNumber] = @fldSubOperationKillNumber, " & _
							"[fldSubOperationProductEAN] = @fldSubOperationProductEAN, " & _
							"[fldSubOperationProcessed] = @fldSubOperationProcessed, " & _
							"[fldSubOperationCount] = @fldSubOperationCount, " & _
							"[fldSubOperationExported] = @fldSubOperationExported, " & _
							"[fldSubOperationProductCode] = @fldSubOperationProductCode, " & _
							"[SubOperationMachineName] = @SubOperationMachineName, " & _
							"[SubOperationNotes] = @SubOperationNotes " & _
							"WHERE [fldSubOperationID] = @fldSubOperationID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Row values are passed as they stand, so empty columns must already be
                        ' DBNull. Every column is written, so whatever the row currently holds
                        ' replaces what the database has, even for columns the caller never
                        ' touched.
                        scCommand.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationID)
                        scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSubOperationDate)
                        scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow(FieldNamefldSubOperationWeight)
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationTransactionID)
                        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationKillNumber)
                        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationProductEAN)
                        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationProcessed)
                        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow(FieldNamefldSubOperationCount)
                        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationExported)
                        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSubOperationProductCode)
                        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationMachineName)
                        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationNotes)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
				objProf.Exception(exThread)
                Throw
            Catch ex As Exception
				objProf.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '-------------------------------------------------------------------------------
    ' Update
    ' 
    ' Updates a record in the table, based on the primary key.
    '-------------------------------------------------------------------------------
    Friend Shared Sub Update(ByVal lngfldSubOperationID As Int64, ByVal ParamArray aspParams() As SqlParameter)

        ' Builds the SET clause from the supplied parameters so only the named columns change,
        ' then runs it on its own connection, like the other Update overloads.
        Using objProf As New modPerformance.TraceObject()
            Dim strSQL As String
            ' Collects one "[column] = @column" fragment per supplied parameter; the fragments are
            ' joined after the loop.
            Dim alstUpdateRows As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    ' This check sits inside the Try, so a name without '@' lands in the general
                    ' catch and reaches the caller wrapped once more in the Update
                    ' ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column name is the parameter name with its leading '@' removed, so every
                    ' parameter name must equal a column name. For example, "@SubOperationNotes"
                    ' becomes "[SubOperationNotes] = @SubOperationNotes".
                    alstUpdateRows.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Example: parameters "@fldSubOperationCount" and "@SubOperationNotes" give
                ' "UPDATE [SubOperation] SET [fldSubOperationCount] = @fldSubOperationCount,
                ' [SubOperationNotes] = @SubOperationNotes WHERE [fldSubOperationID] =
                ' @fldSubOperationID". With no parameters nothing follows SET, so the server
                ' rejects the statement and the error comes back as ApplicationException.
                strSQL = "UPDATE [SubOperation] SET " & String.Join(", ", alstUpdateRows.ToArray()) & " WHERE [fldSubOperationID] = @fldSubOperationID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key parameter is added here, so callers pass only the columns to
                        ' change; it is used only by the WHERE clause.
                        scCommand.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                        ' The caller's parameters supply both the SET values and their SQL types,
                        ' since this method assigns no type or value to them.
                        scCommand.Parameters.AddRange(aspParams)
                        ' As in the other overloads, a missing record means zero rows affected and
                        ' a normal return, because the count is not checked.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
				objProf.Exception(exThread)
                Throw
            Catch ex As Exception
				objProf.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Update: Error updating record in table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


End Class
