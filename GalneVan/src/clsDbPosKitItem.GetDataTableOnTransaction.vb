' Reads rows of the PosKitItem table through a connection and transaction the caller supplies, and
' returns them as one typed row, a typed table or a typed dataset. Every method runs the same
' thirteen-column SELECT and then optionally adds a WHERE clause, an ORDER BY clause or both.
' Filtered variants turn each SqlParameter's name into a column condition, and the whole SELECT
' text is built before the parameters are attached. Sorted variants first pass the caller's ORDER
' BY text through EnsureSafeOrderBy, because that text is concatenated directly into the SQL.
' Every method never commits, rolls back or disposes the connection or transaction it is given.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKitItem

    #Region "GetData Methods"

    '' Reject sort clauses that could carry extra SQL statements or comments
    Private Shared Sub EnsureSafeOrderBy(ByVal strOrderBy As String)
        ' Nothing means "no sort requested", and callers then emit ORDER BY (SELECT NULL). An
        ' empty string is not Nothing, so it still reaches the pattern check below and passes only
        ' if that pattern accepts it.
        If strOrderBy Is Nothing Then Return
        ' Only comma-separated column names, each optionally bracketed or dotted and followed by ASC
        ' or DESC, pass unchanged. For example "[ProductCode] DESC, [PosKitItemQty]" passes
        ' and "[ProductCode] --" is rejected.
        If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' This throw happens inside each caller's Try block, so the caller sees it wrapped as
            ' the InnerException of its ApplicationException rather than as a bare
            ' ArgumentException.
            Throw New System.ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
    End Sub

    #Region "DataRow"

    ''' <summary>
    ''' Returns the first row matching all the given parameters, or Nothing when none match.
    ''' String-valued parameters are compared with LIKE and all other values with =. With no
    ''' parameters there is no WHERE clause, so the result is simply the first row the server
    ''' happens to return. Because the SELECT has no ORDER BY, "first" is not a stable choice when
    ''' several rows match.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                    ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                                                    ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrPosKitItem

        ' The TraceObject scope covers the whole call, including the Return, so it is disposed
        ' after the result is chosen or the exception leaves.
        Using tmrTimer As New TraceObject

            ' Stays Nothing unless Fill produces at least one row. That is how callers tell "not
            ' found" apart from an error, which always throws.
            Dim drReturn As clsDrPosKitItem = Nothing

            Try

                '' GetData of the data from the PosKitItem table
                Dim strSqlCommand As String

                '' Construct the WHERE query
                Dim strWhere As New List(Of String)

                ' The column list matches the other SELECTs in this class, so every method fills
                ' the same clsDtPosKitItem shape. Adding a column means changing every one of
                ' these strings.
                strSqlCommand = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Each parameter name, with its '@' removed, is used directly as a column name in
                ' brackets. So a parameter must be named after a PosKitItem column, for example
                ' @ProductCode. A name that is not a column makes the server reject the query, and
                ' the caller receives an ApplicationException.
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    '' Ensure there is a leading "@"
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    '' Use like for string types and = for all others
                    If TypeOf (spParam.Value) Is String Then
                        ' Trim strips '@' from both ends, so "@ProductCode" becomes "ProductCode".
                        ' With @ProductCode = "AB%" and @PosKitID holding a Guid, the loop yields
                        ' "[ProductCode] LIKE @ProductCode" and "[PosKitID] = @PosKitID". The
                        ' caller supplies any wildcards inside the value itself.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values include DBNull.Value. In that case the condition
                        ' becomes "= NULL", which SQL Server evaluates as unknown under default
                        ' settings, so no row matches.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                '' Was a WhereBuilder passed in?
                If strWhere.Count > 0 Then strSqlCommand &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' add the parameters to the sql object
                    sql.Parameters.AddRange(aspParams)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)
                        ' The typed table supplies the column schema that Fill loads into. Each
                        ' row is cast back to the typed row class below.
                        Using dt As clsDtPosKitItem = New clsDtPosKitItem
                            '' GetData the data
                            da.Fill(dt)

                            '' Take the first matching row
                            If dt.Rows.Count > 0 Then drReturn = CType(dt.Rows(0), clsDrPosKitItem)
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                ' ThreadAbortException is passed to the trace object and then rethrown untouched
                ' by the bare Throw. It is not wrapped, so the runtime's abort handling sees the
                ' original exception type.
                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                ' Every other failure is passed to the trace object before being wrapped. This
                ' covers a bad parameter name, a SQL error, a timeout or a cast failure.
                tmrTimer.Exception(ex)

                ' The original exception is kept as InnerException and its message is appended.
                ' Callers can therefore catch ApplicationException alone and still reach the
                ' SqlException.
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            ' This is reached only when no exception was thrown.
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Looks up a single row by its PosKitItemID. Returns Nothing when no row has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
                                                ByVal guidPosKitItemID As Guid) As clsDrPosKitItem

        Using tmrTimer As New TraceObject

            Dim drReturn As clsDrPosKitItem = Nothing

            ' Every step that can fail sits inside this Try, so failures reach the caller only as
            ' an ApplicationException or a rethrown ThreadAbortException.
            Try

                '' GetData a row of data
                Dim strSql As String
                ' The ID is passed as a parameter rather than concatenated into the SQL, so the
                ' statement text is identical for every ID.
                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Guid value, so the parameter is
                    ' sent as uniqueidentifier.
                    sql.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)
                        Using dt As clsDtPosKitItem = New clsDtPosKitItem
                            '' GetData the data
                            da.Fill(dt)

                            '' Should be one row at most
                            If dt.Rows.Count > 0 Then
                                ' If more than one row came back, only the first would be kept;
                                ' zero rows leaves drReturn as Nothing.
                                drReturn = CType(dt.Rows(0), clsDrPosKitItem)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return drReturn
        End Using
    End Function

    #End Region

    #Region "DataTable"

    #Region "All Rows"

    ''' <summary>
    ''' Returns every row of PosKitItem in whatever order the server produces. It yields an empty
    ''' table, not Nothing, when the table has no rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                  ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDtPosKitItem

        Using tmrTimer As New TraceObject

            ' This is assigned only inside the Try. Every catch path rethrows, so the unassigned
            ' value is never returned.
            Dim dtReturn As clsDtPosKitItem

            Try

                '' GetData all the data
                Dim strSql As String
                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)
                        ' The table is created inside the adapter's Using, but only the adapter is
                        ' disposed here. The filled table is handed to the caller, who then owns
                        ' it.
                        dtReturn = New clsDtPosKitItem
                        '' GetData the data
                        da.Fill(dtReturn)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows sorted by the caller's ORDER BY text. Passing Nothing gives the same rows
    ''' as the unsorted overload, with no defined order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
                                                  ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                  ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDtPosKitItem

        Using tmrTimer As New TraceObject

            Dim dtReturn As clsDtPosKitItem

            Try

                ' Validation runs before any SQL is built. A rejected clause therefore never
                ' reaches the server, and the ArgumentException it raises is wrapped by the Catch
                ' below.
                EnsureSafeOrderBy(strOrderBy)

                '' GetData all the data
                Dim strSql As String
                ' When strOrderBy is Nothing, "(SELECT NULL)" keeps the statement valid T-SQL
                ' while imposing no ordering. The result is "... FROM [PosKitItem] ORDER BY
                ' (SELECT NULL)".
                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)
                        dtReturn = New clsDtPosKitItem
                        '' GetData the data
                        da.Fill(dtReturn)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows where every parameter's column equals that parameter's value. Unlike the
    ''' Like overloads, string values are compared with = as well. Calling it with no parameters
    ''' falls back to all rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                  ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                                                  ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosKitItem

        Using tmrTimer As New TraceObject

            Dim dtReturn As clsDtPosKitItem

            Try

                '' GetData a set of data
                Dim strSqlCommand As String

                '' Construct the WHERE query
                Dim strWhere As New List(Of String)

                ' The WHERE clause is appended to this base text only after the loop below has
                ' checked and collected every condition.
                strSqlCommand = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Conditions are joined with AND, so each added parameter narrows the result. Two
                ' parameters with the same name produce a duplicate condition, and adding both to
                ' the command then fails with an error wrapped below.
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    '' Ensure there is a leading "@"
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For example, @PosKitID and @ProductGrade yield "WHERE [PosKitID] = @PosKitID
                    ' AND [ProductGrade] = @ProductGrade".
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                '' Was a WhereBuilder passed in?
                If strWhere.Count > 0 Then strSqlCommand &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' add the parameters to the sql object
                    sql.Parameters.AddRange(aspParams)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)

                        dtReturn = New clsDtPosKitItem
                        '' GetData the data
                        da.Fill(dtReturn)

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter with the caller's sort. Validation comes first, then WHERE,
    ''' then ORDER BY, because T-SQL requires ORDER BY to follow WHERE.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
                                                  ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                  ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                                                  ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosKitItem

        Using tmrTimer As New TraceObject

            Dim dtReturn As clsDtPosKitItem

            Try

                ' This check runs before the parameter loop, so an invalid sort is rejected even
                ' when the parameters are also bad.
                EnsureSafeOrderBy(strOrderBy)

                '' GetData a set of data
                Dim strSqlCommand As String

                '' Construct the WHERE query
                Dim strWhere As New List(Of String)

                strSqlCommand = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    '' Ensure there is a leading "@"
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The resulting shape is "SELECT ... FROM [PosKitItem] WHERE [PosKitID] =
                    ' @PosKitID ORDER BY [ProductCode]".
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                '' Was a WhereBuilder passed in?
                If strWhere.Count > 0 Then strSqlCommand &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                '' Add the order by at the end
                strSqlCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' add the parameters to the sql object
                    sql.Parameters.AddRange(aspParams)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)

                        ' A fresh typed table is filled on each call. Nothing is cached between
                        ' calls.
                        dtReturn = New clsDtPosKitItem
                        '' GetData the data
                        da.Fill(dtReturn)

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dtReturn
        End Using
    End Function

    #End Region

    #Region "Least Rows"

    ''' <summary>
    ''' Same filter-building as GetDataRowLike, but it returns every matching row rather than only
    ''' the first. String values use LIKE and all others use =.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                    ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                                                    ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosKitItem

        Using tmrTimer As New TraceObject

            Dim dtReturn As clsDtPosKitItem

            Try

                '' GetData a set of data
                Dim strSqlCommand As String

                '' Construct the WHERE query
                Dim strWhere As New List(Of String)

                strSqlCommand = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' The adapter's SqlCommand takes ownership of these SqlParameter objects through
                ' AddRange. A SqlParameter can belong to only one command's parameter collection
                ' at a time, so callers should pass new parameter objects on each call.
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    '' Ensure there is a leading "@"
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    '' Use like for string types and = for all others
                    If TypeOf (spParam.Value) Is String Then
                        ' A string value with no wildcard, such as "AB12", makes LIKE behave like
                        ' =, apart from LIKE's treatment of characters such as '[' and '_' inside
                        ' the value.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Guid, numeric, Boolean and date parameters always take this equality
                        ' branch, because only a String value goes to LIKE.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                '' Was a WhereBuilder passed in?
                If strWhere.Count > 0 Then strSqlCommand &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' add the parameters to the sql object
                    sql.Parameters.AddRange(aspParams)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)

                        dtReturn = New clsDtPosKitItem
                        '' GetData the data
                        da.Fill(dtReturn)

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' The LIKE/equality filter of GetDataTableLike plus a validated ORDER BY. With strOrderBy
    ''' Nothing, the rows come back in no defined order.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                                    ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                    ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                                                    ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosKitItem

        Using tmrTimer As New TraceObject

            Dim dtReturn As clsDtPosKitItem

            Try

                ' The validation is the same as in the other sorted overloads. The ORDER BY text
                ' is the only caller-supplied value that is not sent as a parameter.
                EnsureSafeOrderBy(strOrderBy)

                '' GetData a set of data
                Dim strSqlCommand As String

                '' Construct the WHERE query
                Dim strWhere As New List(Of String)

                strSqlCommand = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    '' Ensure there is a leading "@"
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    '' Use like for string types and = for all others
                    If TypeOf (spParam.Value) Is String Then
                        ' Example: @ProductCode = "AB%" with strOrderBy "[PosKitItemQty] DESC"
                        ' yields "WHERE [ProductCode] LIKE @ProductCode ORDER BY [PosKitItemQty]
                        ' DESC".
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                '' Was a WhereBuilder passed in?
                If strWhere.Count > 0 Then strSqlCommand &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                '' Now add the order by
                strSqlCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' add the parameters to the sql object
                    sql.Parameters.AddRange(aspParams)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)

                        dtReturn = New clsDtPosKitItem
                        '' GetData the data
                        da.Fill(dtReturn)

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dtReturn
        End Using
    End Function

    #End Region

    ''' <summary>
    ''' Returns a typed table holding the rows whose PosKitItemID equals the given Guid. This is the
    ''' table-shaped counterpart of GetDataRow, and it is empty rather than Nothing when no row
    ''' matches.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                  ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
                                                  ByVal guidPosKitItemID As Guid) As clsDtPosKitItem

        Using tmrTimer As New TraceObject

            Dim dtReturn As clsDtPosKitItem

            Try

                '' GetData a row of data
                Dim strSql As String
                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    ' The parameter name must match the @PosKitItemID placeholder in the SQL text
                    ' exactly. The server reports a missing parameter otherwise.
                    sql.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)
                        dtReturn = New clsDtPosKitItem
                        '' GetData the data
                        da.Fill(dtReturn)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' The ID filter plus a validated sort. ORDER BY is placed after the fixed WHERE clause in a
    ''' single string.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
                                                  ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                  ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                                                  ByVal guidPosKitItemID As Guid) As clsDtPosKitItem

        Using tmrTimer As New TraceObject

            Dim dtReturn As clsDtPosKitItem

            Try

                EnsureSafeOrderBy(strOrderBy)

                '' GetData a row of data
                Dim strSql As String
                ' When strOrderBy is Nothing, this becomes "... WHERE [PosKitItemID] =
                ' @PosKitItemID ORDER BY (SELECT NULL)".
                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    sql.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)
                        dtReturn = New clsDtPosKitItem
                        '' GetData the data
                        da.Fill(dtReturn)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dtReturn
        End Using
    End Function

    #End Region

    #Region "DataSet"

    ''' <summary>
    ''' Returns all rows inside the typed dataset rather than a bare table, for callers that need
    ''' the dataset container.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsPosKitItem

        Using tmrTimer As New TraceObject

            Dim dsReturn As clsDsPosKitItem

            Try

                '' GetData all the data
                Dim strSql As String
                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)
                        ' Fill loads the rows into the dataset table named "PosKitItem". That name
                        ' must match the typed dataset's table, or Fill adds a separate untyped
                        ' table instead.
                        dsReturn = New clsDsPosKitItem
                        '' GetData the data
                        da.Fill(dsReturn, "PosKitItem")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' The dataset-returning counterpart of the all-rows GetDataTableSort, with the same
    ''' Nothing-means-unordered rule.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String,
                                                    ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                    ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsPosKitItem

        Using tmrTimer As New TraceObject

            Dim dsReturn As clsDsPosKitItem

            Try

                ' As in every sorted overload, the clause is checked before being concatenated
                ' into the statement below.
                EnsureSafeOrderBy(strOrderBy)

                '' GetData all the data
                Dim strSql As String
                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)
                        ' The rows keep the ORDER BY sequence as they land in the "PosKitItem"
                        ' table.
                        dsReturn = New clsDsPosKitItem
                        '' GetData the data
                        da.Fill(dsReturn, "PosKitItem")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Equality-only filter returning a typed dataset. It builds the same WHERE text as the
    ''' equality GetDataTable overload, and with no parameters it returns all rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                                ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                                                ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPosKitItem

        Using tmrTimer As New TraceObject

            Dim dsReturn As clsDsPosKitItem

            Try

                '' GetData a set of data
                Dim strSqlCommand As String

                '' Construct the WHERE query
                Dim strWhere As New List(Of String)

                strSqlCommand = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    '' Ensure there is a leading "@"
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values are also compared with = here. There is no LIKE variant that
                    ' returns a dataset.
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                '' Was a WhereBuilder passed in?
                If strWhere.Count > 0 Then strSqlCommand &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                '' Establish the sql command connection and transaction context 
                Using sql As New System.Data.SqlClient.SqlCommand(strSqlCommand, scConnection, stTransaction)

                    '' 1 minute timeout
                    sql.CommandTimeout = 60

                    '' add the parameters to the sql object
                    sql.Parameters.AddRange(aspParams)

                    '' Construct adaptor for the data and dataset for the result
                    Using da As New System.Data.SqlClient.SqlDataAdapter(sql)

                        ' The dataset is created only after the command and parameters are ready,
                        ' so a validation failure above never allocates it.
                        dsReturn = New clsDsPosKitItem
                        '' GetData the data
                        da.Fill(dsReturn, "PosKitItem")

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                tmrTimer.Exception(ex)

                Throw

            Catch ex As Exception

                tmrTimer.Exception(ex)

                Throw New System.ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

            ' On success this is the filled dataset, possibly with an empty "PosKitItem" table.
            ' Failures never reach this line because every catch rethrows.
            Return dsReturn
        End Using
    End Function

    #End Region

    #End Region

End Class
