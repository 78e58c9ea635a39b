Imports System.Text.RegularExpressions
Imports GalneVan.clsDbPosKit

Partial Public NotInheritable Class clsDbPosKit

    ''' <summary>
    ''' These are the columns an ORDER BY may name, the same fifteen the SELECT statements below
    ''' return. A column added to those statements cannot be sorted on until it is added here as
    ''' well.
    ''' </summary>
    Private Shared ReadOnly s_asPosKitSortColumns() As String = {"PosKitID", "ProductCode", "PosKitDescription", "PosKitAltDescription", "PosKitStartDate", "PosKitEndDate", "PosKitDateDependent", "PosKitCost", "PosKitAllowInterchange", "PosKitIsActive", "PosKitCreated", "PosKitModified", "PosKitForeColor", "PosKitBackColor", "PosKitSortOrder"}

    '''<summary>
    ''' Returns the ORDER BY list unchanged if it only names columns of the "PosKit" table,
    ''' each optionally followed by ASC or DESC; otherwise throws an ArgumentException.
    '''</summary>
    Private Shared Function CheckedPosKitOrderBy(ByVal strOrderBy As String) As String
        ' A null order-by is treated as an empty string. Splitting an empty string yields one
        ' empty term, which the pattern rejects, because \w+ needs at least one character. So
        ' Nothing, "" or a trailing comma such as "ProductCode," all throw, and every sorting
        ' caller must name at least one column.
        For Each strTerm As String In If(strOrderBy, "").Split(","c)
            ' Each comma-separated term must be a single column name, optionally in brackets and
            ' optionally qualified by PosKit or [PosKit], followed by at most ASC or DESC, in any
            ' letter case. For example, "PosKitSortOrder DESC, [PosKit].[ProductCode]" passes.
            ' "LEN(ProductCode)", "ProductCode COLLATE x" or a term with two names all fail.
            Dim objMatch As Match = Regex.Match(strTerm, "^\s*(?:\[?PosKit\]?\.)?\[?(\w+)\]?(?:\s+(?:ASC|DESC))?\s*$", RegexOptions.IgnoreCase)
            Dim strColumn As String = objMatch.Groups(1).Value
            ' A term passes only when the pattern matches and the captured name is in
            ' s_asPosKitSortColumns. When the match fails, OrElse stops before the lookup, and the
            ' captured group is empty anyway. The lookup ignores case so that it agrees with the
            ' IgnoreCase pattern.
            If Not objMatch.Success OrElse Not Array.Exists(s_asPosKitSortColumns, Function(s) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase)) Then
                ' This is raised inside the callers' Try blocks. Callers of the Get functions
                ' therefore receive it as the InnerException of an ApplicationException, not as an
                ' ArgumentException.
                Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
            End If
        Next
        ' The input comes back exactly as given, with its own spacing, brackets and qualifier.
        ' Once every term has passed, the text placed after ORDER BY is the caller's string.
        Return strOrderBy
    End Function

    '''<summary>
    ''' Returns a DataTable filled with the data from the "PosKit" database table.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause of the SELECT statement that fills the DataTable.</param>
    '''<param name="aspParams">Array of column name / value pair SqlParameters.  
    ''' Multiple pairs are combined with the AND operator.
    ''' </param>
    ''' <returns>A clsDtPosKit containing the fetched data.</returns>
    ''' <remarks>
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataTableSort _
                    (ByVal strOrderBy As String _
                    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                    As clsDtPosKit
        ' This builds an exact-match filter from the parameters, with string values compared by
        ' "=", and then appends the checked ORDER BY.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String
                Dim asWhereClauses As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    ' The column name is taken from the parameter name, so each name must be "@"
                    ' followed by a PosKit column. For example, "@ProductCode" produces
                    ' "[ProductCode] = @ProductCode". Trim("@") strips every leading and trailing
                    ' "@", not just the first one.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next
                ' An empty parameter list adds no WHERE clause, and every row of the table is
                ' returned. With several parameters the clauses are joined with AND, so a row must
                ' satisfy all of them.
                If asWhereClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClauses.ToArray, " AND ")
                End If
                ' The order-by is checked here, before the connection opens, so a bad sort fails
                ' without contacting the database. It is appended after the WHERE clause, which
                ' SQL requires.
                strSQL &= " ORDER BY " & CheckedPosKitOrderBy(strOrderBy)

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        ' A query that runs longer than 60 seconds raises a SqlException, which
                        ' the catch below wraps like any other failure.
                        objCommand.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are added, not copies. A parameter
                        ' already held by one command's collection cannot be added to another, so
                        ' passing the same objects to a later call can fail.
                        objCommand.Parameters.AddRange(aspParams)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataTableSort = New clsDtPosKit
                            ' Fill adds the rows to the typed table. When nothing matches, the
                            ' table is returned empty, never as Nothing.
                            objDataAdapter.Fill(GetDataTableSort)
                        End Using
                    End Using
                    ' The Using block also closes the connection when Open, the command or Fill
                    ' throws. This Close runs only on success.
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' The original exception is kept as InnerException. Only its message is copied
                ' into the new text, so callers that need the SqlException must look at
                ' InnerException.
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataTable: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>
    ''' Returns a DataTable filled with the data from the "PosKit" database table.
    '''</summary>
    '''<param name="aspParams">Array of column name / value pair SqlParameters.  
    ''' Multiple pairs are combined with the AND operator. 
    ''' String values are matched with LIKE; values of other types are matched exactly.
    ''' </param>
    ''' <returns>A clsDtPosKit containing the fetched data.</returns>
    ''' <remarks>
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataTableLike _
                    (ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                    As clsDtPosKit
        ' This uses the same filter rules as GetDataTableLikeSort but adds no ORDER BY, so row
        ' order is whatever SQL Server returns and is not guaranteed.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String
                Dim asWhereClauses As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Only a String value is compared with LIKE, so % and _ inside it act as
                    ' wildcards. For example, "Combo%" passed as @PosKitDescription gives
                    ' "[PosKitDescription] LIKE @PosKitDescription", which matches every
                    ' description that starts with Combo. A string without wildcards behaves as an
                    ' equality test. A DBNull value takes the "=" branch, and "= NULL" matches no
                    ' rows under SQL Server's default null comparison.
                    If TypeOf sp.Value Is String Then
                        asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next
                If asWhereClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClauses.ToArray, " AND ")
                End If

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.AddRange(aspParams)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataTableLike = New clsDtPosKit
                            objDataAdapter.Fill(GetDataTableLike)
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataTable: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '''<summary>
    ''' Returns a DataTable filled with the data from the "PosKit" database table.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause of the SELECT statement that fills the DataTable.</param>
    '''<param name="aspParams">Array of column name / value pair SqlParameters.  
    ''' Multiple pairs are combined with the AND operator. 
    ''' String values are matched with LIKE; values of other types are matched exactly.
    ''' </param>
    ''' <returns>A clsDtPosKit containing the fetched data.</returns>
    ''' <remarks>
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataTableLikeSort _
                    (ByVal strOrderBy As String _
                    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                    As clsDtPosKit
        ' This uses the same LIKE-or-equals filter as GetDataTableLike, with the checked ORDER BY
        ' appended after the WHERE clause.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String
                Dim asWhereClauses As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next
                If asWhereClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClauses.ToArray, " AND ")
                End If
                ' The ORDER BY follows the LIKE or equality clauses built above. The sort check
                ' happens inside the Try, so a bad sort reaches callers wrapped in
                ' ApplicationException.
                strSQL &= " ORDER BY " & CheckedPosKitOrderBy(strOrderBy)

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.AddRange(aspParams)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataTableLikeSort = New clsDtPosKit
                            objDataAdapter.Fill(GetDataTableLikeSort)
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataTable: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataTable filled with the data from the "PosKit" database table.
    '''</summary>
    '''<param name="guidPosKitID">Unique Identifier: Primary key for the record. The "PosKitID" column is of the type "uniqueidentifier".  This is singular part of the primary key.</param>
    '''<returns>A clsDtPosKit containing the fetched data.</returns>
    '''
    '''<remarks>
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataTable _
                    (ByVal guidPosKitID As Guid) _
                    As clsDtPosKit
        ' PosKitID is the only key column, so the returned table holds zero or one row.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] WHERE [PosKitID] = @PosKitID"

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        ' A Guid value makes AddWithValue send a uniqueidentifier parameter, which
                        ' matches the column's type.
                        objCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataTable = New clsDtPosKit
                            objDataAdapter.Fill(GetDataTable)
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataTable: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataTable filled with the data from the "PosKit" database table.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause of the SELECT statement that fills the DataTable.</param>
    '''<param name="guidPosKitID">Unique Identifier: Primary key for the record. The "PosKitID" column is of the type "uniqueidentifier".  This is singular part of the primary key.</param>
    '''<returns>A clsDtPosKit containing the fetched data.</returns>
    '''
    '''<remarks>
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataTableSort _
                    (ByVal strOrderBy As String _
                    , ByVal guidPosKitID As Guid) _
                    As clsDtPosKit
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String

                ' At most one row can come back, so the sort does not change the result. The
                ' order-by is still checked, and a bad one still throws.
                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] WHERE [PosKitID] = @PosKitID ORDER BY " & CheckedPosKitOrderBy(strOrderBy)

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataTableSort = New clsDtPosKit
                            objDataAdapter.Fill(GetDataTableSort)
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataTable: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataSet filled with all rows of the "PosKit" table.
    '''</summary>
    '''<returns>A clsDsPosKit containing the fetched data.</returns>
    '''<remarks>
    ''' The fetched rows are placed in the "PosKit" table of the DataSet.
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataSet() As clsDsPosKit
        ' This returns every row of the table, unfiltered and in no guaranteed order.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataSet = New clsDsPosKit
                            ' The rows go into the DataSet table named "PosKit". That name has to
                            ' match the table defined in clsDsPosKit, otherwise Fill creates a
                            ' separate untyped table under that name.
                            objDataAdapter.Fill(GetDataSet, "PosKit")
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataSet filled with all rows of the "PosKit" table, sorted.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause of the SELECT statement that fills the DataSet.</param>
    '''<returns>A clsDsPosKit containing the fetched data.</returns>
    '''<remarks>
    ''' The fetched rows are placed in the "PosKit" table of the DataSet.
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosKit
        ' This returns every row, like GetDataSet(), ordered by the checked order-by. A null or
        ' empty order-by throws rather than falling back to no sort.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] ORDER BY " & CheckedPosKitOrderBy(strOrderBy)

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataSetSort = New clsDsPosKit
                            objDataAdapter.Fill(GetDataSetSort, "PosKit")
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataSet: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataSet filled with the matching rows of the "PosKit" table.
    '''</summary>
    '''<param name="aspParams">Array of column name / value pair SqlParameters.
    ''' Multiple pairs are combined with the AND operator.
    ''' </param>
    ''' <returns>A clsDsPosKit containing the fetched data.</returns>
    ''' <remarks>
    ''' The fetched rows are placed in the "PosKit" table of the DataSet.
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataSet _
                    (ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                    As clsDsPosKit
        ' This is an equality-only filter. Unlike GetDataSetLike, string values are compared with
        ' "=" too, so % and _ are matched literally.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String
                Dim asWhereClauses As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next
                If asWhereClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClauses.ToArray, " AND ")
                End If

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.AddRange(aspParams)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataSet = New clsDsPosKit
                            objDataAdapter.Fill(GetDataSet, "PosKit")
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataSet: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataSet filled with the matching rows of the "PosKit" table, sorted.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause of the SELECT statement that fills the DataSet.</param>
    '''<param name="aspParams">Array of column name / value pair SqlParameters.
    ''' Multiple pairs are combined with the AND operator.
    ''' </param>
    ''' <returns>A clsDsPosKit containing the fetched data.</returns>
    ''' <remarks>
    ''' The fetched rows are placed in the "PosKit" table of the DataSet.
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataSetSort _
                    (ByVal strOrderBy As String _
                    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                    As clsDsPosKit
        ' This uses the same equality-only filter as GetDataSet with parameters, with the checked
        ' ORDER BY appended after the WHERE clause.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String
                Dim asWhereClauses As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next
                If asWhereClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClauses.ToArray, " AND ")
                End If
                ' The WHERE clause must already be complete here, because the ORDER BY has to come
                ' after it.
                strSQL &= " ORDER BY " & CheckedPosKitOrderBy(strOrderBy)

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.AddRange(aspParams)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataSetSort = New clsDsPosKit
                            objDataAdapter.Fill(GetDataSetSort, "PosKit")
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataSet: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataSet filled with the matching rows of the "PosKit" table.
    '''</summary>
    '''<param name="aspParams">Array of column name / value pair SqlParameters.  
    ''' Multiple pairs are combined with the AND operator. 
    ''' String values are matched with LIKE; values of other types are matched exactly.
    ''' </param>
    ''' <returns>A clsDsPosKit containing the fetched data.</returns>
    ''' <remarks>
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataSetLike _
                    (ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                    As clsDsPosKit
        ' String values use LIKE and all other values use "=", following the same rules as
        ' GetDataTableLike. Rows land in the DataSet's "PosKit" table.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String
                Dim asWhereClauses As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next
                If asWhereClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClauses.ToArray, " AND ")
                End If

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.AddRange(aspParams)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataSetLike = New clsDsPosKit
                            objDataAdapter.Fill(GetDataSetLike, "PosKit")
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataSet: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataSet filled with the matching rows of the "PosKit" table, sorted.
    '''</summary>
    '''<param name="strOrderBy">The ORDER BY clause of the SELECT statement that fills the DataSet.</param>
    '''<param name="aspParams">Array of column name / value pair SqlParameters.  
    ''' Multiple pairs are combined with the AND operator. 
    ''' String values are matched with LIKE; values of other types are matched exactly.
    ''' </param>
    ''' <returns>A clsDsPosKit containing the fetched data.</returns>
    ''' <remarks>
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataSetLikeSort _
                    (ByVal strOrderBy As String _
                    , ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                    As clsDsPosKit
        ' This combines the LIKE-or-equals filter with the checked ORDER BY. An invalid sort
        ' throws before any connection is opened.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String
                Dim asWhereClauses As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        asWhereClauses.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next
                If asWhereClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClauses.ToArray, " AND ")
                End If
                ' The ORDER BY is placed after the complete WHERE clause. The order-by text is
                ' checked against s_asPosKitSortColumns before any connection work begins.
                strSQL &= " ORDER BY " & CheckedPosKitOrderBy(strOrderBy)

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.AddRange(aspParams)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataSetLikeSort = New clsDsPosKit
                            objDataAdapter.Fill(GetDataSetLikeSort, "PosKit")
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataSet: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a DataSet filled with the "PosKit" row for the given primary key.
    '''</summary>
    '''<param name="guidPosKitID">Unique Identifier: Primary key for the record. The "PosKitID" column is of the type "uniqueidentifier".  This is singular part of the primary key.</param>
    '''<returns>A clsDsPosKit containing the fetched data.</returns>
    '''<remarks>
    ''' The fetched rows are placed in the "PosKit" table of the DataSet.
    ''' If the connection fails or the SELECT statement fails,
    ''' this method throws an exception.
    ''' </remarks>
    Friend Shared Function GetDataSet _
                        (ByVal guidPosKitID As Guid) _
                        As clsDsPosKit
        ' This is a primary-key lookup, so the DataSet's "PosKit" table ends up with zero or one
        ' row.
        Using objTraceObject = New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] WHERE [PosKitID] = @PosKitID"

                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlClient.SqlCommand _
                                (strSQL, objConnection)
                        objCommand.CommandTimeout = 60
                        ' The Guid is passed as a parameter and never placed in the SQL text, so
                        ' the statement text is the same for every key.
                        objCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                        Using objDataAdapter As New SqlClient.SqlDataAdapter _
                                    (objCommand)
                            GetDataSet = New clsDsPosKit
                            objDataAdapter.Fill(GetDataSet, "PosKit")
                        End Using
                    End Using
                    objConnection.Close()
                End Using
            Catch ThreadEx As Threading.ThreadAbortException
                objTraceObject.Exception(ThreadEx)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException _
                        ("clsDbPosKit.GetDataSet: Error retrieving data from table " & _
                         """PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
