' Writes rows of the ProductLocation table through parameterised INSERT and UPDATE commands, in
' three forms that differ only in who owns the connection. The Connection region opens and closes
' its own SqlConnection from g_strConnectionString, the Enlist region runs on an open connection
' the caller supplies, and the Transaction region also binds every command to the caller's
' SqlTransaction. Each region has inserts that let the database generate fldProductLocationID and
' read it back with SELECT @@Identity on the same connection, and inserts that write a key chosen
' by the caller. Values arrive either as separate arguments or from a clsDrProductLocation row
' indexed by the FieldName constants, and the auto-key row variants write the generated ID back
' into that row. Updates exist only in the self-connecting form, and every method logs exceptions
' to a TraceObject, rethrows ThreadAbortException unchanged and wraps anything else in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductLocation

    ''' <summary>
    ''' Column names and SQL types of the ProductLocation table. The FieldName constants are the
    ''' keys used to index clsDrProductLocation rows below, while the Parameters.Add calls repeat
    ''' the matching SqlDbType values as literals, so a column type change has to be made in both
    ''' places.
    ''' </summary>
    Public Const FieldNamefldProductLocationID As String = "fldProductLocationID"
    Public Const FieldTypefldProductLocationID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldProductLocationDescription As String = "fldProductLocationDescription"
    Public Const FieldTypefldProductLocationDescription As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldProductLocationActive As String = "fldProductLocationActive"
    Public Const FieldTypefldProductLocationActive As SqlDbType = SqlDbType.Bit

#Region "Insert"

