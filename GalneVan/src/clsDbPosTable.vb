' Writes rows of the PosTable table in SQL Server through parameterized INSERT and UPDATE
' statements, each built from a fixed SQL string and run with ExecuteNonQuery. The ParamArray
' updates instead build their SET list from parameter names. Each operation comes in up to three
' forms: one that opens and closes its own connection from g_strConnectionString, one that runs on
' a connection the caller supplies and leaves open, and one that also enlists the caller's
' SqlTransaction. Values come either as separate typed arguments, where a missing SortOrder
' becomes DBNull, or from a clsDrPosTable row read by the column-name constants. Each Insert and
' Update wraps its work in a TraceObject, passes any exception to trace.Exception, rethrows
' ThreadAbortException unchanged and wraps anything else in an ApplicationException that names the
' method and table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTable

    ''' <summary>
    ''' Column names paired with their SqlDbType. The row-based overloads index clsDrPosTable by
    ''' these names, while the SQL strings below spell the same names out separately, so a renamed
    ''' column must change in both places.
    ''' </summary>
    Public Const FieldNamePosTableID As String = "PosTableID"
    Public Const FieldTypePosTableID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNameLocation As String = "Location"
    Public Const FieldTypeLocation As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameName As String = "Name"
    Public Const FieldTypeName As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameCapacity As String = "Capacity"
    Public Const FieldTypeCapacity As SqlDbType = SqlDbType.Int
    Public Const FieldNameActive As String = "Active"
    Public Const FieldTypeActive As SqlDbType = SqlDbType.Bit
    Public Const FieldNameSortOrder As String = "SortOrder"
    Public Const FieldTypeSortOrder As SqlDbType = SqlDbType.Int

    ''' <summary>
    ''' Every other member of the class is Shared and no field is declared, so an instance has
    ''' nothing to set up.
    ''' </summary>
    Public Sub New()
        ' Nothing to do yet.
    End Sub

    ''' <summary>
    ''' Adds one PosTable row on a connection it opens itself and closes before returning, so the
    ''' insert stands on its own outside any caller transaction. The caller supplies the key;
    ''' nothing here creates a Guid.
    ''' </summary>
    Friend Shared Sub Insert(ByVal guidPosTableID As Guid, ByVal strLocation As String, ByVal strName As String, ByVal intCapacity As Integer, ByVal blnActive As Boolean, ByVal intSortOrder As Integer?)
        Using trace As New TraceObject()
            Try
                ' SQL Server binds these placeholders by name, not position, so each @name must
                ' match a Parameters.Add name below.
                Dim strSQL As String = "INSERT INTO [PosTable] ([PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder]) VALUES (@PosTableID, @Location, @Name, @Capacity, @Active, @SortOrder)"
                ' The Using block disposes the connection on the error path too, where the
                ' explicit Close below is never reached.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is in seconds: 60 is twice the SqlCommand default of 30
                        ' before a slow statement is cancelled and raised as an error.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                        ' A Nothing string is passed through as is, not turned into DBNull.
                        ' SqlClient treats a parameter whose Value is Nothing as not supplied, so
                        ' the statement fails and ends in the ApplicationException below.
                        scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = strLocation
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                        scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = intCapacity
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                        ' DBNull.Value is what stores NULL here; assigning Nothing would leave the
                        ' parameter unsupplied and the insert would fail. For example,
                        ' intSortOrder = Nothing stores NULL, while intSortOrder = 3 is boxed and
                        ' stored as 3.
                        If Not intSortOrder.HasValue Then
                            scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = intSortOrder
                        End If
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' ThreadAbortException gets its own handler so it is logged and rethrown unchanged
                ' instead of being wrapped. The runtime raises it again at the end of the handler
                ' in any case, and wrapping would hide its type.
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                ' Every other failure, SQL or not, is logged and rewrapped with the method and
                ' table in the message. The original exception is kept as InnerException, so the
                ' SqlException details stay reachable.
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Insert: Error inserting record to table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Inserts the values held in a clsDrPosTable row, read through the column-name constants, on
    ''' its own connection. The row's key is written as is, so the row must already carry its
    ''' PosTableID.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosTable)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [PosTable] ([PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder]) VALUES (@PosTableID, @Location, @Name, @Capacity, @Active, @SortOrder)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each value is whatever the row returns for that column name and goes
                        ' into the parameter unchanged. There is no HasValue step as in the typed
                        ' overloads, so if the row gives Nothing for a column, that parameter
                        ' counts as not supplied and the insert fails.
                        scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosTableID)
                        scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = drRow(FieldNameLocation)
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                        scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = drRow(FieldNameCapacity)
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = drRow(FieldNameSortOrder)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Insert: Error inserting record to table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same insert on a connection the caller owns. It must already be open, because nothing here
    ''' opens it, and it is neither closed nor disposed here, so one connection can serve several
    ''' calls.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidPosTableID As Guid, ByVal strLocation As String, ByVal strName As String, ByVal intCapacity As Integer, ByVal blnActive As Boolean, ByVal intSortOrder As Integer?)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [PosTable] ([PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder]) VALUES (@PosTableID, @Location, @Name, @Capacity, @Active, @SortOrder)"
                ' Without a transaction argument the command has none. If the caller has begun a
                ' SqlTransaction on this connection, SqlClient refuses to run the command, so the
                ' transaction overload is the one to use in that case.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                    scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = strLocation
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = intCapacity
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                    If Not intSortOrder.HasValue Then
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = intSortOrder
                    End If
                    ' ExecuteNonQuery returns the affected row count, which is ignored here;
                    ' success is signalled only by the absence of an exception.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Insert: Error inserting record to table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based insert on a connection the caller has opened and keeps open afterwards; the row
    ''' supplies every column, including the key.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosTable)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [PosTable] ([PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder]) VALUES (@PosTableID, @Location, @Name, @Capacity, @Active, @SortOrder)"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosTableID)
                    scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = drRow(FieldNameLocation)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = drRow(FieldNameCapacity)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                    scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = drRow(FieldNameSortOrder)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Insert: Error inserting record to table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert enlisted in the caller's transaction, so the row becomes permanent only when the
    ''' caller commits and is undone on rollback. The transaction must belong to scConnection. The
    ''' caller decides whether to commit or roll back, including after the ApplicationException
    ''' below.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosTableID As Guid, ByVal strLocation As String, ByVal strName As String, ByVal intCapacity As Integer, ByVal blnActive As Boolean, ByVal intSortOrder As Integer?)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [PosTable] ([PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder]) VALUES (@PosTableID, @Location, @Name, @Capacity, @Active, @SortOrder)"
                ' Passing stTransaction to the constructor sets SqlCommand.Transaction, which
                ' SqlClient requires while a local transaction is pending on the connection.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                    scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = strLocation
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = intCapacity
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                    If Not intSortOrder.HasValue Then
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = intSortOrder
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Insert: Error inserting record to table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based insert inside the caller's transaction on the caller's open connection; the key
    ''' and SortOrder are taken from the row exactly as they are.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosTable)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [PosTable] ([PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder]) VALUES (@PosTableID, @Location, @Name, @Capacity, @Active, @SortOrder)"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosTableID)
                    scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = drRow(FieldNameLocation)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = drRow(FieldNameCapacity)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                    scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = drRow(FieldNameSortOrder)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Insert: Error inserting record to table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row whose PosTableID matches, on a connection of its
    ''' own. Existing values cannot be kept by leaving an argument out: a Nothing SortOrder writes
    ''' NULL over whatever was stored.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidPosTableID As Guid, ByVal strLocation As String, ByVal strName As String, ByVal intCapacity As Integer, ByVal blnActive As Boolean, ByVal intSortOrder As Integer?)
        Using trace As New TraceObject()
            Try
                ' PosTableID appears only in the WHERE clause, so the key itself is never changed
                ' by this statement.
                Dim strSQL As String = "UPDATE [PosTable] SET [Location] = @Location, [Name] = @Name, [Capacity] = @Capacity, [Active] = @Active, [SortOrder] = @SortOrder WHERE [PosTableID] = @PosTableID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                        scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = strLocation
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                        scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = intCapacity
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                        If Not intSortOrder.HasValue Then
                            scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = intSortOrder
                        End If
                        ' If no row has this PosTableID, ExecuteNonQuery affects 0 rows and the
                        ' method returns normally. The caller gets no signal that the row was
                        ' missing.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Full-column update from a clsDrPosTable row on its own connection. The row's PosTableID
    ''' picks the target row, and its other columns replace the stored ones.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosTable)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "UPDATE [PosTable] SET [Location] = @Location, [Name] = @Name, [Capacity] = @Capacity, [Active] = @Active, [SortOrder] = @SortOrder WHERE [PosTableID] = @PosTableID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Whatever key the row holds at call time selects the target. The same
                        ' value is never written back to the table.
                        scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosTableID)
                        scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = drRow(FieldNameLocation)
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                        scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = drRow(FieldNameCapacity)
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = drRow(FieldNameSortOrder)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Partial update: only the columns named by the given parameters change, and the rest stay as
    ''' stored. Each SqlParameter's name without its leading '@' is taken as the column name, so
    ''' parameters must be named after real PosTable columns.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidPosTableID As Guid, ByVal ParamArray aspParams As SqlParameter())
        Using trace As New TraceObject()
            Dim strSQL As String
            Dim lstSetClauses As New List(Of String)
            Try
                ' Every name is checked before any SQL is built or any connection opened. One bad
                ' parameter stops the whole update with nothing sent to the server.
                For Each spParam As SqlParameter In aspParams
                    ' This check runs inside the Try block, so a bad name reaches the caller
                    ' through the generic handler below, with the missing-'@' text after the
                    ' Update prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The bracketed column comes from the parameter name itself: '@Capacity'
                    ' yields '[Capacity] = @Capacity'. TrimStart removes every leading '@', not
                    ' just the first one.
                    lstSetClauses.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Example: parameters @Name and @Active give 'UPDATE [PosTable] SET [Name] =
                ' @Name, [Active] = @Active WHERE [PosTableID] = @PosTableID'. With no parameters
                ' the SET list is empty, the text is not valid SQL, and the server's error comes
                ' back wrapped.
                strSQL = "UPDATE [PosTable] SET " & String.Join(", ", lstSetClauses.ToArray()) & " WHERE [PosTableID] = @PosTableID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                        ' The caller's own SqlParameter objects go into this command's collection,
                        ' carrying whatever type, size and value the caller gave them. @PosTableID
                        ' is bound separately from guidPosTableID just before.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full-column update on the caller's open connection, which stays open afterwards. A missing
    ''' SortOrder again goes through the DBNull branch and is written as NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPosTableID As Guid, ByVal strLocation As String, ByVal strName As String, ByVal intCapacity As Integer, ByVal blnActive As Boolean, ByVal intSortOrder As Integer?)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "UPDATE [PosTable] SET [Location] = @Location, [Name] = @Name, [Capacity] = @Capacity, [Active] = @Active, [SortOrder] = @SortOrder WHERE [PosTableID] = @PosTableID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                    scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = strLocation
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = intCapacity
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                    If Not intSortOrder.HasValue Then
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = intSortOrder
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based full update on the caller's open connection, without a transaction; the row's key
    ''' selects the target row.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosTable)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "UPDATE [PosTable] SET [Location] = @Location, [Name] = @Name, [Capacity] = @Capacity, [Active] = @Active, [SortOrder] = @SortOrder WHERE [PosTableID] = @PosTableID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosTableID)
                    scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = drRow(FieldNameLocation)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = drRow(FieldNameCapacity)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                    scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = drRow(FieldNameSortOrder)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Partial update on a connection the caller has opened. The SET list is built from the
    ''' parameter names as in the self-connecting version, and the connection is left open.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPosTableID As Guid, ByVal ParamArray aspParams As SqlParameter())
        Using trace As New TraceObject()
            Dim strSQL As String
            Dim lstSetClauses As New List(Of String)
            Try
                ' As in the other partial update, names are checked before the command is built.
                ' On a bad name nothing runs on the caller's connection.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstSetClauses.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Only the statement's shape depends on the parameter names; the values themselves
                ' still travel only as parameters.
                strSQL = "UPDATE [PosTable] SET " & String.Join(", ", lstSetClauses.ToArray()) & " WHERE [PosTableID] = @PosTableID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full-column update enlisted in the caller's transaction: the caller commits it, and a
    ''' rollback undoes it.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosTableID As Guid, ByVal strLocation As String, ByVal strName As String, ByVal intCapacity As Integer, ByVal blnActive As Boolean, ByVal intSortOrder As Integer?)
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "UPDATE [PosTable] SET [Location] = @Location, [Name] = @Name, [Capacity] = @Capacity, [Active] = @Active, [SortOrder] = @SortOrder WHERE [PosTableID] = @PosTableID"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                    scCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = strLocation
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = intCapacity
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                    If Not intSortOrder.HasValue Then
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = intSortOrder
                    End If
                    ' As with the other Update overloads, an unmatched key affects 0 rows without
                    ' raising anything, so the caller's transaction is not disturbed in that case.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch exSQL As Exception
                trace.Exception(exSQL)
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

End Class
