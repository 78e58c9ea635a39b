' Writes one row to the POSKitItemExclude table through a parameterized INSERT, in eight variants
' that differ on two axes: whether the method opens its own connection from g_strConnectionString
' or runs on a connection the caller passes in, and where the values and key come from. The
' value-list forms turn each missing nullable or Nothing argument into DBNull, while the row forms
' copy columns straight from a clsDrPOSKitItemExclude. The key is either a new Guid made here,
' which is returned or written back, or one supplied by the caller. Every variant gives the
' command five seconds, reports failures to a TraceObject and rethrows them as
' ApplicationException, except thread aborts, which pass through unwrapped.
Partial Public NotInheritable Class clsDbPOSKitItemExclude
    ''' <summary>
    ''' These column names are used as indexers into a clsDrPOSKitItemExclude row by the AutoKeys
    ''' and ManualKeys methods; the SQL text spells the same names literally, so a renamed column
    ''' has to be changed in both places, and a mismatch shows up only at run time.
    ''' </summary>
    Public Const FieldNamePOSKitItemExcludeID As String = "POSKitItemExcludeID"
    Public Const FieldNamePOSKitItemID As String = "POSKitItemID"
    Public Const FieldNamePOSKitItemExcludeIsActive As String = "POSKitItemExcludeIsActive"
    Public Const FieldNamePOSKitItemExcludeCreated As String = "POSKitItemExcludeCreated"
    Public Const FieldNamePOSKitItemExcludeModified As String = "POSKitItemExcludeModified"
#Region " Insert Routines "  'INSERT Routines 
    ''' <summary>
    ''' Inserts a row under a key generated here and returns that key, opening and closing its own
    ''' connection; each argument left as Nothing becomes a database NULL. Example: passing a kit
    ''' item id, product code "X", True and Nothing for both dates stores NULL in the two date
    ''' columns and returns the new Guid.
    ''' </summary>
    Friend Shared Function Insert( _
     ByVal guidPOSKitItemID As Nullable(Of Guid), _
     ByVal strProductCode As String, _
     ByVal blnPOSKitItemExcludeIsActive As Nullable(Of Boolean), _
     ByVal dtPOSKitItemExcludeCreated As Nullable(Of Date), _
     ByVal dtPOSKitItemExcludeModified As Nullable(Of Date) _
    ) As Guid 'GUID
        ' The trace object wraps the whole body so it is disposed on every exit path, including
        ' the rethrows in the Catch blocks.
        Using TraceObject = New TraceObject()
            Try
                Const strSQL As String = "INSERT INTO [POSKitItemExclude] ([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) VALUES (@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"
                ' The key is made on the client before the connection opens, so the caller learns
                ' it without reading it back from the server; it reaches the caller only if the
                ' insert succeeds.
                Dim structGuidPOSKitItemExcludeID As Guid = Guid.NewGuid
                ' A fresh connection per call; the Using block closes it even when Open, parameter
                ' binding or the insert throws.
                Using Connection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open is inside the Try, so a failure to connect is also traced and rethrown
                    ' as an ApplicationException rather than surfacing as a raw SqlException.
                    Connection.Open()
                    Using Command As New SqlClient.SqlCommand(strSQL, Connection)
                        ' Five seconds is the limit for the INSERT itself; a slower statement
                        ' fails with a timeout that the generic Catch wraps.
                        Command.CommandTimeout = 5
                        Command.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = structGuidPOSKitItemExcludeID
                        ' A nullable without a value is sent as DBNull because SqlClient does not
                        ' send a parameter whose Value is Nothing as NULL; the same pattern
                        ' repeats for each optional column below.
                        If Not guidPOSKitItemID.HasValue Then
                            Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                        End If
                        ' An empty string is not Nothing, so it is stored as an empty product code
                        ' rather than NULL; the NVarChar parameter has no size set, so its size
                        ' follows the length of the value.
                        If strProductCode Is Nothing Then
                            Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                        End If
                        If Not blnPOSKitItemExcludeIsActive.HasValue Then
                            Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                        End If
                        ' Dates are sent as SqlDbType.DateTime, so they are held to that server
                        ' type's range and precision; a Date before the year 1753 makes the insert
                        ' fail.
                        If Not dtPOSKitItemExcludeCreated.HasValue Then
                            Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                        End If
                        If Not dtPOSKitItemExcludeModified.HasValue Then
                            Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                        End If
                        ' The affected-row count is ignored; success is judged only by the absence
                        ' of an exception.
                        Command.ExecuteNonQuery()
                    End Using
                    ' Reached only on success; on an exception the Using block's disposal closes
                    ' the connection instead.
                    Connection.Close()
                End Using
                ' Returned after the connection is released, so a failed insert never hands back a
                ' key.
                Return structGuidPOSKitItemExcludeID
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same insert as the function above, but the caller supplies the key, so nothing is returned
    ''' and nothing here checks whether that key is already in use; whether a repeated key is
    ''' rejected depends on the table's constraints, and any rejection comes back wrapped in
    ''' ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert( _
     ByVal guidPOSKitItemExcludeID As Guid, _
     ByVal guidPOSKitItemID As Nullable(Of Guid), _
     ByVal strProductCode As String, _
     ByVal blnPOSKitItemExcludeIsActive As Nullable(Of Boolean), _
     ByVal dtPOSKitItemExcludeCreated As Nullable(Of Date), _
     ByVal dtPOSKitItemExcludeModified As Nullable(Of Date) _
    )
        Using TraceObject = New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [POSKitItemExclude] ([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) VALUES (@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"
                Using Connection As New SqlClient.SqlConnection(g_strConnectionString)
                    Connection.Open()
                    Using Command As New SqlClient.SqlCommand(strSQL, Connection)
                        Command.CommandTimeout = 5
                        ' The key has no null branch: the argument is a plain Guid, so a value is
                        ' always sent.
                        Command.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID
                        If Not guidPOSKitItemID.HasValue Then
                            Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                        End If
                        If strProductCode Is Nothing Then
                            Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                        End If
                        If Not blnPOSKitItemExcludeIsActive.HasValue Then
                            Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                        End If
                        If Not dtPOSKitItemExcludeCreated.HasValue Then
                            Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                        End If
                        If Not dtPOSKitItemExcludeModified.HasValue Then
                            Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                        End If
                        Command.ExecuteNonQuery()
                    End Using
                    Connection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Inserts the values held in drRow under a newly generated key and then writes that key into
    ''' the row's ID column, so the in-memory row carries the stored key. Column values are copied
    ''' without the HasValue or Nothing checks of the value-list overloads, so whatever the row
    ''' returns for a column goes to the parameter unchanged.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPOSKitItemExclude) 'DataRow
        Using TraceObject = New TraceObject()
            Try
                Const strSQL As String = "INSERT INTO [POSKitItemExclude] ([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) VALUES (@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"
                ' Generated before the insert but copied into the row only after ExecuteNonQuery
                ' returns, so a failed insert leaves the row's ID column untouched.
                Dim structGuidPOSKitItemExcludeID As Guid = Guid.NewGuid
                Using Connection As New SqlClient.SqlConnection(g_strConnectionString)
                    Connection.Open()
                    Using Command As New SqlClient.SqlCommand(strSQL, Connection)
                        Command.CommandTimeout = 5
                        Command.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = structGuidPOSKitItemExcludeID
                        ' Parameter types are fixed here, so each row value must convert to the
                        ' declared SqlDbType when the command runs; a value that does not convert
                        ' fails in ExecuteNonQuery and is wrapped below.
                        Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
                        Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                        Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemExcludeIsActive)
                        Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeCreated)
                        Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeModified)
                        Command.ExecuteNonQuery()
                        ' Written back inside the command block, after the row is stored; code
                        ' that reads the row's key after this call sees the key now in the table.
                        drRow(FieldNamePOSKitItemExcludeID) = structGuidPOSKitItemExcludeID
                    End Using
                    Connection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.InsertAutoKeys: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Inserts drRow under the key already in its ID column, so the caller must fill that column
    ''' before the call; the row itself is not changed.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPOSKitItemExclude) 'DataRow
        Using TraceObject = New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [POSKitItemExclude] ([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) VALUES (@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"
                Using Connection As New SqlClient.SqlConnection(g_strConnectionString)
                    Connection.Open()
                    Using Command As New SqlClient.SqlCommand(strSQL, Connection)
                        Command.CommandTimeout = 5
                        ' The key comes from the row as it is, with no generation or null check.
                        Command.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemExcludeID)
                        Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
                        Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                        Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemExcludeIsActive)
                        Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeCreated)
                        Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeModified)
                        Command.ExecuteNonQuery()
                    End Using
                    Connection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same as the first Insert, but on the caller's connection: it must already be open, and this
    ''' method neither opens nor closes it, so several inserts can share one connection. Disposing
    ''' the command at the end of the Using block leaves the connection open.
    ''' </summary>
    Friend Shared Function Insert( _
     ByVal scConnection As SqlClient.SqlConnection, _
     ByVal guidPOSKitItemID As Nullable(Of Guid), _
     ByVal strProductCode As String, _
     ByVal blnPOSKitItemExcludeIsActive As Nullable(Of Boolean), _
     ByVal dtPOSKitItemExcludeCreated As Nullable(Of Date), _
     ByVal dtPOSKitItemExcludeModified As Nullable(Of Date) _
    ) As Guid 'GUID
        Using TraceObject = New TraceObject()
            Try
                Const strSQL As String = "INSERT INTO [POSKitItemExclude] ([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) VALUES (@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"
                Dim structGuidPOSKitItemExcludeID As Guid = Guid.NewGuid
                ' Only the command is owned by this method; scConnection belongs to the caller and
                ' is not disposed here.
                Using Command As New SqlClient.SqlCommand(strSQL, scConnection)
                    Command.CommandTimeout = 5
                    Command.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = structGuidPOSKitItemExcludeID
                    If Not guidPOSKitItemID.HasValue Then
                        Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    End If
                    If strProductCode Is Nothing Then
                        Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If Not blnPOSKitItemExcludeIsActive.HasValue Then
                        Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                    End If
                    If Not dtPOSKitItemExcludeCreated.HasValue Then
                        Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                    End If
                    If Not dtPOSKitItemExcludeModified.HasValue Then
                        Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                    End If
                    Command.ExecuteNonQuery()
                End Using
                ' Returned after the command is disposed; the connection stays open as the caller
                ' left it, whether or not the insert succeeded.
                Return structGuidPOSKitItemExcludeID
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Caller-supplied key on the caller's open connection: the key rule of the second Insert
    ''' combined with the connection rule of the function above; nothing is returned.
    ''' </summary>
    Friend Shared Sub Insert( _
     ByVal scConnection As SqlClient.sqlConnection, _
     ByVal guidPOSKitItemExcludeID As Guid, _
     ByVal guidPOSKitItemID As Nullable(Of Guid), _
     ByVal strProductCode As String, _
     ByVal blnPOSKitItemExcludeIsActive As Nullable(Of Boolean), _
     ByVal dtPOSKitItemExcludeCreated As Nullable(Of Date), _
     ByVal dtPOSKitItemExcludeModified As Nullable(Of Date) _
    )
        Using TraceObject = New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [POSKitItemExclude] ([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) VALUES (@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"
                Using Command As New SqlClient.SqlCommand(strSQL, scConnection)
                    Command.CommandTimeout = 5
                    ' The caller's key is sent without a null branch, just as in the
                    ' own-connection overload.
                    Command.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID
                    If Not guidPOSKitItemID.HasValue Then
                        Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    End If
                    If strProductCode Is Nothing Then
                        Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If Not blnPOSKitItemExcludeIsActive.HasValue Then
                        Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                    End If
                    If Not dtPOSKitItemExcludeCreated.HasValue Then
                        Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                    End If
                    If Not dtPOSKitItemExcludeModified.HasValue Then
                        Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                    End If
                    ' An exception here leaves scConnection open; closing or reusing it stays with
                    ' the caller.
                    Command.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Connection-sharing form of InsertAutoKeys: the caller opens and closes scConnection, and the
    ''' generated key is still written into drRow only after a successful insert.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.sqlConnection, ByVal drRow As clsDrPOSKitItemExclude)
        Using TraceObject = New TraceObject()
            Try
                Const strSQL As String = "INSERT INTO [POSKitItemExclude] ([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) VALUES (@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"
                Dim structGuidPOSKitItemExcludeID As Guid = Guid.NewGuid
                Using Command As New SqlClient.SqlCommand(strSQL, scConnection)
                    Command.CommandTimeout = 5
                    Command.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = structGuidPOSKitItemExcludeID
                    Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
                    Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemExcludeIsActive)
                    Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeCreated)
                    Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeModified)
                    Command.ExecuteNonQuery()
                    ' If ExecuteNonQuery throws, this line is skipped and drRow keeps its previous
                    ' ID value.
                    drRow(FieldNamePOSKitItemExcludeID) = structGuidPOSKitItemExcludeID
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.InsertAutoKeys: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Connection-sharing form of InsertManualKeys: drRow must already carry its key, scConnection
    ''' must be open, and this method changes neither.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.sqlConnection, ByVal drRow As clsDrPOSKitItemExclude)
        Using TraceObject = New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [POSKitItemExclude] ([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) VALUES (@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"
                Using Command As New SqlClient.SqlCommand(strSQL, scConnection)
                    Command.CommandTimeout = 5
                    Command.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemExcludeID)
                    ' The column order and parameter types here match those in InsertAutoKeys; the
                    ' SQL text and parameter names have to stay in step across all eight methods.
                    Command.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)
                    Command.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    Command.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemExcludeIsActive)
                    Command.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeCreated)
                    Command.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeModified)
                    ' As in the other shared-connection methods, a failure here is wrapped and
                    ' rethrown while scConnection stays open for the caller.
                    Command.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region 'INSERT Routines 
End Class
