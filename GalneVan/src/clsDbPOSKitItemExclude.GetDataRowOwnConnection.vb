' Reads and writes rows of the POSKitItemExclude table through ADO.NET. The Update overloads run
' on a connection the caller supplies and has already opened, optionally inside the caller's
' transaction. Every select method instead opens and closes its own connection from
' g_strConnectionString and fills a typed clsDtPOSKitItemExclude. Several methods build their SET
' or WHERE clauses from caller-supplied SqlParameter objects, taking each column name from the
' parameter name after its leading '@'. Every method wraps its work in a
' modPerformance.TraceObject and reports any exception to it. Failures are rethrown as
' ApplicationException with the original as the inner exception, except ThreadAbortException,
' which is rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItemExclude

	''' <summary>
	''' Column names used as keys when reading values out of a clsDrPOSKitItemExclude row in the
	''' row-based Update. They must match the bracketed column names in the SQL strings below.
	''' </summary>
	Public Const FieldNamePOSKitItemExcludeID As String = "POSKitItemExcludeID"
	Public Const FieldNamePOSKitItemID As String = "POSKitItemID"
	Public Const FieldNamePOSKitItemExcludeIsActive As String = "POSKitItemExcludeIsActive"
	Public Const FieldNamePOSKitItemExcludeCreated As String = "POSKitItemExcludeCreated"
	Public Const FieldNamePOSKitItemExcludeModified As String = "POSKitItemExcludeModified"

