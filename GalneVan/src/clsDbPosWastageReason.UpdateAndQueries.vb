Partial Public NotInheritable Class clsDbPosWastageReason

#Region " Declarations "

#End Region

#Region " Update Data "

    ''' <summary>
    '''     Update "PosWastageReason" set using SqlParameters
    ''' </summary>
    ''' <param name="scConnection">SQLConnection to update data with</param>
    ''' <param name="intWastageReasonID">
    '''     Unique WastageReasonID for setting data.
    ''' </param>
    ''' <param name="aspParams">
    '''     List of parameters to determine which fields values to set with.
    '''     Note: Parameter names must begin with "@" and must use the same
    '''     name as fields in table "PosWastageReason".
    ''' </param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal intWastageReasonID As Integer,
                             ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clLog As New TraceObject
            Dim strSql As String

            Dim alstrSet As New List(Of String)

            Try

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This throw sits inside the Try, so callers receive it wrapped in a
                        ' second ApplicationException whose message carries the prefix below.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter becomes one SET item named after it. For example, "@Text"
                    ' gives "[Text] = @Text", so every name must match a column exactly. With no
                    ' parameters the SET list is empty, SQL Server rejects the statement, and the
                    ' caller gets the wrapped ApplicationException below.
                    alstrSet.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                strSql = "UPDATE [PosWastageReason]" &
                    " SET " & String.Join(", ", alstrSet.ToArray) &
                    " WHERE [WastageReasonID] = @WastageReasonID"

                ' Runs on the caller's connection, which must already be open and is left open. If
                ' that connection has a pending local transaction, SqlClient refuses a command
                ' without it, so use the overload that takes stTransaction.
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    ' Timeout in seconds; the SqlCommand default is 30.
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
                    ' Do not pass a parameter named "@WastageReasonID". It would sit next to the
                    ' one added above under the same name, and the command fails. An SqlParameter
                    ' can belong to only one parameter collection at a time, so these objects stay
                    ' attached to this command and cannot be added to another command.
                    sqlcCommand.Parameters.AddRange(aspParams)
                    ' The count of affected rows is not checked. An ID with no matching row
                    ' updates nothing and raises no error.
                    sqlcCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException must be caught before the general handler, which would
                ' otherwise wrap it. Rethrowing it unchanged keeps its type, and the runtime
                ' raises it again at the end of the catch block anyway.
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    '''     Update "PosWastageReason" set using SqlParameters
    ''' </summary>
    ''' <param name="scConnection">SQLConnection to update data with</param>
    ''' <param name="stTransaction">SQLTransaction to update data on</param>
    ''' <param name="intWastageReasonID">
    '''     Unique WastageReasonID for setting data.
    ''' </param>
    ''' <param name="aspParams">
    '''     List of parameters to determine which fields values to set with.
    '''     Note: Parameter names must begin with "@" and must use the same
    '''     name as fields in table "PosWastageReason".
    ''' </param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal intWastageReasonID As Integer,
                             ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clLog As New TraceObject
            Dim strSql As String

            Dim alstrSet As New List(Of String)

            Try

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same SET building as the overload without a transaction. "@Text" gives
                    ' "[Text] = @Text", and an empty parameter list makes the statement fail.
                    alstrSet.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                strSql = "UPDATE [PosWastageReason]" &
                    " SET " & String.Join(", ", alstrSet.ToArray) &
                    " WHERE [WastageReasonID] = @WastageReasonID"

                ' stTransaction must belong to scConnection. Both stay owned by the caller, who
                ' commits or rolls back.
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
                    ' A parameter named "@WastageReasonID" here would clash with the one added
                    ' above. These SqlParameter objects become tied to this command's collection.
                    sqlcCommand.Parameters.AddRange(aspParams)
                    sqlcCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    '''     Update "PosWastageReason" columns Text and Enabled fields
    ''' </summary>
    ''' <param name="scConnection">SQLConnection to update data with</param>
    ''' <param name="stTransaction">SQLTransaction to update data on</param>
    ''' <param name="intWastageReasonID">
    '''     Unique WastageReasonID for setting data.
    ''' </param>
    ''' <param name="strText">Text value</param>
    ''' <param name="blnEnabled">Enabled value</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal intWastageReasonID As Integer,
                             ByVal strText As String,
                             ByVal blnEnabled As Boolean)

        ' Sets both columns in one statement. Unlike the ParamArray overloads, the column list is
        ' fixed, and the key column is only used to find the row.
        Using clLog As New TraceObject

            Try

                Dim strSql As String = "UPDATE [PosWastageReason]" &
                    " SET [Text] = @Text, [Enabled] = @Enabled" &
                    " WHERE [WastageReasonID] = @WastageReasonID"

                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
                    ' A strText of Nothing leaves @Text without a value, and SQL Server reports
                    ' the parameter as not supplied.
                    sqlcCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
                    sqlcCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    sqlcCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    '''     Update "PosWastageReason" using values from the dataRow
    ''' </summary>
    ''' <param name="scConnection">SQLConnection to update data with</param>
    ''' <param name="stTransaction">SQLTransaction to update data on</param>
    ''' <param name="drRow">
    '''     DataRow containing data to update in table "PosWastageReason"
    ''' </param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal drRow As clsDrPosWastageReason)

        ' Writes the row's Text and Enabled back to the record whose ID the row holds. The row's
        ' own state is not changed here.
        Using clLog As New TraceObject

            Try

                Dim strSql As String = "UPDATE [PosWastageReason]" &
                    " SET [Text] = @Text, [Enabled] = @Enabled" &
                    " WHERE [WastageReasonID] = @WastageReasonID"

                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    sqlcCommand.CommandTimeout = 60
                    ' Values are read from the row by column name. A DBNull Text or Enabled is
                    ' sent as NULL. The row must hold the ID of the record to change; a different
                    ' ID updates that record instead.
                    sqlcCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = drRow(FieldNameWastageReasonID)
                    sqlcCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
                    sqlcCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    sqlcCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
            End Try

        End Using
    End Sub


