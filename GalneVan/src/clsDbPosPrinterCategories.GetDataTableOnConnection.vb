' Reads rows of the PosPrinterCategories table over a SqlConnection the caller supplies, and
' returns them as a single typed row, a typed table or a typed dataset. Every reader builds one
' SELECT of the three columns. It may add a WHERE clause, built either from the key or from the
' names of the caller's SqlParameters. It may also add an ORDER BY, which CheckOrderBy must
' approve before it is joined into the text. The text then runs through a SqlCommand with a
' 60-second timeout, and a SqlDataAdapter fills a new result object. Failures go to a TraceObject
' and are rethrown, and ordinary ones are wrapped in an ApplicationException that keeps the
' original message.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPrinterCategories

#Region "OrderBy"

    ''' <summary>
    ''' Accepts one or more sort items separated by commas. Each item is a dotted chain of parts,
    ''' where a part is either word characters or bracketed text containing no closing bracket,
    ''' optionally followed by whitespace and ASC or DESC. For example "[PosPrinterID] DESC,
    ''' p.CategoryID" matches. "PosPrinterID DESC;" and "NEWID()" fail, because semicolons and
    ''' parentheses fit neither part form. The ^ and $ anchors force the whole string to match, not
    ''' just a piece of it.
    ''' </summary>
    Private Const ORDER_BY_PATTERN As String = "^\s*(\[[^\]]+\]|\w+)(\.(\[[^\]]+\]|\w+))*(\s+(ASC|DESC))?(\s*,\s*(\[[^\]]+\]|\w+)(\.(\[[^\]]+\]|\w+))*(\s+(ASC|DESC))?)*\s*$"

    ''' <summary>
    ''' Throws unless the whole ORDER BY text matches ORDER_BY_PATTERN. Callers run it before adding
    ''' strOrderBy to the SQL, because that text goes into the command as is, not as a parameter.
    ''' Nothing is rejected before Regex.IsMatch is reached. An empty or blank string fails, because
    ''' the pattern needs at least one name. IgnoreCase lets "asc" and "Desc" pass as well as ASC
    ''' and DESC.
    ''' </summary>
    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, ORDER_BY_PATTERN, RegexOptions.IgnoreCase) Then
            ' Concatenating Nothing adds no text, so a Nothing clause gives just the prefix here.
            ' When raised inside a reader's Try block, this exception is caught by that reader's
            ' general handler and wrapped again, so the caller sees it as the InnerException.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
    End Sub

#End Region

#Region "GetDataRow"

    ''' <summary>
    ''' Looks up one row by its PosPrinterCategoryID and returns it, or Nothing when no row has that
    ''' ID. The table filled here belongs to a Using block and is disposed before returning. If
    ''' several rows shared the ID, only the first would be kept.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid) As clsDrPosPrinterCategories
        ' The TraceObject lives for the whole call and is disposed on every exit path, including
        ' the rethrows in the handlers below.
        Using elTrace As New TraceObject
            Dim drData As clsDrPosPrinterCategories = Nothing

            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    ' Sixty seconds replaces SqlCommand's default of thirty and covers the query
                    ' that Fill runs.
                    scCmd.CommandTimeout = 60
                    ' The Guid is sent as a parameter value, and AddWithValue infers the SQL type
                    ' from the .NET type, here uniqueidentifier.
                    scCmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        Using dtData As New clsDtPosPrinterCategories
                            ' Fill opens the connection if it is closed and returns it to its
                            ' earlier state afterward, so callers may pass it open or closed.
                            daAdapter.Fill(dtData)

                            ' With zero rows, drData stays Nothing, and that is what an unknown ID
                            ' returns.
                            If dtData.Rows.Count > 0 Then
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged instead of wrapped. This handler
                ' must stay ahead of the general Exception handler, which would otherwise catch it
                ' first.
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                ' Any other failure, such as a timeout, a connection error or a bad column name,
                ' is rethrown as an ApplicationException. Its message holds a method prefix, the
                ' table name and the original message, and the original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return drData
        End Using
    End Function

#End Region

#Region "GetDataTable"

    ''' <summary>
    ''' Returns every row of the table with no filter and no defined order. The new table is created
    ''' inside the method and handed over without disposal, so the caller owns it.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosPrinterCategories
        Using elTrace As New TraceObject
            Dim dtData As clsDtPosPrinterCategories

            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]"

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dtData = New clsDtPosPrinterCategories
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Like the unfiltered GetDataTable, but sorted by strOrderBy. CheckOrderBy runs first inside
    ''' the Try, so a rejected clause comes back wrapped in the outer ApplicationException before
    ''' any SQL is sent.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosPrinterCategories
        Using elTrace As New TraceObject
            Dim dtData As clsDtPosPrinterCategories

            Try
                CheckOrderBy(strOrderBy)

                ' strOrderBy is joined into the text directly because ORDER BY column names cannot
                ' be passed as SQL parameters. Only the CheckOrderBy call above limits what it may
                ' contain, and column names are not checked against the table until SQL Server
                ' runs the query.
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "ORDER BY " & strOrderBy

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dtData = New clsDtPosPrinterCategories
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Filters by equality on each supplied parameter. The column name is the parameter name
    ''' without its '@', and the conditions are joined with AND. With no parameters, the WHERE
    ''' clause is left out and every row is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPrinterCategories
        Using elTrace As New TraceObject
            Dim dtData As clsDtPosPrinterCategories

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]"

                ' Each name must start with '@' because it serves both as the placeholder in the
                ' SQL text and as the source of the column name. A name without it throws before
                ' any SQL is built.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ' Trim removes '@' from both ends of the name, so "@PosPrinterID" becomes the
                    ' condition "[PosPrinterID] = @PosPrinterID".
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' This check stops an empty parameter list from leaving a bare "WHERE" at the end
                ' of the text.
                If lstWhere.Count > 0 Then
                    ' Two parameters, @PosPrinterID and @CategoryID, give " WHERE [PosPrinterID] =
                    ' @PosPrinterID AND [CategoryID] = @CategoryID".
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are added, so their values and types
                    ' go out exactly as set, and their names match the placeholders written above.
                    scCmd.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dtData = New clsDtPosPrinterCategories
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Combines the parameter filter of GetDataTable with the sorting of GetDataTableSort.
    ''' CheckOrderBy runs before the WHERE text is built, so a bad sort clause fails before any
    ''' other work is done.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPrinterCategories
        Using elTrace As New TraceObject
            Dim dtData As clsDtPosPrinterCategories

            Try
                CheckOrderBy(strOrderBy)

                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' ORDER BY goes after the optional WHERE, which is the order SQL requires. With no
                ' parameters, the bare SELECT is followed directly by ORDER BY.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dtData = New clsDtPosPrinterCategories
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Like the filtered GetDataTable, except that parameters holding strings are compared with
    ''' LIKE, so their values may carry SQL wildcards such as % and _. Other values, such as a Guid
    ''' or an integer, are still compared with =.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPrinterCategories
        Using elTrace As New TraceObject
            Dim dtData As clsDtPosPrinterCategories

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ' The choice depends on the runtime type of Value. A value of "12%" produces
                    ' "[Col] LIKE @Col" and matches anything starting with 12, while the integer
                    ' 12 produces "[Col] = @Col". A Nothing or DBNull value is not a String, so it
                    ' takes the = branch.
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    ' The parameter objects are sent unchanged, so a LIKE pattern reaches SQL
                    ' Server exactly as the caller wrote it.
                    scCmd.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dtData = New clsDtPosPrinterCategories
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' LIKE filtering plus sorting: CheckOrderBy runs first, then the same LIKE-or-equals
    ''' conditions as GetDataTableLike, then ORDER BY after the WHERE.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPrinterCategories
        Using elTrace As New TraceObject
            Dim dtData As clsDtPosPrinterCategories

            Try
                CheckOrderBy(strOrderBy)

                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Appended last so that it follows the WHERE conditions, or the FROM clause
                ' directly when no parameters were given.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dtData = New clsDtPosPrinterCategories
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataRow but returns the filled table itself. When the ID is
    ''' unknown the table is empty rather than Nothing, and the caller owns it.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid) As clsDtPosPrinterCategories
        Using elTrace As New TraceObject()
            Dim dtData As clsDtPosPrinterCategories

            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dtData = New clsDtPosPrinterCategories
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Key lookup with a sort clause. CheckOrderBy approves strOrderBy before the text is built,
    ''' and the ORDER BY follows the fixed WHERE on PosPrinterCategoryID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid) As clsDtPosPrinterCategories
        Using elTrace As New TraceObject()
            Dim dtData As clsDtPosPrinterCategories

            Try
                CheckOrderBy(strOrderBy)

                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID " & _
                    "ORDER BY " & strOrderBy

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dtData = New clsDtPosPrinterCategories
                        daAdapter.Fill(dtData)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dtData
        End Using
    End Function

#End Region

#Region "GetDataSet"

    ''' <summary>
    ''' Returns all rows inside a new typed dataset instead of a bare table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosPrinterCategories
        Using elTrace As New TraceObject()
            Dim dsData As clsDsPosPrinterCategories

            Try
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]" & _
                    ""

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dsData = New clsDsPosPrinterCategories
                        ' Passing the name maps the result set to the dataset table called
                        ' PosPrinterCategories. Without it, Fill would use the default source name
                        ' "Table".
                        daAdapter.Fill(dsData, "PosPrinterCategories")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Dataset version of GetDataTableSort: CheckOrderBy runs, then all rows are sorted by
    ''' strOrderBy into the PosPrinterCategories table of a new dataset.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosPrinterCategories
        Using elTrace As New TraceObject()
            Dim dsData As clsDsPosPrinterCategories

            Try
                CheckOrderBy(strOrderBy)

                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "ORDER BY " & strOrderBy

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dsData = New clsDsPosPrinterCategories
                        daAdapter.Fill(dsData, "PosPrinterCategories")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Dataset version of the filtered GetDataTable, using the same rule that maps an '@' name to a
    ''' column equality. No parameters means no WHERE clause and all rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using elTrace As New TraceObject()
            Dim dsData As clsDsPosPrinterCategories

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]" & _
                    ""

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dsData = New clsDsPosPrinterCategories
                        daAdapter.Fill(dsData, "PosPrinterCategories")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Dataset version of the filtered, sorted GetDataTableSort. CheckOrderBy runs before the WHERE
    ''' text is built, and ORDER BY is appended after it.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using elTrace As New TraceObject()
            Dim dsData As clsDsPosPrinterCategories

            Try
                CheckOrderBy(strOrderBy)

                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]" & _
                    ""

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Placed after the optional WHERE, as in the table readers, so the clause order
                ' stays valid with or without parameters.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dsData = New clsDsPosPrinterCategories
                        daAdapter.Fill(dsData, "PosPrinterCategories")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Dataset version of GetDataTableLike: parameters holding strings use LIKE and all others use
    ''' =, with the conditions joined by AND.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using elTrace As New TraceObject()
            Dim dsData As clsDsPosPrinterCategories

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosPrinterCategoryID], " & _
                    "[PosPrinterID], " & _
                    "[CategoryID] " & _
                    "FROM [PosPrinterCategories]" & _
                    ""

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ' As in GetDataTableLike, only a String value switches to LIKE, so a wildcard
                    ' inside a value of any other type is never treated as a pattern.
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCmd)
                        dsData = New clsDsPosPrinterCategories
                        ' The rows go into the dataset's PosPrinterCategories table, the same
                        ' mapping the other dataset readers use.
                        daAdapter.Fill(dsData, "PosPrinterCategories")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                elTrace.Exception(ex)
                Throw
            Catch ex As Exception
                elTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return dsData
        End Using
    End Function

#End Region

End Class
