' Reads rows of the PosReceiptOptions table (ReceiptName, ReceiptOptionName,
' ReceiptOptionSortOrder, ReceiptOptionValue) into a typed table, a typed dataset or a single
' typed row. Each method builds its SELECT text, runs it with a 60-second timeout and fills a
' newly created container through a SqlDataAdapter. All methods except GetDataRow open and close
' their own connection from g_strConnectionString. Filters come either from a fixed receipt name
' and option name pair or from caller-supplied SqlParameters whose names, minus the '@', become
' column names; the Like variants compare string values with LIKE. The Sort variants check the
' caller's ORDER BY text against g_strOrderByListPattern before splicing it in, and every method
' logs failures to a TraceObject before rethrowing.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosReceiptOptions

    ''' <summary>
    ''' Returns a typed table holding the rows whose ReceiptName and ReceiptOptionName both equal
    ''' the arguments. It fills the table directly rather than a named table inside a dataset. When
    ''' nothing matches, the result is an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDtPosReceiptOptions
        ' The TraceObject wraps the whole Try so both handlers below can report the exception to
        ' it before it is disposed.
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' Both filter values travel as parameters, so their content never becomes part of
                ' the SQL text.
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]" & _
                    " WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                ' A new connection is created on each call; the Using block disposes it even when
                ' Fill throws, so the explicit Close further down runs only on the success path.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        ' Raises the limit from the SqlCommand default of 30 seconds to 60; a
                        ' slower query raises an exception that is wrapped by the general handler.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET String value, so both
                        ' parameters are sent as Unicode strings.
                        scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            ' Assigning to the function name sets the return value. The typed
                            ' table is created before Fill so the adapter loads rows into its
                            ' predefined columns.
                            GetDataTable = New clsDtPosReceiptOptions
                            ' The connection is already open here, so Fill leaves it open; the
                            ' adapter only opens and closes connections that it finds closed.
                            daAdapter.Fill(GetDataTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged with a bare Throw, which keeps
                ' the original stack. Catching them first keeps the general handler below from
                ' wrapping them in an ApplicationException.
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                ' Every other failure is reported with the method and table name, and the original
                ' is kept as InnerException. Callers therefore see ApplicationException whether
                ' the connection, the command or the fill failed.
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same filter as GetDataTable and adds a caller-chosen sort. The sort text is checked
    ''' before any connection is opened.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDtPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' ORDER BY text cannot be passed as a parameter, so it must match
                ' g_strOrderByListPattern before it is spliced in. Nothing skips the check, but an
                ' empty string is still tested against the pattern and reaches the fallback below
                ' only if the pattern accepts it. The ArgumentException thrown here is rewrapped
                ' by the general handler.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]" & _
                    " WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataTableSort = New clsDtPosReceiptOptions
                            daAdapter.Fill(GetDataTableSort)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

#Region "Datasets"

    ''' <summary>
    ''' Loads the entire table into a typed dataset, with no filter and no defined order.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataSet = New clsDsPosReceiptOptions
                            ' The table name tells Fill which dataset table receives the rows;
                            ' Fill uses the dataset's table of that name or creates one if it is
                            ' absent.
                            daAdapter.Fill(GetDataSet, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the entire table sorted by the caller's ORDER BY list. Nothing or an empty string
    ''' gives the unordered (SELECT NULL) form.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                ' Without a WHERE clause, the ORDER BY is appended directly after the table name.
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataSetSort = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetDataSetSort, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Each supplied parameter doubles as an equality filter on the column of the same name, and
    ''' the filters are joined with AND. Calling it with no parameters leaves out the WHERE clause
    ''' and returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams As SqlParameter()) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim listQueryConditions As New List(Of String)

                strQuery = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

                For Each spParam In aspParams
                    ' The placeholder written into the SQL text is the parameter name itself, so
                    ' the leading '@' is required for it to bind. A missing '@' stops the call
                    ' before any connection is opened.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips '@' from both ends of the name, giving the column name in
                    ' brackets. For example, parameters "@ReceiptName" and "@ReceiptOptionName"
                    ' produce "[ReceiptName] = @ReceiptName" and "[ReceiptOptionName] =
                    ' @ReceiptOptionName".
                    listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If listQueryConditions.Count > 0 Then
                    ' Join is the Visual Basic Strings.Join. Two conditions give " WHERE cond1 AND
                    ' cond2", and a single condition gives no AND.
                    strQuery &= " WHERE " & Join(listQueryConditions.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects themselves are added to the command
                        ' and never removed. Pass fresh instances on each call, because ADO.NET
                        ' rejects a parameter that another command's collection still holds.
                        scCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataSet = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetDataSet, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality filters as GetDataSet(ParamArray), then appends the ORDER BY after
    ''' the WHERE clause as SQL requires.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim listQueryConditions As New List(Of String)

                strQuery = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If listQueryConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(listQueryConditions.ToArray(), " AND ")
                End If

                ' The sort text is validated only after the parameter names. A bad '@' name is
                ' therefore reported before a bad ORDER BY, and neither check opens a connection.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                ' With two parameters and "ReceiptName" as the sort, the statement ends "... WHERE
                ' [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName ORDER
                ' BY ReceiptName".
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataSetSort = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetDataSetSort, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like GetDataSet(ParamArray), but string-valued parameters are matched with LIKE, so
    ''' callers can put wildcards such as % or _ in the value.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams As SqlParameter()) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim listQueryConditions As New List(Of String)

                strQuery = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice depends on the runtime type of Value. A Nothing or DBNull value
                    ' is not a String and therefore gets "=". For example, @ReceiptName = "Main%"
                    ' with @ReceiptOptionSortOrder = 3 gives "[ReceiptName] LIKE @ReceiptName AND
                    ' [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder".
                    If TypeOf spParam.Value Is String Then
                        ' A string with no wildcard characters still goes through LIKE, which then
                        ' behaves as an exact comparison.
                        listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If listQueryConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(listQueryConditions.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataSetLike = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetDataSetLike, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE/equality filters of GetDataSetLike with the checked ORDER BY of the Sort
    ''' variants, in that order.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim listQueryConditions As New List(Of String)

                strQuery = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If listQueryConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(listQueryConditions.ToArray(), " AND ")
                End If

                ' The same validation as the other Sort methods; it runs after the WHERE clause is
                ' built and before the connection opens.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataSetLikeSort = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetDataSetLikeSort, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function
#End Region

#Region "Records"

    ''' <summary>
    ''' Runs the same two-key query as GetDataTable but returns a typed dataset with the rows in its
    ''' PosReceiptOptions table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' The statement is written on one line here, but the text matches the WHERE clause
                ' used by GetDataTable.
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataSet = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetDataSet, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The dataset counterpart of GetDataTableSort: the two-key filter plus the checked ORDER BY,
    ''' loaded into the dataset's PosReceiptOptions table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' Checked before the query text is built, so a rejected sort never reaches the
                ' database.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetDataSetSort = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetDataSetSort, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Despite the name, this returns a whole typed dataset, not a row. The query and parameters
    ''' are the same as in GetDataSet(strReceiptName, strReceiptOptionName), and callers read the
    ''' matching row from the dataset's PosReceiptOptions table, which is empty when nothing
    ''' matches.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetRecord = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetRecord, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same AND-joined equality filters from parameter names as GetDataSet(ParamArray)
    ''' and returns the filled dataset. With no parameters, the dataset holds every row.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams As SqlParameter()) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim listQueryConditions As New List(Of String)

                strQuery = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

                For Each spParam In aspParams
                    ' Thrown inside the Try, so the caller receives it wrapped in the GetRecord
                    ' ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If listQueryConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(listQueryConditions.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetRecord = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetRecord, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Record-named counterpart of GetDataSetLike: string values use LIKE and all other values use
    ''' "=". The result is still a dataset that may hold several rows.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams As SqlParameter()) As clsDsPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                Dim spParam As SqlParameter
                Dim listQueryConditions As New List(Of String)

                strQuery = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Example: @ReceiptOptionName = "Print%" selects every option whose name
                    ' starts with Print, so several rows can come back.
                    If TypeOf spParam.Value Is String Then
                        listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        listQueryConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If listQueryConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(listQueryConditions.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(scCommand)

                            GetRecordLike = New clsDsPosReceiptOptions
                            daAdapter.Fill(GetRecordLike, "PosReceiptOptions")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Unlike every other method here, this one runs on the caller's connection and never opens,
    ''' closes or disposes it. The query has no filter and no ORDER BY, so the row returned is
    ''' whichever one the server yields first. The result is Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosReceiptOptions
        Using objTrace As New modPerformance.TraceObject()
            ' Preset so that an empty result falls through to Nothing instead of an unassigned
            ' return value.
            GetDataRow = Nothing
            Try
                Dim strQuery As String = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

                ' No Close appears for this connection: its state after the call is whatever the
                ' caller left it in, because Fill reopens and recloses only a connection it found
                ' closed.
                Using scCommand As New SqlCommand(strQuery, scConnection)
                    scCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' The typed table gives Fill the column schema, so the first row can be
                        ' cast to the typed row class below.
                        Using dtTable As New clsDtPosReceiptOptions
                            daAdapter.Fill(dtTable)
                            ' Only Rows(0) is kept and any further rows are discarded; the Count
                            ' check avoids an index error on an empty table.
                            If dtTable.Rows.Count > 0 Then GetDataRow = CType(dtTable.Rows(0), clsDrPosReceiptOptions)
                        End Using
                    End Using
                End Using

            Catch oexSQL As Threading.ThreadAbortException
                objTrace.Exception(oexSQL)
                Throw
            Catch oex As Exception
                objTrace.Exception(oex)
                ' Errors from the caller's connection, such as one that cannot be used, are
                ' wrapped here with the GetDataRow name like any other failure.
                Throw New ApplicationException("clsDbPosReceiptOptions.GetDataRow: Error retrieving data from table ""PosReceiptOptions"": " & oex.Message, oex)
            End Try
        End Using
    End Function
#End Region 'Records 

End Class
