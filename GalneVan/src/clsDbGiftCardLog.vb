' Writes rows to the GiftCardLog table through parameterized SQL. Each row records a gift card ID,
' a UTC timestamp, an operation text, optional added and deducted amounts, the resulting balance
' and an optional site name. Inserts come in three connection modes: a private connection opened
' from g_strConnectionString and closed afterward, a caller-supplied connection, and a
' caller-supplied connection plus transaction. Each mode takes either separate values or a
' clsDrGiftCardLog row. Updates use a private connection and either rewrite every non-key column
' or set only the columns named by caller-supplied SqlParameters. Every method passes a failure to
' a TraceObject and wraps it in an ApplicationException, except ThreadAbortException, which is
' rethrown unchanged.
Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbGiftCardLog
    ''' <summary>
    ''' Column-name and SQL-type pairs for the GiftCardLog table. The name constants are the keys
    ''' used to read values from a clsDrGiftCardLog row in the ManualKeys and row-based Update
    ''' methods, so they must match that row's column names.
    ''' </summary>
    Public Const FieldNameGiftCardLogID As String = "GiftCardLogID"
    ''' <summary>
    ''' The GUID key. Every Update finds its target row by this column, and every insert takes it
    ''' from the caller rather than from the database.
    ''' </summary>
    Public Const FieldTypeGiftCardLogID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNameGiftCardID As String = "GiftCardID"
    Public Const FieldTypeGiftCardID As SqlDbType = SqlDbType.Int
    Public Const FieldNameTimestampUTC As String = "TimestampUTC"
    Public Const FieldTypeTimestampUTC As SqlDbType = SqlDbType.DateTime2
    Public Const FieldNameOperation As String = "Operation"
    Public Const FieldTypeOperation As SqlDbType = SqlDbType.VarChar
    ''' <summary>
    ''' AmountAdded and AmountDeducted are the only amount columns the value-based methods accept as
    ''' Decimal?; NewBalance is a plain Decimal there and so is always supplied.
    ''' </summary>
    Public Const FieldNameAmountAdded As String = "AmountAdded"
    Public Const FieldTypeAmountAdded As SqlDbType = SqlDbType.Decimal
    Public Const FieldNameAmountDeducted As String = "AmountDeducted"
    Public Const FieldTypeAmountDeducted As SqlDbType = SqlDbType.Decimal
    Public Const FieldNameNewBalance As String = "NewBalance"
    Public Const FieldTypeNewBalance As SqlDbType = SqlDbType.Decimal
    Public Const FieldNameSiteName As String = "SiteName"
    Public Const FieldTypeSiteName As SqlDbType = SqlDbType.NVarChar


#Region "Insert"
    ''' <summary>
    ''' Inserts one log row on a connection it opens and closes itself, so the write stands on its
    ''' own and cannot join a caller's transaction. Amounts with no value and a Nothing site name
    ''' are stored as SQL NULL.
    ''' </summary>
    Friend Shared Sub Insert(
            ByVal guidGiftCardLogID As Guid,
            ByVal intGiftCardID As Integer,
            ByVal dtTimestampUTC As DateTime,
            ByVal strOperation As String,
            ByVal decAmountAdded As Decimal?,
            ByVal decAmountDeducted As Decimal?,
            ByVal decNewBalance As Decimal,
            ByVal strSiteName As String)

        ' The TraceObject is created outside the Try and disposed after it, so it is still alive
        ' when either catch handler passes it the exception.
        Using objTrace As New TraceObject
            Try
                ' The column list and the placeholder list must stay in the same order, because
                ' VALUES entries are matched to columns by position; the parameters themselves are
                ' bound to placeholders by name below.
                Const strSqlCmd As String =
                "INSERT INTO [GiftCardLog] (" &
                    "[GiftCardLogID], " &
                    "[GiftCardID], " &
                    "[TimestampUTC], " &
                    "[Operation], " &
                    "[AmountAdded], " &
                    "[AmountDeducted], " &
                    "[NewBalance], " &
                    "[SiteName]" &
                ") VALUES (" &
                    "@GiftCardLogID, " &
                    "@GiftCardID, " &
                    "@TimestampUTC, " &
                    "@Operation, " &
                    "@AmountAdded, " &
                    "@AmountDeducted, " &
                    "@NewBalance, " &
                    "@SiteName" &
                ")"

                ' Using disposes the connection even when Open or ExecuteNonLinks throws, so the
                ' connection is released on failure as well as on the normal path through Close.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' Open sits inside the Try, so a bad connection string or unreachable server
                    ' is wrapped by the same handler as command failures.
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection)
                        ' Sixty seconds, twice the SqlCommand default of 30, before the command is
                        ' abandoned with a timeout exception that the general catch wraps.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                        scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = dtTimestampUTC
                        scCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = strOperation
                        ' A Decimal? with no value becomes DBNull so the column stores NULL; with
                        ' a value it is sent as its underlying Decimal. For example,
                        ' decAmountAdded = Nothing and decAmountDeducted = 12.50 store NULL and
                        ' 12.50.
                        If decAmountAdded Is Nothing Then
                            scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = decAmountAdded
                        End If
                        If decAmountDeducted Is Nothing Then
                            scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = decAmountDeducted
                        End If
                        scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = decNewBalance
                        ' Only Nothing is turned into NULL; an empty string is sent as an empty
                        ' string.
                        If strSiteName Is Nothing Then
                            scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = strSiteName
                        End If

                        ' The affected-row count returned here is discarded, so success means only
                        ' that no exception was raised.
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' This handler must come before the general Exception handler, which would
                ' otherwise catch the abort first. The bare Throw re-raises it with its original
                ' stack instead of wrapping it.
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' Any other failure, such as a connection or constraint error, is wrapped with the
                ' original message appended. The original exception, for example a SqlException,
                ' stays available as InnerException for callers that need its details.
                Throw New ApplicationException("clsDbGiftCardLog.Insert: Error inserting record to table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a row whose values, key included, are read from a clsDrGiftCardLog by column name.
    ''' The values returned by drRow.Item go to the parameters as they are, without the
    ''' Nothing-to-DBNull checks the value-based overloads make, so a DBNull in the row is written
    ''' as NULL.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrGiftCardLog)

        Using objTrace As New TraceObject
            Try
                Const strSqlCmd As String =
                "INSERT INTO [GiftCardLog] (" &
                    "[GiftCardLogID], " &
                    "[GiftCardID], " &
                    "[TimestampUTC], " &
                    "[Operation], " &
                    "[AmountAdded], " &
                    "[AmountDeducted], " &
                    "[NewBalance], " &
                    "[SiteName]" &
                ") VALUES (" &
                    "@GiftCardLogID, " &
                    "@GiftCardID, " &
                    "@TimestampUTC, " &
                    "@Operation, " &
                    "@AmountAdded, " &
                    "@AmountDeducted, " &
                    "@NewBalance, " &
                    "@SiteName" &
                ")"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each lookup uses a FieldName constant, so renaming a column means
                        ' changing the constant and the SQL text together.
                        scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameGiftCardLogID)
                        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow.Item(FieldNameGiftCardID)
                        scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = drRow.Item(FieldNameTimestampUTC)
                        scCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = drRow.Item(FieldNameOperation)
                        scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = drRow.Item(FieldNameAmountAdded)
                        scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = drRow.Item(FieldNameAmountDeducted)
                        scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = drRow.Item(FieldNameNewBalance)
                        scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = drRow.Item(FieldNameSiteName)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Insert: Error inserting record to table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same insert as the first overload, but on a connection the caller owns. The connection must
    ''' already be open; it is neither opened nor closed here, so several writes can share it. No
    ''' transaction is attached, so this overload cannot run while the connection has a pending
    ''' local transaction, because SqlClient rejects a command whose Transaction is not set in that
    ''' case.
    ''' </summary>
    Friend Shared Sub Insert(
            ByVal scConnection As SqlConnection,
            ByVal guidGiftCardLogID As Guid,
            ByVal intGiftCardID As Integer,
            ByVal dtTimestampUTC As DateTime,
            ByVal strOperation As String,
            ByVal decAmountAdded As Decimal?,
            ByVal decAmountDeducted As Decimal?,
            ByVal decNewBalance As Decimal,
            ByVal strSiteName As String)

        Using objTrace As New TraceObject
            Try
                Const strSqlCmd As String =
                "INSERT INTO [GiftCardLog] (" &
                    "[GiftCardLogID], " &
                    "[GiftCardID], " &
                    "[TimestampUTC], " &
                    "[Operation], " &
                    "[AmountAdded], " &
                    "[AmountDeducted], " &
                    "[NewBalance], " &
                    "[SiteName]" &
                ") VALUES (" &
                    "@GiftCardLogID, " &
                    "@GiftCardID, " &
                    "@TimestampUTC, " &
                    "@Operation, " &
                    "@AmountAdded, " &
                    "@AmountDeducted, " &
                    "@NewBalance, " &
                    "@SiteName" &
                ")"

                ' Only the command is disposed; the caller's connection stays open after return,
                ' whether the insert succeeded or failed.
                Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                    scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = dtTimestampUTC
                    scCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = strOperation
                    If decAmountAdded Is Nothing Then
                        scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = decAmountAdded
                    End If
                    If decAmountDeducted Is Nothing Then
                        scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = decAmountDeducted
                    End If
                    scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = decNewBalance
                    If strSiteName Is Nothing Then
                        scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = strSiteName
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Insert: Error inserting record to table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert on a caller-owned open connection. Like the value overload above, it leaves
    ''' the connection open and attaches no transaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrGiftCardLog)

        Using objTrace As New TraceObject
            Try
                Const strSqlCmd As String =
                "INSERT INTO [GiftCardLog] (" &
                    "[GiftCardLogID], " &
                    "[GiftCardID], " &
                    "[TimestampUTC], " &
                    "[Operation], " &
                    "[AmountAdded], " &
                    "[AmountDeducted], " &
                    "[NewBalance], " &
                    "[SiteName]" &
                ") VALUES (" &
                    "@GiftCardLogID, " &
                    "@GiftCardID, " &
                    "@TimestampUTC, " &
                    "@Operation, " &
                    "@AmountAdded, " &
                    "@AmountDeducted, " &
                    "@NewBalance, " &
                    "@SiteName" &
                ")"

                Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameGiftCardLogID)
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow.Item(FieldNameGiftCardID)
                    scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = drRow.Item(FieldNameTimestampUTC)
                    scCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = drRow.Item(FieldNameOperation)
                    scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = drRow.Item(FieldNameAmountAdded)
                    scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = drRow.Item(FieldNameAmountDeducted)
                    scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = drRow.Item(FieldNameNewBalance)
                    scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = drRow.Item(FieldNameSiteName)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Insert: Error inserting record to table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transaction-aware insert. The command is enlisted in stTransaction, so the row becomes
    ''' permanent only when the caller commits, and a rollback removes it. stTransaction must belong
    ''' to scConnection.
    ''' </summary>
    Friend Shared Sub Insert(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ByVal guidGiftCardLogID As Guid,
            ByVal intGiftCardID As Integer,
            ByVal dtTimestampUTC As DateTime,
            ByVal strOperation As String,
            ByVal decAmountAdded As Decimal?,
            ByVal decAmountDeducted As Decimal?,
            ByVal decNewBalance As Decimal,
            ByVal strSiteName As String)

        Using objTrace As New TraceObject
            Try
                Const strSqlCmd As String =
                "INSERT INTO [GiftCardLog] (" &
                    "[GiftCardLogID], " &
                    "[GiftCardID], " &
                    "[TimestampUTC], " &
                    "[Operation], " &
                    "[AmountAdded], " &
                    "[AmountDeducted], " &
                    "[NewBalance], " &
                    "[SiteName]" &
                ") VALUES (" &
                    "@GiftCardLogID, " &
                    "@GiftCardID, " &
                    "@TimestampUTC, " &
                    "@Operation, " &
                    "@AmountAdded, " &
                    "@AmountDeducted, " &
                    "@NewBalance, " &
                    "@SiteName" &
                ")"

                ' Passing the transaction to the constructor sets SqlCommand.Transaction, which
                ' SqlClient requires whenever the connection has an open local transaction.
                Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                    scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = dtTimestampUTC
                    scCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = strOperation
                    If decAmountAdded Is Nothing Then
                        scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = decAmountAdded
                    End If
                    If decAmountDeducted Is Nothing Then
                        scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = decAmountDeducted
                    End If
                    scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = decNewBalance
                    If strSiteName Is Nothing Then
                        scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = strSiteName
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wrapping the error does not roll back stTransaction; the caller that owns the
                ' transaction still decides between commit and rollback.
                Throw New ApplicationException("clsDbGiftCardLog.Insert: Error inserting record to table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based counterpart of the transactional insert. It enlists in stTransaction and leaves
    ''' commit, rollback and the connection to the caller.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrGiftCardLog)

        Using objTrace As New TraceObject
            Try
                Const strSqlCmd As String =
                "INSERT INTO [GiftCardLog] (" &
                    "[GiftCardLogID], " &
                    "[GiftCardID], " &
                    "[TimestampUTC], " &
                    "[Operation], " &
                    "[AmountAdded], " &
                    "[AmountDeducted], " &
                    "[NewBalance], " &
                    "[SiteName]" &
                ") VALUES (" &
                    "@GiftCardLogID, " &
                    "@GiftCardID, " &
                    "@TimestampUTC, " &
                    "@Operation, " &
                    "@AmountAdded, " &
                    "@AmountDeducted, " &
                    "@NewBalance, " &
                    "@SiteName" &
                ")"

                Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameGiftCardLogID)
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow.Item(FieldNameGiftCardID)
                    scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = drRow.Item(FieldNameTimestampUTC)
                    scCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = drRow.Item(FieldNameOperation)
                    scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = drRow.Item(FieldNameAmountAdded)
                    scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = drRow.Item(FieldNameAmountDeducted)
                    scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = drRow.Item(FieldNameNewBalance)
                    scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = drRow.Item(FieldNameSiteName)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Insert: Error inserting record to table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region


#Region "Update"
    ''' <summary>
    ''' Overwrites every non-key column of the row whose GiftCardLogID equals guidGiftCardLogID,
    ''' using its own connection. Columns meant to stay unchanged must be passed with their current
    ''' values, since all seven are rewritten; amounts with no value and a Nothing site name set
    ''' those columns to NULL. If no row has that key, nothing changes and no error is raised,
    ''' because the affected-row count is not checked.
    ''' </summary>
    Friend Shared Sub Update(
            ByVal guidGiftCardLogID As Guid,
            ByVal intGiftCardID As Integer,
            ByVal dtTimestampUTC As DateTime,
            ByVal strOperation As String,
            ByVal decAmountAdded As Decimal?,
            ByVal decAmountDeducted As Decimal?,
            ByVal decNewBalance As Decimal,
            ByVal strSiteName As String)

        Using objTrace As New TraceObject
            Try
                ' The key appears only in the WHERE clause, so this statement never changes a
                ' row's GiftCardLogID.
                Const strSqlCmd As String =
                "UPDATE [GiftCardLog] SET " &
                    "[GiftCardID] = @GiftCardID, " &
                    "[TimestampUTC] = @TimestampUTC, " &
                    "[Operation] = @Operation, " &
                    "[AmountAdded] = @AmountAdded, " &
                    "[AmountDeducted] = @AmountDeducted, " &
                    "[NewBalance] = @NewBalance, " &
                    "[SiteName] = @SiteName " &
                "WHERE [GiftCardLogID] = @GiftCardLogID"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                        scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = dtTimestampUTC
                        scCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = strOperation
                        If decAmountAdded Is Nothing Then
                            scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = decAmountAdded
                        End If
                        If decAmountDeducted Is Nothing Then
                            scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = decAmountDeducted
                        End If
                        scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = decNewBalance
                        If strSiteName Is Nothing Then
                            scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = strSiteName
                        End If

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' Update failures carry the Update prefix in their message, and the original
                ' exception stays available as InnerException.
                Throw New ApplicationException("clsDbGiftCardLog.Update: Error updating record in table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update. The key and all seven columns are read from drRow through the
    ''' FieldName constants and sent without null mapping, so DBNull values in the row set the
    ''' matching columns to NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrGiftCardLog)

        Using objTrace As New TraceObject
            Try
                Const strSqlCmd As String =
                "UPDATE [GiftCardLog] SET " &
                    "[GiftCardID] = @GiftCardID, " &
                    "[TimestampUTC] = @TimestampUTC, " &
                    "[Operation] = @Operation, " &
                    "[AmountAdded] = @AmountAdded, " &
                    "[AmountDeducted] = @AmountDeducted, " &
                    "[NewBalance] = @NewBalance, " &
                    "[SiteName] = @SiteName " &
                "WHERE [GiftCardLogID] = @GiftCardLogID"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The row to change is chosen by the key read from drRow, so that value
                        ' must name an existing record for the update to affect anything.
                        scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameGiftCardLogID)
                        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow.Item(FieldNameGiftCardID)
                        scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2).Value = drRow.Item(FieldNameTimestampUTC)
                        scCommand.Parameters.Add("@Operation", SqlDbType.VarChar).Value = drRow.Item(FieldNameOperation)
                        scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal).Value = drRow.Item(FieldNameAmountAdded)
                        scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal).Value = drRow.Item(FieldNameAmountDeducted)
                        scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal).Value = drRow.Item(FieldNameNewBalance)
                        scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar).Value = drRow.Item(FieldNameSiteName)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Update: Error updating record in table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal guidGiftCardLogID As Guid, ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As New TraceObject
            Dim strSqlCmd As String
            ' Holds one "column = parameter" assignment per supplied parameter, in the order the
            ' parameters were given.
            Dim lstFields As List(Of String) = New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    ' Names are checked before any SQL is built, so a name without '@' stops the
                    ' call before a connection is opened. That ApplicationException is then caught
                    ' below and wrapped in a second ApplicationException.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' TrimStart removes every leading '@', so a name such as '@@X' maps to column
                    ' [X] while the placeholder keeps the full '@@X' text.
                    lstFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With an empty aspParams the SET clause has no assignments, so the statement is
                ' invalid SQL; the failure comes from ExecuteNonQuery and surfaces as a wrapped
                ' ApplicationException.
                strSqlCmd = "UPDATE [GiftCardLog] SET " & String.Join(", ", lstFields.ToArray()) & " WHERE [GiftCardLogID] = @GiftCardLogID"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSqlCmd, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key parameter is added here, so callers must not include
                        ' @GiftCardLogID in aspParams. A second parameter with that name would
                        ' also add it to the SET list and declare it twice, which makes the
                        ' statement fail.
                        scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier).Value = guidGiftCardLogID
                        ' AddRange attaches the caller's own SqlParameter objects, so their types,
                        ' sizes and values come entirely from the caller. SqlClient rejects a
                        ' parameter that already belongs to another command's collection.
                        scCommand.Parameters.AddRange(aspParams)

                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Update: Error updating record in table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

End Class
