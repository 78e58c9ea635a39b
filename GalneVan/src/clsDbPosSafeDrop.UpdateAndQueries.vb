' Reads and updates rows of the PosSafeDrop table, where SafeDropGuid picks the row for updates
' and single-row lookups. The Update overloads run on a connection the caller supplies, and three
' of them also take the caller's transaction; the query methods open their own connection from
' g_strConnectionString on every call and close it afterwards. The ParamArray overloads turn each
' SqlParameter name, minus its '@', into a column name: Update joins these with commas into a SET
' list, and the query methods join them with AND into a WHERE clause. The same parameter objects
' are then attached to the command. Each method runs inside a TraceObject that receives any
' exception; ThreadAbortException is rethrown as it is, and every other exception is wrapped in an
' ApplicationException that keeps the original as InnerException. Results are loaded through a
' SqlDataAdapter into a clsDtPosSafeDrop, and the row methods return its first row or Nothing.
Imports System.Data.SqlClient
Imports System.Threading
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbPosSafeDrop

    ''' <summary> Updates а row in the PosSafeDrop table.
    ''' </summary>
    ''' 
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
        ByVal guidSafeDropGuid As Guid,
        ByVal ParamArray aspParams() As SqlParameter)

        ' Runs on the caller's connection without a transaction. The connection is neither opened
        ' nor closed here, so it must already be open when this is called. tcPerformance wraps the
        ' whole call, and its Exception method receives any failure before the Using disposes it.
        Using tcPerformance As New TraceObject

            Dim strSQLStatement As String
            ' Holds one "[Column] = @Column" assignment per parameter. The caller's parameter
            ' names alone decide which columns are written, and all other columns keep their
            ' stored values.
            Dim lstUpdateFields As New List(Of String)

            Try

                For Each spParam As SqlParameter In aspParams
                    ' Names without a leading '@' are rejected before any SQL is built. This
                    ' ApplicationException is thrown inside the Try, so the general handler below
                    ' catches it and wraps it again behind the table message.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Example: a parameter named "@SafeDropAmount" gives "[SafeDropAmount] =
                    ' @SafeDropAmount". TrimStart removes only leading '@' characters, so what
                    ' remains must match a column name exactly.
                    lstUpdateFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                ' With @SafeDropUser and @SafeDropAmount the text becomes "UPDATE [PosSafeDrop]
                ' SET [SafeDropUser] = @SafeDropUser, [SafeDropAmount] = @SafeDropAmount WHERE
                ' [SafeDropGuid] = @SafeDropGuid". With no parameters the SET list is empty, the
                ' server rejects the statement, and the error arrives wrapped in an
                ' ApplicationException.
                strSQLStatement = _
                    "UPDATE [PosSafeDrop]" & _
                    " SET " & String.Join(", ", lstUpdateFields.ToArray) & _
                    " WHERE [SafeDropGuid] = @SafeDropGuid"

                Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                    ' Each command in these methods waits up to 60 seconds, instead of the
                    ' SqlCommand default of 30, before a timeout exception is raised and wrapped.
                    scCommand.CommandTimeout = 60
                    ' The key is bound separately and typed as UniqueIdentifier. The row is chosen
                    ' by this Guid alone, and the key does not come from the caller's parameter
                    ' list.
                    scCommand.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
                    ' The caller's SqlParameter objects are attached as they are, keeping their
                    ' own types, sizes and values, and the placeholders in the SET list find them
                    ' by name. While these objects sit in this command's collection, SqlClient
                    ' will not add them to another command's collection.
                    scCommand.Parameters.AddRange(aspParams)
                    ' The affected-row count is discarded, so a Guid that matches no row completes
                    ' without error and changes nothing.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so that it is
                ' recorded and then rethrown unchanged rather than wrapped.
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                ' The original message follows a fixed prefix naming the method and the table, and
                ' the original exception stays reachable as InnerException.
                Dim Msg As String = "clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message
                Throw New ApplicationException(Msg, ex)

            End Try

        End Using

    End Sub

    ''' <summary> Updates а row in the PosSafeDrop table, within a transaction.
    ''' </summary>
    ''' <param name="scConnection">  SQL connection to use.
    ''' </param>
    ''' <param name="stTransaction"> SQL transaction in which to perform the operation.
    ''' </param>
    ''' 
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal guidSafeDropGuid As Guid,
        ByVal dtSafeDropDate As DateTime,
        ByVal lngSafeDropShiftID As Long,
        ByVal strSafeDropUser As String,
        ByVal strSafeDropTerminal As String,
        ByVal decSafeDropAmount As Decimal)

        ' Writes all five data columns of the row chosen by guidSafeDropGuid. The command joins
        ' stTransaction, whose connection must be scConnection, and committing or rolling back is
        ' left to the caller.
        Using tcPerformance As New TraceObject

            Try

                Dim strSQLStatement As String
                ' Unlike the ParamArray overloads, the column list is fixed, so every call
                ' overwrites the date, shift, user, terminal and amount together, even when only
                ' one of them changed.
                strSQLStatement = _
                    "UPDATE [PosSafeDrop]" & _
                    " SET [SafeDropDate] = @SafeDropDate," & _
                    " [SafeDropShiftID] = @SafeDropShiftID," & _
                    " [SafeDropUser] = @SafeDropUser," & _
                    " [SafeDropTerminal] = @SafeDropTerminal," & _
                    " [SafeDropAmount] = @SafeDropAmount" & _
                    " WHERE [SafeDropGuid] = @SafeDropGuid"
                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Each argument is bound with an explicit SqlDbType. The VarChar parameters
                    ' have no size set, so each one takes its length from the string value, and
                    ' the Decimal amount is sent as Money.
                    scCommand.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
                    scCommand.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = dtSafeDropDate
                    scCommand.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = lngSafeDropShiftID
                    ' A Nothing passed for strSafeDropUser or strSafeDropTerminal leaves the
                    ' parameter value unset. SqlClient then treats the parameter as not supplied,
                    ' rather than sending NULL.
                    scCommand.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = strSafeDropUser
                    scCommand.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = strSafeDropTerminal
                    scCommand.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = decSafeDropAmount
                    ' As in the other Update overloads, a Guid that matches no row is not treated
                    ' as an error.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Dim Msg As String = "clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message
                Throw New ApplicationException(Msg, ex)

            End Try

        End Using

    End Sub

    ''' <summary> Updates а row in the PosSafeDrop table, within a transaction.
    ''' </summary>
    ''' <param name="scConnection">  SQL connection to use.
    ''' </param>
    ''' <param name="stTransaction"> SQL transaction in which to perform the operation.
    ''' </param>
    ''' 
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal drRow As clsDrPosSafeDrop)

        ' Uses the same fixed statement as the typed overload, but reads every value, including
        ' the key, from drRow. A row loaded earlier, for example through GetDataRow or
        ' GetDataTable, can be saved this way inside the caller's transaction.
        Using tcPerformance As New TraceObject

            Try

                Dim strSQLStatement As String
                strSQLStatement = _
                    "UPDATE [PosSafeDrop]" & _
                    " SET [SafeDropDate] = @SafeDropDate," & _
                    " [SafeDropShiftID] = @SafeDropShiftID," & _
                    " [SafeDropUser] = @SafeDropUser," & _
                    " [SafeDropTerminal] = @SafeDropTerminal," & _
                    " [SafeDropAmount] = @SafeDropAmount" & _
                    " WHERE [SafeDropGuid] = @SafeDropGuid"
                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The DataRow indexer returns the row's current values as Object, and a DBNull
                    ' value is passed on and written as SQL NULL. The WHERE uses the current
                    ' SafeDropGuid, so if that column was edited in the row, the update targets
                    ' the row with the new Guid.
                    scCommand.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSafeDropGuid)
                    scCommand.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = drRow(FieldNameSafeDropDate)
                    scCommand.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = drRow(FieldNameSafeDropShiftID)
                    scCommand.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropUser)
                    scCommand.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropTerminal)
                    scCommand.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = drRow(FieldNameSafeDropAmount)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Dim Msg As String = "clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message
                Throw New ApplicationException(Msg, ex)

            End Try

        End Using

    End Sub

    ''' <summary> Updates а row in the PosSafeDrop table, within a transaction.
    ''' </summary>
    ''' <param name="scConnection">  SQL connection to use.
    ''' </param>
    ''' <param name="stTransaction"> SQL transaction in which to perform the operation.
    ''' </param>
    ''' 
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal guidSafeDropGuid As Guid,
        ByVal ParamArray aspParams() As SqlParameter)

        ' Builds the same partial SET list as the first overload, but joins stTransaction, so
        ' several partial updates can be committed or rolled back together by the caller.
        Using tcPerformance As New TraceObject

            Dim strSQLStatement As String
            Dim lstUpdateFields As New List(Of String)

            Try

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Built exactly as in the non-transactional overload: "@SafeDropShiftID"
                    ' becomes "[SafeDropShiftID] = @SafeDropShiftID".
                    lstUpdateFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                strSQLStatement = _
                    "UPDATE [PosSafeDrop]" & _
                    " SET " & String.Join(", ", lstUpdateFields.ToArray) & _
                    " WHERE [SafeDropGuid] = @SafeDropGuid"

                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The key parameter is added before the caller's parameters, and its value is
                    ' the separate guidSafeDropGuid argument.
                    scCommand.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Dim Msg As String = "clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message
                Throw New ApplicationException(Msg, ex)

            End Try

        End Using

    End Sub

    ''' <summary> Selects a row from the PosSafeDrop table, returning it in a <see cref="DataRow"/>.
    ''' </summary>
    ''' <returns> A <see cref="clsDrPosSafeDrop"/> instance containing the selected row,
    ''' or <c>Nothing</c> if no row is found. </returns>
    ''' 
    Friend Shared Function GetDataRow() As clsDrPosSafeDrop

        ' Reads the whole table and returns only its first row, or Nothing when the table is
        ' empty. The connection is opened for this call alone.
        Using tcPerformance As New TraceObject

            Dim drPosSafeDrop As clsDrPosSafeDrop = Nothing
            Dim strSQLStatement As String

            Try

                ' There is no WHERE and no ORDER BY, so SQL Server guarantees no row order, and
                ' the row returned is whichever arrives first.
                strSQLStatement = _
                    "SELECT [SafeDropGuid]," & _
                    " [SafeDropDate]," & _
                    " [SafeDropShiftID]," & _
                    " [SafeDropUser]," & _
                    " [SafeDropTerminal]," & _
                    " [SafeDropAmount]" & _
                    " FROM [PosSafeDrop]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            Using dtPosSafeDrop As New clsDtPosSafeDrop
                                ' Fill loads every selected row into the typed table before the
                                ' first one is taken, so the cost grows with the table even though
                                ' only one row is kept.
                                sdaDataAdapter.Fill(dtPosSafeDrop)
                                If dtPosSafeDrop.Rows.Count > 0 Then
                                    ' The cast depends on clsDtPosSafeDrop producing its rows as
                                    ' clsDrPosSafeDrop instances; any other row type would make
                                    ' CType throw, and that error would be wrapped below.
                                    drPosSafeDrop = CType(dtPosSafeDrop.Rows(0), clsDrPosSafeDrop)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Close is called explicitly on success. The enclosing Using still disposes
                    ' the connection when an exception leaves the block early.
                    scConnection.Close()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try

            ' Nothing means the query ran and found no rows. Failures are raised as exceptions and
            ' never come back as Nothing.
            Return drPosSafeDrop

        End Using

    End Function

    ''' <summary> Creates a new <see cref="clsDtPosSafeDrop"/> instance and fills it with
    ''' rows selected from the PosSafeDrop table,
    ''' inluding a <c>WHERE</c> condition formulated from
    ''' strongly typed <see cref="SqlParameter"/> instances.
    ''' </summary>
    ''' <param name="aspParams"> A variable-length array of <see cref="SqlParameter"/> instances
    ''' that represent the <c>WHERE</c> conditions.
    ''' </param>
    ''' <returns> A <see cref="clsDrPosSafeDrop"/> instance containing the selected row,
    ''' or <c>Nothing</c> if no row is found. </returns>
    ''' 
    Friend Shared Function GetDataRow(
        ByVal ParamArray aspParams() As SqlParameter) _
        As clsDrPosSafeDrop

        ' Returns the first row that matches all the given column = value conditions, or Nothing.
        ' With no parameters, no WHERE clause is added and it behaves like the parameterless
        ' overload.
        Using tcPerformance As New TraceObject

            Dim strSQLStatement As String
            Dim spParam As SqlParameter
            Dim lstUpdateFields As New List(Of String)

            Dim drPosSafeDrop As clsDrPosSafeDrop = Nothing

            Try

                strSQLStatement = _
                    "SELECT [SafeDropGuid]," & _
                    " [SafeDropDate]," & _
                    " [SafeDropShiftID]," & _
                    " [SafeDropUser]," & _
                    " [SafeDropTerminal]," & _
                    " [SafeDropAmount]" & _
                    " FROM [PosSafeDrop]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@SafeDropTerminal" gives
                    ' "[SafeDropTerminal] = @SafeDropTerminal".
                    lstUpdateFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If lstUpdateFields.Count > 0 Then
                    ' Conditions are combined with AND. For example, "@SafeDropUser" and
                    ' "@SafeDropShiftID" give " WHERE [SafeDropUser] = @SafeDropUser AND
                    ' [SafeDropShiftID] = @SafeDropShiftID". The clause is left out when the list
                    ' is empty, because a bare WHERE is invalid SQL.
                    strSQLStatement &= " WHERE " & Join(lstUpdateFields.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters supply the values for the placeholders. A parameter whose
                        ' value is DBNull produces "= NULL", which matches no row under SQL
                        ' Server's default ANSI_NULLS setting.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            Using dtPosSafeDrop As New clsDtPosSafeDrop
                                sdaDataAdapter.Fill(dtPosSafeDrop)
                                If dtPosSafeDrop.Rows.Count > 0 Then
                                    drPosSafeDrop = CType(dtPosSafeDrop.Rows(0), clsDrPosSafeDrop)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try

            Return drPosSafeDrop

        End Using

    End Function

    ''' <summary> Creates a new <see cref="clsDtPosSafeDrop"/> instance and fills it with
    ''' rows selected from the PosSafeDrop table,
    ''' inluding a <c>WHERE</c> condition formulated from
    ''' strongly typed <see cref="SqlParameter"/> instances.
    ''' </summary>
    ''' <param name="aspParams"> A variable-length array of <see cref="SqlParameter"/> instances
    ''' that represent the <c>WHERE</c> conditions.
    ''' </param>
    ''' <returns> A <see cref="clsDrPosSafeDrop"/> instance containing the selected row,
    ''' or <c>Nothing</c> if no row is found. </returns>
    ''' 
    Friend Shared Function GetDataRowLike(
        ByVal ParamArray aspParams() As SqlParameter) _
        As clsDrPosSafeDrop

        ' Works like GetDataRow with parameters, except that string-valued parameters are compared
        ' with LIKE, so the caller can put SQL wildcards in the value.
        Using tcPerformance As New TraceObject

            Dim strSQLStatement As String
            Dim spParam As SqlParameter
            Dim lstUpdateFields As New List(Of String)

            Dim drPosSafeDrop As clsDrPosSafeDrop = Nothing

            Try

                strSQLStatement = _
                    "SELECT [SafeDropGuid]," & _
                    " [SafeDropDate]," & _
                    " [SafeDropShiftID]," & _
                    " [SafeDropUser]," & _
                    " [SafeDropTerminal]," & _
                    " [SafeDropAmount]" & _
                    " FROM [PosSafeDrop]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test checks the parameter's Value, not its SqlDbType. A String such as
                    ' "ANN%" for @SafeDropUser becomes "[SafeDropUser] LIKE @SafeDropUser" and
                    ' matches users starting with ANN, and '%' or '_' anywhere in a string act as
                    ' wildcards. Guid, Long, DateTime, Decimal and DBNull values keep plain
                    ' equality.
                    If TypeOf spParam.Value Is String Then
                        lstUpdateFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstUpdateFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If lstUpdateFields.Count > 0 Then
                    ' LIKE and equality conditions are combined with AND, just as in GetDataRow,
                    ' and an empty list leaves the query unfiltered.
                    strSQLStatement &= " WHERE " & Join(lstUpdateFields.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            Using dtPosSafeDrop As New clsDtPosSafeDrop
                                sdaDataAdapter.Fill(dtPosSafeDrop)
                                If dtPosSafeDrop.Rows.Count > 0 Then
                                    drPosSafeDrop = CType(dtPosSafeDrop.Rows(0), clsDrPosSafeDrop)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try

            Return drPosSafeDrop

        End Using

    End Function

    ''' <summary> Selects a row from the PosSafeDrop table, returning it in a <see cref="DataRow"/>.
    ''' </summary>
    ''' <returns> A <see cref="clsDrPosSafeDrop"/> instance containing the selected row,
    ''' or <c>Nothing</c> if no row is found. </returns>
    ''' 
    Friend Shared Function GetDataRow(ByVal guidSafeDropGuid As Guid) As clsDrPosSafeDrop

        ' Looks up the row whose SafeDropGuid equals the argument and returns it, or Nothing when
        ' none matches. If several rows shared the Guid, only the first returned by the server
        ' would be kept.
        Using tcPerformance As New TraceObject

            Dim drPosSafeDrop As clsDrPosSafeDrop = Nothing
            Dim strSQLStatement As String

            Try

                strSQLStatement = _
                    "SELECT [SafeDropGuid]," & _
                    " [SafeDropDate]," & _
                    " [SafeDropShiftID]," & _
                    " [SafeDropUser]," & _
                    " [SafeDropTerminal]," & _
                    " [SafeDropAmount]" & _
                    " FROM [PosSafeDrop]" & _
                    " WHERE [SafeDropGuid] = @SafeDropGuid"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers UniqueIdentifier from the Guid argument, giving the
                        ' same SQL type the Update methods set explicitly.
                        scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            Using dtPosSafeDrop As New clsDtPosSafeDrop
                                sdaDataAdapter.Fill(dtPosSafeDrop)
                                If dtPosSafeDrop.Rows.Count > 0 Then
                                    drPosSafeDrop = CType(dtPosSafeDrop.Rows(0), clsDrPosSafeDrop)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try

            Return drPosSafeDrop

        End Using

    End Function

    ''' <summary> Creates a new <see cref="clsDtPosSafeDrop"/> instance
    ''' and fills it with all rows from the PosSafeDrop table.
    ''' </summary>
    ''' <returns> A <see cref="clsDtPosSafeDrop"/> instance containing the selected rows. </returns>
    ''' 
    Friend Shared Function GetDataTable() As clsDtPosSafeDrop

        ' Returns every row of the table in a new clsDtPosSafeDrop that the caller owns from then
        ' on. An empty table, not Nothing, means there were no rows.
        Using tcPerformance As New TraceObject

            Dim dtPosSafeDrop As clsDtPosSafeDrop
            Dim strSQLStatement As String

            Try

                strSQLStatement = _
                    "SELECT [SafeDropGuid]," & _
                    " [SafeDropDate]," & _
                    " [SafeDropShiftID]," & _
                    " [SafeDropUser]," & _
                    " [SafeDropTerminal]," & _
                    " [SafeDropAmount]" & _
                    " FROM [PosSafeDrop]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ' Every Catch below rethrows, so Return is reached only after this
                            ' assignment and a successful Fill.
                            dtPosSafeDrop = New clsDtPosSafeDrop
                            sdaDataAdapter.Fill(dtPosSafeDrop)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try

            Return dtPosSafeDrop

        End Using

    End Function

    ''' <summary> Creates a new <see cref="clsDtPosSafeDrop"/> instance
    ''' and fills it with all rows from the PosSafeDrop table,
    ''' sorted by the specified sort expression.
    ''' </summary>
    ''' <param name="strOrderBy"> A <c>String</c> containing a SQL expression to sort by,
    ''' for example [Name].
    ''' </param>
    ''' <returns> A <see cref="clsDtPosSafeDrop"/> instance containing the selected rows. </returns>
    ''' 
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosSafeDrop

        Using tcPerformance As New TraceObject

            Dim dtPosSafeDrop As clsDtPosSafeDrop
            Dim strSQLStatement As String

            ' When strOrderBy is Nothing or empty, "(SELECT NULL)" is used, because ORDER BY must
            ' be followed by an expression. Sorting by that constant keeps the statement valid but
            ' leaves the order unspecified, as in GetDataTable.
            Try

                ' strOrderBy is appended as given and must be a complete SQL sort list, such as
                ' "[SafeDropDate] DESC, [SafeDropUser]".
                strSQLStatement = _
                    "SELECT [SafeDropGuid]," & _
                    " [SafeDropDate]," & _
                    " [SafeDropShiftID]," & _
                    " [SafeDropUser]," & _
                    " [SafeDropTerminal]," & _
                    " [SafeDropAmount]" & _
                    " FROM [PosSafeDrop]" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ' The table is created only once the connection and adapter are ready,
                            ' and it is returned to the caller instead of being disposed here.
                            dtPosSafeDrop = New clsDtPosSafeDrop
                            sdaDataAdapter.Fill(dtPosSafeDrop)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try

            Return dtPosSafeDrop

        End Using

    End Function

    ''' <summary> Creates a new <see cref="clsDtPosSafeDrop"/> instance and fills it with
    ''' rows selected from the PosSafeDrop table,
    ''' inluding a <c>WHERE</c> condition formulated from
    ''' strongly typed <see cref="SqlParameter"/> instances.
    ''' </summary>
    ''' <param name="aspParams"> A variable-length array of <see cref="SqlParameter"/> instances
    ''' that represent the <c>WHERE</c> conditions.
    ''' </param>
    ''' <returns> A <see cref="clsDtPosSafeDrop"/> instance containing the selected rows. </returns>
    ''' 
    Friend Shared Function GetDataTable(
        ByVal ParamArray aspParams() As SqlParameter) _
        As clsDtPosSafeDrop

        ' Returns, in a new table, all rows that match every column = value condition. With no
        ' parameters it returns the whole table, like the parameterless GetDataTable.
        Using tcPerformance As New TraceObject

            Dim dtPosSafeDrop As clsDtPosSafeDrop
            Dim strSQLStatement As String
            Dim spParam As SqlParameter
            Dim lstWhereConditions As New List(Of String)

            Try

                strSQLStatement = _
                    "SELECT [SafeDropGuid]," & _
                    " [SafeDropDate]," & _
                    " [SafeDropShiftID]," & _
                    " [SafeDropUser]," & _
                    " [SafeDropTerminal]," & _
                    " [SafeDropAmount]" & _
                    " FROM [PosSafeDrop]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Example: "@SafeDropDate" gives "[SafeDropDate] = @SafeDropDate", an exact
                    ' match, so a DateTime parameter selects only rows stored with that exact date
                    ' and time.
                    lstWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If lstWhereConditions.Count > 0 Then
                    ' Conditions are joined with AND, and the clause is skipped when no parameters
                    ' were given.
                    strSQLStatement &= " WHERE " & Join(lstWhereConditions.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The same parameter objects named in the WHERE text are attached here, so
                        ' every placeholder has a matching value.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            dtPosSafeDrop = New clsDtPosSafeDrop
                            sdaDataAdapter.Fill(dtPosSafeDrop)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try

            Return dtPosSafeDrop

        End Using

    End Function

    ''' <summary> Creates a new <see cref="clsDtPosSafeDrop"/> instance and fills it with
    ''' rows selected from the PosSafeDrop table, sorted by the specified sort expression,
    ''' inluding a <c>WHERE</c> condition formulated from
    ''' strongly typed <see cref="SqlParameter"/> instances.
    ''' </summary>
    ''' <param name="strOrderBy"> A <c>String</c> containing a SQL expression to sort by,
    ''' for example [Name].
    ''' </param>
    ''' <param name="aspParams"> A variable-length array of <see cref="SqlParameter"/> instances
    ''' that represent the <c>WHERE</c> conditions.
    ''' </param>
    ''' <returns> A <see cref="clsDtPosSafeDrop"/> instance containing the selected rows. </returns>
    ''' 
    Friend Shared Function GetDataTableSort(
        ByVal strOrderBy As String,
        ByVal ParamArray aspParams() As SqlParameter) _
        As clsDtPosSafeDrop

        ' Combines the parameter filter of GetDataTable with the sort of GetDataTableSort, and the
        ' caller owns the returned table.
        Using tcPerformance As New TraceObject

            Dim dtPosSafeDrop As clsDtPosSafeDrop
            Dim strSQLStatement As String
            Dim spParam As SqlParameter
            Dim lstWhereConditions As New List(Of String)

            Try

                strSQLStatement = _
                    "SELECT [SafeDropGuid]," & _
                    " [SafeDropDate]," & _
                    " [SafeDropShiftID]," & _
                    " [SafeDropUser]," & _
                    " [SafeDropTerminal]," & _
                    " [SafeDropAmount]" & _
                    " FROM [PosSafeDrop]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If lstWhereConditions.Count > 0 Then
                    ' The WHERE clause has to be appended before ORDER BY, because SQL requires
                    ' that order.
                    strSQLStatement &= " WHERE " & Join(lstWhereConditions.ToArray, " AND ")
                End If

                ' Example: "[SafeDropDate] DESC" with @SafeDropTerminal gives "... FROM
                ' [PosSafeDrop] WHERE [SafeDropTerminal] = @SafeDropTerminal ORDER BY
                ' [SafeDropDate] DESC". An empty strOrderBy falls back to "(SELECT NULL)".
                strSQLStatement &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            dtPosSafeDrop = New clsDtPosSafeDrop
                            sdaDataAdapter.Fill(dtPosSafeDrop)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As ThreadAbortException
                tcPerformance.Exception(tae)
                Throw

            Catch ex As Exception
                tcPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try

            ' An empty table is returned when no row matches, and failures are raised as
            ' ApplicationException instead.
            Return dtPosSafeDrop

        End Using

    End Function

End Class