#Region "Connection"

    ''' <summary>
    ''' Inserts a row with a database-generated key and returns that key. The connection is private
    ''' to this call: it is opened here and disposed on every exit path.
    ''' </summary>
    Friend Shared Function Insert(strfldProductLocationDescription As String, _
     blnfldProductLocationActive As Boolean) As Long

        ' objTracer is disposed when the Using ends, which covers normal returns and rethrown
        ' exceptions alike.
        Using objTracer As New TraceObject()

            Try
                ' Only the description and active flag are listed, so fldProductLocationID is left
                ' for the database to generate.
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationDescription, @fldProductLocationActive)"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQLINSERT, scConnection)
                        ' Allows 60 seconds per command instead of the SqlCommand default of 30.
                        scCommand.CommandTimeout = 60

                        ' No size is given, so SqlClient sizes the VarChar from the value's
                        ' length. A Nothing value is treated as a missing parameter rather than
                        ' SQL NULL, so the command fails and ends up in the wrapping Catch below.
                        scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
                        scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive

                        ' The affected-row count is not checked, so a failed insert shows up only
                        ' as an exception.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Read back auto key.
                    Dim lngProductLocationID As Long
                    ' @@Identity is the last identity value generated in this connection's
                    ' session. This SELECT must therefore run on the same open connection,
                    ' straight after the INSERT.
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60

                        ' ExecuteScalar returns an Object, a Decimal for @@Identity, which is
                        ' converted implicitly to Long here; for example, a returned 42D becomes
                        ' 42L.
                        lngProductLocationID = scCommand.ExecuteScalar
                    End Using

                    ' Close is explicit on the success path; on an exception path the enclosing
                    ' Using disposes, and so closes, the connection instead.
                    scConnection.Close()

                    Return lngProductLocationID
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Kept apart from the general Catch so that a thread abort is logged and rethrown
                ' as itself rather than wrapped in an ApplicationException.
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended
                ' after the method and table prefix, so the caller sees both the location and the
                ' database's own error text.
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Inserts a row whose key is supplied by the caller instead of generated, so nothing is read
    ''' back. Any database rejection of the key or values surfaces as the wrapped
    ''' ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(lngfldProductLocationID As Long, _
     strfldProductLocationDescription As String, _
     blnfldProductLocationActive As Boolean)

        Using objTracer As New TraceObject()

            Try
                ' fldProductLocationID is listed explicitly, so lngfldProductLocationID is written
                ' as the row's key.
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationID, @fldProductLocationDescription, @fldProductLocationActive)"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQLINSERT, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                        scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
                        scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Performs the same insert as the generated-key Insert, but reads the values from drRow by the
    ''' FieldName constants. The generated key is stored back into drRow's fldProductLocationID
    ''' instead of being returned, so the caller's row object carries the new key afterwards.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(drRow As clsDbProductLocation.clsDrProductLocation)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationDescription, @fldProductLocationActive)"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQLINSERT, scConnection)
                        scCommand.CommandTimeout = 60

                        ' drRow values are passed through as Objects, and the parameter's
                        ' SqlDbType decides how SqlClient converts them when the command runs.
                        scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
                        scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)

                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Read back auto key.
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60

                        ' The ExecuteScalar Object is handed to the row's indexer as returned,
                        ' with no conversion in this method.
                        drRow(FieldNamefldProductLocationID) = scCommand.ExecuteScalar
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.InsertAutoKeys: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Writes drRow including its existing fldProductLocationID, so the row must already carry the
    ''' key to use. Unlike InsertAutoKeys, drRow is only read here.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDbProductLocation.clsDrProductLocation)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationID, @fldProductLocationDescription, @fldProductLocationActive)"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQLINSERT, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
                        scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
                        scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Enlist"

    ''' <summary>
    ''' Enlist form of the generated-key Insert. It runs on scConnection, which the caller must have
    ''' opened and still owns; this method neither opens nor closes it, so several calls can share
    ''' one connection. The connection must not have a pending local SqlTransaction, because
    ''' SqlClient rejects commands whose Transaction is not set in that state; the Transaction
    ''' region covers that case.
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, _
     strfldProductLocationDescription As String, _
     blnfldProductLocationActive As Boolean) As Long

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationDescription, @fldProductLocationActive)"

                ' The command carries no transaction, so in the server's default autocommit mode
                ' the INSERT is committed as soon as it executes.
                Using scCommand As New SqlCommand(strSQLINSERT, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
                    scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive

                    scCommand.ExecuteNonQuery()
                End Using

                ' Read back auto key.
                Dim lngProductLocationID As Long
                ' Runs on the same scConnection straight after the INSERT, so @@Identity returns
                ' the key that INSERT generated.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60

                    lngProductLocationID = scCommand.ExecuteScalar
                End Using

                ' Returned while the connection stays open for the caller's next command.
                Return lngProductLocationID

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Enlist form of the caller-keyed Insert. The caller's open connection is used and left open,
    ''' and nothing is read back.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, _
     lngfldProductLocationID As Long, _
     strfldProductLocationDescription As String, _
     blnfldProductLocationActive As Boolean)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationID, @fldProductLocationDescription, @fldProductLocationActive)"

                Using scCommand As New SqlCommand(strSQLINSERT, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                    scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
                    scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Enlist form of InsertAutoKeys. The generated key is read back on the caller's connection and
    ''' written into drRow.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, drRow As clsDbProductLocation.clsDrProductLocation)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationDescription, @fldProductLocationActive)"

                Using scCommand As New SqlCommand(strSQLINSERT, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
                    scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)

                    scCommand.ExecuteNonQuery()
                End Using

                ' Read back auto key.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60

                    drRow(FieldNamefldProductLocationID) = scCommand.ExecuteScalar
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.InsertAutoKeys: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Enlist form of InsertManualKeys. drRow must already hold the key, and it is only read.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDbProductLocation.clsDrProductLocation)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationID, @fldProductLocationDescription, @fldProductLocationActive)"

                Using scCommand As New SqlCommand(strSQLINSERT, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
                    scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
                    scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#Region "Transaction"

    ''' <summary>
    ''' Transaction form of the generated-key Insert. Both commands are bound to stTransaction,
    ''' which must belong to scConnection, and nothing is committed here. The row persists only if
    ''' the caller commits, so after a rollback the returned key refers to no row.
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, _
     strfldProductLocationDescription As String, _
     blnfldProductLocationActive As Boolean) As Long

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationDescription, @fldProductLocationActive)"

                ' SqlClient requires the pending transaction to be set on every command of a
                ' connection that has one. That is why both the INSERT and the SELECT here take
                ' stTransaction.
                Using scCommand As New SqlCommand(strSQLINSERT, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
                    scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive

                    scCommand.ExecuteNonQuery()
                End Using

                ' Read back auto key.
                Dim lngProductLocationID As Long
                ' Reads the key inside the same uncommitted transaction, so the caller can use it
                ' for related inserts before committing.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    lngProductLocationID = scCommand.ExecuteScalar
                End Using

                Return lngProductLocationID

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Transaction form of the caller-keyed Insert. The row is written within stTransaction, and
    ''' committing or rolling back is left to the caller.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, _
     lngfldProductLocationID As Long, _
     strfldProductLocationDescription As String, _
     blnfldProductLocationActive As Boolean)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationID, @fldProductLocationDescription, @fldProductLocationActive)"

                Using scCommand As New SqlCommand(strSQLINSERT, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                    scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
                    scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transaction form of InsertAutoKeys. drRow receives the generated key while the insert is
    ''' still uncommitted, so after a rollback the row object holds a key with no matching record.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbProductLocation.clsDrProductLocation)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationDescription, @fldProductLocationActive)"

                Using scCommand As New SqlCommand(strSQLINSERT, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
                    scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)

                    scCommand.ExecuteNonQuery()
                End Using

                ' Read back auto key.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    drRow(FieldNamefldProductLocationID) = scCommand.ExecuteScalar
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.InsertAutoKeys: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transaction form of InsertManualKeys. It reads drRow's key and values and writes them within
    ''' stTransaction without changing drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbProductLocation.clsDrProductLocation)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLINSERT As String = "INSERT INTO [ProductLocation] ([fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive]) VALUES (@fldProductLocationID, @fldProductLocationDescription, @fldProductLocationActive)"

                Using scCommand As New SqlCommand(strSQLINSERT, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
                    scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
                    scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Insert: Error inserting record to table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

#End Region

#Region "Update"


#Region "Connection"

    ''' <summary>
    ''' Overwrites the description and active flag of the row whose fldProductLocationID matches.
    ''' The affected-row count from ExecuteNonQuery is discarded, so an ID with no matching row
    ''' changes nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Update(lngfldProductLocationID As Long, _
     strfldProductLocationDescription As String, _
     blnfldProductLocationActive As Boolean)

        Using objTracer As New TraceObject()

            Try
                ' The ID appears only in the WHERE clause, so this update never changes the key
                ' itself.
                Dim strSQLUPDATE As String = "UPDATE [ProductLocation] SET [fldProductLocationDescription] = @fldProductLocationDescription, [fldProductLocationActive] = @fldProductLocationActive WHERE [fldProductLocationID] = @fldProductLocationID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQLUPDATE, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                        scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
                        scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Performs the same full update with the key and both values read from drRow; drRow is only
    ''' read, and a key that matches no row is likewise ignored.
    ''' </summary>
    Friend Shared Sub Update(drRow As clsDbProductLocation.clsDrProductLocation)

        Using objTracer As New TraceObject()

            Try
                Dim strSQLUPDATE As String = "UPDATE [ProductLocation] SET [fldProductLocationDescription] = @fldProductLocationDescription, [fldProductLocationActive] = @fldProductLocationActive WHERE [fldProductLocationID] = @fldProductLocationID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQLUPDATE, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
                        scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
                        scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Updates only the columns named by aspParams on the row with lngfldProductLocationID,
    ''' building each SET entry from a parameter's name. Each name must therefore be '@' followed by
    ''' a real ProductLocation column name, and columns not passed keep their stored values.
    ''' </summary>
    Friend Shared Sub Update(lngfldProductLocationID As Long, ByVal ParamArray aspParams As SqlParameter())

        Using objTracer As New TraceObject()

            Try
                ' strSet collects one assignment per parameter, in the order given. For example,
                ' parameters @a and @b produce "UPDATE [ProductLocation] SET [a] = @a, [b] = @b
                ' WHERE [fldProductLocationID] = @fldProductLocationID". With no parameters the
                ' SET list is empty and the server rejects the statement, which surfaces as the
                ' wrapped ApplicationException.
                Dim strSet As New List(Of String)()
                For Each pParameter As SqlParameter In aspParams
                    ' This throw is inside the Try, so it is caught below and rewrapped with the
                    ' method prefix. For example, a parameter named fldX ends up as
                    ' "clsDbProductLocation.Update: Error updating record in table
                    ' "ProductLocation": Parameter name missing leading '@'. Parameter: fldX".
                    If Not pParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                    End If
                    ' TrimStart removes every leading '@' and the name is bracketed. For example,
                    ' "@fldProductLocationActive" gives "[fldProductLocationActive] =
                    ' @fldProductLocationActive", with the column on the left and the unchanged
                    ' parameter name on the right.
                    strSet.Add("[" & pParameter.ParameterName.TrimStart("@"c) & "] = " & pParameter.ParameterName)
                Next

                ' --- Note: if column names do not have square braces (e.g. '['x']') then make sure you wrap them when you build the command text string. ---
                Dim strSQLUPDATE As String = "UPDATE [ProductLocation] SET " & String.Join(", ", strSet.ToArray()) & " WHERE [fldProductLocationID] = @fldProductLocationID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQLUPDATE, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The key parameter is added first under the fixed name used in the WHERE
                        ' clause. The caller's parameters follow via AddRange and become part of
                        ' this command's collection, carrying their own types and values.
                        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                        scCommand.Parameters.AddRange(aspParams)

                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Close on the success path; the Using disposes the connection on an exception
                    ' path, as in the other self-connecting methods.
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using

    End Sub


#End Region

#Region "Enlist"

#End Region

#Region "Transaction"

#End Region

#End Region


End Class
