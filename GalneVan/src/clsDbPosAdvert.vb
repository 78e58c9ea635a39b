' Wraps parameterized INSERT and UPDATE statements for the PosAdvert table, whose rows are found
' by the AdvertGuid column, as shared methods on a class that keeps no state. The constants pair
' each column name with its SqlDbType. The fixed statements build their column lists and
' @-prefixed parameter names from these constants, and the row-based overloads use the same names
' to read values from a row. Overloads differ mainly in connection handling: some open and dispose
' their own connection from g_strConnectionString, some run on the caller's open connection, and
' some also attach the caller's SqlTransaction. Every method passes a failure to its TraceObject
' and rethrows it, wrapping all but thread aborts in ApplicationException.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosAdvert

#Region "Constants"

    Public Const FieldNameAdvertGuid As String = "AdvertGuid"
    Public Const FieldTypeAdvertGuid As SqlDbType = SqlDbType.UniqueIdentifier

    ''' <summary>
    ''' The value is sent as SqlDbType.DateTime, so callers pass a DateTime, not a number or
    ''' TimeSpan. Values outside the SQL Server datetime range, such as DateTime.MinValue, fail only
    ''' when the command executes and reach the caller wrapped in ApplicationException.
    ''' </summary>
    Public Const FieldNameAdvertLength As String = "AdvertLength"
    Public Const FieldTypeAdvertLength As SqlDbType = SqlDbType.DateTime

    Public Const FieldNameAdvertFrequency As String = "AdvertFrequency"
    ''' <summary>
    ''' SqlDbType.Float is the 8-byte floating type, so Double arguments are sent without narrowing.
    ''' </summary>
    Public Const FieldTypeAdvertFrequency As SqlDbType = SqlDbType.Float

    Public Const FieldNameAdvertDisplayCount As String = "AdvertDisplayCount"
    Public Const FieldTypeAdvertDisplayCount As SqlDbType = SqlDbType.Int

    Public Const FieldNameAdvertFileName As String = "AdvertFileName"
    ''' <summary>
    ''' No Size is set on the VarChar parameters, so SqlClient takes the size from each value, and
    ''' the text is sent as non-Unicode.
    ''' </summary>
    Public Const FieldTypeAdvertFileName As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameAdvertEnabled As String = "AdvertEnabled"
    ''' <summary>
    ''' Boolean arguments map to Bit: True is stored as 1 and False as 0.
    ''' </summary>
    Public Const FieldTypeAdvertEnabled As SqlDbType = SqlDbType.Bit

#End Region

#Region "Insert"

#Region "Insert using table defaults or auto-increment"

    ''' <summary>
    ''' Inserts a record into the PosAdvert table
    ''' </summary>
    Friend Shared Sub Insert(ByVal guidAdvertGuid As Guid, _
                             ByVal dtAdvertLength As DateTime, _
                             ByVal dblAdvertFrequency As Double, _
                             ByVal intAdvertDisplayCount As Integer, _
                             ByVal strAdvertFileName As String, _
                             ByVal blnAdvertEnabled As Boolean)

        ' Standalone insert: opens its own connection, adds one row with all six columns taken
        ' from the arguments, and disposes the connection. The insert cannot take part in any
        ' transaction the caller holds. The caller supplies the key; nothing is generated or
        ' returned.
        Using oTrace As New TraceObject()

            Try

                ' A compile-time constant built from the field constants. It expands to INSERT
                ' INTO [PosAdvert] ([AdvertGuid], [AdvertLength], [AdvertFrequency],
                ' [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled]) VALUES (@AdvertGuid,
                ' @AdvertLength, @AdvertFrequency, @AdvertDisplayCount, @AdvertFileName,
                ' @AdvertEnabled), so the parameter names added below must match these exactly.
                Const strSql As String = "INSERT INTO [PosAdvert] (" & _
                                            "[" & FieldNameAdvertGuid & "], " & _
                                            "[" & FieldNameAdvertLength & "], " & _
                                            "[" & FieldNameAdvertFrequency & "], " & _
                                            "[" & FieldNameAdvertDisplayCount & "], " & _
                                            "[" & FieldNameAdvertFileName & "], " & _
                                            "[" & FieldNameAdvertEnabled & "]" & _
                                         ") VALUES (@" & FieldNameAdvertGuid & ", @" & FieldNameAdvertLength & ", @" & FieldNameAdvertFrequency & ", @" & FieldNameAdvertDisplayCount & ", @" & FieldNameAdvertFileName & ", @" & FieldNameAdvertEnabled & ")"

                ' g_strConnectionString is read on every call. A failure to open the connection is
                ' caught below and rethrown as ApplicationException, like any other error.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' CommandTimeout is in seconds. A statement that runs or waits longer than
                        ' 60 seconds raises a SqlException, which is wrapped below.
                        scCommand.CommandTimeout = 60

                        ' Values go in as typed parameters, not as SQL text, so quotes or brackets
                        ' in the file name cannot change the statement.
                        scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = guidAdvertGuid
                        scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = dtAdvertLength
                        scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = dblAdvertFrequency
                        scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = intAdvertDisplayCount
                        ' strAdvertFileName must not be Nothing. A Nothing value leaves this
                        ' parameter with no value, and SqlClient rejects that at execution instead
                        ' of writing NULL.
                        scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = strAdvertFileName
                        scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = blnAdvertEnabled

                        ' The affected-row count is discarded. Any server error, including a
                        ' constraint violation if the table refuses the row, is raised here as a
                        ' SqlException.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Closes the connection explicitly. If an earlier line throws, this line is
                    ' skipped, and the disposal at End Using still closes the connection.
                    scConnection.Close()
                End Using

            Catch oEx As ThreadAbortException

                ' A thread abort is traced and rethrown unchanged, keeping its own type and stack.
                ' Wrapping it would hide the abort, and the runtime re-raises it at the end of the
                ' catch in any case.
                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                ' Every other failure is wrapped in an ApplicationException. Its message names the
                ' method and table and then appends the original message, and the original
                ' exception is kept as InnerException. Callers read SqlException details such as
                ' the error number through InnerException.
                Throw New ApplicationException("clsDbPosAdvert.Insert: Error inserting record to table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Inserts a record into the PosAdvert table
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosAdvert)

        ' Same statement and connection handling as the argument-based Insert, but every value
        ' comes from drRow, looked up by the column-name constants. The row must therefore answer
        ' to all six names, and its values reach the parameters as Objects.
        Using oTrace As New TraceObject()

            Try

                Const strSql As String = "INSERT INTO [PosAdvert] (" & _
                                            "[" & FieldNameAdvertGuid & "], " & _
                                            "[" & FieldNameAdvertLength & "], " & _
                                            "[" & FieldNameAdvertFrequency & "], " & _
                                            "[" & FieldNameAdvertDisplayCount & "], " & _
                                            "[" & FieldNameAdvertFileName & "], " & _
                                            "[" & FieldNameAdvertEnabled & "]" & _
                                         ") VALUES (@" & FieldNameAdvertGuid & ", @" & FieldNameAdvertLength & ", @" & FieldNameAdvertFrequency & ", @" & FieldNameAdvertDisplayCount & ", @" & FieldNameAdvertFileName & ", @" & FieldNameAdvertEnabled & ")"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Values are converted to the declared SqlDbType only during
                        ' ExecuteNonQuery. A value that cannot convert is detected there and
                        ' arrives wrapped in ApplicationException, while a DBNull.Value from the
                        ' row is sent as SQL NULL.
                        scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = drRow(FieldNameAdvertGuid)
                        scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = drRow(FieldNameAdvertLength)
                        scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = drRow(FieldNameAdvertFrequency)
                        scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = drRow(FieldNameAdvertDisplayCount)
                        scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = drRow(FieldNameAdvertFileName)
                        scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = drRow(FieldNameAdvertEnabled)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Insert: Error inserting record to table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

