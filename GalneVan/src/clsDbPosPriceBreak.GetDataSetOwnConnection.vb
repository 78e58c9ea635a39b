' Reads rows of the PosPriceBreak table, either into the typed data set clsDsPosPriceBreak or as a
' single clsDrPosPriceBreak row. Every query selects the same twelve columns. The GetDataSet and
' GetRecord methods open their own connection from g_strConnectionString, while the GetDataRow
' pair run on a connection the caller passes in. Filtered variants turn each SqlParameter name
' into a bracketed column condition joined with AND, and the Like variants compare string values
' with LIKE instead of equality. Sort variants append ORDER BY only after ValidateOrderByClause
' accepts the clause, and failures are traced, then rethrown either unchanged or wrapped in an
' ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPriceBreak

    '''<summary>Returns the entire table.</summary>
    Friend Shared Function GetDataSet() As clsDsPosPriceBreak
        ' The Using ties the TraceObject to this call, so it is disposed both when the data set is
        ' returned and when an exception is rethrown from the Catch blocks below.
        Using clsTracing As New TraceObject()
            Try
                ' The explicit column list fixes which columns are filled into the typed table; a
                ' column added to PosPriceBreak appears in results only once it is added to this
                ' list and to the same list in every other query here.
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opening the connection before Fill keeps it open for the whole read; leaving
                    ' the Using block closes and disposes it even when Fill throws.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The timeout is in seconds; a query running longer than 60 seconds raises
                        ' a SqlException, which the general Catch wraps.
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            ' Fill maps its results to the table named "PosPriceBreak"; that name
                            ' has to match the table inside clsDsPosPriceBreak, or Fill adds a
                            ' separate untyped table and the typed one stays empty.
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            ' Returning from inside the nested Using blocks disposes the adapter,
                            ' command and connection in reverse order; the data set the caller
                            ' receives is disconnected from the database.
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                ' Every other failure, whether a connection, timeout or SQL error, reaches the
                ' caller as one ApplicationException type, with the original kept as
                ' InnerException and its message appended after the table name.
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function
    '''<summary>Returns the entire table.</summary>
    Friend Shared Function GetDataSetSort( _
                ByVal strOrderBy As String _
            ) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                ' ValidateOrderByClause runs while the string is built, before any connection
                ' opens, so a rejected clause throws inside the Try and comes back wrapped without
                ' touching the database; for example, "[Name], StartDate DESC" is appended
                ' unchanged, while "Name;" throws.
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] ORDER BY " & ValidateOrderByClause(strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    '''<summary>Returns matching records.</summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                ' Each parameter becomes one equality condition named after itself, so a parameter
                ' name doubles as column name and placeholder and must match a column of
                ' PosPriceBreak, or SQL Server rejects the query.
                Dim astrWhere As New List(Of String), strSQL As String, kspLoop As SqlParameter
                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                For Each kspLoop In aspParams
                    ' The name check runs before anything is built or opened; a name such as
                    ' "Grade" without the leading @ throws here, inside the Try, and so also
                    ' reaches the caller wrapped.
                    If Not kspLoop.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & kspLoop.ParameterName)
                    ' Trim strips @ from both ends of the name, so "@Grade" yields the condition
                    ' "[Grade] = @Grade".
                    astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] = " & kspLoop.ParameterName)
                Next
                ' With no parameters the WHERE clause is left off and the whole table is returned,
                ' matching the parameterless overload.
                If astrWhere.Count > 0 Then
                    ' For parameters @Grade and @Active this appends " WHERE [Grade] = @Grade AND
                    ' [Active] = @Active", so a row must match every parameter.
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's own parameter objects are bound, with whatever type and
                        ' size they carry. A DBNull value makes the condition "column = NULL",
                        ' which matches no rows under SQL Server's default null comparison.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function
    '''<summary>Returns matching records.</summary>
    Friend Shared Function GetDataSetSort( _
                ByVal strOrderBy As String, _
                ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                Dim astrWhere As New List(Of String), strSQL As String, kspLoop As SqlParameter
                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                For Each kspLoop In aspParams
                    If Not kspLoop.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & kspLoop.ParameterName)
                    astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] = " & kspLoop.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' ORDER BY is appended after the WHERE clause, the order SQL requires. A rejected
                ' clause throws here, before the connection is opened.
                strSQL &= " ORDER BY " & ValidateOrderByClause(strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    '''<summary>Returns matching records. Character values are searched using LIKE wild card (%).</summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                Dim astrWhere As New List(Of String), strSQL As String, kspLoop As SqlParameter
                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                For Each kspLoop In aspParams
                    If Not kspLoop.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & kspLoop.ParameterName)
                    ' Only values whose runtime type is String get LIKE; numbers, Guids, dates and
                    ' DBNull keep equality. No wildcard is added here, so a caller wanting a
                    ' partial match puts it in the value: "Shelf%" matches names beginning with
                    ' Shelf, while a value with no % or _ behaves much like equality.
                    If TypeOf kspLoop.Value Is String Then
                        astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] LIKE " & kspLoop.ParameterName)
                    Else
                        astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] = " & kspLoop.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function
    '''<summary>Returns matching records. Character values are searched using LIKE wild card (%).</summary>
    Friend Shared Function GetDataSetLikeSort( _
                ByVal strOrderBy As String, _
                ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                Dim astrWhere As New List(Of String), strSQL As String, kspLoop As SqlParameter
                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                For Each kspLoop In aspParams
                    If Not kspLoop.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & kspLoop.ParameterName)
                    ' Same String test as GetDataSetLike: the caller's wildcards in string values
                    ' decide the match, and other values compare with equality.
                    If TypeOf kspLoop.Value Is String Then
                        astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] LIKE " & kspLoop.ParameterName)
                    Else
                        astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] = " & kspLoop.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' Sorting is applied after the LIKE and equality conditions, and the clause must
                ' pass ValidateOrderByClause first.
                strSQL &= " ORDER BY " & ValidateOrderByClause(strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose PriceBreakID equals the given Guid as a full clsDsPosPriceBreak. A
    ''' Guid with no matching row yields an empty table rather than an error.
    ''' </summary>
    Friend Shared Function GetDataSet( _
                ByVal guidPriceBreakID As System.Guid  _
            ) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Guid value, so the parameter
                        ' is sent as uniqueidentifier and compared with that type.
                        scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same key lookup as the Guid overload of GetDataSet, with the sort clause validated before
    ''' the connection opens.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
                ByVal strOrderBy As String, _
                ByVal guidPriceBreakID As System.Guid  _
            ) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID ORDER BY " & ValidateOrderByClause(strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same key query as the Guid overload of GetDataSet and returns the whole data set.
    ''' The caller reads the matching row from its PosPriceBreak table, which is empty when the key
    ''' is not found.
    ''' </summary>
    Friend Shared Function GetRecord( _
                ByVal guidPriceBreakID As System.Guid  _
            ) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same AND-joined equality filter as the ParamArray GetDataSet. It returns every
    ''' matching row in the data set, not only the first.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                Dim astrWhere As New List(Of String), strSQL As String, kspLoop As SqlParameter
                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                For Each kspLoop In aspParams
                    If Not kspLoop.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & kspLoop.ParameterName)
                    astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] = " & kspLoop.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same LIKE-for-strings rule as GetDataSetLike, and returns every match.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
        Using clsTracing As New TraceObject()
            Try
                Dim astrWhere As New List(Of String), strSQL As String, kspLoop As SqlParameter
                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                For Each kspLoop In aspParams
                    If Not kspLoop.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & kspLoop.ParameterName)
                    If TypeOf kspLoop.Value Is String Then
                        astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] LIKE " & kspLoop.ParameterName)
                    Else
                        astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] = " & kspLoop.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsDataSet As New clsDsPosPriceBreak
                            sdaAdapter.Fill(dsDataSet, "PosPriceBreak")
                            Return dsDataSet
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    '''<summary>Returns the first <b>clsDrPosPriceBreak</b> row of the table, or Nothing.</summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosPriceBreak
        Using clsTracing As New TraceObject()
            ' The result starts as Nothing, so an empty table leaves Nothing as the return value,
            ' and no row is invented.
            GetDataRow = Nothing
            Try
                ' The query has no ORDER BY, and SQL Server then guarantees no row order, so which
                ' row ends up first is not fixed from one call to the next.
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                ' The caller's connection is used as passed and is never disposed here. Fill opens
                ' a closed connection for the read and closes it again, and it leaves an already
                ' open connection open.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Filling a clsDtPosPriceBreak directly, rather than a data set, means the
                        ' table creates typed rows, so the DataRow in Rows(0) can be assigned to
                        ' the clsDrPosPriceBreak result.
                        Using dtDataTable As New clsDtPosPriceBreak
                            sdaAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                ' Only the first row is kept; any further rows Fill loaded are
                                ' dropped with the table.
                                GetDataRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filtered form of the connection-based GetDataRow: parameters become AND-joined equality
    ''' conditions as in GetDataSet, and the first matching row or Nothing is returned.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreak
        Using clsTracing As New TraceObject()
            GetDataRow = Nothing
            Try
                Dim astrWhere As New List(Of String), strSQL As String, kspLoop As SqlParameter
                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"
                For Each kspLoop In aspParams
                    If Not kspLoop.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & kspLoop.ParameterName)
                    ' The same naming rule applies here: "@Active" becomes "[Active] = @Active",
                    ' so each name must match a column.
                    astrWhere.Add("[" & kspLoop.ParameterName.Trim("@") & "] = " & kspLoop.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters are bound to a command on the caller's connection, which Fill
                    ' opens and closes only if the connection arrives closed.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtDataTable As New clsDtPosPriceBreak
                            sdaAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                ' When several rows match, only the first one returned is kept,
                                ' and with no ORDER BY it is not a fixed choice.
                                GetDataRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                clsTracing.Exception(exError)
                Throw
            Catch exError As Exception
                clsTracing.Exception(exError)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    '''<summary>Accepts only column names, brackets, dots, commas and ASC/DESC in a sort clause.</summary>
    Private Shared Function ValidateOrderByClause(ByVal strOrderBy As String) As String
        ' Each comma-separated item must be a bracketed name of word characters and spaces or a
        ' bare word, optionally joined by dots, and optionally followed by ASC or DESC in any
        ' case. "[Name] desc, PosPriceBreak.Grade" passes, while semicolons, quotes, parentheses
        ' or comment dashes fail the match. Nothing is rejected by the first test, before
        ' Regex.IsMatch is called.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        ' The clause is returned unchanged, including any surrounding whitespace, and callers
        ' append it directly after "ORDER BY ".
        Return strOrderBy
    End Function

End Class
