Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPriceBreak

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records from table "PosPriceBreak" using a LIKE condition if possible.
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="aspParams">
    '''     SqlParameters containing column names and conditions
    '''     to identify the records to be retrieved. All parameter names must start
    '''     with a leading "@" sign. This character is not
    '''     part of the database column name, but a prefix
    '''     indicating a parameter name.
    '''     For (n)char and (n)varchar columns, LIKE will be used for comparison, otherwise "=".
    '''     All conditions will be joined with the AND operator.
    ''' </param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' The trace object encloses the whole body so both catch blocks can log through it before
        ' the exception leaves. The Using disposes it on every exit path.
        Using trcMyTrace As New TraceObject

            Try

                'Build WHERE clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim aliClauses As New List(Of String)

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                ' With no parameters the loop adds nothing and no WHERE clause is appended, so
                ' every row of the table is returned.
                For Each spParam In aspParams

                    'Check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' The regex below also requires a leading "@". This earlier test only
                        ' gives a more specific message for that case.
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", spParam.ParameterName))
                    End If

                    'Check parameter name characters
                    If Not Regex.IsMatch(spParam.ParameterName, "^@[\w@$#]+$") Then
                        ' An accepted name is "@" followed by one or more letters, digits,
                        ' underscores, "@", "$" or "#". None of these characters can close the
                        ' square brackets the name is placed in, which is what lets the name be
                        ' spliced into the SQL text as a column identifier.
                        Throw New ApplicationException(String.Concat("Invalid parameter name. Parameter: ", spParam.ParameterName))
                    End If

                    'Include column condition
                    If TypeOf spParam.Value Is String Then
                        ' The choice depends on the runtime type of the parameter's Value, not on
                        ' the column type. Any String value gives LIKE, so "%" and "_" in it act
                        ' as wildcards; for example @Name = "Bulk%" matches every name starting
                        ' with "Bulk". Trim removes every "@" at both ends, so "@Name" becomes
                        ' "[Name]".
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
                    Else
                        ' Numbers, dates, Guids, Booleans and DBNull get "=". A DBNull value
                        ' compared with "=" matches no row under the default ANSI_NULLS setting.
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                    End If

                Next

                'Add WHERE clause
                If aliClauses.Count > 0 Then
                    ' Conditions are joined with AND in parameter order. For example, @Name =
                    ' "Bulk%" and @Active = True give " WHERE [Name] LIKE @Name AND [Active] =
                    ' @Active".
                    strSQL = String.Concat(strSQL, " WHERE ", Join(aliClauses.ToArray, " AND "))
                End If

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    ' Sixty seconds, twice the SqlCommand default of 30, before the query is
                    ' abandoned with a timeout error.
                    cmdCommand.CommandTimeout = 60
                    ' The same parameter objects whose names built the WHERE clause supply the
                    ' values, so every "@name" in the text has a matching parameter. A
                    ' SqlParameter belongs to one command's collection at a time, so these
                    ' instances cannot be added to another command while this one holds them.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        ' Fill opens the connection itself when it is closed and closes it again
                        ' afterwards. A connection that is already open is left open.
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                ' ThreadAbortException is caught first so that it is rethrown unchanged. Otherwise
                ' the general handler below would wrap it as an ApplicationException.
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                ' Every other failure, including the parameter name checks above, reaches the
                ' caller as an ApplicationException with the original kept as InnerException.
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' FillLike


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records sorted into a specific order, from table "PosPriceBreak" using a LIKE condition if possible.
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="strOrderBy">Contains the name of the column(s) by which the records are sorted.</param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="aspParams">
    '''     SqlParameters containing column names and conditions
    '''     to identify the records to be retrieved. All parameter names must start
    '''     with a leading "@" sign. This character is not
    '''     part of the database column name, but a prefix
    '''     indicating a parameter name.
    '''     For (n)char and (n)varchar columns, LIKE will be used for comparison, otherwise "=".
    '''     All conditions will be joined with the AND operator.
    ''' </param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet,
                           ByVal strOrderBy As String,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Same structure as FillLike, with a sort order appended after the WHERE clause.
        Using trcMyTrace As New TraceObject

            Try

                'Build WHERE clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim aliClauses As New List(Of String)

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                ' As in FillLike, an empty parameter list leaves the query without a WHERE clause,
                ' so all rows are returned in the requested order.
                For Each spParam In aspParams

                    'Check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", spParam.ParameterName))
                    End If

                    'Check parameter name characters
                    If Not Regex.IsMatch(spParam.ParameterName, "^@[\w@$#]+$") Then
                        Throw New ApplicationException(String.Concat("Invalid parameter name. Parameter: ", spParam.ParameterName))
                    End If

                    'Include column condition
                    If TypeOf spParam.Value Is String Then
                        ' A String Value selects LIKE, so wildcards in the value are honoured. Any
                        ' other Value type gets "=".
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
                    Else
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                    End If

                Next

                'Add WHERE clause
                If aliClauses.Count > 0 Then
                    ' The WHERE clause has to be in place before ORDER BY is appended, because SQL
                    ' requires ORDER BY to follow it.
                    strSQL = String.Concat(strSQL, " WHERE ", Join(aliClauses.ToArray, " AND "))
                End If

                'Check sort columns
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Sort text may contain only letters, digits, underscores, square brackets,
                    ' dots, commas and whitespace. For example, "[Name], StartDate DESC" passes,
                    ' while a quote, semicolon or parenthesis is rejected before the text is
                    ' concatenated. An empty string passes, and Nothing skips the check.
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If

                'Add ORDER BY clause
                strSQL = String.Concat(strSQL, " ORDER BY ", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdCommand.CommandTimeout = 60
                    ' Parameters are attached only after the full text is built. Their names must
                    ' match the "@" placeholders produced in the loop above.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        ' The adapter opens and closes a closed connection itself.
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' FillLikeSort


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="guidPriceBreakID">[Identity] field PriceBreakID uniquely identifies the record</param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal guidPriceBreakID As Guid)

        ' Loads the rows whose PriceBreakID equals the given Guid, without a transaction.
        Using trcMyTrace As New TraceObject

            Try

                Dim strSQL As String

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdCommand.CommandTimeout = 60
                    ' AddWithValue with a Guid sends the value as uniqueidentifier. An ID with no
                    ' matching row adds no rows and raises no error.
                    cmdCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Fill


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records sorted into a specific order, from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="strOrderBy">Contains the name of the column(s) by which the records are sorted.</param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="guidPriceBreakID">[Identity] field PriceBreakID uniquely identifies the record</param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet,
                           ByVal strOrderBy As String,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal guidPriceBreakID As Guid)

        ' Same as the Guid overload of Fill, with a caller-supplied sort order.
        Using trcMyTrace As New TraceObject

            Try

                Dim strSQL As String

                'Check sort columns
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Runs before the sort text is concatenated into the statement, so rejected
                    ' text never reaches the server. The allowed characters are the same as in
                    ' FillLikeSort.
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdCommand.CommandTimeout = 60
                    ' The ID is the only value sent as a parameter. The sort columns are part of
                    ' the SQL text itself.
                    cmdCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' FillSort


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="stTransaction">SqlTransaction to associate with SqlCommand</param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal stTransaction As SqlClient.SqlTransaction)

        ' Loads every row of the table inside the caller's transaction.
        Using trcMyTrace As New TraceObject

            Try

                Dim strSQL As String

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' The command carries stTransaction. While a transaction is active on
                    ' scConnection, SqlClient rejects commands that are not tied to it, so callers
                    ' inside a transaction need these overloads. A connection with an active
                    ' transaction is already open, so Fill leaves it open.
                    cmdCommand.CommandTimeout = 60

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Fill


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records sorted into a specific order, from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="strOrderBy">Contains the name of the column(s) by which the records are sorted.</param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="stTransaction">SqlTransaction to associate with SqlCommand</param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet,
                           ByVal strOrderBy As String,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal stTransaction As SqlClient.SqlTransaction)

        ' Loads every row of the table in the given order, inside the caller's transaction.
        Using trcMyTrace As New TraceObject

            Try

                Dim strSQL As String

                'Check sort columns
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Same character rule as the other sort overloads, checked before the text is
                    ' built.
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdCommand.CommandTimeout = 60

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' FillSort


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="stTransaction">SqlTransaction to associate with SqlCommand</param>
    ''' <param name="aspParams">
    '''     SqlParameters containing column names and conditions
    '''     to identify the records to be retrieved. All parameter names must start
    '''     with a leading "@" sign. This character is not
    '''     part of the database column name, but a prefix
    '''     indicating a parameter name.
    '''     All conditions will be joined with the AND operator.
    ''' </param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal stTransaction As SqlClient.SqlTransaction,
                           ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Exact-match counterpart of FillLike that runs inside the caller's transaction.
        Using trcMyTrace As New TraceObject

            Try

                'Build WHERE clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim aliClauses As New List(Of String)

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                ' An empty parameter list gives no WHERE clause and returns the whole table.
                For Each spParam In aspParams

                    'Check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", spParam.ParameterName))
                    End If

                    'Check parameter name characters
                    If Not Regex.IsMatch(spParam.ParameterName, "^@[\w@$#]+$") Then
                        ' Names pass the same two checks as in FillLike before being used as
                        ' column identifiers.
                        Throw New ApplicationException(String.Concat("Invalid parameter name. Parameter: ", spParam.ParameterName))
                    End If

                    'Include column condition
                    aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))

                Next

                'Add WHERE clause
                If aliClauses.Count > 0 Then
                    ' Unlike FillLike, every condition here uses "=", so string values match
                    ' exactly and "%" is an ordinary character. For example, @LocationID and
                    ' @Active give " WHERE [LocationID] = @LocationID AND [Active] = @Active".
                    strSQL = String.Concat(strSQL, " WHERE ", Join(aliClauses.ToArray, " AND "))
                End If

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdCommand.CommandTimeout = 60
                    ' These parameter instances now belong to this command's collection.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Fill


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records sorted into a specific order, from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="strOrderBy">Contains the name of the column(s) by which the records are sorted.</param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="stTransaction">SqlTransaction to associate with SqlCommand</param>
    ''' <param name="aspParams">
    '''     SqlParameters containing column names and conditions
    '''     to identify the records to be retrieved. All parameter names must start
    '''     with a leading "@" sign. This character is not
    '''     part of the database column name, but a prefix
    '''     indicating a parameter name.
    '''     All conditions will be joined with the AND operator.
    ''' </param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet,
                           ByVal strOrderBy As String,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal stTransaction As SqlClient.SqlTransaction,
                           ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Exact-match, sorted variant that runs inside the caller's transaction.
        Using trcMyTrace As New TraceObject

            Try

                'Build WHERE clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim aliClauses As New List(Of String)

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                For Each spParam In aspParams

                    'Check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", spParam.ParameterName))
                    End If

                    'Check parameter name characters
                    If Not Regex.IsMatch(spParam.ParameterName, "^@[\w@$#]+$") Then
                        Throw New ApplicationException(String.Concat("Invalid parameter name. Parameter: ", spParam.ParameterName))
                    End If

                    'Include column condition
                    aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))

                Next

                'Add WHERE clause
                If aliClauses.Count > 0 Then
                    ' WHERE precedes ORDER BY in the finished statement. All conditions use "=".
                    strSQL = String.Concat(strSQL, " WHERE ", Join(aliClauses.ToArray, " AND "))
                End If

                'Check sort columns
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Sort text is limited to letters, digits, underscores, brackets, dots, commas
                    ' and whitespace.
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If

                'Add ORDER BY clause
                strSQL = String.Concat(strSQL, " ORDER BY ", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdCommand.CommandTimeout = 60
                    ' Values are bound only here, after both clauses are complete.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' FillSort


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records from table "PosPriceBreak" using a LIKE condition if possible.
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="stTransaction">SqlTransaction to associate with SqlCommand</param>
    ''' <param name="aspParams">
    '''     SqlParameters containing column names and conditions
    '''     to identify the records to be retrieved. All parameter names must start
    '''     with a leading "@" sign. This character is not
    '''     part of the database column name, but a prefix
    '''     indicating a parameter name.
    '''     For (n)char and (n)varchar columns, LIKE will be used for comparison, otherwise "=".
    '''     All conditions will be joined with the AND operator.
    ''' </param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal stTransaction As SqlClient.SqlTransaction,
                           ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Pattern-match variant of the filtered Fill that runs inside the caller's transaction.
        Using trcMyTrace As New TraceObject

            Try

                'Build WHERE clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim aliClauses As New List(Of String)

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                For Each spParam In aspParams

                    'Check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", spParam.ParameterName))
                    End If

                    'Check parameter name characters
                    If Not Regex.IsMatch(spParam.ParameterName, "^@[\w@$#]+$") Then
                        Throw New ApplicationException(String.Concat("Invalid parameter name. Parameter: ", spParam.ParameterName))
                    End If

                    'Include column condition
                    If TypeOf spParam.Value Is String Then
                        ' String values select LIKE, so "%" and "_" are wildcards. All other value
                        ' types get "=".
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
                    Else
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                    End If

                Next

                'Add WHERE clause
                If aliClauses.Count > 0 Then
                    ' Conditions are joined with AND. No parameters means no WHERE clause and
                    ' every row is returned.
                    strSQL = String.Concat(strSQL, " WHERE ", Join(aliClauses.ToArray, " AND "))
                End If

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdCommand.CommandTimeout = 60
                    ' The parameter names must match the placeholders written into the clause
                    ' above.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' FillLike


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records sorted into a specific order, from table "PosPriceBreak" using a LIKE condition if possible.
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="strOrderBy">Contains the name of the column(s) by which the records are sorted.</param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="stTransaction">SqlTransaction to associate with SqlCommand</param>
    ''' <param name="aspParams">
    '''     SqlParameters containing column names and conditions
    '''     to identify the records to be retrieved. All parameter names must start
    '''     with a leading "@" sign. This character is not
    '''     part of the database column name, but a prefix
    '''     indicating a parameter name.
    '''     For (n)char and (n)varchar columns, LIKE will be used for comparison, otherwise "=".
    '''     All conditions will be joined with the AND operator.
    ''' </param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet,
                           ByVal strOrderBy As String,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal stTransaction As SqlClient.SqlTransaction,
                           ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Pattern-match, sorted variant that runs inside the caller's transaction.
        Using trcMyTrace As New TraceObject

            Try

                'Build WHERE clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim aliClauses As New List(Of String)

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

                For Each spParam In aspParams

                    'Check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", spParam.ParameterName))
                    End If

                    'Check parameter name characters
                    If Not Regex.IsMatch(spParam.ParameterName, "^@[\w@$#]+$") Then
                        Throw New ApplicationException(String.Concat("Invalid parameter name. Parameter: ", spParam.ParameterName))
                    End If

                    'Include column condition
                    If TypeOf spParam.Value Is String Then
                        ' LIKE is chosen from the Value's runtime type, not from the column's
                        ' declared type.
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
                    Else
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                    End If

                Next

                'Add WHERE clause
                If aliClauses.Count > 0 Then
                    ' Appended before ORDER BY, which SQL requires to come last.
                    strSQL = String.Concat(strSQL, " WHERE ", Join(aliClauses.ToArray, " AND "))
                End If

                'Check sort columns
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Same sort-text character rule as the other sorted overloads. An empty string
                    ' passes, and Nothing skips the check.
                    Throw New ApplicationException(String.Concat("Invalid sort order: ", strOrderBy))
                End If

                'Add ORDER BY clause
                strSQL = String.Concat(strSQL, " ORDER BY ", If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdCommand.CommandTimeout = 60
                    ' Values are bound after the statement text is final.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' FillLikeSort


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Fills a DataSet with records from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="dsDataSet">
    '''     Dataset to fill. A table named "PosPriceBreak" will
    '''     be created in the DataSet, or if it already exists, emptied and refilled.
    ''' </param>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="stTransaction">SqlTransaction to associate with SqlCommand</param>
    ''' <param name="guidPriceBreakID">[Identity] field PriceBreakID uniquely identifies the record</param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
                           ByVal scConnection As SqlClient.SqlConnection,
                           ByVal stTransaction As SqlClient.SqlTransaction,
                           ByVal guidPriceBreakID As Guid)

        ' Loads the rows with the given PriceBreakID inside the caller's transaction.
        Using trcMyTrace As New TraceObject

            Try

                Dim strSQL As String

                'Fill from table
                strSQL _
                    = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

                'Fill data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdCommand.CommandTimeout = 60
                    ' Sent as uniqueidentifier. No match adds no rows and raises no error.
                    cmdCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using adAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        adAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Fill


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Deletes a single record from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="guidPriceBreakID">[Identity] field PriceBreakID uniquely identifies the record</param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Delete(ByVal guidPriceBreakID As Guid)

        ' Deletes by ID on a connection of its own, independent of any caller connection or
        ' transaction.
        Using trcMyTrace As New TraceObject

            Try

                Dim strSQL As String

                'Delete from table
                strSQL _
                    = "DELETE FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

                'Delete data
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' The connection comes from g_strConnectionString. The delete is therefore not
                    ' part of any transaction the caller holds and takes effect as soon as the
                    ' statement completes.
                    scConnection.Open()

                    Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                        ' A missing ID deletes nothing and raises no error. The affected-row count
                        ' is not returned to the caller.
                        cmdCommand.ExecuteNonQuery()

                    End Using

                    ' If ExecuteNonQuery throws, this line is skipped, but the Using still closes
                    ' and disposes the connection.
                    scConnection.Close()

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Delete: Error deleting data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Delete


    ''' -----------------------------------------------------------------------------
    ''' <summary> 
    '''     Deletes a set of records in table "PosPriceBreak".
    ''' </summary>
    ''' <param name="aspParams">
    '''     SqlParameters containing column names and conditions
    '''     to identify the records to be deleted. All parameter names must start
    '''     with a leading "@" sign. This character is not
    '''     part of the database column name, but a prefix
    '''     indicating a parameter name. All conditions
    '''     will be joined with the AND operator.
    ''' </param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Deletes rows matching every given column value, on a connection of its own.
        Using trcMyTrace As New TraceObject

            Try

                'Build WHERE clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim aliClauses As New List(Of String)

                'Delete from table
                strSQL _
                    = "DELETE FROM [PosPriceBreak]"

                'Delete data
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' The connection is opened before the parameter names are checked. A rejected
                    ' name therefore throws after opening, and the Using then disposes the
                    ' connection.
                    scConnection.Open()

                    ' With no parameters no WHERE clause is added, and the statement removes every
                    ' row in the table.
                    For Each spParam In aspParams

                        'Check for leading @ in parameter name
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", spParam.ParameterName))
                        End If

                        'Check parameter name characters
                        If Not Regex.IsMatch(spParam.ParameterName, "^@[\w@$#]+$") Then
                            ' The same name rule as the Fill overloads applies: "@" followed by
                            ' letters, digits, underscores, "@", "$" or "#".
                            Throw New ApplicationException(String.Concat("Invalid parameter name. Parameter: ", spParam.ParameterName))
                        End If

                        'Include column condition
                        aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))

                    Next

                    'Add WHERE clause
                    If aliClauses.Count > 0 Then
                        ' Every condition uses "=", never LIKE, so string values must match
                        ' exactly. For example, @LocationID alone gives " WHERE [LocationID] =
                        ' @LocationID".
                        strSQL = String.Concat(strSQL, " WHERE ", Join(aliClauses.ToArray, " AND "))
                    End If

                    Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        cmdCommand.CommandTimeout = 60
                        ' These parameter instances become owned by this command's collection.
                        cmdCommand.Parameters.AddRange(aspParams)

                        ' The number of rows removed is not reported. A filter matching nothing
                        ' simply deletes nothing.
                        cmdCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Delete: Error deleting data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Delete


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Deletes a single record from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="guidPriceBreakID">[Identity] field PriceBreakID uniquely identifies the record</param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPriceBreakID As Guid)

        ' Deletes by ID on the caller's connection, without a transaction.
        Using trcMyTrace As New TraceObject

            Try

                Dim strSQL As String

                'Delete from table
                strSQL _
                    = "DELETE FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

                'Delete data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdCommand.CommandTimeout = 60
                    ' Sent as uniqueidentifier. An unknown ID deletes nothing.
                    cmdCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    ' ExecuteNonQuery requires scConnection to be open already; this overload
                    ' neither opens nor closes it. While a transaction is active on the
                    ' connection, SqlClient requires the command to carry it, so the transaction
                    ' overload must be used then.
                    cmdCommand.ExecuteNonQuery()

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Delete: Error deleting data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Delete


    ''' -----------------------------------------------------------------------------
    ''' <summary> 
    '''     Deletes a set of records in table "PosPriceBreak".
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="aspParams">
    '''     SqlParameters containing column names and conditions
    '''     to identify the records to be deleted. All parameter names must start
    '''     with a leading "@" sign. This character is not
    '''     part of the database column name, but a prefix
    '''     indicating a parameter name. All conditions
    '''     will be joined with the AND operator.
    ''' </param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Deletes rows matching every given column value, on the caller's connection.
        Using trcMyTrace As New TraceObject

            Try

                'Build WHERE clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim aliClauses As New List(Of String)

                'Delete from table
                strSQL _
                    = "DELETE FROM [PosPriceBreak]"

                ' An empty parameter list leaves the statement without a WHERE clause, which
                ' deletes every row in the table.
                For Each spParam In aspParams

                    'Check for leading @ in parameter name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", spParam.ParameterName))
                    End If

                    'Check parameter name characters
                    If Not Regex.IsMatch(spParam.ParameterName, "^@[\w@$#]+$") Then
                        ' The name is validated before it is placed between square brackets as a
                        ' column identifier.
                        Throw New ApplicationException(String.Concat("Invalid parameter name. Parameter: ", spParam.ParameterName))
                    End If

                    'Include column condition
                    aliClauses.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))

                Next

                'Add WHERE clause
                If aliClauses.Count > 0 Then
                    ' Conditions are joined with AND and always compared with "=".
                    strSQL = String.Concat(strSQL, " WHERE ", Join(aliClauses.ToArray, " AND "))
                End If

                'Delete data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    ' The caller's connection must already be open. It is left open afterwards.
                    cmdCommand.ExecuteNonQuery()

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Delete: Error deleting data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Delete


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     Deletes a single record from table "PosPriceBreak".
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use.</param>
    ''' <param name="stTransaction">SqlTransaction to associate with SqlCommand</param>
    ''' <param name="guidPriceBreakID">[Identity] field PriceBreakID uniquely identifies the record</param>
    ''' -----------------------------------------------------------------------------
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2100:Review SQL queries for security vulnerabilities")>
    <DebuggerStepThrough()>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPriceBreakID As Guid)

        ' Deletes by ID inside the caller's transaction, so the row removal commits or rolls back
        ' with it.
        Using trcMyTrace As New TraceObject

            Try

                Dim strSQL As String

                'Delete from table
                strSQL _
                    = "DELETE FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

                'Delete data
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    ' The transaction must belong to scConnection. An unknown ID deletes nothing
                    ' and raises no error.
                    cmdCommand.ExecuteNonQuery()

                End Using

            Catch xUnhandled As Threading.ThreadAbortException
                trcMyTrace.Exception(xUnhandled)
                Throw

            Catch xUnhandled As Exception
                trcMyTrace.Exception(xUnhandled)
                Throw New ApplicationException(String.Concat("clsDbPosPriceBreak.Delete: Error deleting data from table ""PosPriceBreak"": ", xUnhandled.Message), xUnhandled)

            End Try

        End Using

    End Sub ' Delete

End Class