#End Region

#Region " Get Data Row "

    ''' <summary>
    '''     Returns the first DataRow found in table "PosWastageReason"
    ''' </summary>
    ''' <returns>
    '''     DataRow of class clsDbPosWastageReason.clsDrPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataRow() As clsDrPosWastageReason

        Using clLog As New TraceObject
            Dim drReturn As clsDrPosWastageReason = Nothing

            Try

                Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]"

                ' Every read opens its own connection from g_strConnectionString. It therefore
                ' runs outside any transaction a caller holds on another connection.
                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dtPosWastageReason As New clsDtPosWastageReason
                                daSqlData.Fill(dtPosWastageReason)
                                ' There is no ORDER BY, so which row counts as first is left to
                                ' SQL Server and may differ between calls. An empty table gives
                                ' Nothing.
                                If dtPosWastageReason.Rows.Count > 0 Then
                                    drReturn = dtPosWastageReason.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using

    End Function

    ''' <summary>
    '''     Returns the first DataRow found in table
    '''     """PosWastageReason"""
    ''' </summary>
    ''' <param name="aspParams">
    '''     List of parameters to base the result on.
    '''     Note: Parameter names must begin with "@"
    '''           and must be named the same as fields
    '''           in table """PosWastageReason""".
    ''' </param>
    ''' <returns>
    '''     DataRow of class clsDbPosWastageReason.clsDrPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDrPosWastageReason

        Using clLog As New TraceObject
            Dim drReturn As clsDrPosWastageReason = Nothing

            Try

                Dim strSql As String
                Dim alstrWhere As New List(Of String)

                strSql = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Filters are joined with AND. For example, "@Enabled" True with
                    ' "@WastageReasonID" 3 gives "WHERE [Enabled] = @Enabled AND [WastageReasonID]
                    ' = @WastageReasonID". Trim strips '@' from both ends of the name.
                    alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters there is no WHERE clause, and any row of the table may be
                ' returned.
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dtPosWastageReason As New clsDtPosWastageReason
                                daSqlData.Fill(dtPosWastageReason)
                                ' Nothing when no row matches. With several matches, the one
                                ' returned follows no defined order.
                                If dtPosWastageReason.Rows.Count > 0 Then
                                    drReturn = dtPosWastageReason.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using

    End Function


    ''' <summary>
    '''     Returns the first DataRow found in table
    '''     """PosWastageReason""" using criteria LIKE
    '''     for string fields.
    ''' </summary>
    ''' <param name="aspParams">
    '''     List of parameters to base the result on.
    '''     Note: Parameter names must begin with "@"
    '''           and must be named the same as fields
    '''           in table """PosWastageReason""".
    ''' </param>
    ''' <returns>
    '''     DataRow of class clsDbPosWastageReason.clsDrPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDrPosWastageReason

        Using clLog As New TraceObject
            Dim drReturn As clsDrPosWastageReason = Nothing

            Try

                Dim strSql As String
                Dim alstrWhere As New List(Of String)

                strSql = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' LIKE is chosen only when the value is a String at run time, whatever
                    ' SqlDbType the parameter carries. The caller supplies the wildcards: Value
                    ' "Bin%" matches "Bin" and "Binned stock", while a value without wildcards
                    ' matches much like equality. Any other value, DBNull included, uses "=", and
                    ' "= NULL" matches no rows under the default ANSI_NULLS setting.
                    If TypeOf spParam.Value Is String Then
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dtPosWastageReason As New clsDtPosWastageReason
                                daSqlData.Fill(dtPosWastageReason)
                                ' Nothing when no row matches. Several matches give the first one
                                ' SQL Server returns, in no defined order.
                                If dtPosWastageReason.Rows.Count > 0 Then
                                    drReturn = dtPosWastageReason.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using

    End Function

    ''' <summary>
    '''     Returns the first DataRow found for WastageReasonID
    '''     in table """PosWastageReason"""
    ''' </summary>
    ''' <param name="intWastageReasonID">
    '''     Unique identifier to retrieve data from the table
    '''     """PosWastageReason""" by.
    ''' </param>
    ''' <returns>
    '''     DataRow of class clsDbPosWastageReason.clsDrPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataRow(ByVal intWastageReasonID As Integer) _
            As clsDrPosWastageReason

        Using clLog As New TraceObject
            Dim drReturn As clsDrPosWastageReason = Nothing

            Try

                Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]" &
                    " WHERE [WastageReasonID] = @WastageReasonID"

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        ' AddWithValue infers Int from the Integer argument, the same type the
                        ' Update overloads use for this column.
                        cmdSelect.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            Using dtPosWastageReason As New clsDtPosWastageReason
                                daSqlData.Fill(dtPosWastageReason)
                                ' The key is expected to be unique, so at most one row is looked
                                ' at. A missing ID gives Nothing.
                                If dtPosWastageReason.Rows.Count > 0 Then
                                    drReturn = dtPosWastageReason.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using

    End Function

