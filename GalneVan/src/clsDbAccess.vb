' Writes rows of the Access table (ID, description, active flag) to SQL Server through
' parameterized INSERT and UPDATE statements, and for inserts that let the server assign the key,
' reads that key back with SELECT @@Identity on the same connection. Each operation comes in
' variants that differ in who owns the connection: one opens and closes its own from
' g_strConnectionString, one runs on an already open connection supplied by the caller, and one
' also enlists its commands in the caller's transaction. Values come either as separate arguments
' or from a clsDrAccess row indexed by the column-name constants. Every method hands failures to
' its TraceObject and rethrows, wrapping all but thread aborts in an ApplicationException that
' names the method and table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbAccess
    ''' <summary>
    ''' Column names used both in the SQL text and as keys into clsDrAccess rows; each FieldName
    ''' constant is paired with a FieldType constant that matches the SqlDbType the commands below
    ''' give that column's parameter.
    ''' </summary>
    Public Const FieldNamefldAccessID As String = "fldAccessID"
    Public Const FieldTypefldAccessID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldAccessDescription As String = "fldAccessDescription"
    Public Const FieldTypefldAccessDescription As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldAccessActive As String = "fldAccessActive"
    Public Const FieldTypefldAccessActive As SqlDbType = SqlDbType.Bit
#Region "KEY INSERT"
    Friend Shared Function Insert(ByVal strfldAccessDescription As String, ByVal blnfldAccessActive As Boolean?) As Long
        Using trcObject As New TraceObject
            Dim lngReturnValue As Long
            Try
                ' Only the two non-key columns are listed, leaving fldAccessID for the server to
                ' assign.
                Const strSql As String = "INSERT INTO [Access] ([fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessDescription, @fldAccessActive)"


                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        ' Sixty seconds, double the SqlCommand default of 30; every command in
                        ' this class uses the same timeout.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                        ' A Nothing flag is sent as DBNull.Value so the column receives SQL NULL;
                        ' assigning Nothing directly to Value would leave the parameter without a
                        ' value, and SqlClient would reject the command as missing it.
                        If blnfldAccessActive Is Nothing Then
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            ' The boxed Boolean is sent through SqlDbType.Bit, so True is stored
                            ' as 1 and False as 0.
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                        End If
                        scCommand.ExecuteNonQuery()
                    End Using

                    Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60
                        ' ExecuteScalar returns the identity as a Decimal (SQL numeric), which
                        ' CLng narrows to Long; if no identity was produced the result is DBNull,
                        ' CLng throws, and the failure leaves through the wrapping Catch below.
                        lngReturnValue = CLng(scCommand.ExecuteScalar)
                    End Using

                    ' Releases the connection on the success path; if an exception is thrown
                    ' first, disposal at End Using closes it instead.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
            ' Reached only when the Try completes, since every Catch branch throws, so the value
            ' returned is always the key read back.
            Return lngReturnValue
        End Using
    End Function
    ''' <summary>
    ''' Inserts a row with a caller-chosen fldAccessID, sending all three columns; nothing is read
    ''' back because the caller already knows the key. The connection is opened and closed here.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldAccessID As Long, ByVal strfldAccessDescription As String, ByVal blnfldAccessActive As Boolean?)
        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessID], [fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessID, @fldAccessDescription, @fldAccessActive)"


                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Example: Insert(42, "Office", Nothing) sends @fldAccessID = 42,
                        ' @fldAccessDescription = 'Office' and @fldAccessActive = NULL.
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                        If blnfldAccessActive Is Nothing Then
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                        End If
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based counterpart of the key-returning Insert: reads description and flag from drRow by
    ''' column name and, instead of returning the generated key, writes it into drRow's fldAccessID
    ''' column, so the caller's row object changes as a side effect.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrAccess)
        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessDescription, @fldAccessActive)"


                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Row values are passed as they stand, without the Nothing-to-DBNull
                        ' branch the argument overloads use, so whatever the row holds for the
                        ' column goes straight into the parameter.
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                        scCommand.ExecuteNonQuery()
                    End Using

                    Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60
                        ' The scalar is stored exactly as ExecuteScalar returns it, without the
                        ' CLng conversion the Function overloads apply; what happens to its type
                        ' is up to the clsDrAccess indexer.
                        drRow(FieldNamefldAccessID) = scCommand.ExecuteScalar
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.InsertAutoKeys: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based counterpart of the explicit-key Insert: all three values, fldAccessID included,
    ''' come from drRow, and the row itself is not modified.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrAccess)
        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessID], [fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessID, @fldAccessDescription, @fldAccessActive)"


                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    Friend Shared Function Insert(
        ByVal scConnection As SqlClient.SqlConnection, ByVal strfldAccessDescription As String, ByVal blnfldAccessActive As Boolean?) As Long

        Using trcObject As New TraceObject
            Dim lngReturnValue As Long
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessDescription, @fldAccessActive)"


                ' The command is bound to the caller's connection with no transaction; if that
                ' connection has a pending local transaction, SqlClient refuses to run it, and the
                ' transaction overloads further down must be used instead.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                    If blnfldAccessActive Is Nothing Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If
                    scCommand.ExecuteNonQuery()
                End Using

                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60
                    lngReturnValue = CLng(scCommand.ExecuteScalar)
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
            Return lngReturnValue
        End Using
    End Function
    ''' <summary>
    ''' Explicit-key insert on a caller-supplied open connection, which is left open for the caller.
    ''' </summary>
    Friend Shared Sub Insert(
        ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldAccessID As Long, ByVal strfldAccessDescription As String, ByVal blnfldAccessActive As Boolean?)

        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessID], [fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessID, @fldAccessDescription, @fldAccessActive)"


                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                    If blnfldAccessActive Is Nothing Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based auto-key insert on the caller's open connection; the generated key is written into
    ''' drRow's fldAccessID column and the connection stays open.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(
        ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrAccess)

        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessDescription, @fldAccessActive)"


                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                    scCommand.ExecuteNonQuery()
                End Using

                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60
                    drRow(FieldNamefldAccessID) = scCommand.ExecuteScalar
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.InsertAutoKeys: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based explicit-key insert on the caller's open connection, taking all three values from
    ''' drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(
        ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrAccess)

        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessID], [fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessID, @fldAccessDescription, @fldAccessActive)"


                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Key-returning insert that enlists both the INSERT and the identity query in stTransaction,
    ''' which must belong to scConnection. The row and the returned key only become permanent if the
    ''' caller commits; after a rollback the returned key refers to no stored row.
    ''' </summary>
    Friend Shared Function Insert(
        ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldAccessDescription As String, ByVal blnfldAccessActive As Boolean?) As Long

        Using trcObject As New TraceObject
            Dim lngReturnValue As Long
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessDescription, @fldAccessActive)"


                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                    If blnfldAccessActive Is Nothing Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If
                    scCommand.ExecuteNonQuery()
                End Using

                ' The identity query also carries the transaction, because SqlClient requires
                ' every command on a connection with a pending local transaction to be enlisted in
                ' it.
                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    lngReturnValue = CLng(scCommand.ExecuteScalar)
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
            Return lngReturnValue
        End Using
    End Function
    ''' <summary>
    ''' Explicit-key insert inside the caller's transaction; committing or rolling back is left
    ''' entirely to the caller.
    ''' </summary>
    Friend Shared Sub Insert(
        ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldAccessID As Long, ByVal strfldAccessDescription As String, ByVal blnfldAccessActive As Boolean?)

        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessID], [fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessID, @fldAccessDescription, @fldAccessActive)"


                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                    If blnfldAccessActive Is Nothing Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based auto-key insert inside the caller's transaction; the key written into drRow stays
    ''' in the row even if the caller later rolls back, in which case the row holds a key with no
    ''' matching record.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(
        ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrAccess)

        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessDescription, @fldAccessActive)"


                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                    scCommand.ExecuteNonQuery()
                End Using

                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    drRow(FieldNamefldAccessID) = scCommand.ExecuteScalar
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.InsertAutoKeys: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based explicit-key insert inside the caller's transaction, with all values taken from
    ''' drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(
        ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrAccess)

        Using trcObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [Access] ([fldAccessID], [fldAccessDescription], [fldAccessActive]) VALUES (@fldAccessID, @fldAccessDescription, @fldAccessActive)"


                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Insert: Error inserting record to table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region


