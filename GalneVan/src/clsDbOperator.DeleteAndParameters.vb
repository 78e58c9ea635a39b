' Builds and runs SQL against the Operator table. It loads filtered and sorted rows into a
' DataSet, loads one row by code, and deletes rows by code or by a set of column parameters. Each
' operation has variants that open their own connection, reuse the caller's connection, or join
' the caller's transaction. The parameter-driven methods take each WHERE column from the parameter
' name, so the text after "@" must equal a column name; the Param… and LikeParam… builders produce
' parameters named this way. Two lookup functions filter an already loaded table in memory, and
' each database or lookup method except ResolveOperator traces errors and rethrows them wrapped in
' an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperator

    Friend Shared Sub FillLikeSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' The trace object lives for the whole call, and each catch below reports to it before
        ' rethrowing.
        Using otTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter

                Dim aConditions As New List(Of String)

                strSQL = _
                    "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], " & _
                    "[fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] " & _
                    "FROM [Operator]"
                For Each aspParam In aspParams
                    ' The column name is derived from the parameter name, so the "@" prefix is
                    ' required both to strip it off and to reference the parameter in the SQL.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' A string from a Param… builder, which has no wildcards, still goes through
                    ' LIKE, so it matches only the exact text unless that text holds %, _ or [
                    ' characters.
                    If TypeOf aspParam.Value Is String Then
                        ' Trim("@") strips the sign from both ends. For example,
                        ' "@fldOperatorName" becomes the bracketed column [fldOperatorName].
                        aConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        aConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' With no parameters, no WHERE is added and every row is loaded.
                If aConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aConditions.ToArray, " AND ")
                End If

                ' The sort text is appended to the SQL as is, so it is checked first. It must be
                ' one or more comma-separated column names, each optionally bracketed, optionally
                ' qualified by one prefix part, and optionally followed by ASC or DESC.
                ' "[fldOperatorName] DESC, fldOperatorCode" passes. An empty string, or text with
                ' a semicolon, parentheses or quotes, fails and throws before any SQL is sent.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(\[\w+\]|\w+)(\.(\[\w+\]|\w+))?(\s+(ASC|DESC))?(\s*,\s*(\[\w+\]|\w+)(\.(\[\w+\]|\w+))?(\s+(ASC|DESC))?)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New System.ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                strSQL &= " ORDER BY " & strOrderBy

                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Timeout is 60 seconds for this query.
                    scmCommand.CommandTimeout = 60

                    ' The placeholders built above match these names because both come from the
                    ' same array.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                        ' The adapter opens the connection if it is closed and closes it again
                        ' afterwards. Rows are added to the dataset's "Operator" table, which is
                        ' created if it is absent.
                        sdaDataAdapter.Fill(dsDataSet, "Operator")
                    End Using

                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught first and rethrown unchanged, so the general
                ' handler below does not wrap it.
                otTrace.Exception(thrEx)
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                ' Other failures, including the validation throws above, are wrapped. The original
                ' exception is kept as InnerException and its message is appended.
                Throw New System.ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Loads the single Operator row whose code equals shtfldOperatorCode into dsDataSet's
    ''' "Operator" table. A code that does not exist adds no rows rather than failing. Because it
    ''' uses the caller's transaction, it can read rows written earlier in that transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal shtfldOperatorCode As Int16)
        Using otTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    ' AddWithValue infers SmallInt from the Int16 argument, the same type
                    ' ParamfldOperatorCode sets explicitly.
                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaDataAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Operator")
                    End Using

                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                otTrace.Exception(thrEx)
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Deletes one operator by code on its own connection, built from g_strConnectionString and
    ''' outside any transaction, so the delete commits by itself. A code that does not exist affects
    ''' zero rows and raises nothing.
    ''' </summary>
    Friend Shared Sub Delete(ByVal shtfldOperatorCode As Int16)
        Using otTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection must be open before ExecuteNonQuery; unlike the data adapter,
                    ' ExecuteNonQuery does not open a closed connection.
                    scConnection.Open()

                    Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

                        scmCommand.CommandTimeout = 60

                        scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                        scmCommand.ExecuteNonQuery()

                    End Using

                    ' On error paths the Using block still disposes the connection.
                    scConnection.Close()
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                otTrace.Exception(thrEx)
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.Delete: Error deleting data from table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Deletes the rows matching all parameters, on its own connection. Every term uses "=", even
    ''' for strings, so a LikeParam… value such as "%an%" is compared literally here. With no
    ''' parameters the statement has no WHERE and removes every row in the table.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using otTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter

                Dim aConditions As New List(Of String)

                strSQL = "DELETE FROM [Operator]"
                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Name validation happens after Open, so a bad parameter name still opens a
                    ' connection before the throw; the Using block disposes it.
                    For Each aspParam In aspParams
                        If Not aspParam.ParameterName.StartsWith("@") Then
                            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        End If
                        aConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    Next
                    If aConditions.Count > 0 Then
                        strSQL &= " WHERE " & Join(aConditions.ToArray, " AND ")
                    End If

                    Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

                        scmCommand.CommandTimeout = 60

                        scmCommand.Parameters.AddRange(aspParams)

                        scmCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                otTrace.Exception(thrEx)
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.Delete: Error deleting data from table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which must already be open. Because no transaction is
    ''' passed, SqlClient rejects the command if that connection has a pending local transaction;
    ''' use the overload that takes stTransaction in that case.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal shtfldOperatorCode As Int16)
        Using otTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    scmCommand.ExecuteNonQuery()

                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                otTrace.Exception(thrEx)
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.Delete: Error deleting data from table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Same parameter-built delete as the self-connecting overload, but on the caller's open
    ''' connection, which stays open and belongs to the caller. An empty parameter list again
    ''' deletes every row.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using otTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter

                Dim aConditions As New List(Of String)

                strSQL = "DELETE FROM [Operator]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    aConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next
                If aConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aConditions.ToArray, " AND ")
                End If

                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    scmCommand.ExecuteNonQuery()

                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                otTrace.Exception(thrEx)
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.Delete: Error deleting data from table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Enlisting in stTransaction makes the delete commit or roll back together with the caller's
    ''' other work on that connection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal shtfldOperatorCode As Int16)
        Using otTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    scmCommand.ExecuteNonQuery()

                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                otTrace.Exception(thrEx)
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.Delete: Error deleting data from table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Parameter-built delete inside the caller's transaction. An empty parameter list removes
    ''' every row, but only once the caller commits.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using otTrace As New modPerformance.TraceObject

            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter

                Dim aConditions As New List(Of String)

                strSQL = "DELETE FROM [Operator]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    aConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next
                If aConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(aConditions.ToArray, " AND ")
                End If

                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    scmCommand.ExecuteNonQuery()

                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                otTrace.Exception(thrEx)
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.Delete: Error deleting data from table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Searches the rows already loaded in dtTable, without a database round trip. Returns the
    ''' first row matching all parameters, or Nothing when none match. Each parameter becomes a
    ''' DataTable filter term whose literal syntax depends on the runtime type of its value.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtOperator, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrOperator
        Using otTrace As New modPerformance.TraceObject
            Dim aConditions As New List(Of String)

            Try

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Strings are tested before IsNumeric, so text such as "12" stays a quoted
                    ' string comparison. Single quotes are doubled, so O'Neil becomes 'O''Neil'.
                    ' Substring(1) drops the "@", and the column name is not bracketed here.
                    If TypeOf aspParam.Value Is String Then
                        aConditions.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf aspParam.Value Is Boolean Then
                        ' CStr of a Boolean gives "True" or "False", which the filter syntax reads
                        ' as Boolean literals.
                        aConditions.Add(aspParam.ParameterName.Substring(1) & " = " & CStr(CBool(aspParam.Value)))
                    ElseIf TypeOf aspParam.Value Is DateTime Then
                        ' Dates go between # signs, in month/day/year order with seven fractional
                        ' digits and invariant culture. The filter therefore parses them the same
                        ' way whatever the machine's regional settings.
                        aConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
                    ElseIf IsNumeric(aspParam.Value) Then
                        ' The invariant number format keeps "." as the decimal separator, so 2.5
                        ' stays "2.5" rather than "2,5" under a comma culture.
                        aConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf TypeOf aspParam.Value Is System.Guid Then
                        ' A Guid is compared as quoted text.
                        aConditions.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString & "'")
                    Else
                        ' Any other type is rejected, including the DBNull that the Param…
                        ' builders store for Nothing. A null column value therefore cannot be
                        ' matched through these lookups.
                        Throw New System.ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' The terms are joined with AND. With no parameters the filter is an empty string,
                ' Select returns all rows, and the function returns the first one.
                Dim drResults() As clsDrOperator = CType(dtTable.Select(System.String.Join(" AND ", aConditions.ToArray)), clsDrOperator())
                ' When nothing matches, Select returns an empty array; an empty array and Nothing
                ' are both reported as no result.
                If drResults Is Nothing OrElse drResults.Length = 0 Then
                    Return Nothing
                Else
                    Return drResults(0)
                End If

            Catch thrEx As System.Threading.ThreadAbortException
                ' Rethrown as is, without reporting to the trace.
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.LookupDataRowFromTable: Error filtering data in table ""Operator"": " & exError.Message, exError)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Like LookupDataRowFromTable, but copies every matching row into a new clsDtOperator. When
    ''' none match, the result is an empty table rather than Nothing. With no parameters, every row
    ''' is copied.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtOperator, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtOperator
        Using otTrace As New modPerformance.TraceObject
            Dim aConditions As New List(Of String)
            Dim aspParam As SqlParameter

            Dim dtResult As clsDtOperator
            Dim drResults() As clsDrOperator
            Dim drResult As clsDrOperator

            Try
                ' The result table is created before the filter is built, so it exists whenever
                ' the Return below is reached.
                dtResult = New clsDtOperator

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        aConditions.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf aspParam.Value Is Boolean Then
                        aConditions.Add(aspParam.ParameterName.Substring(1) & " = " & CStr(CBool(aspParam.Value)))
                    ElseIf TypeOf aspParam.Value Is DateTime Then
                        aConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
                    ElseIf IsNumeric(aspParam.Value) Then
                        aConditions.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf TypeOf aspParam.Value Is System.Guid Then
                        aConditions.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString & "'")
                    Else
                        Throw New System.ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                drResults = CType(dtTable.Select(System.String.Join(" AND ", aConditions.ToArray)), clsDrOperator())
                If Not drResults Is Nothing Then
                    For Each drResult In drResults
                        ' ImportRow copies the values and row state, so changes to dtResult do not
                        ' affect dtTable, and added or modified rows keep that state in the copy.
                        dtResult.ImportRow(drResult)
                    Next
                End If

            Catch thrEx As System.Threading.ThreadAbortException
                Throw

            Catch exError As System.Exception
                otTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOperator.LookupDataTableFromTable: Error filtering data in table ""Operator"": " & exError.Message, exError)
            End Try
            ' The Return is outside the Try. It is reached only on success, because every catch
            ' above rethrows.
            Return dtResult
        End Using
    End Function

    ' Utility function to return a parameter of type System.Int16 representing the column fldOperatorCode
    Friend Shared Function ParamfldOperatorCode(ByVal shtfldOperatorCode As Int16) As System.Data.SqlClient.SqlParameter
        ' Non-nullable, so the value is always present. The SmallInt type is set explicitly to
        ' match Int16.
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorCode", .SqlDbType = System.Data.SqlDbType.SmallInt, .Value = shtfldOperatorCode}
    End Function

    ' Utility function to return a parameter of type System.String representing the column fldOperatorName
    Friend Shared Function ParamfldOperatorName(ByVal strfldOperatorName As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorName", .SqlDbType = System.Data.SqlDbType.VarChar, .Value = strfldOperatorName}
    End Function

    ' Utility function to filter rows in table using a contains "LIKE '%value%'" query on the field 'fldOperatorName'.
    Friend Shared Function LikeParamfldOperatorName(ByVal strfldOperatorName As String) As System.Data.SqlClient.SqlParameter
        ' Wraps the text in % for a contains match and escapes the caller's LIKE wildcards so they
        ' match literally. "[" must be escaped first; otherwise the "[%]" produced for % would
        ' have its bracket escaped again. Example: "5%_[x" becomes "%5[%][_][[]x%". Only
        ' FillLikeSort uses LIKE for string values; the deletes and lookups compare with "=".
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorName", .SqlDbType = System.Data.SqlDbType.VarChar, .Value = "%" & strfldOperatorName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ' Utility function to return a parameter of type System.String representing the column fldOperatorPassword
    Friend Shared Function ParamfldOperatorPassword(ByVal strfldOperatorPassword As String) As System.Data.SqlClient.SqlParameter
        Dim sprParameter As New System.Data.SqlClient.SqlParameter
        sprParameter.ParameterName = "@fldOperatorPassword"
        sprParameter.SqlDbType = System.Data.SqlDbType.VarChar
        ' Nothing is mapped to DBNull because SqlClient treats a parameter whose Value is Nothing
        ' as not supplied.
        If strfldOperatorPassword Is Nothing Then
            sprParameter.Value = System.DBNull.Value
        Else
            sprParameter.Value = strfldOperatorPassword
        End If
        Return sprParameter
    End Function

    ' Utility function to filter rows in table using a contains "LIKE '%value%'" query on the field 'fldOperatorPassword'.
    Friend Shared Function LikeParamfldOperatorPassword(ByVal strfldOperatorPassword As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorPassword", .SqlDbType = System.Data.SqlDbType.VarChar, .Value = "%" & strfldOperatorPassword.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ' Utility function to return a parameter of type System.Boolean representing the column fldOperatorMaster
    Friend Shared Function ParamfldOperatorMaster(ByVal blnfldOperatorMaster As Boolean) As System.Data.SqlClient.SqlParameter
        ' Bit parameter; FillLikeSort and the deletes compare it with "=".
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorMaster", .SqlDbType = System.Data.SqlDbType.Bit, .Value = blnfldOperatorMaster}
    End Function

    ' Utility function to return a parameter of type System.Boolean representing the column fldOperatorActive
    Friend Shared Function ParamfldOperatorActive(ByVal blnfldOperatorActive As Boolean) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorActive", .SqlDbType = System.Data.SqlDbType.Bit, .Value = blnfldOperatorActive}
    End Function

    ' Utility function to return a parameter of type System.String representing the column fldOperatorDomainUser
    Friend Shared Function ParamfldOperatorDomainUser(ByVal strfldOperatorDomainUser As String) As System.Data.SqlClient.SqlParameter
        Dim sprParameter As New System.Data.SqlClient.SqlParameter
        sprParameter.ParameterName = "@fldOperatorDomainUser"
        sprParameter.SqlDbType = System.Data.SqlDbType.VarChar
        If strfldOperatorDomainUser Is Nothing Then
            sprParameter.Value = System.DBNull.Value
        Else
            sprParameter.Value = strfldOperatorDomainUser
        End If
        Return sprParameter
    End Function

    ' Utility function to filter rows in table using a contains "LIKE '%value%'" query on the field 'fldOperatorDomainUser'.
    Friend Shared Function LikeParamfldOperatorDomainUser(ByVal strfldOperatorDomainUser As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorDomainUser", .SqlDbType = System.Data.SqlDbType.VarChar, .Value = "%" & strfldOperatorDomainUser.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ' Utility function to return a parameter of type System.String representing the column fldOperatorMSAGraderCode
    Friend Shared Function ParamfldOperatorMSAGraderCode(ByVal strfldOperatorMSAGraderCode As String) As System.Data.SqlClient.SqlParameter
        Dim sprParameter As New System.Data.SqlClient.SqlParameter
        sprParameter.ParameterName = "@fldOperatorMSAGraderCode"
        sprParameter.SqlDbType = System.Data.SqlDbType.VarChar
        If strfldOperatorMSAGraderCode Is Nothing Then
            sprParameter.Value = System.DBNull.Value
        Else
            sprParameter.Value = strfldOperatorMSAGraderCode
        End If
        Return sprParameter
    End Function

    ' Utility function to filter rows in table using a contains "LIKE '%value%'" query on the field 'fldOperatorMSAGraderCode'.
    Friend Shared Function LikeParamfldOperatorMSAGraderCode(ByVal strfldOperatorMSAGraderCode As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorMSAGraderCode", .SqlDbType = System.Data.SqlDbType.VarChar, .Value = "%" & strfldOperatorMSAGraderCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ' Utility function to return a parameter of type System.String representing the column fldOperatorDomainIdentifier
    Friend Shared Function ParamfldOperatorDomainIdentifier(ByVal strfldOperatorDomainIdentifier As String) As System.Data.SqlClient.SqlParameter
        Dim sprParameter As New System.Data.SqlClient.SqlParameter
        sprParameter.ParameterName = "@fldOperatorDomainIdentifier"
        sprParameter.SqlDbType = System.Data.SqlDbType.VarChar
        If strfldOperatorDomainIdentifier Is Nothing Then
            sprParameter.Value = System.DBNull.Value
        Else
            sprParameter.Value = strfldOperatorDomainIdentifier
        End If
        Return sprParameter
    End Function

    ' Utility function to filter rows in table using a contains "LIKE '%value%'" query on the field 'fldOperatorDomainIdentifier'.
    Friend Shared Function LikeParamfldOperatorDomainIdentifier(ByVal strfldOperatorDomainIdentifier As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@fldOperatorDomainIdentifier", .SqlDbType = System.Data.SqlDbType.VarChar, .Value = "%" & strfldOperatorDomainIdentifier.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ' Utility function to return a parameter of type System.Int32 representing the column fldOperatorTimeoutMinutes
    Friend Shared Function ParamfldOperatorTimeoutMinutes(ByVal intfldOperatorTimeoutMinutes As System.Nullable(Of System.Int32)) As System.Data.SqlClient.SqlParameter
        Dim sprParameter As New System.Data.SqlClient.SqlParameter
        sprParameter.ParameterName = "@fldOperatorTimeoutMinutes"
        sprParameter.SqlDbType = System.Data.SqlDbType.Int
        ' An empty Nullable maps to DBNull, just as Nothing does in the string builders.
        If Not intfldOperatorTimeoutMinutes.HasValue Then
            sprParameter.Value = System.DBNull.Value
        Else
            ' Assigning a Nullable that has a value boxes the underlying Int32, so Value holds a
            ' plain Integer; for example, 30 is stored as Integer 30.
            sprParameter.Value = intfldOperatorTimeoutMinutes
        End If
        Return sprParameter
    End Function

    ' Utility function to return a parameter of type System.Guid representing the column OperatorPreviledge
    Friend Shared Function ParamOperatorPreviledge(ByVal guidOperatorPreviledge As System.Nullable(Of System.Guid)) As System.Data.SqlClient.SqlParameter
        Dim sprParameter As New System.Data.SqlClient.SqlParameter
        sprParameter.ParameterName = "@OperatorPreviledge"
        sprParameter.SqlDbType = System.Data.SqlDbType.UniqueIdentifier
        If Not guidOperatorPreviledge.HasValue Then
            sprParameter.Value = System.DBNull.Value
        Else
            ' Boxing works the same way for the Guid, so Value holds a plain Guid.
            sprParameter.Value = guidOperatorPreviledge
        End If
        Return sprParameter
    End Function

    ' Utility function to return a parameter of type System.String representing the column OperatorBarcode
    Friend Shared Function ParamOperatorBarcode(ByVal strOperatorBarcode As String) As System.Data.SqlClient.SqlParameter
        Dim sprParameter As New System.Data.SqlClient.SqlParameter
        sprParameter.ParameterName = "@OperatorBarcode"
        sprParameter.SqlDbType = System.Data.SqlDbType.VarChar
        If strOperatorBarcode Is Nothing Then
            sprParameter.Value = System.DBNull.Value
        Else
            sprParameter.Value = strOperatorBarcode
        End If
        Return sprParameter
    End Function

    ' Utility function to filter rows in table using a contains "LIKE '%value%'" query on the field 'OperatorBarcode'.
    Friend Shared Function LikeParamOperatorBarcode(ByVal strOperatorBarcode As String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter With {.ParameterName = "@OperatorBarcode", .SqlDbType = System.Data.SqlDbType.VarChar, .Value = "%" & strOperatorBarcode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Returns the name for an operator code, using its own connection. The code arrives as text,
    ''' and AddWithValue sends it as NVarChar, so the server converts it to compare with the
    ''' SmallInt column; non-numeric text fails that conversion. The function returns "" when no row
    ''' matches, when the name is NULL, or when any error other than a thread abort occurs.
    ''' </summary>
    Friend Shared Function ResolveOperator(strOperatorCode As String) As String
        Using otTrace As New modPerformance.TraceObject

            Dim strOperatorName As String = ""

            Try

                Dim strSQL As String = "SELECT [fldOperatorName] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using cnDb As New SqlConnection(g_strConnectionString)

                    cnDb.Open()
                    Using cmDb As New SqlCommand(strSQL, cnDb)
                        cmDb.Parameters.AddWithValue("@fldOperatorCode", strOperatorCode)
                        Dim objResult = cmDb.ExecuteScalar()
                        ' ExecuteScalar returns Nothing when no row matches and DBNull when the
                        ' column is NULL; both leave the default "".
                        If (Not objResult Is Nothing) AndAlso (Not TypeOf (objResult) Is DBNull) Then strOperatorName = CType(objResult, String)
                    End Using
                    cnDb.Close()
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                otTrace.Exception(thrEx)
                Throw

            Catch ex As Exception
                ' The error is only traced and not rethrown, so callers cannot tell a failure
                ' apart from an unknown code.
                otTrace.Exception(ex)
            End Try

            Return strOperatorName

        End Using
    End Function

End Class
