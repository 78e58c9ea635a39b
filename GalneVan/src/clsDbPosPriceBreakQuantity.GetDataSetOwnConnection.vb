' Reads rows of the PosPriceBreakQuantity table into typed tables and data sets: each method
' builds a SELECT of the same five columns, runs it on its own connection opened from
' g_strConnectionString, and fills a new clsDtPosPriceBreakQuantity or clsDsPosPriceBreakQuantity.
' The overloads differ only in how the WHERE and ORDER BY clauses are formed: none, a single
' PriceBreakQuantityID, or one predicate per caller-supplied SqlParameter whose name doubles as
' the column name. The Like variants turn string-valued parameters into LIKE tests, and the Sort
' variants append a caller-supplied ORDER BY list. The methods share no state besides the global
' connection string and may be called in any order. Every failure is passed to a TraceObject and
' then rethrown, with ThreadAbortException left as is and anything else wrapped in an
' ApplicationException naming the method and table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPriceBreakQuantity

    ''' <summary>
    ''' Filters by any number of parameters, using LIKE for string values and equality otherwise,
    ''' then sorts; returns a typed DataTable rather than a data set.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPriceBreakQuantity
        ' The Using encloses the whole Try, so otpEnter is disposed on every exit path, including
        ' both rethrows in the Catch blocks.
        Using otpEnter As New TraceObject
            Dim dtPosPriceBreakQuantity As clsDtPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String
                ' Collects one predicate per parameter; the predicates are ANDed together below.
                Dim colstrQueryParams As New List(Of String)
                strQuery = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                ' With an empty ParamArray the loop adds nothing, no WHERE clause is emitted and
                ' every row in the table is returned.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' Names are checked before any connection is opened, so a bad name fails
                    ' without a database round trip; because the check sits inside the Try, the
                    ' caller receives it wrapped by the Catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' For a parameter named "@BreakQuantity" with value "5%", this yields
                        ' "[BreakQuantity] LIKE @BreakQuantity". The caller must put any wildcards
                        ' in the value, because the code adds none, and the name without '@' must
                        ' be a real column or the server rejects the query.
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A DBNull value produces "[Col] = @Col", which under SQL Server's default
                        ' ANSI_NULLS setting matches no rows rather than the null ones.
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If colstrQueryParams.Count > 0 Then
                    ' With "@PriceBreakID" and "@Active" the query ends "WHERE [PriceBreakID] =
                    ' @PriceBreakID AND [Active] = @Active", with the predicates in the order the
                    ' parameters were passed.
                    strQuery &= " WHERE " & Join(colstrQueryParams.ToArray, " AND ")
                End If
                ' strOrderBy is appended verbatim and must be a complete ORDER BY list, such as
                ' "[BreakQuantity] ASC".
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Each call opens and disposes its own connection, so no transaction or connection
                ' state carries over between calls.
                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    ' The caller's SqlParameter objects are attached directly to this command;
                    ' ADO.NET lets a parameter belong to only one collection, so each call needs
                    ' freshly created parameter instances.
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        ' Sixty seconds, double the SqlCommand default of 30.
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddRange(aspParams)

                        ' Fill DataTable
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            ' The result object is created only after the connection has opened,
                            ' so a failed open never hands back a half-built table.
                            dtPosPriceBreakQuantity = New clsDtPosPriceBreakQuantity
                            ' A query that matches nothing leaves the table empty; that is not
                            ' treated as an error.
                            daCloud.Fill(dtPosPriceBreakQuantity)
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown with a bare Throw, so they keep their type
                ' and stack and are not turned into ApplicationException.
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                ' Any other failure, including the parameter-name check above, a bad column name
                ' or a timeout, is logged first and then wrapped with the original as
                ' InnerException.
                otpEnter.Exception(eApp)
                ' This message shares the "GetDataTable" prefix with the other DataTable methods,
                ' so log text alone does not show which overload failed.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            ' Reached only after Fill completes, because every failure path above throws, so the
            ' variable is always assigned here.
            Return dtPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Returns the rows whose PriceBreakQuantityID equals the given Guid; an unknown Guid,
    ''' Guid.Empty included, yields an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidPriceBreakQuantityID As Guid) As clsDtPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dtPosPriceBreakQuantity As clsDtPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        ' The same 60-second timeout is used by every query in this class.
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

                        ' Fill DataTable
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            ' The typed table is created inside the adapter scope and filled from
                            ' the single parameterised query.
                            dtPosPriceBreakQuantity = New clsDtPosPriceBreakQuantity
                            ' Row order is whatever the server returns, since this overload has no
                            ' ORDER BY.
                            daCloud.Fill(dtPosPriceBreakQuantity)
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dtPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Same lookup as GetDataTable(Guid), but with strOrderBy appended verbatim after the WHERE
    ''' clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPriceBreakQuantityID As Guid) As clsDtPosPriceBreakQuantity
        ' Unlike GetDataTable(Guid), an empty or Nothing strOrderBy is not omitted but replaced
        ' with "(SELECT NULL)", which SQL Server accepts as an ORDER BY that imposes no order.
        Using otpEnter As New TraceObject
            Dim dtPosPriceBreakQuantity As clsDtPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        ' The parameter is added through AddWithValue, so a Guid is inferred as
                        ' uniqueidentifier and no caller-owned parameter object is attached.
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

                        ' Fill DataTable
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            ' The result is built only once the connection and command exist;
                            ' failures before this point leave nothing to return and go to the
                            ' Catch.
                            dtPosPriceBreakQuantity = New clsDtPosPriceBreakQuantity
                            daCloud.Fill(dtPosPriceBreakQuantity)
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' Reports the "GetDataTable" prefix like its unsorted sibling.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dtPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Returns every row of the table with no filter and no ordering, loaded into a typed data set.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        ' Sixty seconds; a full-table read is the query most likely to need it.
                        cmCloud.CommandTimeout = 60

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' The source table name "PosPriceBreakQuantity" tells Fill which
                            ' DataTable in the data set receives the rows.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' The message carries the "GetDataSet" prefix, which the other data-set overloads
                ' below also use.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Returns all rows, ordered by strOrderBy, which is appended verbatim.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosPriceBreakQuantity
        ' The Using around the Try disposes otpEnter whether this method returns or throws.
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        cmCloud.CommandTimeout = 60

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' Rows are loaded into the table named "PosPriceBreakQuantity" in the
                            ' order the ORDER BY produced.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Filters by parameters using equality only, even for string values; GetDataSetLike is the
    ''' variant that switches strings to LIKE.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String
                Dim colstrQueryParams As New List(Of String)
                strQuery = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                ' With no parameters this builds no WHERE clause and behaves like GetDataSet().
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' A name without a leading '@' aborts the whole call; no partial query runs.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name, so "@PriceBreakID" becomes
                        ' "[PriceBreakID] = @PriceBreakID".
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If colstrQueryParams.Count > 0 Then
                    ' Predicates are joined with AND only; no OR combination is possible through
                    ' this method.
                    strQuery &= " WHERE " & Join(colstrQueryParams.ToArray, " AND ")
                End If

                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        ' The caller's parameters are attached below, after the SQL text is fixed,
                        ' so each name in the text must match exactly one attached parameter.
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddRange(aspParams)

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' An unmatched filter leaves the PosPriceBreakQuantity table in the
                            ' data set present but empty.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' Wrapping hides the SqlException type from callers, so they must inspect
                ' InnerException to tell a bad column name from a connection failure.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Combines equality filtering on every parameter with caller-supplied ordering, returning a
    ''' data set.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String
                Dim colstrQueryParams As New List(Of String)
                strQuery = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' Validation happens before any part of strOrderBy is used, so a bad name
                    ' fails regardless of the sort text.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' String values are compared with "=" here, not LIKE, so "%" in a value is
                        ' matched as a literal character.
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If colstrQueryParams.Count > 0 Then
                    strQuery &= " WHERE " & Join(colstrQueryParams.ToArray, " AND ")
                End If
                ' The ORDER BY must follow the WHERE clause, so it is appended only after the
                ' predicates have been joined.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        ' Same 60-second limit as the other queries.
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddRange(aspParams)

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' Fill keeps the server's ordering when it adds rows to the named
                            ' table.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' Shares the "GetDataSet" prefix used by all the data-set overloads.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Same filtering as GetDataTableLikeSort, without ordering, returning a data set.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String
                Dim colstrQueryParams As New List(Of String)
                strQuery = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The check runs per parameter in order, so the first bad name is the one
                    ' reported.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' A string value "10%" on "@BreakQuantity" gives "[BreakQuantity] LIKE
                        ' @BreakQuantity"; without wildcards LIKE acts as an exact match, apart
                        ' from pattern characters such as "_" or "[" in the value.
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Guid, numeric, Boolean, Nothing and DBNull values all fall to equality.
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If colstrQueryParams.Count > 0 Then
                    ' Mixed filters are allowed: a LIKE predicate and an equality predicate can be
                    ' ANDed in the same query.
                    strQuery &= " WHERE " & Join(colstrQueryParams.ToArray, " AND ")
                End If

                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddRange(aspParams)

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' Without an ORDER BY, callers should not rely on the row order in the
                            ' filled table.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' Logged before wrapping, so the trace records the original exception and not only
                ' the wrapper.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' LIKE filtering for string values, equality otherwise, plus ordering; the data-set
    ''' counterpart of GetDataTableLikeSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String
                Dim colstrQueryParams As New List(Of String)
                strQuery = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' Choosing LIKE depends only on the value's runtime type, so the same
                        ' parameter name may give LIKE in one call and "=" in another.
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If colstrQueryParams.Count > 0 Then
                    strQuery &= " WHERE " & Join(colstrQueryParams.ToArray, " AND ")
                End If
                ' Appended after the optional WHERE; with no parameters and no sort text the query
                ' ends "FROM [PosPriceBreakQuantity] ORDER BY (SELECT NULL)".
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddRange(aspParams)

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' Rows go into the "PosPriceBreakQuantity" table of a new typed data
                            ' set on every call; nothing is merged with earlier results.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' Shares the "GetDataSet" message prefix with the other data-set overloads.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Data-set form of GetDataTable(Guid): the same single-key query, with results loaded into the
    ''' named table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidPriceBreakQuantityID As Guid) As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' An unknown key leaves the named table empty instead of throwing.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' The "GetDataSet" prefix here matches the unsorted data-set overloads.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function


    ''' <summary>
    ''' Single-key lookup with ordering; strOrderBy is the only caller text concatenated into the
    ''' SQL.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPriceBreakQuantityID As Guid) As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' Rows are loaded into the named table in the order the ORDER BY
                            ' produced.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' Uses the same message prefix as the other data-set overloads.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet(Guid) and returns the same typed data set; only the error
    ''' message prefix differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal guidPriceBreakQuantityID As Guid) As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' The caller reads the record, if any, from the
                            ' "PosPriceBreakQuantity" table of the returned data set.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' The "GetRecord" prefix lets logs tell this path apart from the matching
                ' GetDataSet overload.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            Return dsPosPriceBreakQuantity
        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality-only WHERE clause as GetDataSet(ParamArray); despite the name,
    ''' nothing limits the result to one row, and with no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPriceBreakQuantity
        Using otpEnter As New TraceObject
            Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity
            Try
                ' Generate SQL query
                Dim strQuery As String
                Dim colstrQueryParams As New List(Of String)
                strQuery = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' As in every filtered overload, an unprefixed name aborts the call before the
                    ' database is contacted.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Strings are matched with "=", so a value such as "5%" only matches that
                        ' literal text.
                        colstrQueryParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If colstrQueryParams.Count > 0 Then
                    ' Each parameter narrows the result further, because predicates are joined
                    ' only with AND.
                    strQuery &= " WHERE " & Join(colstrQueryParams.ToArray, " AND ")
                End If

                Using cnCloud As New SqlConnection(g_strConnectionString)
                    cnCloud.Open()
                    Using cmCloud As New SqlCommand(strQuery, cnCloud)
                        ' Same 60-second limit; parameters are attached next, after the SQL text
                        ' is complete.
                        cmCloud.CommandTimeout = 60

                        ' Add parameters to SQL command
                        cmCloud.Parameters.AddRange(aspParams)

                        ' Fill DataSet
                        Using daCloud As New SqlDataAdapter(cmCloud)
                            dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
                            ' Several matching rows all land in the named table; callers wanting
                            ' one record must pick it themselves.
                            daCloud.Fill(dsPosPriceBreakQuantity, "PosPriceBreakQuantity")
                        End Using
                    End Using
                    cnCloud.Close()
                End Using

            Catch eThread As System.Threading.ThreadAbortException
                otpEnter.Exception(eThread)
                Throw
            Catch eApp As Exception
                otpEnter.Exception(eApp)
                ' Wrapped with the "GetRecord" prefix and the original exception kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & eApp.Message, eApp)
            End Try

            ' Reached only when Fill succeeded, so the returned data set is never Nothing.
            Return dsPosPriceBreakQuantity
        End Using
    End Function


End Class