#Region "Insert using table defaults or auto-increment within an active transaction"

    ''' <summary>
    ''' Inserts a record into the PosAdvert table within an open transaction
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
                             ByVal guidAdvertGuid As Guid, _
                             ByVal dtAdvertLength As DateTime, _
                             ByVal dblAdvertFrequency As Double, _
                             ByVal intAdvertDisplayCount As Integer, _
                             ByVal strAdvertFileName As String, _
                             ByVal blnAdvertEnabled As Boolean)

        ' Runs on a connection the caller supplies. The connection must already be open and is
        ' neither closed nor disposed here, so the caller controls its lifetime and can issue
        ' several statements over it.
        Using oTrace As New TraceObject()

            Try

                Const strSql As String = "INSERT INTO [PosAdvert] (" & _
                                            "[" & FieldNameAdvertGuid & "], " & _
                                            "[" & FieldNameAdvertLength & "], " & _
                                            "[" & FieldNameAdvertFrequency & "], " & _
                                            "[" & FieldNameAdvertDisplayCount & "], " & _
                                            "[" & FieldNameAdvertFileName & "], " & _
                                            "[" & FieldNameAdvertEnabled & "]" & _
                                         ") VALUES (@" & FieldNameAdvertGuid & ", @" & FieldNameAdvertLength & ", @" & FieldNameAdvertFrequency & ", @" & FieldNameAdvertDisplayCount & ", @" & FieldNameAdvertFileName & ", @" & FieldNameAdvertEnabled & ")"

                ' No transaction is attached to this command. If the caller has begun a
                ' SqlTransaction on scConnection, SqlClient will not execute the command, so that
                ' case needs the overload that takes stTransaction.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = guidAdvertGuid
                    scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = dtAdvertLength
                    scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = dblAdvertFrequency
                    scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = intAdvertDisplayCount
                    scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = strAdvertFileName
                    scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = blnAdvertEnabled

                    ' Because this method never opened the connection, it does no cleanup on
                    ' failure. The connection stays in whatever state the error left it, for the
                    ' caller to deal with.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Insert: Error inserting record to table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Inserts a record into the PosAdvert table within an open transaction
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
                                       ByVal drRow As clsDrPosAdvert)

        ' Row-based version of the previous overload: values come from drRow by column name, and
        ' the caller's open connection is used and left open.
        Using oTrace As New TraceObject()

            Try

                Const strSql As String = "INSERT INTO [PosAdvert] (" & _
                                            "[" & FieldNameAdvertGuid & "], " & _
                                            "[" & FieldNameAdvertLength & "], " & _
                                            "[" & FieldNameAdvertFrequency & "], " & _
                                            "[" & FieldNameAdvertDisplayCount & "], " & _
                                            "[" & FieldNameAdvertFileName & "], " & _
                                            "[" & FieldNameAdvertEnabled & "]" & _
                                         ") VALUES (@" & FieldNameAdvertGuid & ", @" & FieldNameAdvertLength & ", @" & FieldNameAdvertFrequency & ", @" & FieldNameAdvertDisplayCount & ", @" & FieldNameAdvertFileName & ", @" & FieldNameAdvertEnabled & ")"

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The mapping from row columns to parameters is the same as in the standalone
                    ' row insert. A change to the column set must therefore be repeated in every
                    ' overload.
                    scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = drRow(FieldNameAdvertGuid)
                    scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = drRow(FieldNameAdvertLength)
                    scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = drRow(FieldNameAdvertFrequency)
                    scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = drRow(FieldNameAdvertDisplayCount)
                    scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = drRow(FieldNameAdvertFileName)
                    scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = drRow(FieldNameAdvertEnabled)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Insert: Error inserting record to table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