#Region " Update "

    ''' <summary>
    ''' Updates only the columns named by aspParams, on the row whose POSKitItemExcludeID equals
    ''' guidPOSKitItemExcludeID, without a transaction. Nothing here opens scConnection, so it must
    ''' already be open. SqlClient rejects a command on a connection with a pending local
    ''' transaction unless the command carries that transaction, so use the overload that takes a
    ''' SqlTransaction in that case.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPOSKitItemExcludeID As Guid, ByVal ParamArray aspParams As SqlParameter())

        Using objTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String
                Dim lstUpdateFields As New List(Of String)
                ' Each parameter name doubles as the column name: '@ProductCode' yields
                ' '[ProductCode] = @ProductCode'. A name without the leading '@' throws here,
                ' inside the Try, so the caller receives it wrapped in the ApplicationException
                ' built in the general Catch.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstUpdateFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With the two parameters @ProductCode and @POSKitItemExcludeIsActive, this
                ' produces 'UPDATE [POSKitItemExclude] SET [ProductCode] = @ProductCode,
                ' [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive WHERE
                ' [POSKitItemExcludeID] = @POSKitItemExcludeID'. With no parameters the SET list
                ' is empty and the server rejects the statement.
                strSQL = "UPDATE [POSKitItemExclude] SET " & String.Join(", ", lstUpdateFields.ToArray) & " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Five-second limit. A slower update raises a timeout SqlException, which the
                    ' Catch below wraps.
                    scCommand.CommandTimeout = 5

                    ' The key parameter is typed explicitly as UniqueIdentifier. It is the only
                    ' parameter that the WHERE clause refers to.
                    scCommand.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID

                    ' The caller's own parameter objects are attached, so their values and types
                    ' go to the server as given. A SqlParameter already held by another command's
                    ' parameter collection cannot be added here.
                    scCommand.Parameters.AddRange(aspParams)

                    ' The affected-row count is discarded, so an ID that matches no row completes
                    ' without error.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch tae As System.Threading.ThreadAbortException

                ' Caught separately so that a thread abort is logged and rethrown as itself,
                ' rather than being wrapped in an ApplicationException like other failures.
                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                ' Any other failure is logged and rethrown with the method name prepended,
                ' including the missing-'@' check above. The original exception stays available as
                ' InnerException.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Overwrites every column of the row identified by guidPOSKitItemExcludeID, inside the
    ''' caller's transaction; if a transaction is passed, it must belong to scConnection. Each
    ''' argument that is Nothing, or a Nullable without a value, is written as SQL NULL. A caller
    ''' therefore cannot leave a column unchanged with this overload; the ParamArray overloads
    ''' update only the named columns.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitItemExcludeID As Guid, ByVal guidPOSKitItemID As Nullable(Of Guid), ByVal strProductCode As String, ByVal blnPOSKitItemExcludeIsActive As Nullable(Of Boolean), ByVal dtPOSKitItemExcludeCreated As Nullable(Of Date), ByVal dtPOSKitItemExcludeModified As Nullable(Of Date))

        Using objTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String = "UPDATE [POSKitItemExclude] SET " &
                 "[POSKitItemID] = @POSKitItemID, " &
                 "[ProductCode] = @ProductCode, " &
                 "[POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive, " &
                 "[POSKitItemExcludeCreated] = @POSKitItemExcludeCreated, " &
                 "[POSKitItemExcludeModified] = @POSKitItemExcludeModified " &
                 "WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID

                    ' A Nullable without a value maps to DBNull because a parameter whose Value is
                    ' Nothing is treated by SqlClient as not supplied. A Nullable that has a value
                    ' is boxed as its underlying Guid.
                    If Not guidPOSKitItemID.HasValue Then
                        scCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    End If

                    ' Only Nothing becomes NULL; an empty string is stored as an empty string. No
                    ' size is given for NVarChar, so SqlClient derives it from the length of the
                    ' value.
                    If strProductCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If

                    If Not blnPOSKitItemExcludeIsActive.HasValue Then
                        scCommand.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                    End If

                    ' Created is written like any other column, so passing Nothing here clears an
                    ' existing creation date.
                    If Not dtPOSKitItemExcludeCreated.HasValue Then
                        scCommand.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                    End If

                    If Not dtPOSKitItemExcludeModified.HasValue Then
                        scCommand.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                    End If

                    ' As in the other Update overloads, a key that matches no row is not treated
                    ' as an error.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Writes every column from a typed row back to the database, keyed by the row's own
    ''' POSKitItemExcludeID, inside the caller's transaction. Values are read through the row's
    ''' indexer by column name. A DBNull in the row therefore becomes NULL in the table without the
    ''' HasValue checks the previous overload needs.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)

        Using objTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String = "UPDATE [POSKitItemExclude] SET " &
                 "[POSKitItemID] = @POSKitItemID, " &
                 "[ProductCode] = @ProductCode, " &
                 "[POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive, " &
                 "[POSKitItemExcludeCreated] = @POSKitItemExcludeCreated, " &
                 "[POSKitItemExcludeModified] = @POSKitItemExcludeModified " &
                 "WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' The row's indexer returns its default version, so if the key has been edited
                    ' in the row, the update targets the edited value rather than the one
                    ' originally loaded.
                    scCommand.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemExcludeID)

                    scCommand.Parameters.Add("@POSKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePOSKitItemID)

                    scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)

                    scCommand.Parameters.Add("@POSKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePOSKitItemExcludeIsActive)

                    scCommand.Parameters.Add("@POSKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeCreated)

                    scCommand.Parameters.Add("@POSKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePOSKitItemExcludeModified)

                    ' The row's RowState is left as it was; nothing here accepts its changes.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Transaction-aware twin of the first Update. It builds the SET list from parameter names in
    ''' the same way, but the command is enlisted in stTransaction. It can therefore run on a
    ''' connection with a pending transaction and is committed or rolled back with the caller's
    ''' other work.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitItemExcludeID As Guid, ByVal ParamArray aspParams As SqlParameter())

        Using objTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String
                Dim lstUpdateFields As New List(Of String)
                ' TrimStart removes only leading '@' characters from the column name. The select
                ' builders below use Trim, which also strips trailing ones.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstUpdateFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                strSQL = "UPDATE [POSKitItemExclude] SET " & String.Join(", ", lstUpdateFields.ToArray) & " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.Add("@POSKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID

                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

