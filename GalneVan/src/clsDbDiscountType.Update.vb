' Inserts, updates and reads rows of the DiscountType table through SqlClient. Each routine builds
' a parameterized command, runs it with a 60-second timeout, and reports failures to a
' TraceObject. Any failure other than a thread abort is rethrown as an ApplicationException that
' names the routine and the table. The two inserts work inside a connection and transaction the
' caller supplies, and the auto-key insert reads the generated identity back into the row. The
' Update overloads differ in who owns the connection: the method opens its own, or it uses the
' caller's open connection, with or without the caller's transaction. Each of these takes either
' explicit field values, a whole typed row, or a list of SqlParameters whose names pick the
' columns to set. GetDataRow reads the table and returns its first row or Nothing.
Partial Public NotInheritable Class clsDbDiscountType

    ''' <summary>
    ''' Inserts the row's four non-key columns, then writes the identity value the server generated
    ''' into the row's ID column, so the in-memory row carries its new key after return. The caller
    ''' owns the connection and the transaction: the connection must already be open, and committing
    ''' or rolling back is left to the caller.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrDiscountType)
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                ' The ID column is left out of the column list so the server assigns it;
                ' InsertManualKeys differs only in supplying that column from the row.
                strCommand = "INSERT INTO [DiscountType] ([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"
                Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
                    ' Sixty seconds replaces SqlCommand's 30-second default; every command in this
                    ' class uses the same value.
                    scCommand.CommandTimeout = 60
                    ' Values are taken from the row as stored; a null column in the row holds
                    ' DBNull, which is sent as SQL NULL.
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", System.Data.SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                    scCommand.Parameters.Add("@fldDiscountTypeActive", System.Data.SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                    scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                    scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)
                    scCommand.ExecuteNonQuery()
                End Using
                ' @@Identity reports the last identity value generated on this connection, so it
                ' is read on the same connection and transaction directly after the insert.
                ' Running it elsewhere, or after another insert, would give a different number.
                Using scCommand As New System.Data.SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Writing the key into the row is this method's only output. If this read
                    ' fails, the insert has still run inside the caller's transaction, and the
                    ' caller's rollback or commit decides whether it stays.
                    drRow(FieldNamefldDiscountTypeID) = scCommand.ExecuteScalar()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.InsertAutoKeys: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a row whose key comes from the row itself rather than from the server, sending it as
    ''' BigInt. It has the same caller-owned connection and transaction rules as InsertAutoKeys.
    ''' Nothing is read back, because the key is already known.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrDiscountType)
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                ' The column list here includes fldDiscountTypeID, so the row's ID value becomes
                ' the stored key.
                strCommand = "INSERT INTO [DiscountType] ([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly]) VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage, @DiscountTypeManagerOnly)"
                Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", System.Data.SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                    scCommand.Parameters.Add("@fldDiscountTypeActive", System.Data.SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                    scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                    scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Insert: Error inserting record to table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites all four non-key columns of the record with the given ID. It opens its own
    ''' connection from g_strConnectionString and closes it before returning, so the change cannot
    ''' take part in a caller's transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldDiscountTypeID As Long,
                             ByVal strfldDiscountTypeDescription As String,
                             ByVal blnfldDiscountTypeActive As Boolean,
                             ByVal decfldDiscountTypePercentage As System.Nullable(Of Decimal),
                             ByVal blnDiscountTypeManagerOnly As System.Nullable(Of Boolean))
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                strCommand = "UPDATE [DiscountType] SET [fldDiscountTypeDescription] = @fldDiscountTypeDescription, [fldDiscountTypeActive] = @fldDiscountTypeActive, [fldDiscountTypePercentage] = @fldDiscountTypePercentage, [DiscountTypeManagerOnly] = @DiscountTypeManagerOnly WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        ' Unlike the two nullable fields, the description is passed as given.
                        ' SqlClient treats a parameter whose Value is Nothing as not supplied, so
                        ' a Nothing description makes the command fail instead of storing NULL.
                        scCommand.Parameters.Add("@fldDiscountTypeDescription", System.Data.SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                        scCommand.Parameters.Add("@fldDiscountTypeActive", System.Data.SqlDbType.Bit).Value = blnfldDiscountTypeActive
                        ' An empty Nullable would box to Nothing, and the server would reject the
                        ' parameter as not supplied, so it is swapped for DBNull.Value, which
                        ' stores NULL. For example, passing Nothing for the percentage writes
                        ' NULL, and passing 12.5 writes 12.5.
                        If Not decfldDiscountTypePercentage.HasValue Then
                            scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = decfldDiscountTypePercentage
                        End If
                        ' Same Nothing-to-DBNull rule for the manager-only flag: Nothing stores
                        ' NULL, and True or False store 1 or 0 in the Bit column.
                        If Not blnDiscountTypeManagerOnly.HasValue Then
                            scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                        End If
                        ' The affected-row count is discarded, so an ID that matches no record
                        ' updates nothing and the method returns normally.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Close runs only on success; if the command throws, leaving the Using block
                    ' still disposes the connection.
                    scConnection.Close()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Does the same full update as the value overload on its own connection, but takes every value
    ''' from the row, including the key used in WHERE. Null columns in the row are already DBNull,
    ''' so no Nullable branching is needed.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrDiscountType)
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                strCommand = "UPDATE [DiscountType] SET [fldDiscountTypeDescription] = @fldDiscountTypeDescription, [fldDiscountTypeActive] = @fldDiscountTypeActive, [fldDiscountTypePercentage] = @fldDiscountTypePercentage, [DiscountTypeManagerOnly] = @DiscountTypeManagerOnly WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                        scCommand.Parameters.Add("@fldDiscountTypeDescription", System.Data.SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                        scCommand.Parameters.Add("@fldDiscountTypeActive", System.Data.SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                        scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal lngfldDiscountTypeID As Long,
                             ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                Dim lstUpdates As New List(Of String)

                For Each spParam In aspParams
                    ' This check runs before the connection opens. Its ApplicationException is
                    ' caught by the general handler below and comes out wrapped again, with this
                    ' message inside the outer one.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If

                    ' TrimStart removes every leading @, so "@fldDiscountTypeActive" yields
                    ' "[fldDiscountTypeActive] = @fldDiscountTypeActive".
                    lstUpdates.Add("[" + spParam.ParameterName.TrimStart("@"c) + "] = " + spParam.ParameterName)
                Next

                ' With the parameters @fldDiscountTypeActive and @fldDiscountTypePercentage, this
                ' builds "UPDATE [DiscountType] SET [fldDiscountTypeActive] =
                ' @fldDiscountTypeActive, [fldDiscountTypePercentage] = @fldDiscountTypePercentage
                ' WHERE [fldDiscountTypeID] = @fldDiscountTypeID". With no parameters, the SET
                ' list is empty and the statement does not parse; the server error then comes back
                ' wrapped by the handler below.
                strCommand = "UPDATE [DiscountType] SET " + String.Join(", ", lstUpdates.ToArray()) + " WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key is added separately from the caller's list, so the WHERE clause
                        ' always binds to lngfldDiscountTypeID.
                        scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        ' The caller's SqlParameter objects themselves are attached to this
                        ' command. SqlClient rejects a parameter object that is already held by
                        ' another command's collection, so reusing the same objects across calls
                        ' can fail.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' As in the other own-connection overloads, a failure skips Close, and
                    ' disposal at End Using closes the connection instead.
                    scConnection.Close()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Does the same full update on a connection the caller has already opened; it neither opens
    ''' nor closes that connection. The command is created without a transaction, so SqlClient
    ''' refuses to run it on a connection with a pending local transaction; use the transaction
    ''' overload in that case.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection,
                             ByVal lngfldDiscountTypeID As Long,
                             ByVal strfldDiscountTypeDescription As String,
                             ByVal blnfldDiscountTypeActive As Boolean,
                             ByVal decfldDiscountTypePercentage As System.Nullable(Of Decimal),
                             ByVal blnDiscountTypeManagerOnly As System.Nullable(Of Boolean))
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                strCommand = "UPDATE [DiscountType] SET [fldDiscountTypeDescription] = @fldDiscountTypeDescription, [fldDiscountTypeActive] = @fldDiscountTypeActive, [fldDiscountTypePercentage] = @fldDiscountTypePercentage, [DiscountTypeManagerOnly] = @DiscountTypeManagerOnly WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", System.Data.SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                    scCommand.Parameters.Add("@fldDiscountTypeActive", System.Data.SqlDbType.Bit).Value = blnfldDiscountTypeActive
                    ' Same Nothing-to-DBNull translation as the own-connection overload, for the
                    ' same reason.
                    If Not decfldDiscountTypePercentage.HasValue Then
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = decfldDiscountTypePercentage
                    End If
                    If Not blnDiscountTypeManagerOnly.HasValue Then
                        scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                    End If
                    ' As elsewhere, a key matching no record changes nothing and raises no error.
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update on the caller's open connection, with no transaction attached; the key
    ''' and all values come from the row.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection,
                             ByVal drRow As clsDrDiscountType)
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                strCommand = "UPDATE [DiscountType] SET [fldDiscountTypeDescription] = @fldDiscountTypeDescription, [fldDiscountTypeActive] = @fldDiscountTypeActive, [fldDiscountTypePercentage] = @fldDiscountTypePercentage, [DiscountTypeManagerOnly] = @DiscountTypeManagerOnly WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", System.Data.SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                    scCommand.Parameters.Add("@fldDiscountTypeActive", System.Data.SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                    scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                    scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Column-list update on the caller's open connection. It uses the same naming rule and SQL
    ''' building as the own-connection variant, but opens and closes nothing.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection,
                             ByVal lngfldDiscountTypeID As Long,
                             ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                Dim lstUpdates As New List(Of String)

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If

                    lstUpdates.Add("[" + spParam.ParameterName.TrimStart("@"c) + "] = " + spParam.ParameterName)
                Next

                ' The statement is built exactly as in the own-connection variant, so the same
                ' trace applies: one "[column] = @column" pair per parameter, in the order given.
                strCommand = "UPDATE [DiscountType] SET " + String.Join(", ", lstUpdates.ToArray()) + " WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    ' Parameter objects passed here are bound to this command, as in the
                    ' own-connection variant.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full update enlisted in the caller's transaction, so the change is kept only when the caller
    ''' commits and is undone on rollback. The transaction must belong to the connection passed with
    ''' it.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection,
                             ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
                             ByVal lngfldDiscountTypeID As Long,
                             ByVal strfldDiscountTypeDescription As String,
                             ByVal blnfldDiscountTypeActive As Boolean,
                             ByVal decfldDiscountTypePercentage As System.Nullable(Of Decimal),
                             ByVal blnDiscountTypeManagerOnly As System.Nullable(Of Boolean))
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                strCommand = "UPDATE [DiscountType] SET [fldDiscountTypeDescription] = @fldDiscountTypeDescription, [fldDiscountTypeActive] = @fldDiscountTypeActive, [fldDiscountTypePercentage] = @fldDiscountTypePercentage, [DiscountTypeManagerOnly] = @DiscountTypeManagerOnly WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                ' Passing the transaction to the command constructor is what lets the command run
                ' on a connection that has a pending transaction.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", System.Data.SqlDbType.VarChar).Value = strfldDiscountTypeDescription
                    scCommand.Parameters.Add("@fldDiscountTypeActive", System.Data.SqlDbType.Bit).Value = blnfldDiscountTypeActive
                    ' Empty Nullable arguments again become DBNull.Value so that the column is set
                    ' to NULL rather than the parameter being treated as missing.
                    If Not decfldDiscountTypePercentage.HasValue Then
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = decfldDiscountTypePercentage
                    End If
                    If Not blnDiscountTypeManagerOnly.HasValue Then
                        scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = blnDiscountTypeManagerOnly
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update in the caller's transaction. It takes the same connection and
    ''' transaction arguments as the two insert routines, so inserts and updates can share one unit
    ''' of work.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection,
                             ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
                             ByVal drRow As clsDrDiscountType)
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                strCommand = "UPDATE [DiscountType] SET [fldDiscountTypeDescription] = @fldDiscountTypeDescription, [fldDiscountTypeActive] = @fldDiscountTypeActive, [fldDiscountTypePercentage] = @fldDiscountTypePercentage, [DiscountTypeManagerOnly] = @DiscountTypeManagerOnly WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                ' The transaction is attached here, as in the other transactional overloads.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    scCommand.Parameters.Add("@fldDiscountTypeDescription", System.Data.SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
                    scCommand.Parameters.Add("@fldDiscountTypeActive", System.Data.SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
                    scCommand.Parameters.Add("@fldDiscountTypePercentage", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
                    scCommand.Parameters.Add("@DiscountTypeManagerOnly", System.Data.SqlDbType.Bit).Value = drRow(FieldNameDiscountTypeManagerOnly)
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Column-list update in the caller's transaction, combining the dynamic SET list of the
    ''' ParamArray overloads with caller-owned connection and transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection,
                             ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
                             ByVal lngfldDiscountTypeID As Long,
                             ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())
        Using objPerformance As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                Dim lstUpdates As New List(Of String)

                For Each spParam In aspParams
                    ' A name without @ stops the update before any SQL runs, and the error is
                    ' wrapped again by the general handler.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If

                    lstUpdates.Add("[" + spParam.ParameterName.TrimStart("@"c) + "] = " + spParam.ParameterName)
                Next

                ' For a single parameter @fldDiscountTypePercentage this gives "UPDATE
                ' [DiscountType] SET [fldDiscountTypePercentage] = @fldDiscountTypePercentage
                ' WHERE [fldDiscountTypeID] = @fldDiscountTypeID".
                strCommand = "UPDATE [DiscountType] SET " + String.Join(", ", lstUpdates.ToArray()) + " WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldDiscountTypeID", System.Data.SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbDiscountType.Update: Error updating record in table ""DiscountType"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads the whole DiscountType table into a typed table on its own connection and returns the
    ''' first row, or Nothing when the table is empty. The query has no WHERE or ORDER BY, so which
    ''' row comes first is decided by the server.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrDiscountType
        Using objPerformance As New modPerformance.TraceObject()
            ' Declared outside the Try so that the Return after the Try block can hand back
            ' Nothing when no row was loaded.
            Dim drRow As clsDrDiscountType = Nothing
            Try
                Dim strCommand As String
                strCommand = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strCommand, scConnection)
                        scCommand.CommandTimeout = 60
                        Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtDiscountType()
                                ' Fill runs on the connection opened above and adds one row per
                                ' record returned.
                                daAdapter.Fill(dtTable)
                                ' The count check is what produces Nothing for an empty table
                                ' instead of an index error.
                                If dtTable.Rows.Count > 0 Then
                                    ' Only the first row is kept; any further rows are left in the
                                    ' table that is disposed at End Using.
                                    drRow = CType(dtTable.Rows(0), clsDrDiscountType)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As System.Exception
                objPerformance.Exception(ex)
                ' Read failures are wrapped the same way as write failures, naming GetDataRow and
                ' the table.
                Throw New System.ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " + ex.Message, ex)
            End Try
            ' Reached only when no exception escaped, with either the first row or Nothing.
            Return drRow
        End Using
    End Function

End Class
