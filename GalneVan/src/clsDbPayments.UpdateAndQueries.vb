' Reads and writes the Payments table through ADO.NET, running one statement per call and always
' binding values as named parameters. Inserts and full-row updates take either separate values or
' a clsDrPayments row. Partial updates and lookups take a ParamArray of SqlParameter, and each
' parameter's name also serves as a column name. Overloads that take an SqlConnection, and
' optionally an SqlTransaction, run on the caller's open connection and leave opening, committing
' and closing to the caller; the rest open and close their own connection from
' g_strConnectionString. Each method reports failures to its TraceObject and rethrows them wrapped
' in an ApplicationException, except ThreadAbortException, which passes through unwrapped.
Option Explicit On
Option Infer Off
Imports System.Data.SqlClient
Imports GalneVan.clsDbPayments

Partial Public NotInheritable Class clsDbPayments

    ''' <summary>
    ''' Inserts one Payments row with every column, including fldPaymentID, taken from drRow, so the
    ''' key is whatever the row holds. It runs on the caller's connection inside stTransaction: the
    ''' connection must already be open and the transaction must belong to it, and committing or
    ''' rolling back stays with the caller.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrPayments)
        Using tcMethod As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [Payments] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings)"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds; 60 doubles the SqlCommand default of 30, and a
                    ' statement that runs longer fails with a timeout that is wrapped like any
                    ' other error.
                    scCommand.CommandTimeout = 60

                    ' Each value is read from drRow by column name; a column holding DBNull is
                    ' sent as DBNull and stored as NULL.
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                ' ThreadAbortException is logged and rethrown with a bare Throw, which keeps its
                ' type and stack; wrapping it would not stop the runtime from raising it again at
                ' the end of the catch block.
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                ' Any other failure, such as a duplicate key from the server or a column name
                ' drRow doesn't have, is logged and wrapped so callers see the table name and
                ' original message, with the original kept as InnerException.
                Throw New ApplicationException("clsDbPayments.Insert: Error inserting record to table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row whose fldPaymentID equals lngfldPaymentID, on a
    ''' connection it opens and closes itself. If no row has that ID, the UPDATE affects zero rows
    ''' and the method returns without error, because the count from ExecuteNonQuery is not checked.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean)
        Using tcMethod As New TraceObject
            Try
                Dim strSQL As String = "UPDATE [Payments] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess, [fldPaymentIncludeInTakings] = @fldPaymentIncludeInTakings WHERE [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                        ' If(CObj(...), DBNull.Value) turns a Nothing description into DBNull in
                        ' one expression; an empty string is not Nothing and is stored as an empty
                        ' string.
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = If(CObj(strfldPaymentDescription), DBNull.Value)
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                        ' A Nothing process is sent as DBNull, which stores NULL. A parameter
                        ' whose Value is Nothing is treated as not supplied, and the command
                        ' would fail.
                        If strfldPaymentProcess Is Nothing Then
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                        End If
                        scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' If ExecuteNonQuery throws, this Close is skipped, but leaving the Using
                    ' block still disposes the connection and so closes it.
                    scConnection.Close()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Does the same full-row update as the separate-value overload, but every value, the key
    ''' included, comes from drRow; the row's fldPaymentID selects which database row changes, so
    ''' this method can't change the key itself.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPayments)
        Using tcMethod As New TraceObject
            Try
                Dim strSQL As String = "UPDATE [Payments] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess, [fldPaymentIncludeInTakings] = @fldPaymentIncludeInTakings WHERE [fldPaymentID] = @fldPaymentID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' No Nothing check is needed here: the row indexer yields DBNull for a
                        ' null column, and DBNull is stored as NULL.
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                        scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns named by aspParams on the row with lngfldPaymentID. Each parameter
    ''' name, minus its leading '@', must be an exact column name of Payments, because it serves
    ''' both as the column in the SET list and as the placeholder for its value.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldPaymentID As Long, ByVal ParamArray aspParams As SqlParameter())
        Using tcMethod As New TraceObject
            Dim strSQL As String
            ' listUpdateColumns gets one "[column] = @name" clause per parameter, in the order the
            ' caller passed them.
            Dim listUpdateColumns As New List(Of String)
            Try
                ' Every name is checked before any SQL is built, so one bad name fails the whole
                ' call with nothing sent to the server.
                For Each pParam As SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        ' This exception is raised inside the Try, so the general Catch below
                        ' wraps it: the caller sees "clsDbPayments.Update: Error updating record
                        ' in table "Payments": " followed by this message.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' Example: a parameter named "@fldPaymentActive" adds "[fldPaymentActive] =
                    ' @fldPaymentActive"; TrimStart removes only leading '@' characters.
                    listUpdateColumns.Add("[" & pParam.ParameterName.TrimStart("@"c) & "] = " & pParam.ParameterName)
                Next
                ' With @fldPaymentActive and @fldPaymentProcess the statement becomes UPDATE
                ' [Payments] SET [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] =
                ' @fldPaymentProcess WHERE [fldPaymentID] = @fldPaymentID. With no parameters the
                ' SET list is empty, the server rejects the statement, and the call ends in the
                ' wrapped ApplicationException.
                strSQL = "UPDATE [Payments] SET " & String.Join(", ", listUpdateColumns.ToArray) & " WHERE [fldPaymentID] = @fldPaymentID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key parameter is always added here, so aspParams should carry only
                        ' the columns to set, not @fldPaymentID.
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                        ' AddRange attaches the caller's SqlParameter objects to this command;
                        ' SqlClient lets a parameter belong to only one collection at a time, so
                        ' the same objects can't be handed to another command while they are still
                        ' attached here.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the full-row update on the caller's connection, which must already be open. No
    ''' transaction is set on the command, so if that connection has a pending local transaction
    ''' SqlClient refuses to execute it.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean)
        Using tcMethod As New TraceObject
            Try
                Dim strSQL As String = "UPDATE [Payments] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess, [fldPaymentIncludeInTakings] = @fldPaymentIncludeInTakings WHERE [fldPaymentID] = @fldPaymentID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = If(CObj(strfldPaymentDescription), DBNull.Value)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                    If strfldPaymentProcess Is Nothing Then
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                    ' The connection is left open for the caller, so several updates can share it.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the row-based update on the caller's open connection, without a transaction; the key
    ''' and all values come from drRow, as in the overload that opens its own connection.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPayments)
        Using tcMethod As New TraceObject
            Try
                Dim strSQL As String = "UPDATE [Payments] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess, [fldPaymentIncludeInTakings] = @fldPaymentIncludeInTakings WHERE [fldPaymentID] = @fldPaymentID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the partial update the same way as the ParamArray overload above, but runs it on the
    ''' caller's open connection without a transaction; the connection is neither opened nor closed
    ''' here.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long, ByVal ParamArray aspParams As SqlParameter())
        Using tcMethod As New TraceObject
            Dim strSQL As String
            Dim listUpdateColumns As New List(Of String)
            Try
                For Each pParam As SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    listUpdateColumns.Add("[" & pParam.ParameterName.TrimStart("@"c) & "] = " & pParam.ParameterName)
                Next
                strSQL = "UPDATE [Payments] SET " & String.Join(", ", listUpdateColumns.ToArray) & " WHERE [fldPaymentID] = @fldPaymentID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    ' The caller's parameters join this command after the key, and their order
                    ' need not match the SET list because binding is by name.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the full-row update enlisted in stTransaction; the transaction must belong to
    ''' scConnection, and the change becomes permanent only when the caller commits.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String, ByVal blnfldPaymentIncludeInTakings As Boolean)
        Using tcMethod As New TraceObject
            Try
                Dim strSQL As String = "UPDATE [Payments] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess, [fldPaymentIncludeInTakings] = @fldPaymentIncludeInTakings WHERE [fldPaymentID] = @fldPaymentID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = If(CObj(strfldPaymentDescription), DBNull.Value)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive
                    If strfldPaymentProcess Is Nothing Then
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If

                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = blnfldPaymentIncludeInTakings
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the row-based update inside the caller's transaction; with InsertManualKeys it lets a
    ''' caller insert and update Payments rows as one unit of work.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrPayments)
        Using tcMethod As New TraceObject
            Try
                Dim strSQL As String = "UPDATE [Payments] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess, [fldPaymentIncludeInTakings] = @fldPaymentIncludeInTakings WHERE [fldPaymentID] = @fldPaymentID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)
                    scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentIncludeInTakings)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the partial update inside the caller's transaction; apart from the transaction, it
    ''' builds and binds the statement exactly as the other ParamArray overloads do.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldPaymentID As Long, ByVal ParamArray aspParams As SqlParameter())
        Using tcMethod As New TraceObject
            Dim strSQL As String
            Dim listUpdateColumns As New List(Of String)
            Try
                For Each pParam As SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    listUpdateColumns.Add("[" & pParam.ParameterName.TrimStart("@"c) & "] = " & pParam.ParameterName)
                Next
                strSQL = "UPDATE [Payments] SET " & String.Join(", ", listUpdateColumns.ToArray) & " WHERE [fldPaymentID] = @fldPaymentID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.Update: Error updating record in table ""Payments"": " & thrException.Message, thrException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first row the unfiltered SELECT yields, or Nothing when Payments is empty. The
    ''' query has no ORDER BY, so the SQL does not fix which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPayments
        Using tcMethod As New TraceObject
            Dim drRow As clsDrPayments = Nothing
            Try
                Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using daAdaptor As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPayments
                                ' Fill loads every row of the table into memory even though only
                                ' one is kept.
                                daAdaptor.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' Rows(0) is assigned to a clsDrPayments variable, so this
                                    ' conversion succeeds only if clsDtPayments creates
                                    ' clsDrPayments rows.
                                    drRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()

                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & thrException.Message, thrException)
            End Try
            ' The return sits after the Try so the found and not-found cases share one exit; the
            ' row was taken before dtTable was disposed.
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row matching every parameter, each compared for equality with the column
    ''' named by its parameter name; with no parameters no WHERE is added and it behaves like the
    ''' parameterless overload.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams As SqlParameter()) As clsDrPayments
        Using tcMethod As New TraceObject
            Dim drRow As clsDrPayments = Nothing
            Try
                Dim strSQL As String
                Dim pParam As SqlParameter
                ' pWhere collects one condition per parameter, in the order passed.
                Dim pWhere As New List(Of String)
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@fldPaymentID" becomes
                    ' "[fldPaymentID] = @fldPaymentID".
                    pWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                If pWhere.Count > 0 Then
                    ' Conditions are joined with AND, so @fldPaymentActive and
                    ' @fldPaymentIncludeInTakings give WHERE [fldPaymentActive] =
                    ' @fldPaymentActive AND [fldPaymentIncludeInTakings] =
                    ' @fldPaymentIncludeInTakings.
                    strSQL &= " WHERE " & Join(pWhere.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The same SqlParameter objects that named the columns now supply the
                        ' values, so each placeholder in the SQL has a matching bound value.
                        scCommand.Parameters.AddRange(aspParams)
                        Using daAdaptor As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPayments
                                daAdaptor.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & thrException.Message, thrException)
            End Try
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Works like GetDataRow with parameters, but a parameter whose Value is a String is matched
    ''' with LIKE instead of =, so the caller can pass a pattern such as "%card%" and get the first
    ''' matching row.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams As SqlParameter()) As clsDrPayments
        Using tcMethod As New TraceObject
            Dim drRow As clsDrPayments = Nothing
            Try
                Dim strSQL As String
                Dim pParam As SqlParameter
                Dim pWhere As New List(Of String)
                strSQL = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If

                    ' The choice depends on the runtime type of Value, not on the declared
                    ' SqlDbType: a VarChar parameter whose Value is DBNull or Nothing still gets
                    ' "=". A string without wildcards matches much as equality would.
                    If TypeOf pParam.Value Is String Then
                        pWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        pWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                If pWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(pWhere.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using daAdaptor As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPayments
                                daAdaptor.Fill(dtTable)
                                ' Only the first match is kept, even when the pattern matches many
                                ' rows.
                                If dtTable.Rows.Count > 0 Then
                                    drRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrThread As System.Threading.ThreadAbortException
                tcMethod.Exception(thrThread)
                Throw
            Catch thrException As Exception
                tcMethod.Exception(thrException)
                Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & thrException.Message, thrException)
            End Try
            ' Nothing is returned when no row matches, so callers must check for it before reading
            ' columns.
            Return drRow
        End Using
    End Function

End Class
