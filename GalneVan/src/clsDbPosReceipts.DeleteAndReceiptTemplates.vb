' Reads, deletes and filters rows of the PosReceipts table, and builds the typed SqlParameters
' those routines consume. The parameter-driven methods take each column name from a SqlParameter's
' name with its leading '@' removed, so parameters from the Param and LikeParam functions feed
' straight into FillLikeSort, the Delete overloads and the in-memory Lookup functions. Overloads
' that receive a SqlConnection expect it already open and leave it open, while those without one
' open and close their own from modGlobals.g_strConnectionString. The Fill, Delete, Lookup and
' GetDataTableSorted routines report errors to a modPerformance.TraceObject, rethrow
' ThreadAbortException unchanged and wrap other errors in ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceipts

#Region "Fill Methods"

    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using tmrPerformance As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim aList As New List(Of String)

                ' Start with the SELECT statement
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE clauses
                For Each spParam In aspParams
                    ' The column name is the parameter name with '@' trimmed, so a name without
                    ' the prefix would be used both as column and placeholder. Trim removes '@'
                    ' from both ends of the name.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only a String value selects LIKE; a Nothing or DBNull value is not a String
                    ' and takes the = branch.
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters no WHERE is added and every row is read.
                If aList.Count > 0 Then strSql &= " WHERE " & Join(aList.ToArray(), " AND ")

                ' Add ORDER BY
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create the SqlCommand object and fill the SqlDataAdapter
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddRange adds the caller's own SqlParameter objects; ADO.NET lets a
                    ' parameter belong to only one parameter collection, so those same instances
                    ' cannot then be added to another command.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                        ' Fill creates the "PosReceipts" table in the DataSet if it is missing,
                        ' otherwise it adds rows to the existing one.
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using
            Catch err As System.Threading.ThreadAbortException
                ' ThreadAbortException is only reported and rethrown, not wrapped, so callers
                ' still see the abort itself.
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                ' The original exception is kept as InnerException; only its message is copied
                ' into the new text.
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match read of one receipt name inside the caller's transaction; AddWithValue infers
    ''' the parameter type from the String value.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strReceiptName As String)
        Using tmrPerformance As New modPerformance.TraceObject
            Try
                ' Create the SELECT statement
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

                ' Create the SqlCommand object and fill the SqlDataAdapter
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using
            Catch err As System.Threading.ThreadAbortException
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete Methods"

    ''' <summary>
    ''' Opens its own connection, so it cannot join a caller's transaction. A name that matches
    ''' nothing deletes zero rows and raises no error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal strReceiptName As String)
        Using tmrPerformance As New modPerformance.TraceObject
            Try
                ' Create the DELETE statement
                Dim strSql As String = "DELETE FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

                ' Create the SqlCommand object and execute the statement
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        scmCommand.ExecuteNonQuery()
                    End Using
                    scnConnection.Close()
                End Using
            Catch err As System.Threading.ThreadAbortException
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.Delete: Error deleting data from table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Every parameter becomes an equality test joined with AND, even for String values, so a
    ''' LikeParam value is compared literally with its % wrappers. With no parameters the statement
    ''' has no WHERE and deletes every row in PosReceipts.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Using tmrPerformance As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim aList As New List(Of String)

                ' Start with the DELETE statement
                strSql = "DELETE FROM [PosReceipts]"

                ' Add WHERE clauses
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    ' The connection is opened before the '@' check; if that check throws, the
                    ' Using block still closes it.
                    scnConnection.Open()
                    For Each spParam In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If

                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    If aList.Count > 0 Then strSql &= " WHERE " & Join(aList.ToArray(), " AND ")

                    ' Create the SqlCommand object and execute the statement
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        scmCommand.ExecuteNonQuery()
                    End Using
                    scnConnection.Close()
                End Using
            Catch err As System.Threading.ThreadAbortException
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.Delete: Error deleting data from table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the caller's open connection with no transaction; if that connection has a pending
    ''' local transaction, ADO.NET refuses to run the command without it, so use the transaction
    ''' overload then.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal strReceiptName As String)
        Using tmrPerformance As New modPerformance.TraceObject
            Try
                ' Create the DELETE statement
                Dim strSql As String = "DELETE FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

                ' Create the SqlCommand object and execute the statement
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    scmCommand.ExecuteNonQuery()
                End Using
            Catch err As System.Threading.ThreadAbortException
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.Delete: Error deleting data from table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same condition building as the connection-less parameter overload: no parameters means every
    ''' row is deleted.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tmrPerformance As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim aList As New List(Of String)

                ' Start with the DELETE statement
                strSql = "DELETE FROM [PosReceipts]"

                ' Add WHERE clauses
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aList.Count > 0 Then strSql &= " WHERE " & Join(aList.ToArray(), " AND ")

                ' Create the SqlCommand object and execute the statement
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    scmCommand.ExecuteNonQuery()
                End Using
            Catch err As System.Threading.ThreadAbortException
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.Delete: Error deleting data from table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The delete is part of stTransaction, so it is undone if the caller rolls that transaction
    ''' back.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strReceiptName As String)
        Using tmrPerformance As New modPerformance.TraceObject
            Try
                ' Create the DELETE statement
                Dim strSql As String = "DELETE FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

                ' Create the SqlCommand object and execute the statement
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    scmCommand.ExecuteNonQuery()
                End Using
            Catch err As System.Threading.ThreadAbortException
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.Delete: Error deleting data from table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality conditions joined with AND run inside stTransaction; an empty parameter list
    ''' deletes the whole table within that transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using tmrPerformance As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim aList As New List(Of String)

                ' Start with the DELETE statement
                strSql = "DELETE FROM [PosReceipts]"

                ' Add WHERE clauses
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aList.Count > 0 Then strSql &= " WHERE " & Join(aList.ToArray(), " AND ")

                ' Create the SqlCommand object and execute the statement
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    scmCommand.ExecuteNonQuery()
                End Using
            Catch err As System.Threading.ThreadAbortException
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.Delete: Error deleting data from table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Sub

#End Region

#Region "Lookup From Table Methods"

    ''' <summary>
    ''' No database access: turns the parameters into a DataTable.Select filter and returns the
    ''' first matching row, or Nothing when none match. With no parameters the filter is empty,
    ''' Select returns all rows and the first row of the table comes back.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosReceipts, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosReceipts
        Using tmrPerformance As New modPerformance.TraceObject
            Dim alWhereClauses As New List(Of String)

            Try
                ' Select-by all supplied columns
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ElseIf TypeOf spParam.Value Is String Then
                        ' Strings become quoted literals with apostrophes doubled, so "O'Neil"
                        ' gives ReceiptName = 'O''Neil'. The column name goes into the filter
                        ' without brackets.
                        alWhereClauses.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr on a Boolean yields "True" or "False", which the filter syntax
                        ' reads as boolean literals.
                        alWhereClauses.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))

                    ElseIf TypeOf spParam.Value Is Date Then
                        ' Dates are written between # with a fixed month/day/year pattern and the
                        ' invariant culture, so the local date format never changes the filter
                        ' text.
                        alWhereClauses.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))

                    ElseIf IsNumeric(spParam.Value) Then
                        ' Strings were handled earlier, so a numeric string such as "12" stays a
                        ' quoted text comparison; real numbers use the invariant culture, giving
                        ' 1.5 rather than 1,5.
                        alWhereClauses.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))

                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is compared through its string form in quotes.
                        alWhereClauses.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")

                    Else
                        ' A Nothing value is none of the handled types and reaches this branch,
                        ' where GetType fails; either way the caller gets the wrapped
                        ' ApplicationException below.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Return the selected values
                Dim adrData As clsDrPosReceipts() = CType(dtTable.Select(String.Join(" AND ", alWhereClauses.ToArray())), clsDrPosReceipts())
                ' A filter that matches nothing gives an empty array, which is returned as
                ' Nothing.
                If adrData Is Nothing OrElse adrData.Length = 0 Then Return Nothing
                Return adrData(0)
            Catch err As System.Threading.ThreadAbortException
                ' Unlike the catch below, the abort is rethrown without reporting it to the trace
                ' object.
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.LookupDataRowFromTable: Error filtering data in table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same filter rules as LookupDataRowFromTable but copies every match into a new
    ''' clsDtPosReceipts, which comes back empty when nothing matches; dtTable is left unchanged.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosReceipts, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosReceipts
        Using tmrPerformance As New modPerformance.TraceObject
            Dim alWhereClauses As New List(Of String)

            Try
                ' Select-by all supplied columns
                Dim nwFilteredTable As New clsDtPosReceipts
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ElseIf TypeOf spParam.Value Is String Then
                        alWhereClauses.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

                    ElseIf TypeOf spParam.Value Is Boolean Then
                        alWhereClauses.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))

                    ElseIf TypeOf spParam.Value Is Date Then
                        alWhereClauses.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))

                    ElseIf IsNumeric(spParam.Value) Then
                        alWhereClauses.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))

                    ElseIf TypeOf spParam.Value Is Guid Then
                        alWhereClauses.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")

                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Return the selected values
                Dim adrData As clsDrPosReceipts() = CType(dtTable.Select(String.Join(" AND ", alWhereClauses.ToArray())), clsDrPosReceipts())
                If adrData IsNot Nothing Then
                    For Each drRow In adrData
                        ' ImportRow copies each row's values and row state, so the result is
                        ' independent of dtTable.
                        nwFilteredTable.ImportRow(drRow)
                    Next
                End If

                Return nwFilteredTable
            Catch err As System.Threading.ThreadAbortException
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.LookupDataTableFromTable: Error filtering data in table ""PosReceipts"": " & err.Message, err)
            End Try
        End Using
    End Function

