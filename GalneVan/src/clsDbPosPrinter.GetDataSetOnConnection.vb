' Reads rows of the PosPrinter table over SqlClient into the typed clsDtPosPrinter,
' clsDsPosPrinter and clsDrPosPrinter classes, and every query selects the same nine columns. The
' query methods differ only in how they filter and sort. They filter in one of three ways: a match
' on PosPrinterID passed as a Guid parameter, a WHERE clause built from caller SqlParameters whose
' names double as column names (LIKE for string values in the Like variants), or no filter at all.
' Sort variants append caller ORDER BY text only after ValidatedPosPrinterOrderBy has checked it.
' Each query runs on the caller's connection with a 60-second timeout through a SqlDataAdapter,
' and the two GetDataRow overloads also enlist the caller's transaction. A trace object records
' any exception before it is rethrown: thread aborts as themselves, everything else wrapped in an
' ApplicationException.
Partial Public NotInheritable Class clsDbPosPrinter

    ''' <summary>
    ''' Checks a caller-supplied ORDER BY text before it is concatenated into the SQL, because
    ''' column names cannot be sent as parameters. Nothing, an empty or a blank string skips the
    ''' pattern check and yields a sort with no set order. For example "[Name] DESC, [Device]" passes, while any
    ''' semicolon, quote, hyphen or parenthesis makes the whole text fail.
    ''' </summary>
    Private Shared Function ValidatedPosPrinterOrderBy(ByVal strOrderBy As String) As String

        ' No sort text still needs a valid expression after ORDER BY; this one keeps no set order
        If String.IsNullOrEmpty(strOrderBy) OrElse strOrderBy.Trim().Length = 0 Then Return "(SELECT NULL)"
        ' Only column names, brackets, commas, dots and ASC/DESC keywords are allowed
        If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' Every caller builds its SQL inside its Try block, so this ArgumentException reaches
            ' the caller as the InnerException of an ApplicationException raised by the caller's
            ' general Catch.
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The accepted text is returned unchanged, neither trimmed nor normalised, so it reaches
        ' the SQL exactly as the caller wrote it.
        Return strOrderBy

    End Function

    ''' <summary>
    ''' Returns the PosPrinter rows whose PosPrinterID equals the given Guid, filled straight into a
    ''' new clsDtPosPrinter rather than a dataset. When no row matches, the table comes back empty,
    ''' never Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection,
                                        ByVal guidPosPrinterID As Guid) As clsDtPosPrinter

        ' The trace object is created first and disposed by Using on every exit, whether the
        ' method returns or throws, so the catch blocks below can still report to it.
        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                ' The Guid is never written into the text; it travels as @PosPrinterID, which lets
                ' the statement stay a constant.
                Const strSelectStatement As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]" & " WHERE [PosPrinterID] = @PosPrinterID"
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    ' Sixty seconds replaces the SqlCommand default of 30; a query that runs
                    ' longer fails with a SqlException, which the general Catch wraps.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET value, so the Guid is sent as
                    ' uniqueidentifier.
                    scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtPosPrinter As New clsDtPosPrinter()
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards; a connection that was already open is left open.
                        sdA.Fill(dtPosPrinter)
                        Return dtPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' The abort is traced and rethrown as itself, with its stack intact, instead of
                ' being wrapped like other errors. This Catch must stay before the general one,
                ' because VB takes the first Catch whose type matches.
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                ' Any other failure, including SQL errors and timeouts, is rethrown as an
                ' ApplicationException that names the method and table and keeps the original
                ' exception as InnerException.
                Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Same single-Guid lookup as GetDataTable, with the caller's ORDER BY added; since every row
    ''' returned shares the one PosPrinterID, the sort only decides the order among such rows. A
    ''' Nothing or blank strOrderBy becomes ORDER BY (SELECT NULL), so the statement still parses.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
                                            ByVal scConnection As SqlClient.SqlConnection,
                                            ByVal guidPosPrinterID As Guid) As clsDtPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                ' The sort text is validated while the string is being built inside the Try, so a
                ' rejected sort fails before any command is created or any connection opened.
                Dim strSelectStatement As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]" & " WHERE [PosPrinterID] = @PosPrinterID ORDER BY " & ValidatedPosPrinterOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dtPosPrinter As New clsDtPosPrinter()
                        sdA.Fill(dtPosPrinter)
                        Return dtPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