#Region "Insert using table defaults or auto-increment within an active transaction and transaction"

    ''' <summary>
    ''' Inserts a record into the PosAdvert table within an open transaction using the supplied transaction
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal guidAdvertGuid As Guid, _
                             ByVal dtAdvertLength As DateTime, _
                             ByVal dblAdvertFrequency As Double, _
                             ByVal intAdvertDisplayCount As Integer, _
                             ByVal strAdvertFileName As String, _
                             ByVal blnAdvertEnabled As Boolean)

        ' Runs on the caller's connection and inside the caller's transaction. The new row becomes
        ' permanent only when the caller commits and is removed on rollback; this method never
        ' commits or rolls back.
        Using oTrace As New TraceObject()

            Try

                Const strSql As String = "INSERT INTO [PosAdvert] (" & _
                                            "[" & FieldNameAdvertGuid & "], " & _
                                            "[" & FieldNameAdvertLength & "], " & _
                                            "[" & FieldNameAdvertFrequency & "], " & _
                                            "[" & FieldNameAdvertDisplayCount & "], " & _
                                            "[" & FieldNameAdvertFileName & "], " & _
                                            "[" & FieldNameAdvertEnabled & "]" & _
                                         ") VALUES (@" & FieldNameAdvertGuid & ", @" & FieldNameAdvertLength & ", @" & FieldNameAdvertFrequency & ", @" & FieldNameAdvertDisplayCount & ", @" & FieldNameAdvertFileName & ", @" & FieldNameAdvertEnabled & ")"

                ' stTransaction must belong to scConnection and still be active. SqlClient rejects
                ' a command whose transaction was started on another connection or has already
                ' finished.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = guidAdvertGuid
                    scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = dtAdvertLength
                    scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = dblAdvertFrequency
                    scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = intAdvertDisplayCount
                    scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = strAdvertFileName
                    scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = blnAdvertEnabled

                    scCommand.ExecuteNonQuery()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                ' A failure here does not roll back stTransaction. The caller receives the
                ' ApplicationException and decides whether to roll back the whole transaction.
                Throw New ApplicationException("clsDbPosAdvert.Insert: Error inserting record to table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Inserts a record into the PosAdvert table within an open transaction using the supplied transaction
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
                                       ByVal stTransaction As SqlTransaction, _
                                       ByVal drRow As clsDrPosAdvert)

        ' Row-based insert inside the caller's transaction. It combines the drRow lookup with the
        ' stTransaction handling of the previous overload.
        Using oTrace As New TraceObject()

            Try

                Const strSql As String = "INSERT INTO [PosAdvert] (" & _
                                            "[" & FieldNameAdvertGuid & "], " & _
                                            "[" & FieldNameAdvertLength & "], " & _
                                            "[" & FieldNameAdvertFrequency & "], " & _
                                            "[" & FieldNameAdvertDisplayCount & "], " & _
                                            "[" & FieldNameAdvertFileName & "], " & _
                                            "[" & FieldNameAdvertEnabled & "]" & _
                                         ") VALUES (@" & FieldNameAdvertGuid & ", @" & FieldNameAdvertLength & ", @" & FieldNameAdvertFrequency & ", @" & FieldNameAdvertDisplayCount & ", @" & FieldNameAdvertFileName & ", @" & FieldNameAdvertEnabled & ")"

                ' Attaching stTransaction is what lets this command run on a connection that has a
                ' pending transaction.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = drRow(FieldNameAdvertGuid)
                    scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = drRow(FieldNameAdvertLength)
                    scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = drRow(FieldNameAdvertFrequency)
                    scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = drRow(FieldNameAdvertDisplayCount)
                    scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = drRow(FieldNameAdvertFileName)
                    scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = drRow(FieldNameAdvertEnabled)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Insert: Error inserting record to table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

