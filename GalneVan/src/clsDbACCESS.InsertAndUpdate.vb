' Writes rows to the ACCESS table through SqlClient with parameterized INSERT and UPDATE
' statements, in overloads that differ in where the values come from and who owns the connection.
' Each write either opens and closes its own connection from g_strConnectionString, runs on an
' open connection the caller passes in, or runs on that connection inside a transaction the caller
' passes in. Inserts that leave fldAccessID to the database follow the INSERT with SELECT
' @@Identity on the same connection, then return the new key or store it back into a clsDrACCESS
' row. Every method runs inside a TraceObject scope and hands exceptions to it; thread aborts are
' rethrown unchanged, and any other failure is wrapped in an ApplicationException that keeps the
' original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbACCESS


    Friend Shared Function Insert( _
        ByVal strfldAccessDescription As String, _
        ByVal blnfldAccessActive As Boolean?) _
        As Long

        ' The trace scope encloses the whole body, so it is disposed after the connection and on
        ' every exit path, including the rethrows below.
        Using oTrace As New TraceObject

            Try
                ' Only the two data columns are listed; fldAccessID is left out so the server
                ' supplies its value.
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessDescription, @fldAccessActive" & _
                           ")"
                ' The connection lives only for this call, and the identity query below must run
                ' on this same connection because @@Identity belongs to the session.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' The five-second limit applies to this statement only; a slower INSERT
                        ' raises a SqlException, which is wrapped below.
                        scCommand.CommandTimeout = 5

                        ' No size is given, so SqlClient sizes the VarChar from the value. A
                        ' Nothing description is not turned into DBNull, so the parameter goes
                        ' without a value and SQL Server reports it as not supplied.
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription

                        ' An empty Boolean? becomes SQL NULL through DBNull.Value; a present value
                        ' is stored as bit 1 for True and 0 for False.
                        If Not blnfldAccessActive.HasValue Then
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                        End If

                        ' The affected-row count is discarded; a constraint violation surfaces as
                        ' a SqlException and is caught below.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' @@Identity is the last identity value generated on this connection in any
                    ' scope of the session, including triggers fired by the INSERT, not only the
                    ' value from the statement above.
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 5
                        ' ExecuteScalar returns the identity as a boxed Decimal, which is
                        ' converted to Long when it is assigned to the function name; the value is
                        ' returned when the function exits.
                        Insert = scCommand.ExecuteScalar()
                    End Using

                    ' On an exception this line is skipped, and disposal by the Using block closes
                    ' the connection instead.
                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are rethrown as they are, so callers see the abort itself rather
                ' than a wrapped ApplicationException.
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' The message names the method and the table and appends the original message; the
                ' original exception, a SqlException included, stays reachable as InnerException.
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Function


    ''' <summary>
    ''' Works like the auto-key insert on its own connection, but the caller supplies fldAccessID,
    ''' so nothing is read back. If fldAccessID is an identity column, SQL Server accepts an
    ''' explicit value only while IDENTITY_INSERT is ON for ACCESS.
    ''' </summary>
    Friend Shared Sub Insert( _
        ByVal lngfldAccessID As Long, _
        ByVal strfldAccessDescription As String, _
        ByVal blnfldAccessActive As Boolean?)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessID], [fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessID, @fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5

                        ' BigInt matches the 64-bit Long, so any key value passes without range
                        ' loss.
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription

                        If Not blnfldAccessActive.HasValue Then
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                        End If

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Inserts the description and active flag held in drRow, then writes the server-assigned key
    ''' back into the row's fldAccessID field, so the caller's row gains its key in place.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbACCESS.clsDrACCESS)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5

                        ' Row values go straight into the parameters with no null mapping, so
                        ' whatever the row's indexer returns, DBNull included, is what is sent.
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                        scCommand.ExecuteNonQuery()
                    End Using

                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 5
                        ' The identity value replaces whatever fldAccessID held before. If the
                        ' call fails before this line, the row keeps its old key.
                        drRow(FieldNamefldAccessID) = scCommand.ExecuteScalar()
                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.InsertAutoKeys: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Inserts every field of drRow, fldAccessID included, so the row must already hold the key it
    ''' is to be stored under; the row itself is not changed.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbACCESS.clsDrACCESS)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessID], [fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessID, @fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5

                        ' This method binds three parameters, where InsertAutoKeys binds two; each
                        ' name must match its placeholder in strSql exactly.
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Caller-connection form of the auto-key insert: the caller must pass an open connection and
    ''' keeps ownership of it, since it is neither opened nor closed here.
    ''' </summary>
    Friend Shared Function Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal strfldAccessDescription As String, _
        ByVal blnfldAccessActive As Boolean?) _
        As Long

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessDescription, @fldAccessActive" & _
                           ")"
                ' If the caller's connection has a pending local transaction, SqlClient refuses
                ' commands that do not carry it; the transaction overloads further down handle
                ' that case.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription

                    If Not blnfldAccessActive.HasValue Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

                ' Sharing the caller's connection keeps this SELECT in the session that ran the
                ' INSERT, which @@Identity needs. Any earlier identity value the caller produced
                ' on this connection is superseded by this one.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 5
                    ' Returning from inside the Using blocks still disposes the command and the
                    ' trace scope before the value reaches the caller.
                    Return scCommand.ExecuteScalar()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Function


    ''' <summary>
    ''' Caller-connection form of the explicit-key insert; nothing is read back, and the connection
    ''' stays open for the caller's further statements.
    ''' </summary>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal lngfldAccessID As Long, _
        ByVal strfldAccessDescription As String, _
        ByVal blnfldAccessActive As Boolean?)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessID], [fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessID, @fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription

                    If Not blnfldAccessActive.HasValue Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Caller-connection form of InsertAutoKeys; the key written into drRow comes from the same
    ''' session that ran the INSERT.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal drRow As clsDbACCESS.clsDrACCESS)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                    scCommand.ExecuteNonQuery()
                End Using

                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 5
                    drRow(FieldNamefldAccessID) = scCommand.ExecuteScalar()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.InsertAutoKeys: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Caller-connection form of InsertManualKeys; drRow must already carry fldAccessID, and the
    ''' connection stays open afterwards.
    ''' </summary>
    Friend Shared Sub InsertManualKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal drRow As clsDbACCESS.clsDrACCESS)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessID], [fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessID, @fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Transaction form of the auto-key insert: both commands are enlisted in stTransaction, so the
    ''' row becomes permanent only when the caller commits, and a rollback discards it even though
    ''' its key has already been returned.
    ''' </summary>
    Friend Shared Function Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strfldAccessDescription As String, _
        ByVal blnfldAccessActive As Boolean?) _
        As Long

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessDescription, @fldAccessActive" & _
                           ")"
                ' stTransaction must belong to scConnection, because SqlClient rejects a command
                ' whose transaction is tied to a different connection.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription

                    If Not blnfldAccessActive.HasValue Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

                ' The identity query also carries the transaction; without it SqlClient would
                ' refuse to run it on a connection with a pending transaction.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    Return scCommand.ExecuteScalar()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Function


    ''' <summary>
    ''' Transaction form of the explicit-key insert. This method neither commits nor rolls back, so
    ''' after an exception the caller decides what happens to stTransaction.
    ''' </summary>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal lngfldAccessID As Long, _
        ByVal strfldAccessDescription As String, _
        ByVal blnfldAccessActive As Boolean?)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessID], [fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessID, @fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription

                    If Not blnfldAccessActive.HasValue Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Transaction form of InsertAutoKeys. After a rollback, drRow still holds the key that was
    ''' assigned, though no row with that key remains.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal drRow As clsDbACCESS.clsDrACCESS)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                    scCommand.ExecuteNonQuery()
                End Using

                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    drRow(FieldNamefldAccessID) = scCommand.ExecuteScalar()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.InsertAutoKeys: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Transaction form of InsertManualKeys; the INSERT becomes permanent only when the caller
    ''' commits stTransaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal drRow As clsDbACCESS.clsDrACCESS)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "INSERT INTO [ACCESS] (" & _
                           "[fldAccessID], [fldAccessDescription], [fldAccessActive]" & _
                           ") VALUES (" & _
                           "@fldAccessID, @fldAccessDescription, @fldAccessActive" & _
                           ")"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Insert: Error inserting record to table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Overwrites both data columns of the row whose fldAccessID matches, on a connection this
    ''' method opens itself. Both columns are always set, so passing Nothing for blnfldAccessActive
    ''' sets the flag to NULL rather than leaving it as it was.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal lngfldAccessID As Long, _
        ByVal strfldAccessDescription As String, _
        ByVal blnfldAccessActive As Boolean?)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "UPDATE [ACCESS] SET " & _
                           "[fldAccessDescription] = @fldAccessDescription, [fldAccessActive] = @fldAccessActive " & _
                           "WHERE [fldAccessID] = @fldAccessID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5

                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription

                        If Not blnfldAccessActive.HasValue Then
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                        End If

                        ' If no row has this key, the UPDATE touches zero rows, and because the
                        ' count is discarded the call still returns normally.
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Update: Error updating record in table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Writes the row's description and active flag back under the key the row holds; the key is
    ''' used only in the WHERE clause and is never changed.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDbACCESS.clsDrACCESS)

        Using oTrace As New TraceObject

            Try
                Dim strSql As String = "UPDATE [ACCESS] SET " & _
                           "[fldAccessDescription] = @fldAccessDescription, [fldAccessActive] = @fldAccessActive " & _
                           "WHERE [fldAccessID] = @fldAccessID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The row's fldAccessID, bound as BigInt, picks the record to overwrite.
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                        scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Update: Error updating record in table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Updates only the columns named by the given parameters, for the row with key lngfldAccessID,
    ''' and builds the SET clause from the parameter names.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldAccessID As Long, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New TraceObject

            Dim strSql As String
            Dim lstrFields As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    ' This is thrown inside the Try, so the caller receives it wrapped in the
                    ' ApplicationException built below.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column name is the parameter name without its leading @, so
                    ' "@fldAccessDescription" gives "[fldAccessDescription] =
                    ' @fldAccessDescription". Only the value travels as a parameter; the name goes
                    ' into the SQL text exactly as given.
                    lstrFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With parameters @fldAccessDescription and @fldAccessActive this yields "UPDATE
                ' [ACCESS] SET [fldAccessDescription] = @fldAccessDescription, [fldAccessActive] =
                ' @fldAccessActive WHERE [fldAccessID] = @fldAccessID". With no parameters the SET
                ' list is empty, the server rejects the statement, and the error comes back
                ' wrapped.
                strSql = "UPDATE [ACCESS] SET " & String.Join(", ", lstrFields.ToArray) & " WHERE [fldAccessID] = @fldAccessID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The key parameter is added first and the caller's parameters after it.
                        ' Callers must not pass one named @fldAccessID, since the command would
                        ' then hold two parameters with that name.
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        ' AddRange attaches the caller's own SqlParameter objects. A SqlParameter
                        ' can belong to only one parameter collection at a time, so each call
                        ' needs parameters that are not already attached to another command.
                        scCommand.Parameters.AddRange(aspParams)
                        ' Types, sizes and values come entirely from the caller's parameters; none
                        ' are set here.
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Update: Error updating record in table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


End Class
