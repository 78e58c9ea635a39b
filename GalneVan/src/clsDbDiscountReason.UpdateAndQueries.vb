' Reads and updates rows of the DiscountReason table through shared methods. Each Update overload
' builds a parameterised UPDATE keyed on fldDiscountResonID and runs it on a connection the caller
' has already opened, with or without the caller's transaction. The GetDataRow, GetDataRowLike,
' GetDataTable and GetDataTableSort methods open their own connection from g_strConnectionString,
' fill a new clsDtDiscountReason through a SqlDataAdapter, and return either that table or its
' first row. Overloads that take a ParamArray of SqlParameter turn each parameter name, minus its
' '@', into a column name in the SQL text. Every method reports failures to a TraceObject,
' rethrows ThreadAbortException as is and wraps any other exception in an ApplicationException.
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbDiscountReason

#Region "Field Name Constants"
#End Region

#Region "ExecuteNonQuery-based Methods"

#Region "Connection-based Update Methods"

    ''' <summary>
    ''' Updates values on the table using the primary key as the criteria.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object.</param>
    ''' <param name="lngfldDiscountResonID">Value used for the WHERE clause.</param>
    ''' <param name="strfldDiscountResonDescription">Value used to set the field [fldDiscountResonDescription]</param>
    ''' <param name="blnfldDiscountResonActive">Value used to set the field [fldDiscountResonActive]</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
        ' The trace object's scope encloses the whole Try, so it is still alive when either Catch
        ' reports the exception to it, and it is disposed whether the method returns or throws.
        Using objPerformanceTrace As New TraceObject()
            Try
                ' Both data columns are always written, so a caller that only wants to change one
                ' must still pass the current value of the other. If no row has the given ID the
                ' statement affects zero rows; the count from ExecuteNonQuery is discarded, so
                ' that case raises no error.
                Const strSQL As String = "UPDATE [DiscountReason] SET " & _
                        "[fldDiscountResonDescription] = @fldDiscountResonDescription, " & _
                        "[fldDiscountResonActive] = @fldDiscountResonActive " & _
                        "WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Sixty seconds; a statement that runs longer fails with a SqlException, which
                    ' the general Catch below wraps.
                    scCommand.CommandTimeout = 60

                    ' SqlClient binds parameters by name, so the order they are added in does not
                    ' have to follow their order in the SQL text.
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    ' A Nothing description leaves the parameter with no value, which SqlClient
                    ' treats as not supplied, so the command fails and the error is wrapped below.
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive


                    ' The caller owns the connection; it is neither opened nor closed here, and it
                    ' stays open after this call.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' This Catch must come before the general one, which would otherwise take the
                ' abort; Throw without an argument keeps the original exception and stack instead
                ' of wrapping it.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended,
                ' so callers see the SQL Server error text after the table name.
                Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates values on the table using the primary key as the criteria.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object.</param>
    ''' <param name="drRow">Data row of the DiscountReason table from which values will be read.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrDiscountReason)
        ' The values come from the row's current contents rather than from separate arguments.
        Using objPerformanceTrace As New TraceObject()
            Try
                ' The same statement as the argument-based overload; only the source of the three
                ' values differs.
                Const strSQL As String = "UPDATE [DiscountReason] SET " & _
                        "[fldDiscountResonDescription] = @fldDiscountResonDescription, " & _
                        "[fldDiscountResonActive] = @fldDiscountResonActive " & _
                        "WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The row is indexed with the class's field-name constants and the values are
                    ' passed as Object, so a DBNull in the row goes to the server as SQL NULL. The
                    ' ID read from the row decides which record is changed, so a row whose ID has
                    ' been altered updates a different record. A Nothing row raises a
                    ' NullReferenceException here, which is wrapped below.
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)


                    ' Only the database changes; the row's RowState is not touched by this call.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates values on the table using the primary key as the criteria.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object.</param>
    ''' <param name="lngfldDiscountResonID">Value used for the WHERE clause.</param>
    ''' <param name="aspParams">An array of SqlParameter objects which will be used to set field values.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' The SET list is built from the parameters themselves, so only the columns the caller
        ' names are changed.
        Using objPerformanceTrace As New TraceObject()
            Dim strSQL As String
            Dim lsSQL As List(Of String) = New List(Of String)
            Try
                ' Each name without its '@' becomes the column name; for example
                ' "@fldDiscountResonActive" yields "[fldDiscountResonActive] =
                ' @fldDiscountResonActive". Names are placed in the statement text as written, so
                ' they must be exact column names; only values are bound.
                For Each par As SqlClient.SqlParameter In aspParams
                    ' A name without the leading '@' is rejected before any SQL is built, and that
                    ' ApplicationException is then wrapped again by the general Catch.
                    If Not par.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    End If
                    ' TrimStart removes every leading '@', so "@@x" would also give the column
                    ' [x].
                    lsSQL.Add("[" & par.ParameterName.TrimStart("@") & "] = " & par.ParameterName)
                Next

                ' With parameters for the description and the active flag this yields "UPDATE
                ' [DiscountReason] SET [fldDiscountResonDescription] =
                ' @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive
                ' WHERE [fldDiscountResonID] = @fldDiscountResonID". With no parameters, SET is
                ' followed directly by WHERE, the server rejects the statement, and the error is
                ' wrapped.
                strSQL = "UPDATE [DiscountReason] SET " &
                    String.Join(", ", lsSQL.ToArray()) &
                    " WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The key parameter is added under its fixed name before the caller's
                    ' parameters are appended.
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    ' AddRange attaches the caller's own SqlParameter objects, and a SqlParameter
                    ' can belong to only one command's collection at a time, so each call needs
                    ' freshly created parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