#End Region

#Region " Get Data Table "

    ''' <summary>
    '''     Returns all DataRows in table """PosWastageReason"""
    ''' </summary>
    ''' <returns>
    '''     DataTable of class clsDbPosWastageReason.clsDtPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataTable() _
            As clsDtPosWastageReason

        Using clLog As New TraceObject
            Dim dtReturn As clsDtPosWastageReason

            Try

                Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]"

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            dtReturn = New clsDtPosWastageReason
                            ' On success the result is always a table. No rows gives an empty
                            ' table, never Nothing.
                            daSqlData.Fill(dtReturn)
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            ' Only reached after a successful Fill, since every failure leaves through a Throw. So
            ' dtReturn is always assigned here.
            Return dtReturn
        End Using

    End Function

    ''' <summary>
    '''     Returns all DataRows in table """PosWastageReason"""
    ''' </summary>
    ''' <param name="strOrderBy">
    '''     Sort order to apply to result.
    '''     See also: <seealso href="https://www.connectionstrings.com/sort-datatable-dataview/">
    '''               Sorting of DataView: Sort datatable using DataView.Sort Method</seealso>
    ''' </param>
    ''' <returns>
    '''     DataTable of class clsDbPosWastageReason.clsDtPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) _
            As clsDtPosWastageReason

        Using clLog As New TraceObject
            Dim dtReturn As clsDtPosWastageReason

            Try

                ' strOrderBy is appended to the SQL text as is. It must be a T-SQL ORDER BY list
                ' over the table's columns, for example "[Text], [WastageReasonID] DESC".
                Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            dtReturn = New clsDtPosWastageReason
                            ' An empty table, not Nothing, when PosWastageReason has no rows.
                            daSqlData.Fill(dtReturn)
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using

    End Function

    ''' <summary>
    '''     Returns all DataRows in table """PosWastageReason""" using specific criteria.
    ''' </summary>
    ''' <param name="aspParams">
    '''     List of parameters to base the result on.
    '''     Note: Parameter names must begin with "@"
    '''           and must be named the same as fields
    '''           in table """PosWastageReason""".
    ''' </param>
    ''' <returns>
    '''     DataTable of class clsDbPosWastageReason.clsDtPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDtPosWastageReason

        Using clLog As New TraceObject
            Dim dtReturn As clsDtPosWastageReason

            Try

                Dim strSql As String
                Dim alstrWhere As New List(Of String)

                strSql = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Exact matches joined with AND. A parameter whose value is DBNull gives "=
                    ' NULL", which matches no rows.
                    alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE clause is left out and every row is returned.
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            dtReturn = New clsDtPosWastageReason
                            ' An empty table, not Nothing, when nothing matches the filters.
                            daSqlData.Fill(dtReturn)
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using

    End Function

    ''' <summary>
    '''     Returns all DataRows in table """PosWastageReason""" using specific criteria.
    ''' </summary>
    ''' <param name="strOrderBy">
    '''     Sort order to apply to result.
    '''     See also: <seealso href="https://www.connectionstrings.com/sort-datatable-dataview/">
    '''               Sorting of DataView: Sort datatable using DataView.Sort Method</seealso>
    ''' </param>
    ''' <param name="aspParams">
    '''     List of parameters to base the result on.
    '''     Note: Parameter names must begin with "@"
    '''           and must be named the same as fields
    '''           in table """PosWastageReason""".
    ''' </param>
    ''' <returns>
    '''     DataTable of class clsDbPosWastageReason.clsDtPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDtPosWastageReason

        Using clLog As New TraceObject
            Dim dtReturn As clsDtPosWastageReason

            Try

                Dim strSql As String
                Dim alstrWhere As New List(Of String)

                strSql = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Exact matches joined with AND, the same rules as GetDataTable with
                    ' parameters.
                    alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If
                ' ORDER BY must follow the WHERE clause in SQL, so it is appended last. strOrderBy
                ' goes into the text unchanged.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            dtReturn = New clsDtPosWastageReason
                            daSqlData.Fill(dtReturn)
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using

    End Function

    ''' <summary>
    '''     Returns all DataRows in table """PosWastageReason""" using criteria LIKE
    '''     for string fields.
    ''' </summary>
    ''' <param name="aspParams">
    '''     List of parameters to base the result on.
    '''     Note: Parameter names must begin with "@"
    '''           and must be named the same as fields
    '''           in table """PosWastageReason""".
    ''' </param>
    ''' <returns>
    '''     DataTable of class clsDbPosWastageReason.clsDtPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDtPosWastageReason

        Using clLog As New TraceObject
            Dim dtReturn As clsDtPosWastageReason

            Try

                Dim strSql As String
                Dim alstrWhere As New List(Of String)

                strSql = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values use LIKE with caller-supplied wildcards; every other value
                    ' uses "=". The choice follows the run-time type of Value, not the parameter's
                    ' SqlDbType.
                    If TypeOf spParam.Value Is String Then
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters every row is returned.
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            dtReturn = New clsDtPosWastageReason
                            daSqlData.Fill(dtReturn)
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using

    End Function

    ''' <summary>
    '''     Returns all DataRows in table """PosWastageReason""" using criteria LIKE
    '''     for string fields.
    ''' </summary>
    ''' <param name="strOrderBy">
    '''     Sort order to apply to result.
    '''     See also: <seealso href="https://www.connectionstrings.com/sort-datatable-dataview/">
    '''               Sorting of DataView: Sort datatable using DataView.Sort Method</seealso>
    ''' </param>
    ''' <param name="aspParams">
    '''     List of parameters to base the result on.
    '''     Note: Parameter names must begin with "@"
    '''           and must be named the same as fields
    '''           in table """PosWastageReason""".
    ''' </param>
    ''' <returns>
    '''     DataTable of class clsDbPosWastageReason.clsDtPosWastageReason
    ''' </returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String,
                                                ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDtPosWastageReason

        Using clLog As New TraceObject
            Dim dtReturn As clsDtPosWastageReason

            Try

                Dim strSql As String
                Dim alstrWhere As New List(Of String)

                strSql = "SELECT [WastageReasonID], [Text], [Enabled]" &
                    " FROM [PosWastageReason]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same LIKE rule as GetDataTableLike: only String values use LIKE, and
                    ' wildcards come from the caller.
                    If TypeOf spParam.Value Is String Then
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
                End If
                ' Appended after the WHERE clause, as SQL requires. strOrderBy must be a valid
                ' T-SQL ORDER BY list, since it is not parameterised.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sqlcSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSqlConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSql, sqlcSqlConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daSqlData As New SqlClient.SqlDataAdapter(cmdSelect)
                            dtReturn = New clsDtPosWastageReason
                            daSqlData.Fill(dtReturn)
                        End Using
                    End Using
                    sqlcSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clLog.Exception(ex)
                Throw
            Catch ex As Exception
                clLog.Exception(ex)
                Throw New ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using

    End Function

#End Region

End Class
