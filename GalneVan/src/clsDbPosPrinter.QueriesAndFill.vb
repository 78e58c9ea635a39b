' Reads rows of the PosPrinter table, always the same nine columns, either into a new
' clsDsPosPrinter returned to the caller or into a DataSet the caller passes in. The Get functions
' run on the caller's connection and transaction. The Fill subs open their own connection from
' g_strConnectionString, so they take no part in any transaction the caller holds. Filters come
' either as a single PosPrinterID Guid or as SqlParameters whose names, minus the '@', double as
' column names and are joined with AND; the Like variants turn string-valued parameters into LIKE
' tests. Each Sort variant passes its ORDER BY text through CheckOrderBy before pasting it into
' the SQL, and every method traces through a TraceObject and wraps failures other than thread
' aborts in ApplicationException.
Partial Public NotInheritable Class clsDbPosPrinter

    ''' <summary>
    ''' Throws ArgumentException unless strOrderBy is a comma-separated list of names built only
    ''' from word characters, square brackets and dots, each optionally followed by ASC or DESC in
    ''' any letter case. For example "Name DESC, [Device]" passes, while Nothing, an empty or
    ''' all-blank string, "Name;x" or "LEN(Name)" throws, because semicolons, parentheses and quotes
    ''' fall outside the allowed set. Whether a name is a real column is not checked here; SQL
    ''' Server rejects an unknown one when the query runs.
    ''' </summary>
    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)

        'only column names with an optional sort direction may be pasted into the sql
        If strOrderBy Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then _
            Throw New ArgumentException("Invalid sort order: " & strOrderBy)

    End Sub

    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        ' The trace object is scoped by Using, so it is disposed however the method leaves,
        ' including through the rethrows in the catch blocks.
        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim dsDataSet As clsDsPosPrinter
                Dim strSql As String
                ' One condition text per parameter is gathered here and joined with AND after the
                ' loop.
                Dim aslParams As List(Of String) = New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                    "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                'add params
                For Each spParam In aspParams

                    'check for missing '@'
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'add param
                    If TypeOf spParam.Value Is String Then

                        'string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)

                    Else

                        'non-string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                    End If

                Next

                ' Example: @Name = "Kit%" and @Active = True give " WHERE [Name] LIKE @Name AND
                ' [Active] = @Active"; only parameter names enter the SQL text, never their
                ' values. Trim("@"c) strips '@' from both ends, so each name must start with '@'
                ' and otherwise spell the column exactly.
                If aslParams.Count > 0 Then _
                    strSql &= " WHERE " & Join(aslParams.ToArray, " AND ")

                ' stTransaction may be Nothing when no transaction is open on scConnection; when
                ' one is open, SqlClient requires it to be given here or the command fails.
                Using scCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' Sixty seconds replaces the SqlCommand default of 30 and covers the whole
                    ' fill below.
                    scCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached as they are, so their names
                    ' match the placeholders just written into the WHERE text.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        ' A fresh typed DataSet is created for each call, so results never mix
                        ' with earlier calls.
                        dsDataSet = New clsDsPosPrinter
                        ' Rows go into the "PosPrinter" table; the adapter opens and closes
                        ' scConnection itself if it was passed in closed.
                        daDataAdapter.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

                Return dsDataSet

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged rather than wrapped like the
                ' errors below.
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                ' Every other error, including the missing-'@' ApplicationException raised in the
                ' loop, is logged and rethrown with the table name, keeping the original as
                ' InnerException.
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim dsDataSet As clsDsPosPrinter
                Dim strSql As String
                Dim aslParams As List(Of String) = New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                    "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                'add params
                For Each spParam In aspParams

                    'check for missing '@'
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'add param
                    If TypeOf spParam.Value Is String Then

                        'string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)

                    Else

                        'non-string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                    End If

                Next

                ' With no parameters the ORDER BY follows the FROM clause directly.
                If aslParams.Count > 0 Then _
                    strSql &= " WHERE " & Join(aslParams.ToArray, " AND ")

                ' Validated after the WHERE is built but before any query is sent; an invalid sort
                ' text throws ArgumentException here, which the outer catch wraps into
                ' ApplicationException.
                CheckOrderBy(strOrderBy)
                ' strOrderBy goes into the SQL text itself rather than as a parameter, which is
                ' why CheckOrderBy has to run first.
                strSql &= " ORDER BY " & strOrderBy

                Using scCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosPrinter
                        daDataAdapter.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

                Return dsDataSet

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns a new clsDsPosPrinter with the rows whose PosPrinterID equals the given Guid; the
    ''' PosPrinter table is empty when nothing matches.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosPrinterID As Guid) As clsDsPosPrinter

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim dsDataSet As clsDsPosPrinter
                Dim strSql As String

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " &
                    "[FontSize], [CutDots], [Active] " &
                    "FROM [PosPrinter] " &
                    "WHERE [PosPrinterID] = @PosPrinterID"

                ' Runs on the caller's connection and, when given, its transaction, like the other
                ' Get functions.
                Using scCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers a uniqueidentifier parameter from the Guid.
                    scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

                    Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosPrinter
                        daDataAdapter.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

                Return dsDataSet

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Runs the same query by ID as GetDataSet on the caller's connection and transaction; the two
    ''' differ only in the method name written into the error message.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosPrinterID As Guid) As clsDsPosPrinter

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim dsDataSet As clsDsPosPrinter
                Dim strSql As String

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                    "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter] " & _
                    "WHERE [PosPrinterID] = @PosPrinterID"

                Using scCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The placeholder name here must match "@PosPrinterID" in the SQL text above.
                    scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

                    Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosPrinter
                        daDataAdapter.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

                Return dsDataSet

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Unlike GetDataSetLike, every parameter becomes an equality test, strings included, so a
    ''' value "Kit%" matches only the literal text "Kit%". No parameters means no WHERE and the
    ''' whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim dsDataSet As clsDsPosPrinter
                Dim strSql As String
                Dim aslParams As List(Of String) = New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                    "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                'add params
                For Each spParam In aspParams

                    'check for missing '@'
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'add param
                    aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                ' Example: @Name = "Kitchen" and @Device = "COM1" give " WHERE [Name] = @Name AND
                ' [Device] = @Device".
                If aslParams.Count > 0 Then _
                    strSql &= " WHERE " & Join(aslParams.ToArray, " AND ")

                Using scCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The same parameter objects that named the columns supply the values bound at
                    ' run time.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosPrinter
                        daDataAdapter.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

                Return dsDataSet

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Builds the same LIKE or equality filter as GetDataSetLike and returns a new clsDsPosPrinter;
    ''' a caller wanting one record still has to handle zero or several rows, since a LIKE pattern
    ''' can match many.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPrinter

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim dsDataSet As clsDsPosPrinter
                Dim strSql As String
                Dim aslParams As List(Of String) = New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                    "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                'add params
                For Each spParam In aspParams

                    'check for missing '@'
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'add param
                    If TypeOf spParam.Value Is String Then

                        'string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)

                    Else

                        'non-string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                    End If

                Next

                ' All conditions must hold, so each added parameter can only narrow the result.
                If aslParams.Count > 0 Then _
                    strSql &= " WHERE " & Join(aslParams.ToArray, " AND ")

                Using scCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosPrinter
                        daDataAdapter.Fill(dsDataSet, "PosPrinter")
                    End Using
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

                Return dsDataSet

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Loads every PosPrinter row into the caller's DataSet under the table name "PosPrinter", on a
    ''' connection of its own. Fill adds to an existing table, so two calls on the same DataSet
    ''' refresh matching rows when the table has a primary key and otherwise add the rows a second
    ''' time.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim strSql As String

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                "[FontSize], [CutDots], [Active] " & _
                "FROM [PosPrinter]"

                ' The connection string comes from g_strConnectionString, so this read runs
                ' outside any caller transaction.
                Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    ' Opened explicitly here and closed at the end; the Using still closes it if
                    ' the fill throws.
                    scConnection.Open()

                    Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                            ' If dsDataSet has no "PosPrinter" table yet, Fill creates one from
                            ' the query's columns; a typed DataSet that already has it receives
                            ' rows in that table.
                            daDataAdapter.Fill(dsDataSet, "PosPrinter")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Same as the unfiltered Fill, with rows ordered by strOrderBy, which must pass CheckOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim strSql As String

                ' Checked before the SQL is built or a connection opened, so invalid sort text
                ' never reaches the database; the ArgumentException is wrapped by the catch below.
                CheckOrderBy(strOrderBy)

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter] ORDER BY " & strOrderBy

                Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosPrinter")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim strSql As String
                Dim aslParams As List(Of String) = New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                    "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                'add params
                For Each spParam In aspParams

                    'check for missing '@'
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'add param
                    aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                ' Example: @Active = True gives " WHERE [Active] = @Active"; with no parameters
                ' all rows are loaded.
                If aslParams.Count > 0 Then _
                    strSql &= " WHERE " & Join(aslParams.ToArray, " AND ")

                Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Parameters are bound after the WHERE text is complete, so every name
                        ' used there has a value.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosPrinter")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Equality filter as in the parameter Fill, followed by an ORDER BY clause, loaded into the
    ''' caller's DataSet on its own connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim strSql As String
                Dim aslParams As List(Of String) = New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " &
                    "[FontSize], [CutDots], [Active] " &
                    "FROM [PosPrinter]"

                'add params
                For Each spParam In aspParams

                    'check for missing '@'
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'add param
                    aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                ' The WHERE must come before the ORDER BY appended below, or the statement is not
                ' valid SQL.
                If aslParams.Count > 0 Then _
                    strSql &= " WHERE " & Join(aslParams.ToArray, " AND ")

                'order
                CheckOrderBy(strOrderBy)
                ' Example: @Active = False with strOrderBy "[Name] ASC" gives "... WHERE [Active]
                ' = @Active ORDER BY [Name] ASC".
                strSql &= " ORDER BY " & strOrderBy

                Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosPrinter")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Loads rows into the caller's DataSet on its own connection, using LIKE for String values and
    ''' equality for all others, as GetDataSetLike does.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim strSql As String
                Dim aslParams As List(Of String) = New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                    "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                'add params
                For Each spParam In aspParams

                    'check for missing '@'
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'add param
                    If TypeOf spParam.Value Is String Then

                        'string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)

                    Else

                        'non-string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                    End If

                Next

                ' Example: @ReceiptName = "%Bar%" gives " WHERE [ReceiptName] LIKE @ReceiptName",
                ' matching any receipt name that contains Bar.
                If aslParams.Count > 0 Then _
                    strSql &= " WHERE " & Join(aslParams.ToArray, " AND ")

                Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The value held by each parameter decides the operator chosen above, so
                        ' changing a value's type from String changes LIKE into equality.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosPrinter")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' LIKE filter as in FillLike with an ORDER BY appended, loaded into the caller's DataSet on
    ''' its own connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim strSql As String
                Dim aslParams As List(Of String) = New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                    "[FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                'add params
                For Each spParam In aspParams

                    'check for missing '@'
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'add param
                    If TypeOf spParam.Value Is String Then

                        'string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)

                    Else

                        'non-string
                        aslParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                    End If

                Next

                If aslParams.Count > 0 Then _
                    strSql &= " WHERE " & Join(aslParams.ToArray, " AND ")

                ' Sort text is checked after the WHERE is built; a failure throws before the
                ' connection below is opened.
                CheckOrderBy(strOrderBy)
                strSql &= " ORDER BY " & strOrderBy

                Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosPrinter")
                        End Using
                    End Using

                    ' Closing here returns the connection before the Using ends; rows already
                    ' loaded stay in dsDataSet.
                    scConnection.Close()
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Loads the row with the given PosPrinterID into the caller's DataSet on its own connection;
    ''' nothing is added when no row matches.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPosPrinterID As Guid)

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim strSql As String

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " &
                "[FontSize], [CutDots], [Active] " &
                "FROM [PosPrinter] " &
                "WHERE [PosPrinterID] = @PosPrinterID"

                Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The Guid is bound as a parameter, so it never enters the SQL text.
                        scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

                        Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                            ' If the row is already in the table and the table has a primary key,
                            ' Fill refreshes it instead of adding a second copy.
                            daDataAdapter.Fill(dsDataSet, "PosPrinter")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Same as the Fill by ID, with an ORDER BY clause appended to the single-ID query.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPosPrinterID As Guid)

        Using tcTrace = New modPerformance.TraceObject()

            Try

                Dim strSql As String

                ' Validated before the SQL string is built, so the concatenation below only ever
                ' sees text that passed CheckOrderBy.
                CheckOrderBy(strOrderBy)

                'start building sql
                strSql = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], " & _
                "[FontSize], [CutDots], [Active] " & _
                "FROM [PosPrinter] " & _
                "WHERE [PosPrinterID] = @PosPrinterID ORDER BY " & strOrderBy

                Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The ID filter is bound here while the sort text is already part of the
                        ' SQL string.
                        scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

                        Using daDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                            daDataAdapter.Fill(dsDataSet, "PosPrinter")
                        End Using
                    End Using

                    ' The Using still closes the connection if the fill above throws.
                    scConnection.Close()
                End Using

                'decrypt fields here
                ' -- not required --

                'convert to local time here
                ' -- not required --

            Catch ex As System.Threading.ThreadAbortException
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinter.Fill: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

End Class