#End Region

#Region "Update"

#Region "Update all fields - manual commit or rollback"

    ''' <summary>
    ''' Updates all record fields in the PosAdvert table 
    ''' </summary>
    Friend Shared Sub Update(ByVal guidAdvertGuid As Guid, _
                                ByVal dtAdvertLength As DateTime, _
                                ByVal dblAdvertFrequency As Double, _
                                ByVal intAdvertDisplayCount As Integer, _
                                ByVal strAdvertFileName As String, _
                                ByVal blnAdvertEnabled As Boolean)

        ' Overwrites every non-key column of the record whose AdvertGuid matches, using a
        ' connection opened and closed here. The key itself is never changed.
        Using oTrace As New TraceObject()

            Try

                ' Expands to UPDATE [PosAdvert] SET [AdvertLength] = @AdvertLength,
                ' [AdvertFrequency] = @AdvertFrequency, [AdvertDisplayCount] =
                ' @AdvertDisplayCount, [AdvertFileName] = @AdvertFileName, [AdvertEnabled] =
                ' @AdvertEnabled WHERE [AdvertGuid] = @AdvertGuid.
                Const strSql As String = "UPDATE [PosAdvert] SET " & _
                                         "[" & FieldNameAdvertLength & "] = @" & FieldNameAdvertLength & ", " & _
                                         "[" & FieldNameAdvertFrequency & "] = @" & FieldNameAdvertFrequency & ", " & _
                                         "[" & FieldNameAdvertDisplayCount & "] = @" & FieldNameAdvertDisplayCount & ", " & _
                                         "[" & FieldNameAdvertFileName & "] = @" & FieldNameAdvertFileName & ", " & _
                                         "[" & FieldNameAdvertEnabled & "] = @" & FieldNameAdvertEnabled & " " & _
                                         "WHERE [AdvertGuid] = @" & FieldNameAdvertGuid

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The key is added like any other value. Parameters are matched by name,
                        ' so its position in the collection does not matter.
                        scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = guidAdvertGuid
                        scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = dtAdvertLength
                        scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = dblAdvertFrequency
                        scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = intAdvertDisplayCount
                        scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = strAdvertFileName
                        scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = blnAdvertEnabled

                        ' If no record has the given AdvertGuid, nothing changes and the method
                        ' still returns normally, because the affected-row count is not checked.
                        ' Callers cannot tell an update from a miss.
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates all record fields in the PosAdvert table
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosAdvert)

        ' Full-record update driven by drRow: both the WHERE key and all new values are read from
        ' the same row by column name. The row's AdvertGuid therefore decides which record
        ' changes.
        Using oTrace As New TraceObject()

            Try

                Const strSql As String = "UPDATE [PosAdvert] SET " & _
                                         "[" & FieldNameAdvertLength & "] = @" & FieldNameAdvertLength & ", " & _
                                         "[" & FieldNameAdvertFrequency & "] = @" & FieldNameAdvertFrequency & ", " & _
                                         "[" & FieldNameAdvertDisplayCount & "] = @" & FieldNameAdvertDisplayCount & ", " & _
                                         "[" & FieldNameAdvertFileName & "] = @" & FieldNameAdvertFileName & ", " & _
                                         "[" & FieldNameAdvertEnabled & "] = @" & FieldNameAdvertEnabled & " " & _
                                         "WHERE [AdvertGuid] = @" & FieldNameAdvertGuid

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Because the key is read from the row, changing AdvertGuid in drRow makes
                        ' the update hit a different record rather than change that record's key.
                        scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = drRow(FieldNameAdvertGuid)
                        scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = drRow(FieldNameAdvertLength)
                        scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = drRow(FieldNameAdvertFrequency)
                        scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = drRow(FieldNameAdvertDisplayCount)
                        scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = drRow(FieldNameAdvertFileName)
                        scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = drRow(FieldNameAdvertEnabled)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates one or more record fields in the PosAdvert table 
    ''' </summary>
    Friend Shared Sub Update(ByVal guidAdvertGuid As Guid, _
                            ByVal ParamArray aspParams() As SqlParameter)

        ' Updates only the columns named by the supplied parameters. Each parameter name, minus
        ' its leading @, becomes the column it sets, and the record is still selected by
        ' guidAdvertGuid.
        Using oTrace As New TraceObject()

            Dim strSql As String

            ' Holds one SET fragment per parameter, in the order the caller passed the parameters.
            Dim lstParams As New List(Of String)

            Try
                ' Names are checked and turned into SQL before any connection is opened, so a bad
                ' name fails without a round trip to the server.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This is thrown inside the Try, so the caller sees it wrapped. The final
                        ' message reads: clsDbPosAdvert.Update: Error updating record in table
                        ' "PosAdvert": Parameter name missing leading '@'. Parameter: followed by
                        ' the name.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The parameter name also serves as the column name. TrimStart strips every
                    ' leading @, so @AdvertFrequency yields [AdvertFrequency] = @AdvertFrequency,
                    ' and a name that is not a PosAdvert column fails on the server.
                    lstParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With @AdvertFrequency and @AdvertEnabled this becomes UPDATE [PosAdvert] SET
                ' [AdvertFrequency] = @AdvertFrequency, [AdvertEnabled] = @AdvertEnabled WHERE
                ' [AdvertGuid] = @AdvertGuid. With no parameters the SET list is empty, the server
                ' rejects the statement, and the error arrives as ApplicationException.
                strSql = "UPDATE [PosAdvert] SET " & String.Join(", ", lstParams.ToArray) & " " & _
                                                     "WHERE [AdvertGuid] = @AdvertGuid"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Added under the same name that the WHERE clause writes literally. A
                        ' caller parameter also named @AdvertGuid would duplicate it, and the
                        ' statement would fail.
                        scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = guidAdvertGuid

                        ' The caller's own parameter objects are added, with whatever SqlDbType
                        ' and Value the caller set; the FieldType constants can be used to build
                        ' them. A SqlParameter already held by another collection is rejected
                        ' here.
                        scCommand.Parameters.AddRange(aspParams)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

