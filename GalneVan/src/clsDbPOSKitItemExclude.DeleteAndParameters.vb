' Reads, deletes and filters rows of the POSKitItemExclude table. The Fill methods run a SELECT
' through SqlDataAdapter into the DataSet table named POSKitItemExclude. The Delete overloads run
' a DELETE either on a connection they open from g_strConnectionString or on a caller's connection
' and optional transaction, and the Lookup functions filter rows already in memory with
' DataTable.Select. The Param functions build the typed SqlParameter objects the others take; each
' parameter's name without its @ serves as the column name, and multiple conditions are joined
' with AND. Each Fill, Delete and Lookup method runs inside a modPerformance.TraceObject and
' rethrows failures wrapped in an ApplicationException, except ThreadAbortException, which is
' rethrown unchanged.
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItemExclude

#Region "Retrieve datasets from database"
    ''' <summary>
    ''' Loads rows matching every given parameter into the dataset's POSKitItemExclude table. With
    ''' no parameters the SELECT has no WHERE clause and loads the whole table. The caller supplies
    ''' the connection and the transaction, which may be Nothing for no transaction.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ParamArray aspParams() As SqlParameter)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSql As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    ' The name minus its @ becomes the bracketed column name, so @ProductCode
                    ' filters [ProductCode]; a name without @ is refused before any SQL is built.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with LIKE, so a LikeParamProductCode pattern such
                    ' as %AB% matches any code containing AB, while a plain code from
                    ' ParamProductCode matches only equal codes unless it holds LIKE wildcard
                    ' characters. Every other type, DBNull included, uses =.
                    If TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Example: parameters @POSKitItemID and @POSKitItemExcludeIsActive give WHERE
                ' [POSKitItemID] = @POSKitItemID AND [POSKitItemExcludeIsActive] =
                ' @POSKitItemExcludeIsActive.
                If astrWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' Five seconds; a query running longer raises a SqlException, which the
                    ' general handler below wraps.
                    scmdCommand.CommandTimeout = 5
                    ' The same parameter objects are attached, so every name placed in the WHERE
                    ' clause has its value bound.
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        ' Fill opens and closes a closed connection itself and leaves an open one
                        ' open. Rows are added to those already in the table, and the table is
                        ' created if the dataset lacks it.
                        sdaAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same WHERE construction as FillLike, with an optional ORDER BY appended after the WHERE
    ''' clause.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ParamArray aspParams() As SqlParameter)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSql As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' Only a comma-separated list of column names, each plain or bracketed, optionally
                ' dotted and followed by ASC or DESC, passes. "[ProductCode] DESC,
                ' POSKitItemExcludeCreated" is accepted, and any quote, semicolon, parenthesis or
                ' further word is rejected. Nothing skips the check.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                ' A null or whitespace-only sort adds no ORDER BY, leaving the row order to the
                ' server.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then
                    strSql = strSql & " ORDER BY " & strOrderBy
                End If
                Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows whose POSKitItemExcludeID equals the given Guid; when nothing matches,
    ''' nothing is added and no error is raised.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal guidPOSKitItemExcludeID As Guid)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    ' AddWithValue infers the UniqueIdentifier type from the Guid value.
                    scmdCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdCommand)
                        sdaAdapter.Fill(dsDataSet, "POSKitItemExclude")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Delete data in database"
    ''' <summary>
    ''' Opens its own connection from g_strConnectionString, so this delete commits on its own and
    ''' cannot join a caller's transaction. An ID that does not exist affects no rows and raises no
    ''' error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidPOSKitItemExcludeID As Guid)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "DELETE FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                Using scnSqlConnection As New SqlConnection(g_strConnectionString)
                    scnSqlConnection.Open()
                    Using scmdCommand As New SqlClient.SqlCommand(strSql, scnSqlConnection)
                        scmdCommand.CommandTimeout = 5
                        scmdCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                        scmdCommand.ExecuteNonQuery()
                    End Using
                    scnSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Delete: Error deleting data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes rows on its own connection where every parameter matches with =. With no parameters
    ''' no WHERE clause is added, so every row of the table is deleted.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSql As String = "DELETE FROM [POSKitItemExclude]"
                Using scnSqlConnection As New SqlConnection(g_strConnectionString)
                    scnSqlConnection.Open()
                    For Each spParam As SqlParameter In aspParams
                        ' A bad name is caught after the connection is opened; the Using block
                        ' still closes it when the exception leaves.
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' Every value, strings included, uses =, unlike FillLike, so a
                        ' LikeParamProductCode pattern is compared literally here.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    If astrWhere.Count > 0 Then
                        strSql = strSql & " WHERE " & Join(astrWhere.ToArray, " AND ")
                    End If
                    Using scmdCommand As New SqlClient.SqlCommand(strSql, scnSqlConnection)
                        scmdCommand.CommandTimeout = 5
                        scmdCommand.Parameters.AddRange(aspParams)
                        scmdCommand.ExecuteNonQuery()
                    End Using
                    scnSqlConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Delete: Error deleting data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which must already be open, and without a transaction. If
    ''' that connection has a pending local transaction, SqlCommand refuses to execute. The
    ''' connection is left open for the caller.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
          ByVal guidPOSKitItemExcludeID As Guid)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "DELETE FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                    scmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Delete: Error deleting data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Caller's-connection form of the parameter delete: each parameter becomes an = condition, and
    ''' an empty list deletes the whole table.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
          ByVal ParamArray aspParams() As SqlParameter)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSql As String = "DELETE FROM [POSKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    scmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Delete: Error deleting data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlists the delete in the caller's transaction, so it is undone if the caller rolls back;
    ''' the transaction must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal guidPOSKitItemExcludeID As Guid)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "DELETE FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                    scmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Delete: Error deleting data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional form of the parameter delete; an empty parameter list still deletes every row,
    ''' inside the transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal ParamArray aspParams() As SqlParameter)
        Using ocPerformance As New modPerformance.TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSql As String = "DELETE FROM [POSKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using scmdCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)
                    scmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ocPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Delete: Error deleting data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