#End Region

#Region "Transaction-based Update Methods"

    ''' <summary>
    ''' Updates values on the table using the primary key as the criteria.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object.</param>
    ''' <param name="stTransaction">A SqlTransaction object in which the command should execute.</param>
    ''' <param name="lngfldDiscountResonID">Value used for the WHERE clause.</param>
    ''' <param name="strfldDiscountResonDescription">Value used to set the field [fldDiscountResonDescription]</param>
    ''' <param name="blnfldDiscountResonActive">Value used to set the field [fldDiscountResonActive]</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
        ' This works like the connection-only overload, but it runs inside a transaction that the
        ' caller opened on scConnection and must later commit or roll back.
        Using objPerformanceTrace As New TraceObject()
            Try
                Const strSQL As String = "UPDATE [DiscountReason] SET " & _
                        "[fldDiscountResonDescription] = @fldDiscountResonDescription, " & _
                        "[fldDiscountResonActive] = @fldDiscountResonActive " & _
                        "WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' When the connection has an active transaction, SqlClient refuses to run a
                ' command that is not given it, so the transaction is passed here; it must belong
                ' to scConnection.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                    ' The same value rules as the connection-only overload apply, including the
                    ' failure on a Nothing description.
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive


                    ' A rollback by the caller after this call undoes the update.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates values on the table using the primary key as the criteria.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object.</param>
    ''' <param name="stTransaction">A SqlTransaction object in which the command should execute.</param>
    ''' <param name="drRow">Data row of the DiscountReason table from which values will be read.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrDiscountReason)
        ' This is the row-based update run inside the caller's transaction.
        Using objPerformanceTrace As New TraceObject()
            Try
                Const strSQL As String = "UPDATE [DiscountReason] SET " & _
                        "[fldDiscountResonDescription] = @fldDiscountResonDescription, " & _
                        "[fldDiscountResonActive] = @fldDiscountResonActive " & _
                        "WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' As in the connection-only row overload, the row's current ID picks the
                    ' record and DBNull values are written as NULL.
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)


                    ' The row is only read here; nothing is written back to it.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates values on the table using the primary key as the criteria.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object.</param>
    ''' <param name="stTransaction">A SqlTransaction object in which the command should execute.</param>
    ''' <param name="lngfldDiscountResonID">Value used for the WHERE clause.</param>
    ''' <param name="aspParams">An array of SqlParameter objects which will be used to set field values.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountResonID As Long, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' This is the parameter-list update run inside the caller's transaction.
        Using objPerformanceTrace As New TraceObject()
            Dim strSQL As String
            Dim lsSQL As List(Of String) = New List(Of String)
            Try
                ' The same name checks and SET-list rules apply as in the connection-only
                ' overload; an empty list produces an invalid statement that the server rejects.
                For Each par As SqlClient.SqlParameter In aspParams
                    If Not par.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    End If
                    lsSQL.Add("[" & par.ParameterName.TrimStart("@") & "] = " & par.ParameterName)
                Next

                strSQL = "UPDATE [DiscountReason] SET " &
                    String.Join(", ", lsSQL.ToArray()) &
                    " WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' The transaction is attached so the command can run on a connection that has a
                ' transaction pending.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    ' The caller's parameter objects become owned by this command's collection, so
                    ' they cannot be added to another command afterwards.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

#End Region

#End Region

#Region "DataRow Retrieval Methods"

    ''' <summary>
    ''' Returns the first row of the table, or Nothing if the table is empty.
    ''' </summary>
    Friend Shared Overloads Function GetDataRow() As clsDrDiscountReason
        ' Unlike the update methods, this opens and closes its own connection, so it does not run
        ' inside any transaction the caller holds.
        Using objPerformanceTrace As New TraceObject()
            Dim drReturn As clsDrDiscountReason = Nothing
            Try
                ' With no WHERE and no ORDER BY, the "first" row is whichever one SQL Server
                ' returns first, and that order is not guaranteed.
                Const strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtDiscountReason()
                                ' Fill loads every row of the table, though only one is returned.
                                sdaAdapter.Fill(dtTable)
                                ' An empty table leaves drReturn as Nothing, which is what the
                                ' caller receives.
                                If dtTable.Rows.Count > 0 Then
                                    drReturn = CType(dtTable.Rows(0), clsDrDiscountReason)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)

            End Try
            ' This line is reached only on success, because both Catch blocks throw.
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row matching all supplied parameters, or Nothing if no row matches.
    ''' </summary>
    ''' <param name="aspParams">An array of SqlParameter objects used as equality criteria.</param>
    Friend Shared Overloads Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrDiscountReason
        ' Each parameter adds an equality test, and all the tests must hold at once.
        Using objPerformanceTrace As New TraceObject()
            Dim drReturn As clsDrDiscountReason = Nothing
            Try
                Dim strSQL As String
                Dim par As SqlClient.SqlParameter
                Dim lsSQL As List(Of String) = New List(Of String)
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' The same '@' check as in the updates guards each name before it becomes a column
                ' reference.
                For Each par In aspParams
                    If Not par.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    End If
                    ' Trim("@") strips '@' from both ends; since the name must start with '@',
                    ' "@fldDiscountResonActive" becomes "fldDiscountResonActive".
                    lsSQL.Add("[" & par.ParameterName.Trim("@") & "] = " & par.ParameterName)
                Next
                ' With no parameters no WHERE is added, so the call behaves like the parameterless
                ' overload and returns an arbitrary first row.
                If lsSQL.Count > 0 Then
                    ' A single Boolean parameter @fldDiscountResonActive set to True gives "...
                    ' FROM [DiscountReason] WHERE [fldDiscountResonActive] =
                    ' @fldDiscountResonActive". A parameter whose value is DBNull compares with
                    ' '=' and so matches no rows under SQL Server's default NULL handling.
                    strSQL = strSQL & " WHERE " & Join(lsSQL.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters are bound to the command under the same names used in the
                        ' WHERE text.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtDiscountReason()
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drReturn = CType(dtTable.Rows(0), clsDrDiscountReason)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)

            End Try
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row matching all supplied parameters, using LIKE for string values.
    ''' </summary>
    ''' <param name="aspParams">An array of SqlParameter objects used as criteria.</param>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrDiscountReason
        ' Works like the parameter-list GetDataRow, but string values are matched with LIKE.
        Using objPerformanceTrace As New TraceObject()
            Dim drReturn As clsDrDiscountReason = Nothing
            Try
                Dim strSQL As String
                Dim par As SqlClient.SqlParameter
                Dim lsSQL As List(Of String) = New List(Of String)
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                For Each par In aspParams
                    If Not par.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A parameter whose Value is Nothing, Boolean or numeric is
                    ' compared with '='.
                    If TypeOf par.Value Is String Then
                        ' Wildcards come from the caller's value; for example "Staff%" matches
                        ' descriptions that begin with Staff, while a value without '%' or '_'
                        ' matches only equal text.
                        lsSQL.Add("[" & par.ParameterName.Trim("@") & "] LIKE " & par.ParameterName)
                    Else
                        lsSQL.Add("[" & par.ParameterName.Trim("@") & "] = " & par.ParameterName)
                    End If
                Next
                If lsSQL.Count > 0 Then
                    ' The conditions are joined with AND, so a row must satisfy both the LIKE and
                    ' the equality tests.
                    strSQL = strSQL & " WHERE " & Join(lsSQL.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtDiscountReason()
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' Several rows may match; only the first one returned is kept,
                                    ' and with no ORDER BY which one that is is not fixed.
                                    drReturn = CType(dtTable.Rows(0), clsDrDiscountReason)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)

            End Try
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns the row with the given primary key, or Nothing if it does not exist.
    ''' </summary>
    ''' <param name="lngfldDiscountResonID">Value used for the WHERE clause.</param>
    Friend Shared Overloads Function GetDataRow(ByVal lngfldDiscountResonID As Long) As clsDrDiscountReason
        ' This is the primary-key lookup; at most one row can match, so "first" here means "the"
        ' row.
        Using objPerformanceTrace As New TraceObject()
            Dim drReturn As clsDrDiscountReason = Nothing
            Try
                Const strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the parameter type from the Long argument, which
                        ' SqlClient maps to BigInt, the same type the update overloads set
                        ' explicitly.
                        scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtDiscountReason()
                                sdaAdapter.Fill(dtTable)
                                ' A key with no matching row returns Nothing rather than throwing.
                                If dtTable.Rows.Count > 0 Then
                                    drReturn = CType(dtTable.Rows(0), clsDrDiscountReason)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)

            End Try
            Return drReturn
        End Using
    End Function

