' Writes and reads rows of the PosMarkdowns table through SqlClient, with each method running one
' parameterized UPDATE or SELECT. The Update overloads form three families: one opens its own
' connection from g_strConnectionString, one runs on a caller's connection, and one also enlists
' in a caller's transaction. Each family takes explicit column values, a clsDrPosMarkdowns row, or
' an ID plus SqlParameters whose names become the SET columns. The GetDataRow functions fill a
' clsDtPosMarkdowns table and return only its first row, or Nothing when nothing matches. Every
' method runs inside a TraceObject, reports failures to it, rethrows ThreadAbortException as it is
' and wraps any other exception in an ApplicationException.
Imports System.Data.SqlClient
Imports GalneVan.modGlobals
Imports System.Threading

Partial Public NotInheritable Class clsDbPosMarkdowns

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(intPOSMarkdownID As Integer, strPOSMarkdownName As String, intPOSMarkdownType As Integer, decPOSMarkdownAmount As Decimal, blnPOSMarkdownEnabled As Boolean)
        ' The TraceObject spans the whole call, handlers included, so its Dispose runs only after
        ' any failure has been reported to it through pt.Exception.
        Using pt As New TraceObject
            ' The row count from ExecuteNonQuery is discarded, so an ID that matches no record
            ' completes without error and nothing changes; callers that need to know must check
            ' separately.
            Try
                ' Create Update Statement
                Const strSqlStatement As String = "UPDATE [PosMarkdowns] SET [POSMarkdownName] = @POSMarkdownName, [POSMarkdownType] = @POSMarkdownType, [POSMarkdownAmount] = @POSMarkdownAmount, [POSMarkdownEnabled] = @POSMarkdownEnabled WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open connection
                    scConnection.Open()
                    ' Create command
                    Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                        ' Increase command time-out
                        scCommand.CommandTimeout = 60
                        ' Add parameters
                        scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = intPOSMarkdownID
                        ' NVarChar has no size set, so SqlClient sizes the parameter from the
                        ' string. A Nothing name leaves the value unset, and the server then
                        ' reports the parameter as not supplied, so callers must pass a string.
                        scCommand.Parameters.Add("@POSMarkdownName", SqlDbType.NVarChar).Value = strPOSMarkdownName
                        ' The type value is stored as given; no range check is made on it here.
                        scCommand.Parameters.Add("@POSMarkdownType", SqlDbType.Int).Value = intPOSMarkdownType
                        ' Precision and scale are not set, so SqlClient infers them from the
                        ' Decimal passed in, and the column's own definition governs how the value
                        ' is stored.
                        scCommand.Parameters.Add("@POSMarkdownAmount", SqlDbType.Decimal).Value = decPOSMarkdownAmount
                        ' Boolean True and False go out as bit 1 and 0.
                        scCommand.Parameters.Add("@POSMarkdownEnabled", SqlDbType.Bit).Value = blnPOSMarkdownEnabled
                        ' Update record
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Close connection
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                ' This handler must stay ahead of the general one, because VB takes the first
                ' matching Catch; it keeps ThreadAbortException from being wrapped.
                pt.Exception(ex)
                ' A plain Throw rethrows with the original type and stack trace.
                Throw
            Catch ex As Exception
                ' Connection, SQL and conversion failures all arrive here and are reported before
                ' wrapping.
                pt.Exception(ex)
                ' The original message is added to the new text and the original exception becomes
                ' InnerException, so callers catch one type and can still reach the SqlException.
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(drRow As clsDrPosMarkdowns)
        ' Same statement as the value overload, but every value, the key included, comes from the
        ' row; a Nothing row fails on the first read and is wrapped below.
        Using pt As New TraceObject
            ' Reading a column the row does not have fails here as well and ends up in the general
            ' handler.
            Try
                ' Create Update Statement
                Const strSqlStatement As String = "UPDATE [PosMarkdowns] SET [POSMarkdownName] = @POSMarkdownName, [POSMarkdownType] = @POSMarkdownType, [POSMarkdownAmount] = @POSMarkdownAmount, [POSMarkdownEnabled] = @POSMarkdownEnabled WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open connection
                    scConnection.Open()
                    ' Create command
                    Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                        ' Increase command time-out
                        scCommand.CommandTimeout = 60
                        ' Add parameters
                        scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownID)
                        ' Row values are passed as Object by column name; a DBNull in the row goes
                        ' to the server as SQL NULL instead of being rejected.
                        scCommand.Parameters.Add("@POSMarkdownName", SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
                        scCommand.Parameters.Add("@POSMarkdownType", SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
                        ' SqlClient converts each Object to the declared SqlDbType at execution,
                        ' so a value that cannot convert fails during ExecuteNonQuery and is
                        ' wrapped.
                        scCommand.Parameters.Add("@POSMarkdownAmount", SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
                        scCommand.Parameters.Add("@POSMarkdownEnabled", SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
                        ' Update record
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Close connection
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                ' Kept before the general handler so an abort is never reported as an update
                ' error.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' Failures from reading the row and from the database share this one path.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(intPOSMarkdownID As Integer, ParamArray aspParams() As SqlParameter)
        ' Updates only the columns named by the parameters, which lets callers change one field
        ' without sending the others.
        Using pt As New TraceObject
            ' At least one parameter is needed: with none the SET list is empty, the server
            ' rejects the statement, and the caller gets the wrapped error.
            Try
                ' One "[column] = @name" fragment per parameter, in argument order.
                Dim lstColumns As New List(Of String)
                ' Example: @POSMarkdownName and @POSMarkdownEnabled give SET [POSMarkdownName] =
                ' @POSMarkdownName, [POSMarkdownEnabled] = @POSMarkdownEnabled, so each parameter
                ' name must equal a column name.
                For Each spParam As SqlParameter In aspParams
                    ' The throw happens inside the Try, so the general handler wraps it again and
                    ' the caller sees the Update prefix ahead of this message.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TrimStart strips only the leading '@'. Passing @POSMarkdownID as well would
                    ' repeat a name the method adds itself, and the command would fail.
                    lstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Create Update Statement
                Dim strSqlStatement As String = "UPDATE [PosMarkdowns] SET " & String.Join(", ", lstColumns.ToArray) & " WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open connection
                    scConnection.Open()
                    ' Create command
                    Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                        ' Increase command time-out
                        scCommand.CommandTimeout = 60
                        ' Add parameters
                        scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = intPOSMarkdownID
                        ' Add params
                        scCommand.Parameters.AddRange(aspParams)
                        ' Update record
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Close connection
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                ' The abort handler applies to the statement-building loop as well as to the
                ' database call.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' A bad parameter name and a server error both end up wrapped here with the same
                ' prefix.
                pt.Exception(ex)
                ' The message does not say which overload failed; the InnerException and stack
                ' trace tell them apart.
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(scConnection As SqlConnection, intPOSMarkdownID As Integer, strPOSMarkdownName As String, intPOSMarkdownType As Integer, decPOSMarkdownAmount As Decimal, blnPOSMarkdownEnabled As Boolean)
        ' Runs on the caller's connection, which must already be open; the method neither opens,
        ' closes nor disposes it, so several calls can share one connection.
        Using pt As New TraceObject
            ' Because the connection is not owned here, a failure leaves it open, and the caller
            ' decides whether to keep using it.
            Try
                ' Create Update Statement
                Const strSqlStatement As String = "UPDATE [PosMarkdowns] SET [POSMarkdownName] = @POSMarkdownName, [POSMarkdownType] = @POSMarkdownType, [POSMarkdownAmount] = @POSMarkdownAmount, [POSMarkdownEnabled] = @POSMarkdownEnabled WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create command
                Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                    ' Increase command time-out
                    scCommand.CommandTimeout = 60
                    ' Add parameters
                    scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = intPOSMarkdownID
                    ' Same sizing rule as the self-connecting overload: the length comes from the
                    ' string, and Nothing counts as not supplied.
                    scCommand.Parameters.Add("@POSMarkdownName", SqlDbType.NVarChar).Value = strPOSMarkdownName
                    scCommand.Parameters.Add("@POSMarkdownType", SqlDbType.Int).Value = intPOSMarkdownType
                    ' Precision and scale are inferred from the value, as in the other explicit
                    ' overloads.
                    scCommand.Parameters.Add("@POSMarkdownAmount", SqlDbType.Decimal).Value = decPOSMarkdownAmount
                    scCommand.Parameters.Add("@POSMarkdownEnabled", SqlDbType.Bit).Value = blnPOSMarkdownEnabled
                    ' Update record
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                ' Reported and rethrown unwrapped; the caller's connection is left as it was.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any failure, including a closed connection, is reported and then wrapped.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(scConnection As SqlConnection, drRow As clsDrPosMarkdowns)
        ' Combines the caller-owned connection with values taken from a row, so a batch of rows
        ' can be written over one open connection.
        Using pt As New TraceObject
            ' A Nothing row or a missing column fails inside this Try and is wrapped like a
            ' database error.
            Try
                ' Create Update Statement
                Const strSqlStatement As String = "UPDATE [PosMarkdowns] SET [POSMarkdownName] = @POSMarkdownName, [POSMarkdownType] = @POSMarkdownType, [POSMarkdownAmount] = @POSMarkdownAmount, [POSMarkdownEnabled] = @POSMarkdownEnabled WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create command
                Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                    ' Increase command time-out
                    scCommand.CommandTimeout = 60
                    ' Add parameters
                    scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownID)
                    ' DBNull in any row column is sent as SQL NULL.
                    scCommand.Parameters.Add("@POSMarkdownName", SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
                    scCommand.Parameters.Add("@POSMarkdownType", SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
                    ' The Object from the row is converted to Decimal by SqlClient when the
                    ' command runs.
                    scCommand.Parameters.Add("@POSMarkdownAmount", SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
                    scCommand.Parameters.Add("@POSMarkdownEnabled", SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
                    ' Update record
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                ' Kept first so thread aborts pass through without wrapping.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' The caller still owns the connection after a failure and must dispose it.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(scConnection As SqlConnection, intPOSMarkdownID As Integer, ParamArray aspParams() As SqlParameter)
        ' Partial update over the caller's open connection; the same column-name rules apply as in
        ' the self-connecting version.
        Using pt As New TraceObject
            ' With no parameters the SET clause is empty and the server rejects the statement.
            Try
                ' Fragments keep the argument order, which has no effect on the result.
                Dim lstColumns As New List(Of String)
                ' Each parameter supplies both the column name and its value, so a typo in a name
                ' becomes an invalid column error from the server.
                For Each spParam As SqlParameter In aspParams
                    ' Checked before any command exists, so a bad name never reaches the
                    ' connection.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Example: @POSMarkdownAmount becomes [POSMarkdownAmount] =
                    ' @POSMarkdownAmount.
                    lstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Create Update Statement
                Dim strSqlStatement As String = "UPDATE [PosMarkdowns] SET " & String.Join(", ", lstColumns.ToArray) & " WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create command
                Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                    ' Increase command time-out
                    scCommand.CommandTimeout = 60
                    ' Add parameters
                    scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = intPOSMarkdownID
                    ' Add params
                    scCommand.Parameters.AddRange(aspParams)
                    ' Update record
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                ' Same abort handling as in every method here.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' The caller's connection stays open after a failure.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, intPOSMarkdownID As Integer, strPOSMarkdownName As String, intPOSMarkdownType As Integer, decPOSMarkdownAmount As Decimal, blnPOSMarkdownEnabled As Boolean)
        ' The command is enlisted in stTransaction, so the change commits or rolls back with the
        ' caller's other work; SqlClient requires this when the connection has a pending local
        ' transaction.
        Using pt As New TraceObject
            ' A failure here does not roll back the transaction; that stays with the caller, who
            ' receives the wrapped exception.
            Try
                ' Create Update Statement
                Const strSqlStatement As String = "UPDATE [PosMarkdowns] SET [POSMarkdownName] = @POSMarkdownName, [POSMarkdownType] = @POSMarkdownType, [POSMarkdownAmount] = @POSMarkdownAmount, [POSMarkdownEnabled] = @POSMarkdownEnabled WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create command
                Using scCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    ' Increase command time-out
                    scCommand.CommandTimeout = 60
                    ' Add parameters
                    scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = intPOSMarkdownID
                    ' A Nothing name is sent as an unsupplied parameter, which fails the
                    ' statement, not the whole transaction, unless the caller rolls back.
                    scCommand.Parameters.Add("@POSMarkdownName", SqlDbType.NVarChar).Value = strPOSMarkdownName
                    scCommand.Parameters.Add("@POSMarkdownType", SqlDbType.Int).Value = intPOSMarkdownType
                    ' Precision and scale are inferred from the value passed in.
                    scCommand.Parameters.Add("@POSMarkdownAmount", SqlDbType.Decimal).Value = decPOSMarkdownAmount
                    scCommand.Parameters.Add("@POSMarkdownEnabled", SqlDbType.Bit).Value = blnPOSMarkdownEnabled
                    ' Update record
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                ' Aborts propagate unwrapped so the caller's transaction handling sees the real
                ' cause.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' Reported before wrapping; whether to roll back is left to the caller.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrPosMarkdowns)
        ' Writes a whole row inside the caller's transaction, useful when several rows must change
        ' together.
        Using pt As New TraceObject
            ' A Nothing row or a bad column read fails inside this Try, before anything is sent.
            Try
                ' Create Update Statement
                Const strSqlStatement As String = "UPDATE [PosMarkdowns] SET [POSMarkdownName] = @POSMarkdownName, [POSMarkdownType] = @POSMarkdownType, [POSMarkdownAmount] = @POSMarkdownAmount, [POSMarkdownEnabled] = @POSMarkdownEnabled WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create command
                Using scCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    ' Increase command time-out
                    scCommand.CommandTimeout = 60
                    ' Add parameters
                    scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownID)
                    ' Row values pass through as Object; DBNull becomes SQL NULL.
                    scCommand.Parameters.Add("@POSMarkdownName", SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
                    scCommand.Parameters.Add("@POSMarkdownType", SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
                    ' SqlClient converts the amount to Decimal when the command runs.
                    scCommand.Parameters.Add("@POSMarkdownAmount", SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
                    scCommand.Parameters.Add("@POSMarkdownEnabled", SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
                    ' Update record
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                ' Kept ahead of the general handler.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' The transaction remains the caller's to commit or roll back after this error.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Update record in table "PosMarkdowns"
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, intPOSMarkdownID As Integer, ParamArray aspParams() As SqlParameter)
        ' Partial update inside the caller's transaction; the parameter names decide which columns
        ' change.
        Using pt As New TraceObject
            ' Name validation, statement building and execution all sit under this Try.
            Try
                ' One fragment per parameter; an empty list leaves a SET clause the server
                ' rejects.
                Dim lstColumns As New List(Of String)
                ' Each parameter must be new to this call, and @POSMarkdownID must not be among
                ' them because it is added separately.
                For Each spParam As SqlParameter In aspParams
                    ' Throws before the command is created, so nothing reaches the transaction.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Example: @POSMarkdownType becomes [POSMarkdownType] = @POSMarkdownType.
                    lstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Create Update Statement
                Dim strSqlStatement As String = "UPDATE [PosMarkdowns] SET " & String.Join(", ", lstColumns.ToArray) & " WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create command
                Using scCommand As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    ' Increase command time-out
                    scCommand.CommandTimeout = 60
                    ' Add parameters
                    scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int).Value = intPOSMarkdownID
                    ' Add params
                    scCommand.Parameters.AddRange(aspParams)
                    ' Update record
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                ' Aborts pass straight through.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' Wrapped so callers handle one exception type around their transaction.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Update: Error updating record in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Get data from table "PosMarkdowns"
    Friend Shared Function GetDataRow() As clsDrPosMarkdowns
        ' No filter and no ORDER BY, so the row returned is whichever one the server sends first,
        ' and that can change between calls.
        Using pt As New TraceObject
            ' Stays Nothing unless at least one row comes back; callers test for Nothing to detect
            ' an empty table.
            Dim drRow As clsDrPosMarkdowns = Nothing
            ' The whole table is loaded into dtTable even though only its first row is kept.
            Try
                ' Create Select Statement
                Const strSqlStatement As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open connection
                    scConnection.Open()
                    ' Create command
                    Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                        ' Increase command time-out
                        scCommand.CommandTimeout = 60
                        ' Create data adapter
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Create data table
                            Using dtTable As New clsDtPosMarkdowns
                                ' Fill data table
                                sdaAdapter.Fill(dtTable)
                                ' If there is a result
                                If dtTable.Rows.Count > 0 Then
                                    ' Get first row
                                    drRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Close connection
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                ' Aborts are reported and rethrown without wrapping.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any failure ends the call with an exception, never a Nothing result, so Nothing
                ' always means no rows.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataRow: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            ' Reached only on success, because every failure path throws first.
            Return drRow
        End Using
    End Function

    ' Get data from table "PosMarkdowns"
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrPosMarkdowns
        ' Filters by the given parameters, each an equality test joined with AND; with no
        ' parameters it behaves like the overload without filters.
        Using pt As New TraceObject
            ' Nothing is returned when no row matches the filter.
            Dim drRow As clsDrPosMarkdowns = Nothing
            ' Name checks happen inside the Try, so a bad name comes back wrapped.
            Try
                ' Collects WHERE fragments; an empty list means no WHERE clause at all.
                Dim lstColumns As New List(Of String)
                ' Create Select Statement
                Dim strSqlStatement As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
                ' Create Where Statement
                For Each spParam As SqlParameter In aspParams
                    ' The name must start with '@' because it becomes both the column name and the
                    ' placeholder.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips '@' from both ends. Example: @POSMarkdownEnabled and
                    ' @POSMarkdownType give WHERE [POSMarkdownEnabled] = @POSMarkdownEnabled AND
                    ' [POSMarkdownType] = @POSMarkdownType.
                    lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' If there is a Where Statement
                If lstColumns.Count > 0 Then
                    ' Add To SQL Statement
                    strSqlStatement &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open connection
                    scConnection.Open()
                    ' Create command
                    Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                        ' Increase command time-out
                        scCommand.CommandTimeout = 60
                        ' Add Parameters
                        scCommand.Parameters.AddRange(aspParams)
                        ' Create data adapter
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Create data table
                            Using dtTable As New clsDtPosMarkdowns
                                ' Fill data table
                                sdaAdapter.Fill(dtTable)
                                ' If there is a result
                                If dtTable.Rows.Count > 0 Then
                                    ' Get first row
                                    drRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Close connection
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                ' Aborts are not wrapped.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' Bad names, unknown columns and connection errors all surface here.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataRow: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            ' The first matching row, with no ORDER BY, so which row is first among several
            ' matches is up to the server.
            Return drRow
        End Using
    End Function

    ' Get data from table "PosMarkdowns"
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosMarkdowns
        ' Like the filtered GetDataRow, but string values are matched with LIKE, so callers put in
        ' their own wildcards.
        Using pt As New TraceObject
            ' Nothing when no row matches.
            Dim drRow As clsDrPosMarkdowns = Nothing
            ' Value-type checks run per parameter inside this Try.
            Try
                ' Fragments are joined with AND, so every condition must hold.
                Dim lstColumns As New List(Of String)
                ' Create Select Statement
                Dim strSqlStatement As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
                ' Create Where Statement
                For Each spParam As SqlParameter In aspParams
                    ' The choice between LIKE and = depends on the runtime type of Value, not on
                    ' SqlDbType. Example: @POSMarkdownName "Staff%" with @POSMarkdownEnabled True
                    ' gives [POSMarkdownName] LIKE @POSMarkdownName AND [POSMarkdownEnabled] =
                    ' @POSMarkdownEnabled.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' If this field is of type string
                    If TypeOf spParam.Value Is String Then
                        ' Add LIKE to statement
                        lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Add = to statement
                        lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' If there is a Where Statement
                If lstColumns.Count > 0 Then
                    ' Add To SQL Statement
                    strSqlStatement &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open connection
                    scConnection.Open()
                    ' Create command
                    Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                        ' Increase command time-out
                        scCommand.CommandTimeout = 60
                        ' Add Parameters
                        scCommand.Parameters.AddRange(aspParams)
                        ' Create data adapter
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Create data table
                            Using dtTable As New clsDtPosMarkdowns
                                ' Fill data table
                                sdaAdapter.Fill(dtTable)
                                ' If there is a result
                                If dtTable.Rows.Count > 0 Then
                                    ' Get first row
                                    drRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Close connection
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                ' Aborts pass through unwrapped.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' The message prefix reads GetDataRow, so log searches for that label cover this
                ' function too.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataRow: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            ' With wildcards several rows may match, and only the first one the server returns
            ' comes back.
            Return drRow
        End Using
    End Function

    ' Get data from table "PosMarkdowns"
    Friend Shared Function GetDataRow(intPOSMarkdownID As Integer) As clsDrPosMarkdowns
        ' Looks up one record by POSMarkdownID and returns Nothing when the ID is absent.
        Using pt As New TraceObject
            ' Checking for Nothing is how callers detect an unknown ID.
            Dim drRow As clsDrPosMarkdowns = Nothing
            ' The ID is sent through AddWithValue, which infers the type from the Integer passed
            ' in.
            Try
                ' Create Select Statement
                Const strSqlStatement As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open connection
                    scConnection.Open()
                    ' Create command
                    Using scCommand As New SqlCommand(strSqlStatement, scConnection)
                        ' Increase command time-out
                        scCommand.CommandTimeout = 60
                        ' Add parameter
                        scCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
                        ' Create data adapter
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Create data table
                            Using dtTable As New clsDtPosMarkdowns
                                ' Fill data table
                                sdaAdapter.Fill(dtTable)
                                ' If there is a result
                                If dtTable.Rows.Count > 0 Then
                                    ' Get first row
                                    drRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Close connection
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                ' Aborts are reported and rethrown without wrapping.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' Failures come back wrapped, so an unknown ID, which returns Nothing, is never
                ' confused with an error.
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataRow: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            ' Returns the first row of the result, or Nothing.
            Return drRow
        End Using
    End Function

End Class
