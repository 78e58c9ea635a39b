' Writes rows of the PosSpecials table through ADO.NET, using one INSERT statement and one UPDATE
' statement over the columns SpecialID, SpecialName, SpecialTotal and SpecialEnabled. Each
' operation comes in three connection styles. One opens and closes its own connection from
' g_strConnectionString, one runs on a connection the caller has already opened, and one also
' enlists the command in the caller's SqlTransaction so that several writes commit or roll back
' together. Values come as typed arguments, as a clsDrPosSpecials row read through the column-name
' constants, or, for partial updates, as SqlParameters whose names choose the columns to set.
' Every method reports a failure to its TraceObject and then rethrows, wrapping everything except
' thread aborts in an ApplicationException.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Partial Public NotInheritable Class clsDbPosSpecials

    ''' <summary>
    ''' The FieldName constants serve both as the column names in the SQL text and as the keys the
    ''' drRow overloads read from clsDrPosSpecials. The FieldType constants record the SqlDbType
    ''' each column is bound with, and the literal types in the Parameters.Add calls below match
    ''' them, so a column type change has to be made in both places.
    ''' </summary>
    Public Const FieldNameSpecialID As String = "SpecialID"
    ''' <summary>
    ''' SpecialID is the key: every UPDATE matches on it alone, and every INSERT supplies it
    ''' explicitly from the caller or the row.
    ''' </summary>
    Public Const FieldTypeSpecialID As SqlDbType = SqlDbType.UniqueIdentifier

    Public Const FieldNameSpecialName As String = "SpecialName"
    ''' <summary>
    ''' Bound as VarChar, so the name is sent as non-Unicode text.
    ''' </summary>
    Public Const FieldTypeSpecialName As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameSpecialTotal As String = "SpecialTotal"
    ''' <summary>
    ''' Money holds four decimal places within a fixed range; a Decimal outside that range fails
    ''' when the command executes and reaches the caller wrapped in an ApplicationException.
    ''' </summary>
    Public Const FieldTypeSpecialTotal As SqlDbType = SqlDbType.Money

    Public Const FieldNameSpecialEnabled As String = "SpecialEnabled"
    Public Const FieldTypeSpecialEnabled As SqlDbType = SqlDbType.Bit

    ''' <summary>
    ''' Inserts one row on a connection it opens and closes itself, so the write commits on its own
    ''' and cannot join a transaction; use the transaction overload when the insert must succeed or
    ''' fail together with other writes. A Nothing strSpecialName leaves the parameter without a
    ''' value, which SqlClient treats as not supplied, so the server rejects the statement.
    ''' </summary>
    Friend Shared Sub Insert(ByVal guidSpecialID As Guid, ByVal strSpecialName As String, ByVal decSpecialTotal As Decimal, ByVal blnSpecialEnabled As Boolean)
        ' A TraceObject is created for each call and disposed when the method exits, including on
        ' the rethrow paths. The catch blocks pass it the exception before rethrowing.
        Using tmr As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosSpecials] ([SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]) VALUES (@SpecialID, @SpecialName, @SpecialTotal, @SpecialEnabled)"
                ' The Using block releases the connection even if Open or ExecuteNonQuery throws.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        ' After sixty seconds the command fails with a timeout, which is reported
                        ' and wrapped like any other error.
                        scCommand.CommandTimeout = 60
                        ' Each parameter is bound by name with an explicit SqlDbType instead of
                        ' one inferred from the value, so the order of the Add calls does not
                        ' matter, but every name must match a placeholder in strSql.
                        scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                        scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = strSpecialName
                        scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = decSpecialTotal
                        scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = blnSpecialEnabled
                        ' The affected-row count that ExecuteNonQuery returns is discarded.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Closing here returns the connection as soon as the insert finishes; on an
                    ' exception the End Using dispose closes it instead.
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown by a bare Throw, which keeps the original
                ' exception and stack; the runtime would re-raise the abort at the end of the
                ' catch block in any case.
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                ' Every other exception, server errors and timeouts included, is logged and
                ' replaced by an ApplicationException whose message names the method and table and
                ' appends the original message. The original exception stays available as
                ' InnerException.
                Throw New ApplicationException("clsDbPosSpecials.Insert: Error inserting record to table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same INSERT, but every value, the key included, is read from drRow by column name,
    ''' so the row must already hold its SpecialID. Whatever the row's indexer yields is assigned to
    ''' the parameter unchanged, and SqlClient converts it to the declared SqlDbType when the
    ''' command executes.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosSpecials)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosSpecials] ([SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]) VALUES (@SpecialID, @SpecialName, @SpecialTotal, @SpecialEnabled)"
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSpecialID)
                        scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = drRow(FieldNameSpecialName)
                        scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = drRow(FieldNameSpecialTotal)
                        scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = drRow(FieldNameSpecialEnabled)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Insert: Error inserting record to table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the INSERT on scConnection without opening or closing it. The caller must open the
    ''' connection first and keeps ownership of it, because ExecuteNonQuery fails on a closed
    ''' connection. This overload cannot be used on a connection with a pending local transaction,
    ''' since SqlClient refuses commands that are not enlisted in that transaction.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidSpecialID As Guid, ByVal strSpecialName As String, ByVal decSpecialTotal As Decimal, ByVal blnSpecialEnabled As Boolean)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosSpecials] ([SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]) VALUES (@SpecialID, @SpecialName, @SpecialTotal, @SpecialEnabled)"
                ' Only the command is disposed; the connection stays open for the caller's next
                ' call.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                    scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = strSpecialName
                    scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = decSpecialTotal
                    scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = blnSpecialEnabled
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Insert: Error inserting record to table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Takes its values from drRow and runs on a caller-owned connection that must already be open.
    ''' The same ownership and transaction rules apply as for the connection overload of Insert.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosSpecials)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosSpecials] ([SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]) VALUES (@SpecialID, @SpecialName, @SpecialTotal, @SpecialEnabled)"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSpecialID)
                    scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = drRow(FieldNameSpecialName)
                    scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = drRow(FieldNameSpecialTotal)
                    scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = drRow(FieldNameSpecialEnabled)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Insert: Error inserting record to table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlists the INSERT in stTransaction, which must belong to scConnection. The new row is
    ''' visible to other sessions only after the caller commits, and a rollback removes it. On error
    ''' the exception is rethrown without touching the transaction, so the caller decides whether to
    ''' roll back.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialID As Guid, ByVal strSpecialName As String, ByVal decSpecialTotal As Decimal, ByVal blnSpecialEnabled As Boolean)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosSpecials] ([SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]) VALUES (@SpecialID, @SpecialName, @SpecialTotal, @SpecialEnabled)"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                    scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = strSpecialName
                    scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = decSpecialTotal
                    scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = blnSpecialEnabled
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Insert: Error inserting record to table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the transaction overload of Insert, except that the values come from drRow. Because
    ''' the command is enlisted, this insert can be combined with other writes on the same
    ''' transaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosSpecials)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosSpecials] ([SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]) VALUES (@SpecialID, @SpecialName, @SpecialTotal, @SpecialEnabled)"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSpecialID)
                    scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = drRow(FieldNameSpecialName)
                    scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = drRow(FieldNameSpecialTotal)
                    scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = drRow(FieldNameSpecialEnabled)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Insert: Error inserting record to table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites SpecialName, SpecialTotal and SpecialEnabled on the row whose SpecialID equals
    ''' guidSpecialID, using a connection it opens itself. If no row has that key, the statement
    ''' affects zero rows and the method returns normally, so a caller that needs to know must check
    ''' separately.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidSpecialID As Guid, ByVal strSpecialName As String, ByVal decSpecialTotal As Decimal, ByVal blnSpecialEnabled As Boolean)
        Using tmr As New TraceObject
            Try
                ' All three non-key columns are always written, so a caller changing one field
                ' must pass the current values of the other two. The ParamArray overloads set only
                ' the chosen columns.
                Const strSql As String = "UPDATE [PosSpecials] SET [SpecialName] = @SpecialName, [SpecialTotal] = @SpecialTotal, [SpecialEnabled] = @SpecialEnabled WHERE [SpecialID] = @SpecialID"
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                        scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = strSpecialName
                        scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = decSpecialTotal
                        scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = blnSpecialEnabled
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads the key and all three values from drRow, so the WHERE clause uses whatever SpecialID
    ''' the row holds at the time of the call.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosSpecials)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosSpecials] SET [SpecialName] = @SpecialName, [SpecialTotal] = @SpecialTotal, [SpecialEnabled] = @SpecialEnabled WHERE [SpecialID] = @SpecialID"
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSpecialID)
                        scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = drRow(FieldNameSpecialName)
                        scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = drRow(FieldNameSpecialTotal)
                        scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = drRow(FieldNameSpecialEnabled)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal guidSpecialID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
        Using tmr As New TraceObject
            Dim strSql As String
            Dim lstFields As New List(Of String)
            Try
                ' Example: parameters named "@SpecialName" and "@SpecialTotal" produce
                ' "[SpecialName] = @SpecialName" and "[SpecialTotal] = @SpecialTotal". The join
                ' below turns them into "UPDATE [PosSpecials] SET [SpecialName] = @SpecialName,
                ' [SpecialTotal] = @SpecialTotal WHERE [SpecialID] = @SpecialID".
                For Each spParameter As SqlParameter In aspParams
                    ' A name without '@' stops the method before any connection is opened. Because
                    ' the check sits inside Try, the caller receives it wrapped in the Update
                    ' ApplicationException, the same way as a database error.
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' TrimStart removes every leading '@', so a name such as "@@X" produces column
                    ' [X] but still binds the parameter "@@X". Column names go into the statement
                    ' text itself; only the values are bound as parameters.
                    lstFields.Add(String.Format("[{0}] = {1}", spParameter.ParameterName.TrimStart("@"c), spParameter.ParameterName))
                Next
                ' With no parameters the list is empty and the SET clause has no assignments, so
                ' the server rejects the statement and the caller gets the wrapped error.
                strSql = "UPDATE [PosSpecials] SET " & String.Join(", ", lstFields.ToArray) & " WHERE [SpecialID] = @SpecialID"
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                        ' AddRange attaches the caller's own SqlParameter objects. A SqlParameter
                        ' can be held by only one command's collection at a time, so create new
                        ' parameter objects for each call.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same full three-column UPDATE, run on a connection the caller has opened and still owns. A
    ''' zero-row match returns silently, as in the other overloads.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidSpecialID As Guid, ByVal strSpecialName As String, ByVal decSpecialTotal As Decimal, ByVal blnSpecialEnabled As Boolean)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosSpecials] SET [SpecialName] = @SpecialName, [SpecialTotal] = @SpecialTotal, [SpecialEnabled] = @SpecialEnabled WHERE [SpecialID] = @SpecialID"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                    scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = strSpecialName
                    scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = decSpecialTotal
                    scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = blnSpecialEnabled
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full UPDATE driven by drRow on a caller-owned open connection; the key in the WHERE clause
    ''' comes from the row itself.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosSpecials)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosSpecials] SET [SpecialName] = @SpecialName, [SpecialTotal] = @SpecialTotal, [SpecialEnabled] = @SpecialEnabled WHERE [SpecialID] = @SpecialID"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSpecialID)
                    scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = drRow(FieldNameSpecialName)
                    scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = drRow(FieldNameSpecialTotal)
                    scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = drRow(FieldNameSpecialEnabled)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update on a caller-owned open connection. Names are validated and the SET clause is
    ''' built before the command is created, so a bad name fails without anything being sent to the
    ''' server.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidSpecialID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
        Using tmr As New TraceObject
            Dim strSql As String
            Dim lstFields As New List(Of String)
            Try
                For Each spParameter As SqlParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Same mapping as in the standalone overload: "@SpecialEnabled" becomes
                    ' "[SpecialEnabled] = @SpecialEnabled".
                    lstFields.Add(String.Format("[{0}] = {1}", spParameter.ParameterName.TrimStart("@"c), spParameter.ParameterName))
                Next
                strSql = "UPDATE [PosSpecials] SET " & String.Join(", ", lstFields.ToArray) & " WHERE [SpecialID] = @SpecialID"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                    ' The caller's parameter objects join this command's collection, so the same
                    ' one-collection-at-a-time rule applies.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full three-column UPDATE enlisted in stTransaction on scConnection. The change becomes
    ''' permanent only when the caller commits, and on error the transaction is left for the caller
    ''' to roll back.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialID As Guid, ByVal strSpecialName As String, ByVal decSpecialTotal As Decimal, ByVal blnSpecialEnabled As Boolean)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosSpecials] SET [SpecialName] = @SpecialName, [SpecialTotal] = @SpecialTotal, [SpecialEnabled] = @SpecialEnabled WHERE [SpecialID] = @SpecialID"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                    scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = strSpecialName
                    scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = decSpecialTotal
                    scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = blnSpecialEnabled
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlisted version of the drRow update; the key and values are read from the row when the
    ''' command is built.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosSpecials)
        Using tmr As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosSpecials] SET [SpecialName] = @SpecialName, [SpecialTotal] = @SpecialTotal, [SpecialEnabled] = @SpecialEnabled WHERE [SpecialID] = @SpecialID"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSpecialID)
                    scCommand.Parameters.Add("@SpecialName", SqlDbType.VarChar).Value = drRow(FieldNameSpecialName)
                    scCommand.Parameters.Add("@SpecialTotal", SqlDbType.Money).Value = drRow(FieldNameSpecialTotal)
                    scCommand.Parameters.Add("@SpecialEnabled", SqlDbType.Bit).Value = drRow(FieldNameSpecialEnabled)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update enlisted in stTransaction. A bad parameter name or an empty parameter list
    ''' fails before or at execution and sends no change, which leaves the transaction's earlier
    ''' work for the caller to commit or roll back.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
        Using tmr As New TraceObject
            Dim strSql As String
            Dim lstFields As New List(Of String)
            Try
                For Each spParameter As SqlParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    lstFields.Add(String.Format("[{0}] = {1}", spParameter.ParameterName.TrimStart("@"c), spParameter.ParameterName))
                Next
                ' The same statement shape as the other ParamArray overloads; only the transaction
                ' binding on the command differs.
                strSql = "UPDATE [PosSpecials] SET " & String.Join(", ", lstFields.ToArray) & " WHERE [SpecialID] = @SpecialID"
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@SpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialID
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tmr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Update: Error updating record in table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
