Option Strict On
Option Explicit On

Imports Valtatia.PosSync

Partial Public NotInheritable Class clsDbxPrivilege

#Region "Read Methods"

    ''' <summary>
    ''' Checks that an order by clause holds only column names, brackets, commas, dots and sort keywords
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause to be checked</param>
    ''' <returns>Returns the order by clause unchanged</returns>
    Private Shared Function ValidateOrderByClause(ByVal strOrderBy As String) As String
        ' Nothing and an empty string give (SELECT NULL), a sort in no set order.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' Parentheses, quotes, semicolons, operators and "@" fail the match, so expressions and
        ' function calls cannot be sorted on, while "[AccessID] DESC, AccessDescription" passes.
        If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' Every caller reaches this inside its own Try block, so this exception leaves the
            ' caller wrapped in an ApplicationException with this text in the inner exception.
            Throw New ArgumentException("Invalid ORDER BY clause.")
        End If
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Gets a DataTable object containing all records for one or more rows that match the provided parameter values
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="aspParams">Record field values to match. Note: All paramters must supply a leading "@" in the Name property and only an equals "=" or "LIKE" comparison will be tested for. The query is constructed as "field = @field [LIKE or =] @field [AND ...]"</param>
    ''' <returns>Returns a clsDtxPrivilege (DataTable) object</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtxPrivilege
        Using objTrace As New TraceObject
            Dim dt As clsDtxPrivilege
            Try
                Dim strQuery As String
                Dim spParam As SqlClient.SqlParameter
                Dim aspClauses As New List(Of String)
                strQuery = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam In aspParams
                    ' The column name comes from the parameter name, so it must be "@" followed by
                    ' an existing column of xPrivilege, or the query fails when run. Trim removes
                    ' every "@" at both ends, so "@AccessID" builds "[AccessID] = @AccessID".
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only the runtime type of Value picks the operator: Nothing, DBNull and every
                    ' non-string value take the "=" branch.
                    If TypeOf spParam.Value Is String Then
                        ' With LIKE, "%" and "_" in the value act as wildcards, and a value
                        ' without them matches only the exact text. For example,
                        ' "@AccessDescription" set to "Sales%" builds "[AccessDescription] LIKE
                        ' @AccessDescription".
                        aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A DBNull value here yields "= @name", which matches no row while
                        ' ANSI_NULLS is on, as it is by default in SQL Server.
                        aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters there is no WHERE clause, and every row in xPrivilege is
                ' returned.
                If aspClauses.Count > 0 Then
                    ' The clauses are joined with AND, so a row must satisfy every parameter to be
                    ' returned.
                    strQuery &= " WHERE " & Join(aspClauses.ToArray, " AND ")
                End If

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    ' Sixty seconds, twice the SqlCommand default of 30.
                    scCmd.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached. A parameter still held
                    ' by another command's collection makes AddRange throw ArgumentException.
                    scCmd.Parameters.AddRange(aspParams)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        dt = New clsDtxPrivilege
                        ' Fill opens a closed connection and closes it again afterwards; a
                        ' connection that is already open is left open.
                        daData.Fill(dt)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' This handler must stay ahead of the general one so a thread abort is logged and
                ' rethrown as is instead of being wrapped. The runtime would raise it again at the
                ' end of the handler in any case.
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure reaches callers as an ApplicationException, with the
                ' original kept as InnerException. This includes a parameter name without "@" and
                ' an invalid column.
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            ' dt is assigned only on the success path, and every failure path above throws, so no
            ' unassigned table is returned.
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Gets a DataTable object containing all records for one or more rows that match the provided parameter values, with a user-defined order by
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause to be applied to the query</param>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="aspParams">Record field values to match. Note: All paramters must supply a leading "@" in the Name property and only an equals "=" or "LIKE" comparison will be tested for. The query is constructed as "field = @field [LIKE or =] @field [AND ...]"</param>
    ''' <returns>Returns a clsDtxPrivilege (DataTable) object</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtxPrivilege
        ' Same matching rules as GetDataTableLike; only the ORDER BY step is added.
        Using objTrace As New TraceObject
            Dim dt As clsDtxPrivilege
            Try
                Dim strQuery As String
                Dim spParam As SqlClient.SqlParameter
                Dim aspClauses As New List(Of String)
                strQuery = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values use LIKE and everything else uses "=", as in GetDataTableLike.
                    If TypeOf spParam.Value Is String Then
                        aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aspClauses.Count > 0 Then
                    strQuery &= " WHERE " & Join(aspClauses.ToArray, " AND ")
                End If

                ' The clause is checked after the WHERE text is built but before the command
                ' exists, so a rejected clause throws before any database round trip.
                strQuery &= " ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        dt = New clsDtxPrivilege
                        daData.Fill(dt)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Kept ahead of the general handler so a thread abort is not wrapped.
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Gets a DataTable object containing the record for one row that matches the provided unique ID value
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="guidPrivilegeID">Unique ID of the record</param>
    ''' <returns>Returns a clsDtxPrivilege (DataTable) object</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPrivilegeID As Guid) As clsDtxPrivilege
        Using objTrace As New TraceObject
            Dim dt As clsDtxPrivilege
            Try
                Dim strQuery As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid value.
                    scCmd.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        dt = New clsDtxPrivilege
                        daData.Fill(dt)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Gets a DataTable object containing the record for one row that matches the provided unique ID value, in a user-defined order by
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause to be applied to the query</param>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="guidPrivilegeID">Unique ID of the record</param>
    ''' <returns>Returns a clsDtxPrivilege (DataTable) object</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPrivilegeID As Guid) As clsDtxPrivilege
        Using objTrace As New TraceObject
            Dim dt As clsDtxPrivilege
            Try
                ' The clause is validated while the query string is built, inside the Try, so a
                ' rejected clause surfaces as ApplicationException.
                Dim strQuery As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid value.
                    scCmd.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        dt = New clsDtxPrivilege
                        daData.Fill(dt)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet object containing all records
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                ' No WHERE clause, so every row in xPrivilege is loaded.
                Dim strQuery As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        ' Fill loads into the DataSet table named "xPrivilege" and creates it when
                        ' the DataSet has no table of that name. A different name here would put
                        ' the rows outside any table of that name.
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet object containing all records, in a user defined order
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause to be applied to the query</param>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                ' An invalid clause throws inside the Try and reaches callers wrapped in
                ' ApplicationException.
                Dim strQuery As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] ORDER BY " & ValidateOrderByClause(strOrderBy)
                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        ' Rows go into the table named "xPrivilege", as in GetDataSet.
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet object containing all records for one or more rows that match the provided parameter values
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="aspParams">Record field values to match. Note: All paramters must supply a leading "@" in the Name property and only an equals "=" comparison will be tested for. The query is constructed as "field = @field [AND ...]"</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                Dim strQuery As String
                Dim spParam As SqlClient.SqlParameter
                Dim aspClauses As New List(Of String)
                strQuery = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                ' A parameter name without a leading "@" stops the loop before any query is sent.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Unlike the Like variants, every parameter, strings included, is compared
                    ' with "=", so a value is matched only as exact text with no wildcards.
                    aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters every row is returned.
                If aspClauses.Count > 0 Then
                    strQuery &= " WHERE " & Join(aspClauses.ToArray, " AND ")
                End If

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    ' Each SqlParameter may belong to only one command at a time, or AddRange
                    ' throws ArgumentException.
                    scCmd.Parameters.AddRange(aspParams)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet object containing all records for one or more rows that match the provided parameter values in a user defined order
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause to be applied to the query</param>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="aspParams">Record field values to match. Note: All paramters must supply a leading "@" in the Name property and only an equals "=" comparison will be tested for. The query is constructed as "field = @field [AND ...]"</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                Dim strQuery As String
                Dim spParam As SqlClient.SqlParameter
                Dim aspClauses As New List(Of String)
                strQuery = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with "=" here too, so "%" has no wildcard
                    ' meaning.
                    aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aspClauses.Count > 0 Then
                    strQuery &= " WHERE " & Join(aspClauses.ToArray, " AND ")
                End If

                ' The clause is checked only after the WHERE text is built, and always before the
                ' command is created.
                strQuery &= " ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet object containing all records for one or more rows that match the provided parameter values with fuzzy matching enabled (named parameters with a string value will use "LIKE" in the comparison)
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="aspParams">Record field values to match. Note: All paramters must supply a leading "@" in the Name property and only an equals "=" or "LIKE" comparison will be tested for. The query is constructed as "field = @field [LIKE or =] @field [AND ...]"</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                Dim strQuery As String
                Dim spParam As SqlClient.SqlParameter
                Dim aspClauses As New List(Of String)
                strQuery = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' This type test makes the difference from GetDataSet: string values use LIKE,
                    ' and Nothing, DBNull and other types use "=".
                    If TypeOf spParam.Value Is String Then
                        aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aspClauses.Count > 0 Then
                    ' Conditions are joined with AND; no parameters means no filter.
                    strQuery &= " WHERE " & Join(aspClauses.ToArray, " AND ")
                End If

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        ' Rows go into the table named "xPrivilege".
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet object containing all records for one or more rows that match the provided parameter values with fuzzy matching enabled (named parameters with a string value will use "LIKE" in the comparison) in a user defined order
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause to be applied to the query</param>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="aspParams">Record field values to match. Note: All paramters must supply a leading "@" in the Name property and only an equals "=" or "LIKE" comparison will be tested for. The query is constructed as "field = @field [LIKE or =] @field [AND ...]"</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                Dim strQuery As String
                Dim spParam As SqlClient.SqlParameter
                Dim aspClauses As New List(Of String)
                strQuery = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values use LIKE, so callers add "%" themselves for partial matches.
                    If TypeOf spParam.Value Is String Then
                        aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aspClauses.Count > 0 Then
                    strQuery &= " WHERE " & Join(aspClauses.ToArray, " AND ")
                End If

                strQuery &= " ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet object containing the record for one row that matches the provided unique ID value
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="guidPrivilegeID">Unique ID of the record</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPrivilegeID As Guid) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                Dim strQuery As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid value.
                    scCmd.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet object containing the record for one row that matches the provided unique ID value in a user defined order
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause to be applied to the query</param>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="guidPrivilegeID">Unique ID of the record</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPrivilegeID As Guid) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                ' The ORDER BY clause is validated inside the Try, so a rejected clause surfaces
                ' as ApplicationException.
                Dim strQuery As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a clsDsxPrivilege object containing the record for one row that matches the provided unique ID value
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object to execute the query with</param>
    ''' <param name="guidPrivilegeID">Unique ID of the record</param>
    ''' <returns>Returns a clsDsxPrivilege (DataSet) object</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPrivilegeID As Guid) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                ' This query is identical to the one in GetDataSet by ID; only the method name in
                ' the error text differs.
                Dim strQuery As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid value.
                    scCmd.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetRecord: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

    ''' <summary>
    ''' Gets a clsDsxPrivilege holding every row that matches all provided parameter values, each
    ''' compared with "=". More than one row can come back, and no parameters returns every row.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsxPrivilege
        Using objTrace As New TraceObject
            Dim data As clsDsxPrivilege
            Try
                Dim strQuery As String
                Dim spParam As SqlClient.SqlParameter
                Dim aspClauses As New List(Of String)
                strQuery = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Strings are compared with "=" here as well; there is no LIKE branch in this
                    ' method.
                    aspClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aspClauses.Count > 0 Then
                    strQuery &= " WHERE " & Join(aspClauses.ToArray, " AND ")
                End If

                Using scCmd As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCmd.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached directly and must not belong
                    ' to another command.
                    scCmd.Parameters.AddRange(aspParams)
                    Using daData As New SqlClient.SqlDataAdapter(scCmd)
                        data = New clsDsxPrivilege
                        daData.Fill(data, "xPrivilege")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Failures reach callers as ApplicationException with the original as
                ' InnerException; thread aborts are rethrown as is by the handler above.
                Throw New ApplicationException("clsDbxPrivilege.GetRecord: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return data
        End Using
    End Function

#End Region

End Class