#Region " Select Rows "

    ''' <summary>
    ''' Returns the first row that the unfiltered SELECT yields, or Nothing if the table is empty.
    ''' The query has no ORDER BY, so the server decides which row comes first. Unlike Update, it
    ''' opens and closes its own connection, so it takes no part in any transaction the caller
    ''' holds.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude

        Using objTrace As New modPerformance.TraceObject

            ' Stays Nothing unless a row is found. It is declared outside the Try so it can still
            ' be returned after the inner Using blocks have ended.
            Dim drReturn As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude = Nothing

            Try

                Dim strSQL As String = "SELECT " &
                 "[POSKitItemExcludeID], " &
                 "[POSKitItemID], " &
                 "[ProductCode], " &
                 "[POSKitItemExcludeIsActive], " &
                 "[POSKitItemExcludeCreated], " &
                 "[POSKitItemExcludeModified] " &
                 "FROM [POSKitItemExclude]"

                ' A new connection on each call, built from the shared connection string.
                ' SqlClient pools connections by default, unless the connection string turns
                ' pooling off.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        Using sdap As New SqlDataAdapter(scCommand)

                            'Create DataTable and Fill with Data
                            Using dt As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                                ' Fill loads every row the SELECT returns, even though only the
                                ' first one is used.
                                sdap.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    ' The cast requires the typed table to create its rows as
                                    ' clsDrPOSKitItemExclude; otherwise an InvalidCastException is
                                    ' raised and wrapped below.
                                    drReturn = DirectCast(dt.Rows(0), clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)
                                End If

                            End Using

                        End Using
                    End Using
                    ' Closing explicitly releases the connection as soon as the read finishes. The
                    ' Using block still disposes it if anything above throws.
                    scConnection.Close()

                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            ' Reached only when no exception escaped, so Nothing here means no row was found.
            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Returns the first row whose columns equal all of the given parameters, combined with AND.
    ''' With no parameters the WHERE clause is omitted and it behaves like the parameterless
    ''' GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams As SqlParameter()) As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude

        Using objTrace As New modPerformance.TraceObject

            Dim drReturn As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude = Nothing

            Try

                Dim strSQL As String
                Dim lstWhereFields As New List(Of String)
                Dim spParam As SqlParameter
                'Build the SQL Select statement
                strSQL = "SELECT " &
                 "[POSKitItemExcludeID], " &
                 "[POSKitItemID], " &
                 "[ProductCode], " &
                 "[POSKitItemExcludeIsActive], " &
                 "[POSKitItemExcludeCreated], " &
                 "[POSKitItemExcludeModified] " &
                 "FROM [POSKitItemExclude]"

                'Add on parameters for Where clause
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name, so '@ProductCode' becomes
                        ' the column [ProductCode] while the placeholder keeps the full parameter
                        ' name.
                        lstWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Example: @POSKitItemID and @POSKitItemExcludeIsActive give 'WHERE [POSKitItemID]
                ' = @POSKitItemID AND [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive'. A
                ' parameter whose value is DBNull is still compared with '=', which matches no
                ' rows under the default ANSI_NULLS setting.
                If lstWhereFields.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWhereFields.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The same parameter objects named in the WHERE clause supply its values.
                        ' A SqlDbType set by the caller is sent as given; otherwise SqlClient
                        ' infers the type from the value.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdap As New SqlDataAdapter(scCommand)

                            'Create DataTable and Fill with Data
                            Using dt As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                                sdap.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    drReturn = DirectCast(dt.Rows(0), clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)
                                End If

                            End Using

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            Return drReturn

        End Using

    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams As SqlParameter()) As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude

        Using objTrace As New modPerformance.TraceObject

            Dim drReturn As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude = Nothing

            Try

                Dim strSQL As String
                Dim lstWhereFields As New List(Of String)
                Dim spParam As SqlParameter
                'Build the SQL Select statement
                strSQL = "SELECT " &
                 "[POSKitItemExcludeID], " &
                 "[POSKitItemID], " &
                 "[ProductCode], " &
                 "[POSKitItemExcludeIsActive], " &
                 "[POSKitItemExcludeCreated], " &
                 "[POSKitItemExcludeModified] " &
                 "FROM [POSKitItemExclude]"

                'Add on parameters for Where clause
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The choice depends on the runtime type of Value, not on SqlDbType. A
                        ' Guid or Boolean value uses '=', and a Value of Nothing or DBNull is not
                        ' a String, so it also uses '='.
                        If TypeOf (spParam.Value) Is String Then
                            lstWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If lstWhereFields.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWhereFields.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdap As New SqlDataAdapter(scCommand)

                            'Create DataTable and Fill with Data
                            Using dt As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                                sdap.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    drReturn = DirectCast(dt.Rows(0), clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)
                                End If

                            End Using

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Looks up rows by POSKitItemExcludeID and returns the first match, or Nothing when no row has
    ''' that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidPOSKitItemExcludeID As Guid) As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude

        Using objTrace As New modPerformance.TraceObject

            Dim drReturn As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude = Nothing

            Try

                Dim strSQL As String = "SELECT " &
                 "[POSKitItemExcludeID], " &
                 "[POSKitItemID], " &
                 "[ProductCode], " &
                 "[POSKitItemExcludeIsActive], " &
                 "[POSKitItemExcludeCreated], " &
                 "[POSKitItemExcludeModified] " &
                 "FROM [POSKitItemExclude]" &
                 " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers UniqueIdentifier from the Guid value, the same type
                        ' the Update overloads set explicitly.
                        scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                        Using sdap As New SqlDataAdapter(scCommand)

                            'Create DataTable and Fill with Data
                            Using dt As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                                sdap.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    drReturn = DirectCast(dt.Rows(0), clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)
                                End If

                            End Using

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            Return drReturn

        End Using

    End Function

#End Region