#End Region

#Region "Lookup data in datatable"
    ''' <summary>
    ''' Returns the first in-memory row matching all parameters, or Nothing when none match, without
    ''' touching the database. With no parameters the filter is empty and Select returns every row,
    ''' so the table's first row comes back. When several rows match, which one is returned depends
    ''' on Select's order.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPOSKitItemExclude, _
          ParamArray aspParams() As SqlParameter) As clsDrPOSKitItemExclude
        Using ocPerformance As New modPerformance.TraceObject()
            Dim astrWhere As New List(Of String)
            Dim adrSelection() As clsDrPOSKitItemExclude
            Try
                ' Each parameter is written into the filter as a literal, since DataTable.Select
                ' takes only an expression string, not SQL parameters.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Single quotes are doubled, so AB'1 becomes 'AB''1'. The comparison is =, not
                    ' LIKE, so a pattern from LikeParamProductCode is matched literally.
                    If TypeOf spParam.Value Is String Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
                    ElseIf TypeOf spParam.Value Is Date Then
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
                        spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, _
                        spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, Guid).ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                adrSelection = dtTable.Select(String.Join(" AND ", astrWhere.ToArray))
                If adrSelection Is Nothing OrElse adrSelection.Length = 0 Then
                    Return Nothing
                Else
                    Return adrSelection(0)
                End If

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are rethrown here without being recorded, unlike in the Fill and
                ' Delete methods.
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.LookupDataRowFromTable: Error filtering data in table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Copies every in-memory row that matches all the parameters into a new, separate table,
    ''' building the filter as LookupDataRowFromTable does. No match returns an empty table rather
    ''' than Nothing, and no parameters copies every row.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPOSKitItemExclude, _
          ParamArray aspParams() As SqlParameter) As clsDtPOSKitItemExclude
        Using ocPerformance As New modPerformance.TraceObject()
            Dim astrWhere As New List(Of String)
            Dim spParam As SqlParameter
            Dim adrSelection() As clsDrPOSKitItemExclude
            Dim drItem As clsDrPOSKitItemExclude
            Dim dtNewTable As clsDtPOSKitItemExclude
            Try
                dtNewTable = New clsDtPOSKitItemExclude
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
                    ElseIf TypeOf spParam.Value Is Date Then
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
                        spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, _
                        spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, Guid).ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                adrSelection = dtTable.Select(String.Join(" AND ", astrWhere.ToArray))
                If adrSelection IsNot Nothing Then
                    For Each drItem In adrSelection
                        ' ImportRow copies the row's values and row state, so edits to the copies
                        ' do not reach dtTable.
                        dtNewTable.ImportRow(drItem)
                    Next
                End If

            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                ocPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.LookupDataTableFromTable: Error filtering data in table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
            ' Returned after the Try block, so it is reached only when no exception occurred.
            Return dtNewTable
        End Using
    End Function
#End Region

#Region "Parameter functions"
    ''' <summary>
    ''' Key-column parameter typed as UniqueIdentifier, for FillLike, FillLikeSort, the parameter
    ''' Delete overloads or the Lookup functions.
    ''' </summary>
    Friend Shared Function ParamPOSKitItemExcludeID(ByVal guidPOSKitItemExcludeID As Guid) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@POSKitItemExcludeID"
        spParam.SqlDbType = SqlDbType.UniqueIdentifier
        spParam.Value = guidPOSKitItemExcludeID
        Return spParam
    End Function
    ''' <summary>
    ''' A Nullable without a value becomes DBNull.Value. FillLike and Delete then compare
    ''' [POSKitItemID] = NULL, which matches no row under SQL Server's default ANSI_NULLS setting,
    ''' and the Lookup functions reject DBNull.
    ''' </summary>
    Friend Shared Function ParamPOSKitItemID(ByVal guidPOSKitItemID As Nullable(Of Guid)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@POSKitItemID"
        spParam.SqlDbType = SqlDbType.UniqueIdentifier
        If Not guidPOSKitItemID.HasValue() Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = guidPOSKitItemID
        End If
        Return spParam
    End Function
    ''' <summary>
    ''' Nothing becomes DBNull.Value, but an empty string is kept as an empty value. In FillLike a
    ''' String value selects LIKE rather than =.
    ''' </summary>
    Friend Shared Function ParamProductCode(ByVal strProductCode As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ProductCode"
        spParam.SqlDbType = SqlDbType.NVarChar
        If strProductCode Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strProductCode
        End If
        Return spParam
    End Function
    ''' <summary>
    ''' Builds a contains pattern: AB%1 becomes %AB[%]1%, where the brackets make the inner % a
    ''' literal percent sign for LIKE. It is meant for FillLike or FillLikeSort, where a String
    ''' value selects LIKE.
    ''' </summary>
    Friend Shared Function LikeParamProductCode(ByVal strProductCode As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@ProductCode", _
        .SqlDbType = SqlDbType.NVarChar, _
        .Value = "%" & strProductCode.Replace("%", "[%]") & "%"}
    End Function
    ''' <summary>
    ''' Bit parameter; a Nullable without a value becomes DBNull.Value.
    ''' </summary>
    Friend Shared Function ParamPOSKitItemExcludeIsActive(ByVal blnPOSKitItemExcludeIsActive As Nullable(Of Boolean)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@POSKitItemExcludeIsActive"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnPOSKitItemExcludeIsActive.HasValue() Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnPOSKitItemExcludeIsActive
        End If
        Return spParam
    End Function
    ''' <summary>
    ''' Typed as DateTime, so the server rejects values outside that type's range and rounds the
    ''' fraction to its coarser precision. A Nullable without a value becomes DBNull.Value.
    ''' </summary>
    Friend Shared Function ParamPOSKitItemExcludeCreated(ByVal dtPOSKitItemExcludeCreated As Nullable(Of Date)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@POSKitItemExcludeCreated"
        spParam.SqlDbType = SqlDbType.DateTime
        If Not dtPOSKitItemExcludeCreated.HasValue() Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = dtPOSKitItemExcludeCreated
        End If
        Return spParam
    End Function
    ''' <summary>
    ''' Same DBNull rule and DateTime typing as ParamPOSKitItemExcludeCreated.
    ''' </summary>
    Friend Shared Function ParamPOSKitItemExcludeModified(ByVal dtPOSKitItemExcludeModified As Nullable(Of Date)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@POSKitItemExcludeModified"
        spParam.SqlDbType = SqlDbType.DateTime
        If Not dtPOSKitItemExcludeModified.HasValue() Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = dtPOSKitItemExcludeModified
        End If
        Return spParam
    End Function
#End Region

End Class