#End Region

#Region "Parameter Conversion Methods"

    ''' <summary>
    ''' Sets SqlDbType.VarChar explicitly; its String value makes FillLikeSort use LIKE and the
    ''' Lookup functions use a quoted comparison.
    ''' </summary>
    Friend Shared Function ParamReceiptName(ByVal strReceiptName As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@ReceiptName", .SqlDbType = SqlDbType.VarChar, .Value = strReceiptName}
    End Function

    Friend Shared Function LikeParamReceiptName(ByVal strReceiptName As String) As SqlParameter
        ' Wraps the value in '%' for a contains-match and escapes '[' as [[], '%' as [%] and '_' as
        ' [_], so each matches only itself: "10%" becomes "%10[%]%". A Nothing argument fails on Replace.
        Return New SqlParameter() With {.ParameterName = "@ReceiptName", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strReceiptName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' An Integer value gives an = test in FillLikeSort and a numeric literal in the Lookup
    ''' filters.
    ''' </summary>
    Friend Shared Function ParamReceiptSortOrder(ByVal intReceiptSortOrder As Integer) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@ReceiptSortOrder", .SqlDbType = SqlDbType.Int, .Value = intReceiptSortOrder}
    End Function

    Friend Shared Function ParamReceiptXslt(ByVal strReceiptXslt As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@ReceiptXslt", .SqlDbType = SqlDbType.VarChar, .Value = strReceiptXslt}
    End Function

    ''' <summary>
    ''' Same contains-match wrapping and [, %, _ escaping as LikeParamReceiptName; a Nothing
    ''' argument fails on Replace.
    ''' </summary>
    Friend Shared Function LikeParamReceiptXslt(ByVal strReceiptXslt As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@ReceiptXslt", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strReceiptXslt.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

#End Region

#Region "Get DataTable Methods"

    ''' <summary>
    ''' Reads every row's ReceiptName and ReceiptXslt, without the sort column itself, into a new
    ''' untyped table named "PosReceipts", ordered ascending by ReceiptSortOrder. Rows sharing a
    ''' sort value come back in no fixed order, and the command keeps ADO.NET's default 30-second
    ''' timeout.
    ''' </summary>
    Friend Shared Function GetDataTableSorted() As DataTable
        Using tmrPerformance As New modPerformance.TraceObject
            Dim dt As DataTable
            Try
                ' Create the SELECT statement
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptXslt] FROM [PosReceipts] ORDER BY [ReceiptSortOrder]"

                ' Create the SqlCommand object and fill the SqlDataAdapter
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            dt = New DataTable("PosReceipts")
                            sdaDataAdapter.Fill(dt)
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch err As System.Threading.ThreadAbortException
                tmrPerformance.Exception(err)
                Throw
            Catch err As Exception
                tmrPerformance.Exception(err)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & err.Message, err)
            End Try

            ' dt is only assigned inside Try, and every catch rethrows, so this line is reached
            ' only after a successful Fill.
            Return dt
        End Using
    End Function

#End Region

#Region "Other Func Methods"

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row: no matching row gives Nothing and a
    ''' NULL column gives DBNull, and both become Nothing here. Errors are not wrapped or traced,
    ''' and the caller's connection must be open.
    ''' </summary>
    Friend Shared Function GetReceiptXslt(ByVal scConnection As SqlConnection, ByVal strReceiptName As String) As String
        Dim objValue As Object = Nothing
        Dim strSql As String

        ' Create the SELECT statement
        strSql = "SELECT [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

        ' Create the SqlCommand object and execute statement
        Using scmCommand As New SqlCommand(strSql, scConnection)
            ' Execute the statement and set the value
            scmCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
            objValue = scmCommand.ExecuteScalar()
        End Using

        ' Return value
        If objValue IsNot Nothing AndAlso TypeOf objValue IsNot DBNull Then
            Return CStr(objValue)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' MAX over an empty table returns NULL, read as DBNull, so the first receipt gets 1; with a
    ''' largest value of 4 the result is 5.
    ''' </summary>
    Friend Shared Function GetNextReceiptSortOrder(ByVal scConnection As SqlConnection) As Integer
        Dim objValue As Object = Nothing
        Dim strSql As String

        ' Create the SELECT statement
        strSql = "SELECT MAX([ReceiptSortOrder]) FROM [PosReceipts]"

        ' Create the SqlCommand object and execute statement
        Using scmCommand As New SqlCommand(strSql, scConnection)
            ' Execute the statement and set the value
            objValue = scmCommand.ExecuteScalar()
        End Using

        ' Return value
        If objValue IsNot Nothing AndAlso TypeOf objValue IsNot DBNull Then
            Return CInt(objValue) + 1
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' COUNT(*) always returns one integer row, so the result is True for one or more rows with
    ''' that name and False for none.
    ''' </summary>
    Friend Shared Function DoesSaleReceiptTemplateExist(ByVal scConnection As SqlConnection, ByVal strReceiptName As String) As Boolean
        Dim strSql As String = "SELECT COUNT(*) FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

        ' Create the SQL command object from the SQL statement and set the query parameters
        Using scmCommand As New SqlCommand(strSql, scConnection)
            scmCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
            Return CInt(scmCommand.ExecuteScalar()) > 0
        End Using
    End Function

#End Region

End Class
