Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductCategory

#Region "Read Functions"

#Region "  Read One Row  "

    ''' <summary>
    ''' Reads one row from table <c>ProductCategory</c> into a <c>clsDrProductCategory</c> 
    ''' object by executing SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup]
    '''   FROM ProductCategory
    '''   WHERE <c>aspParams</c>
    ''' </summary>
    ''' <param name="aspParams">Parameters used to create the WHERE clause, may be empty for no WHERE clause</param>
    ''' <returns>The <c>clsDrProductCategory</c> object, will be Nothing if not found</returns>
    ''' <remarks>WHERE clause joins parameters on AND</remarks>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams As SqlParameter()) As clsDrProductCategory
        ' The trace object wraps the whole body, so its timing ends on every exit path, whether a
        ' normal return or an exception.
        Using otiming As New modPerformance.TraceObject()
            ' Stays Nothing unless a row is found, which is how the caller learns that nothing
            ' matched.
            Dim odr As clsDrProductCategory = Nothing
            Try
                Dim strSql As String
                Dim osp As SqlParameter
                '   Create collection of WHERE clause expressions
                Dim astrWhere As New Generic.List(Of String)
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
                '   Create WHERE clause from parameters
                For Each osp In aspParams
                    '   Each parameter must be named after the fields in the form "@fldSOMENAME"
                    If Not osp.ParameterName.StartsWith("@") Then
                        ' This check runs inside the Try, so the Catch below catches it and wraps
                        ' it again in the table-level ApplicationException, with this one as
                        ' InnerException. No connection has been opened when it fires.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & osp.ParameterName)
                    End If
                    ' The column name is the parameter name with every leading and trailing '@'
                    ' trimmed, and the untrimmed name is the placeholder. For example,
                    ' "@fldProductCategoryActive" yields "[fldProductCategoryActive] =
                    ' @fldProductCategoryActive". The name must therefore match a column of
                    ' ProductCategory exactly.
                    astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] = " & osp.ParameterName)
                Next osp
                If astrWhere.Count > 0 Then
                    ' Terms are joined with AND, so a row must satisfy every parameter. With no
                    ' parameters no WHERE is added, and the query covers the whole table.
                    strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' Each call opens its own connection from g_strConnectionString and releases it
                ' before returning. No connection is held between calls.
                Using ocn As New SqlConnection(g_strConnectionString)
                    ' The connection is opened here rather than left to Fill. Fill leaves an
                    ' already open connection open, so Close or End Using must release it.
                    ocn.Open()
                    ' The caller's SqlParameter objects are added to this command's collection
                    ' below. An SqlParameter can belong to only one parameter collection at a
                    ' time, so each call needs its own parameter objects.
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ' This is 60 seconds, twice the SqlCommand default of 30. A timeout
                        ' surfaces as the wrapped ApplicationException.
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddRange(aspParams)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load record
                            Using odt As New clsDtProductCategory
                                oda.Fill(odt)
                                ' Only the first row read is kept, and any further matching rows
                                ' are dropped. The SELECT has no ORDER BY, so when several rows
                                ' match, which one comes back is not fixed.
                                If odt.Rows.Count > 0 Then
                                    ' The cast relies on clsDtProductCategory creating its rows as
                                    ' clsDrProductCategory. The returned row still belongs to odt.
                                    odr = CType(odt.Rows(0), clsDrProductCategory)
                                End If
                            End Using
                        End Using
                    End Using
                    ' On success this closes the connection before End Using. On an exception End
                    ' Using still disposes and closes it.
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught on its own so it is logged and rethrown unchanged
                ' rather than wrapped. The runtime re-raises it at the end of any catch block in
                ' any case.
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                ' Every other failure reaches the caller as an ApplicationException, including
                ' SqlException, a command timeout and the missing '@' check above. The original
                ' exception is in InnerException, so callers that catch SqlException directly will
                ' not see it.
                Throw New ApplicationException("clsDbProductCategory.GetDataRow: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
            Return odr
        End Using
    End Function

    ''' <summary>
    ''' Reads one row, using a LIKE comparison for string columns (including TEXT), 
    ''' from table <c>ProductCategory</c> into a <c>clsDrProductCategory</c> object by executing SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup]
    '''   FROM ProductCategory
    '''   WHERE <c>aspParams</c>
    ''' </summary>
    ''' <param name="aspParams">Parameters used to create the WHERE clause, may be empty for no WHERE clause</param>
    ''' <returns>The <c>clsDrProductCategory</c> object, will be Nothing if not found</returns>
    ''' <remarks>WHERE clause joins parameters on AND, uses LIKE comparison for string params</remarks>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams As SqlParameter()) As clsDrProductCategory
        Using otiming As New modPerformance.TraceObject()
            Dim odr As clsDrProductCategory = Nothing
            Try
                Dim strSql As String
                Dim osp As SqlParameter
                '   Create collection of WHERE clause expressions
                Dim astrWhere As New Generic.List(Of String)
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
                '   Create WHERE clause from parameters
                For Each osp In aspParams
                    '   Each parameter must be named after the fields in the form "@fldSOMENAME"
                    If Not osp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & osp.ParameterName)
                    End If
                    '   Use LIKE comparison for string columns
                    If TypeOf osp.Value Is String Then
                        ' LIKE only widens the match if the caller puts wildcards in the value. A
                        ' value of "Bev%" gives "[fldProductCategoryDescription] LIKE
                        ' @fldProductCategoryDescription" and matches descriptions starting with
                        ' "Bev". Plain "Bev" behaves much like equality. The characters %, _ and [
                        ' inside the value act as wildcards, not literals.
                        astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] LIKE " & osp.ParameterName)
                    Else
                        '   Use = comparison for non-string columns
                        astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] = " & osp.ParameterName)
                    End If
                Next osp
                If astrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddRange(aspParams)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load record
                            Using odt As New clsDtProductCategory
                                oda.Fill(odt)
                                If odt.Rows.Count > 0 Then
                                    ' As in GetDataRow, only the first row is kept, and without
                                    ' ORDER BY which one is not fixed. LIKE filters make several
                                    ' matches more likely.
                                    odr = CType(odt.Rows(0), clsDrProductCategory)
                                End If
                            End Using
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataRow: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
            Return odr
        End Using
    End Function

    ''' <summary>
    ''' Reads one row by Primary Key from table <c>ProductCategory</c> 
    ''' into a <c>clsDrProductCategory</c> object by executing SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   WHERE [fldProductCategoryID] = lngfldProductCategoryID
    ''' </summary>
    ''' <param name="lngfldProductCategoryID">Parameter value matched to column [fldProductCategoryID] in the table</param>
    ''' <returns>The <c>clsDrProductCategory</c> object, will be Nothing if not found</returns>
    Friend Shared Function GetDataRow(ByVal lngfldProductCategoryID As Int64) As clsDrProductCategory
        Using otiming As New modPerformance.TraceObject()
            Dim odr As clsDrProductCategory = Nothing
            Try
                Dim strSql As String
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load record
                            Using odt As New clsDtProductCategory
                                oda.Fill(odt)
                                If odt.Rows.Count > 0 Then
                                    odr = CType(odt.Rows(0), clsDrProductCategory)
                                End If
                            End Using
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataRow: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
            Return odr
        End Using
    End Function