#Region "Select methods"

    ''' <summary>
    ''' Returns every row of PosPrinter, unfiltered and in whatever order the server yields them,
    ''' inside a new clsDsPosPrinter.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Const strSelectStatement As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        ' Rows go to the dataset table named "PosPrinter"; the adapter creates
                        ' that table when the dataset has none by that name and otherwise appends
                        ' to the existing one.
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Unfiltered like GetDataSet, but ordered by the validated strOrderBy. Example: "[Name] DESC"
    ''' gives "... FROM [PosPrinter] ORDER BY [Name] DESC", while Nothing gives ORDER BY (SELECT
    ''' NULL), which sets no order.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String,
                                          ByVal scConnection As SqlClient.SqlConnection) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Dim strSelectStatement As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter] ORDER BY " & ValidatedPosPrinterOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Filters by equality on one column per parameter, each parameter name without its '@' naming
    ''' the column. With no parameters the ParamArray is empty, no WHERE is added and every row is
    ''' returned.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Dim strSelectStatement As String, strWhereClause As String
                Dim spParameter As SqlClient.SqlParameter
                Dim lstWhereFields As New List(Of String)

                strSelectStatement = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' Build WHERE clause
                For Each spParameter In aspParams
                    ' The name must start with '@' because it serves both as the placeholder in
                    ' the SQL and, once stripped, as the column name. This throw happens inside
                    ' the Try, so it reaches the caller wrapped in a second ApplicationException.
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Trim removes '@' from both ends of the name. Example: a parameter named
                    ' "@Device" yields "[Device] = @Device". The name is not checked against the
                    ' table here, so a name that matches no column fails only when SQL Server runs
                    ' the query.
                    lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                Next spParameter

                If lstWhereFields.Count > 0 Then
                    ' Conditions are joined with AND, so a row must satisfy every parameter.
                    ' Example: @Name and @Active give " WHERE [Name] = @Name AND [Active] =
                    ' @Active".
                    strWhereClause = Join(lstWhereFields.ToArray, " AND ")
                    strSelectStatement &= " WHERE " & strWhereClause
                End If

                ' Create Command
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached to this command, and
                    ' their names match the placeholders written into the WHERE clause above.
                    ' Values are bound only here and are never concatenated into the text.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Combines the parameter filter of GetDataSet with the sort of GetDataSetSort; ORDER BY is
    ''' appended after the optional WHERE, as SQL requires.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String,
                                          ByVal scConnection As SqlClient.SqlConnection,
                                          ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Dim strSelectStatement As String, strWhereClause As String
                Dim spParameter As SqlClient.SqlParameter
                Dim lstWhereFields As New List(Of String)

                strSelectStatement = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' Build WHERE clause
                For Each spParameter In aspParams
                    ' This check runs before ValidatedPosPrinterOrderBy, so a bad parameter name
                    ' is reported even when the sort text is invalid too.
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                Next spParameter

                If lstWhereFields.Count > 0 Then
                    strWhereClause = Join(lstWhereFields.ToArray(), " AND ")
                    strSelectStatement &= " WHERE " & strWhereClause
                End If

                ' Appended last so that ORDER BY follows the WHERE clause; with zero parameters it
                ' follows FROM [PosPrinter] directly.
                strSelectStatement &= " ORDER BY " & ValidatedPosPrinterOrderBy(strOrderBy)

                ' Create Command
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Works like GetDataSet with parameters, except that string-valued parameters are matched with
    ''' LIKE, so the caller can put % and _ wildcards inside the value itself.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Dim strSelectStatement As String, strWhereClause As String
                Dim spParameter As SqlClient.SqlParameter
                Dim lstWhereFields As New List(Of String)

                strSelectStatement = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' Build WHERE clause
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Check for strings
                    If TypeOf spParameter.Value Is String Then
                        ' Example: @Name with the value "Bar%" gives "[Name] LIKE @Name" and
                        ' matches names beginning with Bar. A string without wildcards acts as an
                        ' equality test, because the value is passed through untouched and any
                        ' wildcard is up to the caller.
                        lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        ' Non-string values fall back to equality. A DBNull.Value is not a String,
                        ' so it lands here too and produces an "=" comparison with NULL, which
                        ' matches no row under ANSI null semantics.
                        lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If
                Next spParameter

                If lstWhereFields.Count > 0 Then
                    strWhereClause = Join(lstWhereFields.ToArray, " AND ")
                    strSelectStatement &= " WHERE " & strWhereClause
                End If

                ' Create Command
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' The LIKE filter of GetDataSetLike followed by the validated ORDER BY, so the server does
    ''' both the filtering and the sorting in one statement.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String,
                                              ByVal scConnection As SqlClient.SqlConnection,
                                              ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Dim strSelectStatement As String, strWhereClause As String
                Dim spParameter As SqlClient.SqlParameter
                Dim lstWhereFields As New List(Of String)

                strSelectStatement = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' Build WHERE clause
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Check for strings
                    If TypeOf spParameter.Value Is String Then
                        lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If
                Next spParameter

                If lstWhereFields.Count > 0 Then
                    strWhereClause = Join(lstWhereFields.ToArray, " AND ")
                    strSelectStatement &= " WHERE " & strWhereClause
                End If

                ' A rejected sort throws here, after the WHERE list is built but before any
                ' command exists.
                strSelectStatement &= " ORDER BY " & ValidatedPosPrinterOrderBy(strOrderBy)

                ' Create Command
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the rows with the given PosPrinterID inside a clsDsPosPrinter. It is the dataset
    ''' form of GetDataTable and runs the same query as GetRecord below, differing only in its error
    ''' message prefix.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection,
                                      ByVal guidPosPrinterID As Guid) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Const strSelectStatement As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]" & " WHERE [PosPrinterID] = @PosPrinterID"
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Dataset form of GetDataTableSort: the single Guid filter plus the validated ORDER BY, with
    ''' the rows landing in the "PosPrinter" table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String,
                                          ByVal scConnection As SqlClient.SqlConnection,
                                          ByVal guidPosPrinterID As Guid) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Dim strSelectStatement As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]" & " WHERE [PosPrinterID] = @PosPrinterID ORDER BY " & ValidatedPosPrinterOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

#End Region

    ''' <summary>
    ''' Fetches by PosPrinterID into a dataset. The return value is never Nothing; with no match the
    ''' "PosPrinter" table in it simply has no rows, so callers must test its row count.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosPrinterID As Guid) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Const strSelectStatement As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]" & " WHERE [PosPrinterID] = @PosPrinterID"
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Equality filter over the given parameters, as in GetDataSet with parameters. Nothing limits
    ''' the result to one row, so all matching rows come back.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Dim strSelectStatement As String, strWhereClause As String
                Dim spParameter As SqlClient.SqlParameter
                Dim lstWhereFields As New List(Of String)

                strSelectStatement = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' Build WHERE clause
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                Next spParameter

                If lstWhereFields.Count > 0 Then
                    strWhereClause = Join(lstWhereFields.ToArray, " AND ")
                    strSelectStatement &= " WHERE " & strWhereClause
                End If

                ' Create Command
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Uses the LIKE-for-strings filter of GetDataSetLike under the GetRecord error prefix; a
    ''' wildcard value can match many rows.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Try
                Dim strSelectStatement As String, strWhereClause As String
                Dim spParameter As SqlClient.SqlParameter
                Dim lstWhereFields As New List(Of String)

                strSelectStatement = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' Build WHERE clause
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Check for strings
                    If TypeOf spParameter.Value Is String Then
                        lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If
                Next spParameter

                If lstWhereFields.Count > 0 Then
                    strWhereClause = Join(lstWhereFields.ToArray, " AND ")
                    strSelectStatement &= " WHERE " & strWhereClause
                End If

                ' Create Command
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsPosPrinter As New clsDsPosPrinter()
                        sdA.Fill(dsPosPrinter, "PosPrinter")
                        Return dsPosPrinter
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Runs an unfiltered select on the caller's connection and transaction and returns only the
    ''' first row the server sends, or Nothing when the table is empty. With no ORDER BY, which row
    ''' comes first is not defined.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection,
                                      ByVal stTransaction As SqlClient.SqlTransaction) As clsDrPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            ' Declared outside the Try and preset to Nothing, so the Return after the Try yields
            ' Nothing when no row was read.
            Dim drPosPrinter As clsDrPosPrinter = Nothing ' Initialize

            Try
                Const strSelectStatement As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"
                ' The transaction goes to the command because SqlClient refuses to run a command
                ' on a connection with a pending local transaction unless the command is enlisted
                ' in it; Nothing is accepted when no transaction is open.
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        ' The table is disposed when this block ends, but the row taken from it
                        ' still belongs to it, so the returned row keeps its values and its Table
                        ' reference.
                        Using dtPosPrinter As New clsDtPosPrinter()
                            sdA.Fill(dtPosPrinter)

                            ' Check for success
                            If dtPosPrinter.Rows.Count > 0 Then
                                ' The cast succeeds only if clsDtPosPrinter creates its rows as
                                ' clsDrPosPrinter; otherwise the InvalidCastException is wrapped
                                ' by the general Catch. Any rows after the first are dropped.
                                drPosPrinter = CType(dtPosPrinter.Rows(0), clsDrPosPrinter)
                            End If

                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataRow: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try

            ' Reached only when no exception escaped, since both catch blocks leave by throwing.
            Return drPosPrinter
        End Using

    End Function

    ''' <summary>
    ''' Parameter-filtered form of GetDataRow, using one equality test per parameter inside the
    ''' caller's transaction. With several matches only the first row returned is kept, and with
    ''' none the result is Nothing.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosPrinter

        Using tcMyTrace As New modPerformance.TraceObject()
            Dim drPosPrinter As clsDrPosPrinter = Nothing ' Initialize

            Try
                Dim strSelectStatement As String, strWhereClause As String
                Dim spParameter As SqlClient.SqlParameter
                Dim lstWhereFields As New List(Of String)

                strSelectStatement = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' Build WHERE clause
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Example: a single parameter "@PosPrinterID" yields " WHERE [PosPrinterID] =
                    ' @PosPrinterID", so the returned row is the one with that ID if it exists.
                    lstWhereFields.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                Next spParameter

                If lstWhereFields.Count > 0 Then
                    strWhereClause = Join(lstWhereFields.ToArray, " AND ")
                    strSelectStatement &= " WHERE " & strWhereClause
                End If

                ' Create Command
                Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdA As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtPosPrinter As New clsDtPosPrinter()
                            sdA.Fill(dtPosPrinter)

                            ' Check for success
                            If dtPosPrinter.Rows.Count > 0 Then
                                ' As in the unfiltered overload, this keeps only the first
                                ' matching row and casts it to clsDrPosPrinter, and the cast
                                ' depends on the typed table's row type.
                                drPosPrinter = CType(dtPosPrinter.Rows(0), clsDrPosPrinter)
                            End If

                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tcMyTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tcMyTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataRow: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try

            ' Nothing here means no row matched the parameters, which is distinct from a failure,
            ' because failures always arrive as exceptions.
            Return drPosPrinter
        End Using

    End Function

End Class