#Region "Update"
    ''' <summary>
    ''' Overwrites description and flag of the row whose fldAccessID matches; both columns are
    ''' always set, so passing Nothing for the flag writes NULL rather than leaving it unchanged.
    ''' The affected-row count from ExecuteNonQuery is discarded, so an ID with no matching row
    ''' updates nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Update(
        ByVal lngfldAccessID As Long, ByVal strfldAccessDescription As String, ByVal blnfldAccessActive As Boolean?)

        Using trcObject As New TraceObject
            Try
                Const strSql As String = "UPDATE [Access] SET [fldAccessDescription] = @fldAccessDescription, [fldAccessActive] = @fldAccessActive WHERE [fldAccessID] = @fldAccessID"


                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                        If blnfldAccessActive Is Nothing Then
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                        End If
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same full update with all three values read from drRow: the row's ID selects the record and
    ''' the other two columns overwrite it.
    ''' </summary>
    Friend Shared Sub Update(
        ByVal drRow As clsDrAccess)

        Using trcObject As New TraceObject
            Try
                Const strSql As String = "UPDATE [Access] SET [fldAccessDescription] = @fldAccessDescription, [fldAccessActive] = @fldAccessActive WHERE [fldAccessID] = @fldAccessID"


                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
#Region "Update params"
    ''' <summary>
    ''' Updates only the columns named by the given parameters on the row with fldAccessID, on a
    ''' connection opened and closed here. Each parameter's name minus its leading @ is taken as the
    ''' column name, so the caller decides which columns change, while the values still travel as
    ''' parameters.
    ''' </summary>
    Friend Shared Sub Update(
        ByVal lngfldAccessID As Long, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        Using trcObject As New TraceObject
            Dim strSql As String
            Dim lstrSetStatements As New Collections.Generic.List(Of String)
            Try
                ' Every name must begin with @, since it serves both as the SQL variable and,
                ' stripped, as the column; a name without it is rejected before any connection
                ' opens, and that error is wrapped again by the generic Catch below.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart removes every leading @, so a parameter named @fldAccessActive
                    ' yields the fragment [fldAccessActive] = @fldAccessActive.
                    lstrSetStatements.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Example: parameters @fldAccessDescription and @fldAccessActive give UPDATE
                ' [Access] SET [fldAccessDescription] = @fldAccessDescription, [fldAccessActive] =
                ' @fldAccessActive WHERE [fldAccessID] = @fldAccessID. With no parameters the SET
                ' list is empty, the statement is not valid SQL, and the failure surfaces as the
                ' wrapped ApplicationException.
                strSql = "UPDATE [Access] SET " & String.Join(", ", lstrSetStatements.ToArray()) & " WHERE [fldAccessID] = @fldAccessID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key parameter is added here, so the caller must not also pass one
                        ' named @fldAccessID; the command would then declare that variable twice
                        ' and the server rejects it.
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        ' AddRange puts the caller's SqlParameter objects themselves into this
                        ' command's collection; SqlClient refuses a parameter already held by
                        ' another command's collection, so each call needs parameters not attached
                        ' elsewhere.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw
            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
End Class