#Region " Select Tables "

    ''' <summary>
    ''' Returns all rows of the table in a new typed table. On success the result is never Nothing;
    ''' an empty table comes back with zero rows. The table is not inside a Using block, so
    ''' ownership, including disposal, passes to the caller.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

        Using objTrace As New modPerformance.TraceObject

            ' Assigned only inside the Try. Every path that leaves the Try without assigning it
            ' throws, so the Return never sees it unset.
            Dim dtReturn As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

            Try

                Dim strSQL As String = "SELECT " &
                 "[POSKitItemExcludeID], " &
                 "[POSKitItemID], " &
                 "[ProductCode], " &
                 "[POSKitItemExcludeIsActive], " &
                 "[POSKitItemExcludeCreated], " &
                 "[POSKitItemExcludeModified] " &
                 "FROM [POSKitItemExclude]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        Using sdap As New SqlDataAdapter(scCommand)

                            'Create DataTable and Fill with Data
                            dtReturn = New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                            ' Fill matches the result columns to the table's columns by name.
                            sdap.Fill(dtReturn)

                        End Using
                    End Using
                    scConnection.Close()
                End Using


            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Returns all rows ordered by strOrderBy. The value is appended to the SQL text verbatim
    ''' rather than passed as a parameter, so it must be a valid ORDER BY list such as
    ''' '[POSKitItemExcludeCreated] DESC, [ProductCode]'. An empty string leaves 'ORDER BY' with
    ''' nothing after it, and the query fails.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

        Using objTrace As New modPerformance.TraceObject

            Dim dtReturn As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

            Try

                Dim strSQL As String = "SELECT " &
                 "[POSKitItemExcludeID], " &
                 "[POSKitItemID], " &
                 "[ProductCode], " &
                 "[POSKitItemExcludeIsActive], " &
                 "[POSKitItemExcludeCreated], " &
                 "[POSKitItemExcludeModified] " &
                 "FROM [POSKitItemExclude] " &
                 "ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        Using sdap As New SqlDataAdapter(scCommand)

                            'Create DataTable and Fill with Data
                            dtReturn = New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                            sdap.Fill(dtReturn)

                        End Using
                    End Using
                    scConnection.Close()
                End Using


            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Returns every row whose columns equal all of the given parameters. With no parameters it
    ''' returns the whole table, like the parameterless GetDataTable.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams As SqlParameter()) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

        Using objTrace As New modPerformance.TraceObject

            Dim dtReturn As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

            Try

                Dim strSQL As String
                Dim lstWhereFields As New List(Of String)
                Dim spParam As SqlParameter
                'Build the SQL Select statement
                strSQL = "SELECT " &
                 "[POSKitItemExcludeID], " &
                 "[POSKitItemID], " &
                 "[ProductCode], " &
                 "[POSKitItemExcludeIsActive], " &
                 "[POSKitItemExcludeCreated], " &
                 "[POSKitItemExcludeModified] " &
                 "FROM [POSKitItemExclude]"

                'Add on parameters for Where clause
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' These are AND-joined equality conditions, built exactly as in the filtered
                ' GetDataRow.
                If lstWhereFields.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWhereFields.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdap As New SqlDataAdapter(scCommand)

                            'Create DataTable and Fill with Data
                            dtReturn = New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                            sdap.Fill(dtReturn)

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            ' Returns an empty table, not Nothing, when no row matches, and the caller owns and
            ' disposes it.
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Filtered and sorted variant: equality filters come from aspParams, and strOrderBy is then
    ''' appended as raw SQL text.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

        Using objTrace As New modPerformance.TraceObject

            Dim dtReturn As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

            Try

                Dim strSQL As String
                Dim lstWhereFields As New List(Of String)
                Dim spParam As SqlParameter
                'Build the SQL Select statement
                strSQL = "SELECT " &
                 "[POSKitItemExcludeID], " &
                 "[POSKitItemID], " &
                 "[ProductCode], " &
                 "[POSKitItemExcludeIsActive], " &
                 "[POSKitItemExcludeCreated], " &
                 "[POSKitItemExcludeModified] " &
                 "FROM [POSKitItemExclude]"

                'Add on parameters for Where clause
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhereFields.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstWhereFields.ToArray, " AND ")
                ' ORDER BY is appended after the optional WHERE, as SQL requires. For
                ' '[ProductCode]' with a single @POSKitItemID parameter, the tail is ' WHERE
                ' [POSKitItemID] = @POSKitItemID ORDER BY [ProductCode]'.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdap As New SqlDataAdapter(scCommand)

                            'Create DataTable and Fill with Data
                            dtReturn = New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                            sdap.Fill(dtReturn)

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch tae As System.Threading.ThreadAbortException

                objTrace.Exception(tae)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            Return dtReturn

        End Using

    End Function

#End Region

End Class