#Region "Update all fields - automatic commit or rollback within an active transaction"

    ''' <summary>
    ''' Updates all record fields in the PosAdvert table within an open transaction
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal guidAdvertGuid As Guid, _
                                ByVal dtAdvertLength As DateTime, _
                                ByVal dblAdvertFrequency As Double, _
                                ByVal intAdvertDisplayCount As Integer, _
                                ByVal strAdvertFileName As String, _
                                ByVal blnAdvertEnabled As Boolean)

        ' Full update from the argument values on the caller's open connection, which is left
        ' open. No transaction is attached to the command, so the connection must have no local
        ' transaction pending.
        Using oTrace As New TraceObject()

            Try

                Const strSql As String = "UPDATE [PosAdvert] SET " & _
                                         "[" & FieldNameAdvertLength & "] = @" & FieldNameAdvertLength & ", " & _
                                         "[" & FieldNameAdvertFrequency & "] = @" & FieldNameAdvertFrequency & ", " & _
                                         "[" & FieldNameAdvertDisplayCount & "] = @" & FieldNameAdvertDisplayCount & ", " & _
                                         "[" & FieldNameAdvertFileName & "] = @" & FieldNameAdvertFileName & ", " & _
                                         "[" & FieldNameAdvertEnabled & "] = @" & FieldNameAdvertEnabled & " " & _
                                         "WHERE [AdvertGuid] = @" & FieldNameAdvertGuid

                ' Same statement as the standalone full update; only the connection source
                ' differs.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = guidAdvertGuid
                    scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = dtAdvertLength
                    scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = dblAdvertFrequency
                    scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = intAdvertDisplayCount
                    scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = strAdvertFileName
                    scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = blnAdvertEnabled

                    ' A miss on AdvertGuid passes silently here too, because the row count is
                    ' dropped.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates all record fields in the PosAdvert table within an open transaction
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal drRow As clsDrPosAdvert)

        ' Row-based full update on the caller's open connection. The row's own AdvertGuid chooses
        ' the record, and the connection stays open afterwards.
        Using oTrace As New TraceObject()

            Try

                Const strSql As String = "UPDATE [PosAdvert] SET " & _
                                         "[" & FieldNameAdvertLength & "] = @" & FieldNameAdvertLength & ", " & _
                                         "[" & FieldNameAdvertFrequency & "] = @" & FieldNameAdvertFrequency & ", " & _
                                         "[" & FieldNameAdvertDisplayCount & "] = @" & FieldNameAdvertDisplayCount & ", " & _
                                         "[" & FieldNameAdvertFileName & "] = @" & FieldNameAdvertFileName & ", " & _
                                         "[" & FieldNameAdvertEnabled & "] = @" & FieldNameAdvertEnabled & " " & _
                                         "WHERE [AdvertGuid] = @" & FieldNameAdvertGuid

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Values pass from the row as Objects, so a DBNull.Value in a non-key column
                    ' writes NULL if the column allows it.
                    scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = drRow(FieldNameAdvertGuid)
                    scCommand.Parameters.Add("@" & FieldNameAdvertLength, FieldTypeAdvertLength).Value = drRow(FieldNameAdvertLength)
                    scCommand.Parameters.Add("@" & FieldNameAdvertFrequency, FieldTypeAdvertFrequency).Value = drRow(FieldNameAdvertFrequency)
                    scCommand.Parameters.Add("@" & FieldNameAdvertDisplayCount, FieldTypeAdvertDisplayCount).Value = drRow(FieldNameAdvertDisplayCount)
                    scCommand.Parameters.Add("@" & FieldNameAdvertFileName, FieldTypeAdvertFileName).Value = drRow(FieldNameAdvertFileName)
                    scCommand.Parameters.Add("@" & FieldNameAdvertEnabled, FieldTypeAdvertEnabled).Value = drRow(FieldNameAdvertEnabled)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates one or more record fields in the PosAdvert table within an open transaction
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal guidAdvertGuid As Guid, _
                            ByVal ParamArray aspParams() As SqlParameter)


        ' Partial update on the caller's open connection. The SET list is built from the parameter
        ' names as in the standalone partial update, and the connection is neither opened nor
        ' closed here.
        Using oTrace As New TraceObject()

            Dim strSql As String

            Dim lstParams As New List(Of String)

            Try
                ' Validation runs before any command exists, so a rejected name leaves the
                ' caller's connection untouched.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Same rule for mapping names to columns: @AdvertDisplayCount becomes
                    ' [AdvertDisplayCount] = @AdvertDisplayCount.
                    lstParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' A single parameter such as @AdvertEnabled gives UPDATE [PosAdvert] SET
                ' [AdvertEnabled] = @AdvertEnabled WHERE [AdvertGuid] = @AdvertGuid. An empty
                ' ParamArray still produces invalid SQL that fails on execution.
                strSql = "UPDATE [PosAdvert] SET " & String.Join(", ", lstParams.ToArray) & " " & _
                                                     "WHERE [AdvertGuid] = @AdvertGuid"

                ' No transaction is attached here either, so a pending SqlTransaction on
                ' scConnection stops the command from executing.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@" & FieldNameAdvertGuid, FieldTypeAdvertGuid).Value = guidAdvertGuid

                    ' Because parameters are bound by name, it does not matter that the key was
                    ' added before the caller's parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch oEx As ThreadAbortException

                oTrace.Exception(oEx)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                ' The wrapped error leaves the caller's connection open, and any surrounding work
                ' is left for the caller to undo.
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

#End Region

End Class
