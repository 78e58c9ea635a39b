' Shared data-access routines for the PosSaleNotesTemplates table: updates keyed by
' SaleNotesTemplateID, and reads that return either the first matching row or a whole typed table.
' The filtered overloads build their SET or WHERE text from caller-supplied SqlParameters. Each
' parameter name, with its '@' removed, becomes a bracketed column name, and the same parameter
' objects are then bound to the command. Read methods open and close their own connection from
' g_strConnectionString, while update methods run on the caller's connection and optional
' transaction. Every method logs failures to its TraceObject, rethrows ThreadAbortException
' unchanged, and wraps any other exception in an ApplicationException that keeps the original as
' InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

#Region "Methods"
    ''' <summary>
    ''' Updates the columns named by aspParams for one template ID, on the caller's connection and
    ''' without a transaction. The connection must already be open for ExecuteNonQuery. If the
    ''' connection has a pending SqlTransaction, SqlClient refuses a command that is not given it,
    ''' so the transactional overload below is needed instead.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intSaleNotesTemplateID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using clsMethod As New TraceObject
            Dim strCommand As String
            ' Collects one "[Column] = @Column" assignment per parameter, in the order the
            ' parameters were passed.
            Dim aList As New List(Of String)

            Try
                ' Generate list of field assignments
                For Each spParam As SqlParameter In aspParams
                    ' The name doubles as column name and placeholder, so the leading '@' is
                    ' required. This exception is thrown inside the Try, so the general catch
                    ' wraps it like a database error.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart removes only leading '@' characters. For example, a parameter
                    ' named "@SaleNotesTemplateText" produces "[SaleNotesTemplateText] =
                    ' @SaleNotesTemplateText", so parameter names must match column names exactly.
                    aList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The key is matched through its own @SaleNotesTemplateID parameter, which is
                ' added separately below rather than taken from aspParams.
                strCommand = "UPDATE [PosSaleNotesTemplates] SET " & Join(aList.ToArray(), ", ") & " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                ' Execute query
                Using cmd As New SqlCommand(strCommand, scConnection)
                    ' Allows up to 60 seconds instead of the SqlClient default of 30.
                    cmd.CommandTimeout = 60
                    ' The key parameter is added first with an explicit Int type, and the caller's
                    ' parameters follow it.
                    cmd.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
                    ' The caller's own SqlParameter objects are attached here. A SqlParameter can
                    ' sit in only one parameter collection at a time, so these objects cannot be
                    ' added to another command while this one holds them.
                    cmd.Parameters.AddRange(aspParams)
                    ' The affected-row count is discarded, so an ID that matches no row completes
                    ' without any error.
                    cmd.ExecuteNonQuery()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                ' Adds the method and table name to the message and keeps the original exception
                ' as InnerException, so callers can still inspect the underlying SqlException.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sets only the template text for one ID, inside the caller's transaction. The transaction
    ''' must belong to scConnection, and the connection must be open.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleNotesTemplateID As Integer, ByVal strSaleNotesTemplateText As String)
        Using clsMethod As New TraceObject
            Dim strCommand As String

            Try
                ' generate query
                strCommand = "UPDATE [PosSaleNotesTemplates] SET [SaleNotesTemplateText] = @SaleNotesTemplateText WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                ' Execute query
                Using cmd As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
                    ' NVarChar is given with no size, so SqlClient infers the length from the
                    ' string value.
                    cmd.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
                    cmd.ExecuteNonQuery()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Writes a row's text back to the database under that row's ID, inside the caller's
    ''' transaction. Both values come from the row's default (current) version through the
    ''' field-name constants. A DBNull in the text column is therefore sent as NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosSaleNotesTemplates)
        Using clsMethod As New TraceObject
            Dim strCommand As String

            Try
                ' generate query
                strCommand = "UPDATE [PosSaleNotesTemplates] SET [SaleNotesTemplateText] = @SaleNotesTemplateText WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                ' Execute query
                Using cmd As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' Because the current version is read, a row whose ID was edited in memory
                    ' updates the row with the new ID, not the one it was loaded with.
                    cmd.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = drRow(FieldNameSaleNotesTemplateID)
                    cmd.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
                    cmd.ExecuteNonQuery()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This is the transactional form of the first overload. It builds the same SET list, and the
    ''' command joins stTransaction so the change commits or rolls back together with the caller's
    ''' other work.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal intSaleNotesTemplateID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using clsMethod As New TraceObject
            Dim strCommand As String
            Dim aList As New List(Of String)

            Try
                ' Generate list of field assignments
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same mapping as the non-transactional overload: "@X" becomes "[X] = @X".
                    aList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                strCommand = "UPDATE [PosSaleNotesTemplates] SET " & Join(aList.ToArray(), ", ") & " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                ' Execute query
                Using cmd As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
                    cmd.Parameters.AddRange(aspParams)
                    cmd.ExecuteNonQuery()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first row of the unfiltered table, or Nothing if the table is empty. There is no
    ''' ORDER BY, so SQL Server does not guarantee which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim drSaleNotesTemplates As clsDrPosSaleNotesTemplates = Nothing

            Try
                Dim strQuery As String

                ' generate query
                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Uses a fresh connection of its own, so the read runs outside any SqlTransaction
                ' passed to the update overloads.
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60

                        Using da As New SqlDataAdapter(cmd)
                            ' The row is taken before this Using disposes the table. The returned
                            ' row still reports that table as its Table.
                            Using dt As New clsDtPosSaleNotesTemplates
                                da.Fill(dt)

                                ' DirectCast relies on clsDtPosSaleNotesTemplates producing rows
                                ' of type clsDrPosSaleNotesTemplates. Any other row type throws
                                ' InvalidCastException, which the general catch wraps.
                                If dt.Rows.Count > 0 Then drSaleNotesTemplates = DirectCast(dt.Rows(0), clsDrPosSaleNotesTemplates)
                            End Using
                        End Using
                    End Using

                    ' Closes explicitly before End Using disposes the connection. Either step
                    ' returns it to the pool.
                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            ' This is Nothing when no row matched or the table was empty.
            Return drSaleNotesTemplates
        End Using
    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim drSaleNotesTemplates As clsDrPosSaleNotesTemplates = Nothing

            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim aList As New List(Of String)

                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Validate and generate list of field assignments
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, unlike the TrimStart used by
                    ' the update overloads.
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Skips the WHERE entirely when no parameters were given, so an empty clause is
                ' never produced.
                If aList.Count > 0 Then
                    strQuery &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60
                        ' The parameters are bound only after the WHERE text is built, so
                        ' placeholders and parameters always share the same names.
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosSaleNotesTemplates
                                da.Fill(dt)

                                If dt.Rows.Count > 0 Then drSaleNotesTemplates = DirectCast(dt.Rows(0), clsDrPosSaleNotesTemplates)
                            End Using
                        End Using
                    End Using

                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            Return drSaleNotesTemplates
        End Using
    End Function

    ''' <summary>
    ''' Like the equality overload, except that string-valued parameters are compared with LIKE. The
    ''' caller supplies any % or _ wildcards inside the value. For example, "Gift%" matches every
    ''' text starting with "Gift".
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim drSaleNotesTemplates As clsDrPosSaleNotesTemplates = Nothing

            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim aList As New List(Of String)

                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Validate and generate list of field assignments
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value. A DBNull, Nothing or
                    ' numeric value is not a String, so it takes the "=" branch.
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strQuery &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60
                        ' The original parameters go to the command unchanged. LIKE versus "="
                        ' only affects the generated text, not the bound values.
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosSaleNotesTemplates
                                da.Fill(dt)

                                If dt.Rows.Count > 0 Then drSaleNotesTemplates = DirectCast(dt.Rows(0), clsDrPosSaleNotesTemplates)
                            End Using
                        End Using
                    End Using

                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            Return drSaleNotesTemplates
        End Using
    End Function

    ''' <summary>
    ''' Looks up one template by ID and returns the first match, or Nothing when the ID is not
    ''' found.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal intSaleNotesTemplateID As Integer) As clsDrPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim drSaleNotesTemplates As clsDrPosSaleNotesTemplates = Nothing

            Try
                Dim strQuery As String

                ' generate query
                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Integer argument, which gives
                        ' an int parameter.
                        cmd.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosSaleNotesTemplates
                                da.Fill(dt)

                                If dt.Rows.Count > 0 Then drSaleNotesTemplates = DirectCast(dt.Rows(0), clsDrPosSaleNotesTemplates)
                            End Using
                        End Using
                    End Using

                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            Return drSaleNotesTemplates
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of the table. A new table is always created before Fill, so a successful
    ''' call returns an empty table rather than Nothing when there are no rows.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim dtSaleNotesTemplates As clsDtPosSaleNotesTemplates

            Try
                Dim strQuery As String

                ' Generate query
                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ' The caller owns the returned table, which is not disposed here,
                            ' unlike the single-row methods.
                            dtSaleNotesTemplates = New clsDtPosSaleNotesTemplates
                            da.Fill(dtSaleNotesTemplates)
                        End Using
                    End Using

                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            Return dtSaleNotesTemplates
        End Using
    End Function

    ''' <summary>
    ''' Loads all rows sorted by strOrderBy. ORDER BY cannot take SQL parameters, so the text is
    ''' checked by IsValidOrderBy before it is concatenated into the query.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim dtSaleNotesTemplates As clsDtPosSaleNotesTemplates

            Try
                Dim strQuery As String

                ' An invalid sort throws inside the Try and reaches the caller wrapped with the
                ' GetDataTable message. For example, "SaleNotesTemplateText DESC" passes, but "1"
                ' fails.
                If Not IsValidOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Generate query
                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]" & " ORDER BY " & strOrderBy

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dtSaleNotesTemplates = New clsDtPosSaleNotesTemplates
                            da.Fill(dtSaleNotesTemplates)
                        End Using
                    End Using

                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            Return dtSaleNotesTemplates
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows whose columns equal every parameter's value, with AND between conditions.
    ''' With no parameters, it returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim dtSaleNotesTemplates As clsDtPosSaleNotesTemplates

            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim aList As New List(Of String)

                ' Generate query
                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Validate and generate list of field assignments
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same "[Column] = @Column" mapping as GetDataRow, with Trim removing '@' from
                    ' both ends.
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aList.Count > 0 Then
                    strQuery &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            dtSaleNotesTemplates = New clsDtPosSaleNotesTemplates
                            da.Fill(dtSaleNotesTemplates)
                        End Using
                    End Using

                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            Return dtSaleNotesTemplates
        End Using
    End Function

    ''' <summary>
    ''' Combines equality filtering with a validated sort. The WHERE text is built first because SQL
    ''' requires it to come before ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim dtSaleNotesTemplates As clsDtPosSaleNotesTemplates

            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim aList As New List(Of String)

                ' Generate query
                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Validate and generate list of field assignments
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aList.Count > 0 Then
                    strQuery &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If

                ' The check runs after the parameter loop, so a parameter missing its '@' is
                ' reported before a bad sort string.
                If Not IsValidOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' For example, passing "SaleNotesTemplateID DESC" together with
                ' @SaleNotesTemplateText produces "... WHERE [SaleNotesTemplateText] =
                ' @SaleNotesTemplateText ORDER BY SaleNotesTemplateID DESC".
                strQuery &= " ORDER BY " & strOrderBy

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            dtSaleNotesTemplates = New clsDtPosSaleNotesTemplates
                            da.Fill(dtSaleNotesTemplates)
                        End Using
                    End Using

                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            Return dtSaleNotesTemplates
        End Using
    End Function

    ''' <summary>
    ''' Returns every row that matches all parameters, using LIKE for string values and "=" for
    ''' everything else, as in GetDataRowLike.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSaleNotesTemplates
        Using clsMethod As New TraceObject
            Dim dtSaleNotesTemplates As clsDtPosSaleNotesTemplates

            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim aList As New List(Of String)

                ' Generate query
                strQuery = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Validate and generate list of field assignments
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A string parameter holding "%" matches every non-NULL text, while an integer
                    ' parameter is still an exact match.
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aList.Count > 0 Then
                    strQuery &= " WHERE " & Join(aList.ToArray(), " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmd As New SqlCommand(strQuery, cnConnection)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            dtSaleNotesTemplates = New clsDtPosSaleNotesTemplates
                            da.Fill(dtSaleNotesTemplates)
                        End Using
                    End Using

                    cnConnection.Close()
                End Using
            Catch excep As System.Threading.ThreadAbortException
                clsMethod.Exception(excep)
                Throw
            Catch excep As Exception
                clsMethod.Exception(excep)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & excep.Message, excep)
            End Try

            Return dtSaleNotesTemplates
        End Using
    End Function

    ' Accepts only this table's columns, optionally bracketed, each with an optional ASC or DESC
    Private Shared Function IsValidOrderBy(ByVal strOrderBy As String) As Boolean
        ' Nothing, empty and all-whitespace input is rejected, so the query never ends in a bare
        ' ORDER BY.
        If String.IsNullOrWhiteSpace(strOrderBy) Then Return False

        ' Each comma-separated item is checked on its own. A trailing comma, as in
        ' "SaleNotesTemplateID,", leaves an empty item that fails the word-count test below.
        For Each strItem As String In strOrderBy.Split(","c)
            ' Only spaces and tabs separate words. Other whitespace, such as a line break, stays
            ' inside a word and then fails the column or direction match.
            Dim astrWords() As String = strItem.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' Allows a column alone or a column plus one direction word. Longer items such as
            ' "SaleNotesTemplateID DESC NULLS" are refused.
            If astrWords.Length = 0 OrElse astrWords.Length > 2 Then Return False

            Dim strColumn As String = astrWords(0)
            ' Strips exactly one pair of brackets. The Length > 2 test leaves "[]" unchanged, so
            ' it fails the column match, and "[[SaleNotesTemplateID]]" becomes
            ' "[SaleNotesTemplateID]", which also fails.
            If strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") AndAlso strColumn.Length > 2 Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If
            ' The name is compared case-insensitively against the two field-name constants, so
            ' "saletemplateid"-style misspellings and any other column are refused.
            If Not String.Equals(strColumn, FieldNameSaleNotesTemplateID, StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(strColumn, FieldNameSaleNotesTemplateText, StringComparison.OrdinalIgnoreCase) Then Return False

            ' The direction, when present, must be ASC or DESC in any letter case. For example,
            ' "SaleNotesTemplateText desc" passes, while "SaleNotesTemplateText DOWN" fails.
            If astrWords.Length = 2 AndAlso Not String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase) Then Return False
        Next

        ' Reaching this point means every item held only a known column name and an optional ASC
        ' or DESC, so the concatenated ORDER BY text is built from those tokens plus commas and
        ' whitespace.
        Return True
    End Function

#End Region

End Class