#End Region

#Region "  Read Multi Rows  "
    ''' <summary>
    ''' Executes SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    ''' and returns a <c>clsDtProductCategory</c> object.
    ''' </summary>
    ''' <returns><c>clsDtProductCategory</c> object</returns>
    Friend Shared Function GetDataTable() As clsDtProductCategory
        ' With no filter and no ORDER BY, the table holds every row in an order SQL Server does
        ' not guarantee.
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataTable = New clsDtProductCategory
                            oda.Fill(GetDataTable)
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Executes SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   ORDER BY <c>strOrderBy</c>
    ''' and returns a <c>clsDtProductCategory</c> object.
    ''' </summary>
    ''' <returns><c>clsDtProductCategory</c> object</returns>
    ''' <remarks>SQL ORDER BY clause will include the strOrderBy value
    ''' dynamically inserted into the SQL statement. The caller MUST ensure
    ''' that only valid SQL order by expressions make it into the parameter
    ''' value. (Typically, the incoming value would be provided by the
    ''' presentation code.)</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtProductCategory
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataTableSort = New clsDtProductCategory
                            oda.Fill(GetDataTableSort)
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Executes SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   WHERE <c>aspParams</c>
    ''' and returns a <c>clsDtProductCategory</c> object.
    ''' </summary>
    ''' <param name="aspParams">Parameters used to create the WHERE clause, may be empty for no WHERE clause</param>
    ''' <returns><c>clsDtProductCategory</c> object</returns>
    ''' <remarks>WHERE clause joins parameters on AND</remarks>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams As SqlParameter()) As clsDtProductCategory
        ' Passing no parameters gives the same result as GetDataTable(). Each parameter adds an
        ' equality term, so string values must match exactly here, unlike GetDataTableLike.
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim osp As SqlParameter
                '   Create collection of WHERE clause expressions
                Dim astrWhere As New Generic.List(Of String)
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
                '   Create WHERE clause from parameters
                For Each osp In aspParams
                    '   Each parameter must be named after the fields in the form "@fldSOMENAME"
                    If Not osp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & osp.ParameterName)
                    End If
                    astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] = " & osp.ParameterName)
                Next osp
                If astrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddRange(aspParams)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataTable = New clsDtProductCategory
                            oda.Fill(GetDataTable)
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Executes SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   WHERE <c>aspParams</c> 
    '''   ORDER BY <c>strOrderBy</c>
    ''' and 
    ''' returns a <c>clsDtProductCategory</c> object
    ''' </summary>
    ''' <returns><c>clsDtProductCategory</c> object</returns>
    ''' <param name="aspParams">Parameters used to create the WHERE clause, may be empty for no WHERE clause</param>
    ''' <param name="strOrderBy">SQL ORDER BY expression to sort the results, may be the column names, constants, or expressions</param>
    ''' <remarks>SQL WHERE clause joins parameters on AND, 
    ''' SQL ORDER BY clause will include the strOrderBy value
    ''' dynamically inserted into the SQL statement. The caller MUST ensure
    ''' that only valid SQL order by expressions make it into the parameter
    ''' value.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                                      ByVal ParamArray aspParams As SqlParameter()) _
                                               As clsDtProductCategory
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim osp As SqlParameter
                '   Create collection of WHERE clause expressions
                Dim astrWhere As New Generic.List(Of String)
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
                '   Create WHERE clause from parameters
                For Each osp In aspParams
                    '   Each parameter must be named after the fields in the form "@fldSOMENAME"
                    If Not osp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & osp.ParameterName)
                    End If
                    astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] = " & osp.ParameterName)
                Next osp
                If astrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE, so this append has to stay after the WHERE step.
                ' strOrderBy is the first argument because a ParamArray must be last. For example,
                ' "[ProductCategorySortOrder]" with one filter gives "... WHERE
                ' [fldProductCategoryActive] = @fldProductCategoryActive ORDER BY
                ' [ProductCategorySortOrder]".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddRange(aspParams)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataTableSort = New clsDtProductCategory
                            oda.Fill(GetDataTableSort)
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Executes SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   WHERE <c>aspParams</c>
    ''' and returns a <c>clsDtProductCategory</c> object.
    ''' </summary>
    ''' <param name="aspParams">Parameters used to create the WHERE clause, may be empty for no WHERE clause</param>
    ''' <returns><c>clsDtProductCategory</c> object</returns>
    ''' <remarks>WHERE clause joins parameters on AND, uses LIKE comparison for string params</remarks>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams As SqlParameter()) As clsDtProductCategory
        ' A mix of parameters is allowed: string values use LIKE and all others use =, joined with
        ' AND.
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim osp As SqlParameter
                '   Create collection of WHERE clause expressions
                Dim astrWhere As New Generic.List(Of String)
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
                '   Create WHERE clause from parameters
                For Each osp In aspParams
                    '   Each parameter must be named after the fields in the form "@fldSOMENAME"
                    If Not osp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & osp.ParameterName)
                    End If
                    '   Use LIKE comparison for string columns
                    If TypeOf osp.Value Is String Then
                        ' Same rule as in GetDataRowLike: wildcards must be in the value itself,
                        ' and only a String Value selects LIKE.
                        astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] LIKE " & osp.ParameterName)
                    Else
                        '   Use = comparison for non-string columns
                        astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] = " & osp.ParameterName)
                    End If
                Next osp
                If astrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddRange(aspParams)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataTableLike = New clsDtProductCategory
                            oda.Fill(GetDataTableLike)
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Executes SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   WHERE <c>aspParams</c>
    '''   ORDER BY <c>strOrderBy</c>
    ''' and 
    ''' returns a <c>clsDtProductCategory</c> object
    ''' </summary>
    ''' <returns><c>clsDtProductCategory</c> object</returns>
    ''' <param name="aspParams">Parameters used to create the WHERE clause, may be empty for no WHERE clause</param>
    ''' <param name="strOrderBy">SQL ORDER BY expression to sort the results, may be the column names, constants, or expressions</param>
    ''' <remarks>WHERE clause joins parameters on AND, uses LIKE comparison for string params
    ''' SQL ORDER BY clause will include the strOrderBy value
    ''' dynamically inserted into the SQL statement. The caller MUST ensure
    ''' that only valid SQL order by expressions make it into the parameter
    ''' value.</remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                                          ByVal ParamArray aspParams As SqlParameter()) _
                                                   As clsDtProductCategory
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim osp As SqlParameter
                '   Create collection of WHERE clause expressions
                Dim astrWhere As New Generic.List(Of String)
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
                '   Create WHERE clause from parameters
                For Each osp In aspParams
                    '   Each parameter must be named after the fields in the form "@fldSOMENAME"
                    If Not osp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & osp.ParameterName)
                    End If
                    '   Use LIKE comparison for string columns
                    If TypeOf osp.Value Is String Then
                        ' Same rule as in GetDataRowLike: wildcards must be in the value itself,
                        ' and only a String Value selects LIKE.
                        astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] LIKE " & osp.ParameterName)
                    Else
                        '   Use = comparison for non-string columns
                        astrWhere.Add("[" & osp.ParameterName.Trim("@"c) & "] = " & osp.ParameterName)
                    End If
                Next osp
                If astrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' ORDER BY must follow the WHERE clause built above, so this append must stay
                ' after it.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddRange(aspParams)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataTableLikeSort = New clsDtProductCategory
                            oda.Fill(GetDataTableLikeSort)
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Executes SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   WHERE [fldProductCategoryID] = lngfldProductCategoryID
    ''' and returns a <c>clsDtProductCategory</c> object.
    ''' </summary>
    ''' <returns><c>clsDtProductCategory</c> object</returns>
    Friend Shared Function GetDataTable(ByVal lngfldProductCategoryID As Int64) As clsDtProductCategory
        ' This filters on the id but returns a table, which is empty when no row has that id.
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataTable = New clsDtProductCategory
                            oda.Fill(GetDataTable)
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Executes SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   WHERE [fldProductCategoryID] = lngfldProductCategoryID
    '''   ORDER BY <c>strOrderBy</c>
    ''' and returns a <c>clsDtProductCategory</c> object.
    ''' </summary>
    ''' <returns><c>clsDtProductCategory</c> object</returns>
    ''' <remarks>SQL ORDER BY clause will include the strOrderBy value
    ''' dynamically inserted into the SQL statement. The caller MUST ensure
    ''' that only valid SQL order by expressions make it into the parameter
    ''' value. (Typically, the incoming value would be provided by the
    ''' presentation code.)</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                                      ByVal lngfldProductCategoryID As Int64) As clsDtProductCategory
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        '   Load criteria
                        ocmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataTableSort = New clsDtProductCategory
                            oda.Fill(GetDataTableSort)
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataTable: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region "  Read Data Set  "
    ''' <summary>
    ''' Reads all rows in table <c>ProductCategory</c> 
    ''' into a <c>clsDsProductCategory</c> by executing SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    ''' </summary>
    ''' <returns>The <c>clsDsProductCategory</c> object, will be empty if no rows found</returns>
    Friend Shared Function GetDataSet() As clsDsProductCategory
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataSet = New clsDsProductCategory
                            ' The source table name decides where Fill puts the rows. If the
                            ' dataset holds a table named "ProductCategory", Fill loads it;
                            ' otherwise Fill adds a new plain DataTable of that name.
                            oda.Fill(GetDataSet, "ProductCategory")
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads all rows in table <c>ProductCategory</c> 
    ''' into a <c>clsDsProductCategory</c> by executing SQL:
    '''   SELECT 
    '''     [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] 
    '''   FROM ProductCategory
    '''   ORDER BY <c>strOrderBy</c>
    ''' </summary>
    ''' <returns>The <c>clsDsProductCategory</c> object, will be empty if no rows found</returns>
    ''' <remarks>SQL ORDER BY clause will include the strOrderBy value
    ''' dynamically inserted into the SQL statement. The caller MUST ensure
    ''' that only valid SQL order by expressions make it into the parameter
    ''' value. (Typically, the incoming value would be provided by the
    ''' presentation code.)</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsProductCategory
        Using otiming As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                '   Build the SQL SELECT statement
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocn As New SqlConnection(g_strConnectionString)
                    ocn.Open()
                    Using ocmd As New SqlCommand(strSql, ocn)
                        ocmd.CommandTimeout = 60
                        Using oda As New SqlDataAdapter(ocmd)
                            '   Load table
                            GetDataSetSort = New clsDsProductCategory
                            ' Same as GetDataSet: the name "ProductCategory" picks which of the
                            ' dataset's tables receives the rows. The sort order from the query is
                            ' the order in which rows are added.
                            oda.Fill(GetDataSetSort, "ProductCategory")
                        End Using
                    End Using
                    ocn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                otiming.Exception(ex)
                Throw
            Catch ex As Exception
                otiming.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#End Region


End Class