#End Region

#Region "DataTable Retrieval Methods"

    ''' <summary>
    ''' Returns all rows of the table.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtDiscountReason
        ' The returned table belongs to the caller; it is created here but never disposed here.
        Using objPerformanceTrace As New TraceObject()
            ' dtReturn is assigned only inside the Try; any failure throws before the Return, so
            ' an unassigned value is never returned.
            Dim dtReturn As clsDtDiscountReason
            Try
                Const strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' The table is created inside the adapter's scope but outside any
                            ' Using block, so it outlives the connection and is handed back whole.
                            dtReturn = New clsDtDiscountReason()
                            sdaAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)

            End Try
            ' An empty DiscountReason table gives an empty clsDtDiscountReason, not Nothing.
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows of the table in the given order.
    ''' </summary>
    ''' <param name="strOrderBy">Column list for the ORDER BY clause.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtDiscountReason
        ' Only the column list is supplied by the caller; the SELECT list and table are fixed.
        Using objPerformanceTrace As New TraceObject()
            Dim dtReturn As clsDtDiscountReason
            Try
                ' The check runs before any connection is opened. It accepts one or more
                ' comma-separated items made of letters, digits, '_', '.', '[' or ']', each
                ' optionally followed by ASC or DESC in any case. For example
                ' "fldDiscountResonDescription, fldDiscountResonID desc" passes, "2 DESC" passes
                ' and sorts by the second selected column, while an empty string or anything
                ' containing '+' or ';' fails. A Nothing argument makes Regex.IsMatch throw, and
                ' that is wrapped below.
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' The checked text is appended verbatim because ORDER BY columns cannot be bound
                ' as parameters.
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] ORDER BY " & strOrderBy

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dtReturn = New clsDtDiscountReason()
                            ' The rows arrive in the requested order, and Fill keeps that order in
                            ' the table.
                            sdaAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)

            End Try
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows matching all supplied parameters.
    ''' </summary>
    ''' <param name="aspParams">An array of SqlParameter objects used as equality criteria.</param>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDiscountReason
        ' The same equality-criteria building as the parameter-list GetDataRow, but all matching
        ' rows are returned.
        Using objPerformanceTrace As New TraceObject()
            Dim dtReturn As clsDtDiscountReason
            Try
                Dim strSQL As String
                Dim par As SqlClient.SqlParameter
                Dim lsSQL As List(Of String) = New List(Of String)
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                For Each par In aspParams
                    If Not par.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    End If
                    lsSQL.Add("[" & par.ParameterName.Trim("@") & "] = " & par.ParameterName)
                Next
                ' With no parameters the result is the whole table, as from the parameterless
                ' overload.
                If lsSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lsSQL.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's parameter objects become owned by this command and cannot
                        ' be reused in another call.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dtReturn = New clsDtDiscountReason()
                            ' No match gives an empty table rather than Nothing.
                            sdaAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)

            End Try
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows matching all supplied parameters in the given order.
    ''' </summary>
    ''' <param name="strOrderBy">Column list for the ORDER BY clause.</param>
    ''' <param name="aspParams">An array of SqlParameter objects used as equality criteria.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDiscountReason
        ' This combines the filtered GetDataTable with the ORDER BY check from GetDataTableSort.
        Using objPerformanceTrace As New TraceObject()
            Dim dtReturn As clsDtDiscountReason
            Try
                Dim strSQL As String
                Dim par As SqlClient.SqlParameter
                Dim lsSQL As List(Of String) = New List(Of String)
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                For Each par In aspParams
                    If Not par.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    End If
                    lsSQL.Add("[" & par.ParameterName.Trim("@") & "] = " & par.ParameterName)
                Next
                ' The WHERE clause is appended before ORDER BY, because SQL requires that order;
                ' reversing these two steps would produce invalid SQL.
                If lsSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lsSQL.ToArray(), " AND ")
                End If
                ' The same ORDER BY pattern as the single-argument sort overload. It is checked
                ' after the WHERE text is built but still before any connection is opened.
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' With parameters for the active flag and the order "fldDiscountResonDescription",
                ' the statement becomes "... WHERE [fldDiscountResonActive] =
                ' @fldDiscountResonActive ORDER BY fldDiscountResonDescription".
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Only the WHERE values are bound; the ORDER BY text is already part of
                        ' the statement.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dtReturn = New clsDtDiscountReason()
                            sdaAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)

            End Try
            ' The caller receives a table that is filtered and sorted, and empty if nothing
            ' matches.
            Return dtReturn
        End Using
    End Function

#End Region

End Class
