' Inserts rows into the Payments table with parameterised INSERT statements, in three tiers of
' overloads: ones that open and close their own connection from g_strConnectionString, ones that
' run on a connection the caller has already opened, and ones that also enlist the caller's
' SqlTransaction. In each tier, values come either from separate arguments or from a clsDrPayments
' row keyed by the FieldName constants. Variants without an ID let the database assign
' fldPaymentID and read it back with SELECT @@Identity on the same connection; the others write
' the given ID. Every method logs failures through a TraceObject and rethrows them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPayments

    'Field names and types:
    'fldPaymentID    bigint
    'fldPaymentDescription    varchar
    'fldPaymentActive    bit
    'fldPaymentProcess    varchar
    'fldPaymentIncludeInTakings    bit

    Public Const FieldNamefldPaymentID As String = "fldPaymentID"
    ''' <summary>
    ''' Each FieldType constant matches the SqlDbType that the parameters below are created with for
    ''' that column, and each FieldName constant is the key used to index clsDrPayments rows in the
    ''' row-based methods.
    ''' </summary>
    Public Const FieldTypefldPaymentID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldPaymentDescription As String = "fldPaymentDescription"
    Public Const FieldTypefldPaymentDescription As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldPaymentActive As String = "fldPaymentActive"
    Public Const FieldTypefldPaymentActive As SqlDbType = SqlDbType.Bit
    Public Const FieldNamefldPaymentProcess As String = "fldPaymentProcess"
    Public Const FieldTypefldPaymentProcess As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldPaymentIncludeInTakings As String = "fldPaymentIncludeInTakings"
    Public Const FieldTypefldPaymentIncludeInTakings As SqlDbType = SqlDbType.Bit

    Friend Shared Function Insert(ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean) As Long
        Using I As New TraceObject
            Try
                ' The column list leaves out fldPaymentID, so its value comes from the table's own
                ' definition and is then read back below.
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is in seconds; a statement still running after 60 seconds
                        ' raises a SqlException, which the general handler below wraps.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                        ' Only the process string is mapped from Nothing to DBNull.Value, so
                        ' fldPaymentProcess can be stored as NULL; the description is passed as
                        ' given, and neither Boolean can be null.
                        If (strfldPaymentProcess Is Nothing) Then
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                        End If
                        scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                        ' ExecuteNonQuery runs outside any transaction here, so the row is
                        ' committed as soon as it returns, before the identity query runs.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' SELECT @@Identity returns numeric data that SqlClient hands back as a
                    ' Decimal, and CType narrows it to Long. For example, a generated ID of 42
                    ' comes back as 42D and is returned as 42L. If the session has generated no
                    ' identity value, the scalar is DBNull, the cast fails, and the caller
                    ' receives the wrapped ApplicationException.
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60
                        Insert = CType(scCommand.ExecuteScalar, Long)
                    End Using
                    ' Close hands the connection back to SqlClient's pool when pooling is on; the
                    ' Using block would also close it on Dispose.
                    scConnection.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                ' ThreadAbortException is caught first so that it is logged and rethrown unchanged
                ' instead of being wrapped by the general handler.
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                ' Other failures are logged, then rethrown as an ApplicationException whose
                ' message names the method and the table and appends the original message, with
                ' the original kept as InnerException.
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts a payment with a caller-chosen fldPaymentID, so nothing is read back. Whether the
    ''' table accepts an explicit value in that column depends on its definition; a duplicate key or
    ''' a rejected explicit value raises a SqlException that is wrapped like any other failure.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean)
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                        If (strfldPaymentProcess Is Nothing) Then
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                        End If
                        scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based counterpart of the first Insert. It reads the four non-key columns from drRow
    ''' through the FieldName constants and writes the generated ID back into the row's fldPaymentID
    ''' instead of returning it, so the caller finds the key on the same row object.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPayments)
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Row values are passed as they stand, with no Nothing-to-DBNull mapping
                        ' here; whatever the row's indexer returns for a column is what reaches
                        ' the parameter.
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                        scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                        scCommand.ExecuteNonQuery()
                    End Using

                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60
                        ' The raw scalar is stored without the CType to Long used by the argument
                        ' overloads, so any conversion is left to the row's indexer.
                        drRow(FieldNamefldPaymentID) = scCommand.ExecuteScalar
                    End Using
                    scConnection.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.InsertAutoKeys: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based counterpart of the explicit-ID Insert. The key is taken from drRow's fldPaymentID
    ''' along with the other four columns, so the row must already hold the intended ID; the row
    ''' itself is not modified.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPayments)
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                        scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the first Insert, but on a connection the caller owns: it must already be open, it
    ''' is neither opened nor closed here, and it stays open afterwards. The identity query sees
    ''' this insert as long as nothing else runs on that connection in between. If the connection
    ''' has a pending local transaction, SqlClient refuses commands that are not given that
    ''' transaction, so the transaction overload must be used instead.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean) As Long
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                    If (strfldPaymentProcess Is Nothing) Then
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                    scCommand.ExecuteNonQuery()
                End Using

                ' The identity query runs on the caller's connection, which is the same session as
                ' the INSERT above, so it reports this insert's ID.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60
                    Insert = CType(scCommand.ExecuteScalar, Long)
                End Using
            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Explicit-ID insert on a caller-owned open connection. As with the other connection
    ''' overloads, only the commands are disposed here; scConnection is never opened, closed or
    ''' disposed.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean)
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                    If (strfldPaymentProcess Is Nothing) Then
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based, generated-ID insert on a caller-owned connection, with the new ID written to
    ''' drRow's fldPaymentID. No transaction is used, so if the identity query fails after the
    ''' INSERT succeeds, the row stays in the table but no key is written to drRow.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPayments)
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                    scCommand.ExecuteNonQuery()
                End Using

                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60
                    ' The generated key is written to drRow only after the identity query has
                    ' succeeded.
                    drRow(FieldNamefldPaymentID) = scCommand.ExecuteScalar
                End Using
            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.InsertAutoKeys: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based explicit-ID insert on a caller-owned connection, with all five columns taken from
    ''' drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPayments)
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Generated-ID insert inside the caller's transaction, which must belong to scConnection. Both
    ''' commands receive the transaction, because SqlClient rejects a command on a connection with a
    ''' pending local transaction unless that transaction is attached. The returned ID is available
    ''' at once, but the row persists only if the caller commits; after a rollback, the returned ID
    ''' refers to no row.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean) As Long
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                    If (strfldPaymentProcess Is Nothing) Then
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                    scCommand.ExecuteNonQuery()
                End Using

                ' The identity query is enlisted as well; SqlClient would refuse to run it on this
                ' connection without the transaction.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Insert = CType(scCommand.ExecuteScalar, Long)
                End Using
            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Explicit-ID insert enlisted in the caller's transaction. Commit and rollback are left to the
    ''' caller, and on failure the transaction is left untouched for the caller to handle.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean)
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                    If (strfldPaymentProcess Is Nothing) Then
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based generated-ID insert enlisted in the caller's transaction. drRow's fldPaymentID is
    ''' set before the caller commits, so a later rollback leaves the row holding an ID that has no
    ''' matching record.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPayments)
        Using I As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                    scCommand.ExecuteNonQuery()
                End Using

                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    drRow(FieldNamefldPaymentID) = scCommand.ExecuteScalar
                End Using
            Catch tae As Threading.ThreadAbortException
                I.Exception(tae)
                Throw
            Catch ex As Exception
                I.Exception(ex)
                Throw New ApplicationException("clsDbPayments.InsertAutoKeys: Error inserting record to table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
