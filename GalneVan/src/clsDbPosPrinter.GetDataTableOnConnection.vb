' Reads rows of the PosPrinter table into typed ADO.NET containers in three families. GetRecord
' and GetRecordLike open their own connection from g_strConnectionString and fill a new
' clsDsPosPrinter dataset. GetDataRow and GetDataRowLike run on a connection the caller supplies
' and return only the first row, or Nothing. The GetDataTable variants return a whole
' clsDtPosPrinter table, with an optional sort. Every query selects the same nine columns, and
' filtered overloads turn each SqlParameter name into a column test joined with AND. Each method
' hands failures to a TraceObject, rethrows thread aborts unchanged and wraps every other
' exception in an ApplicationException.
Option Strict On
Option Explicit On
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPrinter

    ''' <summary>
    '''   Retrieving Records, returns clsDsPosPrinter containing data from table PosPrinter.
    ''' </summary>
    ''' <param name="guidPosPrinterID"></param>
    ''' <returns>clsDsPosPrinter</returns>
    ''' <remarks> OpenConnection - Yes; OpeanTables - PosPrinter </remarks>
    Friend Shared Function GetRecord(ByVal guidPosPrinterID As Guid) As clsDsPosPrinter
        ' The TraceObject spans the whole call so that both catch blocks can hand it the
        ' exception, and the Using disposes it however the method exits.
        Using objTrace As TraceObject = New TraceObject()
            Try
                ' The lookup filters on PosPrinterID through the @PosPrinterID placeholder, so the
                ' Guid reaches the server only as a parameter value and never as SQL text.
                Dim strSql As String = "SELECT " & _
                                                "[PosPrinterID], " & _
                                                "[Name], " & _
                                                "[ReceiptName], " & _
                                                "[Device], " & _
                                                "[PrinterType], " & _
                                                "[WidthChars], " & _
                                                "[FontSize], " & _
                                                "[CutDots], " & _
                                                "[Active] " & _
                                        "FROM " & _
                                                "[PosPrinter] " & _
                                        "WHERE " & _
                                                "[PosPrinterID] = @PosPrinterID"

                ' Get The PosPrinter Table
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open The Connection
                    scConnection.Open()
                    ' Execute The Query To Populate The Data Row
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' CommandTimeout is in seconds, so a query still running after 60 seconds
                        ' raises a SqlException, which the general catch below wraps.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET value, so a Guid is sent
                        ' as uniqueidentifier; the name must match the placeholder in the SQL text
                        ' exactly.
                        scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
                        ' The adapter only has its SelectCommand set from scCommand, so here it
                        ' does nothing but read.
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            ' Populate The DataSet
                            GetRecord = New clsDsPosPrinter()
                            ' Fill loads every matching row into the dataset table named
                            ' PosPrinter and creates that table if the dataset lacks one; zero
                            ' matches give an empty table rather than Nothing, so callers must
                            ' test the row count.
                            sdaAdapter.Fill(GetRecord, "PosPrinter")
                        End Using
                    End Using
                    ' The explicit Close is followed by End Using, which also closes the
                    ' connection when it disposes it, so the connection is released even if Fill
                    ' throws.
                    scConnection.Close()
                End Using
            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                ' Any other failure (connect, SQL error, timeout, bad cast) is traced first, then
                ' rethrown as an ApplicationException whose message names the method and table and
                ' whose InnerException keeps the original error.
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    '''   Retrieving Records, returns clsDsPosPrinter containing data from table PosPrinter. Pass the parameters to filter the results. All values must match.
    ''' </summary>
    ''' <param name="aspParams">SqlParameter[], comma separated parameter list.</param>
    ''' <returns>clsDsPosPrinter</returns>
    ''' <remarks> OpenConnection - Yes; OpeanTables - PosPrinter </remarks>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinter
        ' Takes any number of filter parameters; with none, no WHERE clause is added and the
        ' dataset receives every PosPrinter row.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim aryWheres As New List(Of String)
                Dim strSql As String
                Dim strWhere As String

                ' The base SELECT ends without a space, and the WHERE text added below begins with
                ' one, so the two strings join into valid SQL.
                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Parameters To Filter Data
                For Each spParam As SqlParameter In aspParams
                    ' Each name must start with '@' because it serves as the SQL placeholder and,
                    ' once stripped, as the column name. A bad name stops the method before any
                    ' connection opens, and the general catch then wraps this ApplicationException
                    ' a second time.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends to get the column, so a parameter named
                    ' @Device holding 'LPT1' becomes the clause [Device] = @Device, while 'LPT1'
                    ' stays in the parameter.
                    aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next spParam
                ' The clauses are joined with AND, so every condition must hold: parameters @Name
                ' and @Active produce WHERE [Name] = @Name AND [Active] = @Active.
                If aryWheres.Count > 0 Then
                    strWhere = " WHERE " & Join((aryWheres.ToArray), " AND ")
                    ' Where Statement
                    strSql += strWhere
                End If

                ' Get The PosPrinter Table
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open The Connection
                    scConnection.Open()
                    ' Execute The Query To Populate The Data Row
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects are added to this command's collection
                        ' as they are. ADO.NET refuses a parameter that already belongs to another
                        ' command's collection, so each call needs fresh parameter instances.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            ' Populate The DataSet
                            GetRecord = New clsDsPosPrinter()
                            ' The result lands in the PosPrinter table of a new dataset; if
                            ' nothing matches every condition, that table is empty.
                            sdaAdapter.Fill(GetRecord, "PosPrinter")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    '''   Retrieving Records, returns clsDsPosPrinter containing data from table PosPrinter. Pass the parameters to filter the results. All values must match.
    ''' </summary>
    ''' <param name="aspParams">SqlParameter[], comma separated parameter list.</param>
    ''' <returns>clsDsPosPrinter</returns>
    ''' <remarks> OpenConnection - Yes; OpeanTables - PosPrinter </remarks>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinter
        ' Follows the same flow as the filtered GetRecord, except that string-valued parameters
        ' are compared with LIKE, so the caller can put SQL wildcards in the value itself.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim aryWheres As New List(Of String)
                Dim strSql As String
                Dim strWhere As String

                ' This is the same nine-column SELECT as every other method here, so a column
                ' added to one query must be added to all of them to keep the typed containers
                ' consistent.
                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Parameters To Filter Data
                For Each spParam As SqlParameter In aspParams
                    ' The '@' rule applies here as well, because LIKE and = clauses both reuse the
                    ' parameter name as placeholder and column.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice depends on the runtime type of Value: only a String gets LIKE,
                    ' while a Guid, number, Boolean, Nothing or DBNull value keeps an exact =
                    ' test.
                    If TypeOf spParam.Value Is String Then
                        ' LIKE adds no wildcards of its own. A value of 'Kitchen%' matches names
                        ' beginning with Kitchen, while plain 'Kitchen' matches only that text, as
                        ' far as the column's collation treats it as equal.
                        aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string parameters still filter exactly, so one call can mix
                        ' patterns, such as @Name = 'Bar%', with exact values, such as @Active =
                        ' True.
                        aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If aryWheres.Count > 0 Then
                    strWhere = " WHERE " & Join((aryWheres.ToArray), " AND ")
                    ' Where Statement
                    strSql += strWhere
                End If

                ' Get The PosPrinter Table
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Open The Connection
                    scConnection.Open()
                    ' Execute The Query To Populate The Data Row
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' These parameters supply the values for every LIKE and = placeholder
                        ' built above, so each name in the WHERE text has a matching parameter.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            ' Populate The DataSet
                            GetRecordLike = New clsDsPosPrinter()
                            ' The rows matching the patterns go into the PosPrinter table of a new
                            ' dataset, which is empty when nothing matches.
                            sdaAdapter.Fill(GetRecordLike, "PosPrinter")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetRecord: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    '************************************************************************************ 
    'STRONGLY TYPED DATA ROW
    '************************************************************************************ 

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataRow
    ' 
    ' Arguments: scConnection - The Connection To Use
    '
    ' Returns:   PosPrinterDataRow ( Strongly Typed )
    '            or Nothing
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '*******************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPosPrinter.clsDrPosPrinter
        ' Unlike GetRecord, this method and those after it never open, close or dispose
        ' scConnection. SqlDataAdapter.Fill opens a closed connection just for the fill and leaves
        ' an open one open, so either state works.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim strSql As String
                ' The result starts as Nothing so that an empty table returns Nothing instead of a
                ' row.
                Dim clsDrPosPrinterRecord As clsDbPosPrinter.clsDrPosPrinter = Nothing

                ' With no WHERE and no ORDER BY, the whole table is read, and the server decides
                ' which row comes back first.
                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Execute The Query To Populate The Data Row
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' This query uses the same 60-second timeout as the rest of the class.
                    scCommand.CommandTimeout = 60

                    ' Populate The DataSet
                    Using sdaAdapter = New SqlDataAdapter(scCommand)

                        ' The typed table exists only for this call, and just its first row is
                        ' handed back to the caller.
                        Using dtPosPrinter As New clsDbPosPrinter.clsDtPosPrinter
                            ' Fill loads every row even though only one is kept, so the work grows
                            ' with the size of the table.
                            sdaAdapter.Fill(dtPosPrinter)
                            ' Assign Our Row
                            If dtPosPrinter.Rows.Count > 0 Then
                                ' The cast relies on clsDtPosPrinter creating clsDrPosPrinter
                                ' rows; an InvalidCastException here would reach the general catch
                                ' and be wrapped like any other failure.
                                clsDrPosPrinterRecord = CType(dtPosPrinter.Rows(0), clsDbPosPrinter.clsDrPosPrinter)
                            End If
                        End Using

                    End Using
                End Using

                ' Return The Data
                GetDataRow = clsDrPosPrinterRecord

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                ' The error is traced before wrapping, so the trace keeps the original exception
                ' type as well as the wrapped one that callers receive.
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataRow: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataRow
    ' 
    ' Arguments: scConnection - The Connection To Use
    '            
    '            aspParams -  SqlParameterCollection
    '
    ' Returns:   PosPrinterDataRow ( Strongly Typed )
    '            or Nothing
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '            All Values Must Match.
    '*******************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPrinter.clsDrPosPrinter
        ' Builds the same AND-joined equality filter as the filtered GetRecord, but runs it on the
        ' caller's connection and returns only the first matching row, or Nothing.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim aryWheres As New List(Of String)
                Dim strSql As String
                Dim strWhere As String
                ' The row stays Nothing unless the filtered query returns at least one row.
                Dim clsDrPosPrinterRecord As clsDbPosPrinter.clsDrPosPrinter = Nothing

                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Parameters To Filter Data
                For Each spParam As SqlParameter In aspParams
                    ' The name check runs before the command exists, so a bad name fails without
                    ' any round trip to the server.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, @PosPrinterID holding a Guid gives [PosPrinterID] =
                    ' @PosPrinterID, the same filter that the Guid overload further down writes by
                    ' hand.
                    aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next spParam
                ' With an empty parameter list no WHERE is added, and the method acts like the
                ' overload that takes only a connection.
                If aryWheres.Count > 0 Then
                    strWhere = " WHERE " & Join((aryWheres.ToArray), " AND ")
                    ' Where Statement
                    strSql += strWhere
                End If

                ' Execute The Query To Populate The Data Row
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Parameters are attached only after the SQL text is complete; if a
                    ' placeholder had no matching parameter, the server would report an undeclared
                    ' variable.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Populate The DataSet
                    Using sdaAdapter = New SqlDataAdapter(scCommand)

                        Using dtPosPrinter As New clsDbPosPrinter.clsDtPosPrinter
                            sdaAdapter.Fill(dtPosPrinter)
                            ' Assign Our Row
                            If dtPosPrinter.Rows.Count > 0 Then
                                ' When several rows match, only the first is kept, and without an
                                ' ORDER BY the query does not fix which row that is.
                                clsDrPosPrinterRecord = CType(dtPosPrinter.Rows(0), clsDbPosPrinter.clsDrPosPrinter)
                            End If
                        End Using

                    End Using
                End Using

                ' Return The Data
                GetDataRow = clsDrPosPrinterRecord

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataRow: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataRow
    ' 
    ' Arguments: scConnection - The Connection To Use
    '            
    '            aspParams -  SqlParameterCollection
    '
    ' Returns:   PosPrinterDataRow ( Strongly Typed )
    '            or Nothing
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '            All Values Must Match.
    '*******************************************************************************
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPrinter.clsDrPosPrinter
        ' Combines the LIKE rule for string values with the first-row-or-Nothing return of
        ' GetDataRow, on the caller's connection.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim aryWheres As New List(Of String)
                Dim strSql As String
                Dim strWhere As String
                ' Nothing is the result whenever no row matches the patterns and exact values.
                Dim clsDrPosPrinterRecord As clsDbPosPrinter.clsDrPosPrinter = Nothing

                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Parameters To Filter Data
                For Each spParam As SqlParameter In aspParams
                    ' A name without '@' is rejected before any clause is built, whatever type its
                    ' value has.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' A parameter created with a String value gets LIKE; one whose Value is
                    ' Nothing or DBNull is not a String, so it stays on =.
                    If TypeOf spParam.Value Is String Then
                        ' For instance, @ReceiptName holding '%Bar%' builds [ReceiptName] LIKE
                        ' @ReceiptName and matches any receipt name containing Bar.
                        aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If aryWheres.Count > 0 Then
                    ' String and non-string clauses are joined with the same AND, so a pattern and
                    ' an exact value must both hold for a row to match.
                    strWhere = " WHERE " & Join((aryWheres.ToArray), " AND ")
                    ' Where Statement
                    strSql += strWhere
                End If

                ' Execute The Query To Populate The Data Row
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's parameter objects become part of this command, so each call
                    ' needs its own instances.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Populate The DataSet
                    Using sdaAdapter = New SqlDataAdapter(scCommand)

                        Using dtPosPrinter As New clsDbPosPrinter.clsDtPosPrinter
                            sdaAdapter.Fill(dtPosPrinter)
                            ' Assign Our Row
                            If dtPosPrinter.Rows.Count > 0 Then
                                ' A loose pattern can match many rows, yet only the first returned
                                ' row comes back, and no sort decides which one.
                                clsDrPosPrinterRecord = CType(dtPosPrinter.Rows(0), clsDbPosPrinter.clsDrPosPrinter)
                            End If
                        End Using

                    End Using
                End Using

                ' Return The Data
                GetDataRowLike = clsDrPosPrinterRecord

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataRow: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataRow
    ' 
    ' Arguments: scConnection - The Connection To Use
    '            
    '            guidPosPrinterID - System.Guid
    '
    ' Returns:   PosPrinterDataRow ( Strongly Typed )
    '            or Nothing
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '*******************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidPosPrinterID As Guid) As clsDbPosPrinter.clsDrPosPrinter
        ' Looks up one printer by its Guid on the caller's connection and returns that row, or
        ' Nothing when no PosPrinterID equals the Guid.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim strSql As String
                Dim clsDrPosPrinterRecord As clsDbPosPrinter.clsDrPosPrinter = Nothing

                ' The @PosPrinterID placeholder in this text must match the name given to
                ' AddWithValue below, or the query fails on the server.
                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter] " & _
                       "WHERE " & _
                               "[PosPrinterID] = @PosPrinterID"

                ' Execute The Query To Populate The Data Row
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Because AddWithValue types the Guid as uniqueidentifier, the comparison is a
                    ' plain key match with no string conversion.
                    scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

                    ' Populate The DataSet
                    Using sdaAdapter = New SqlDataAdapter(scCommand)

                        Using dtPosPrinter As New clsDbPosPrinter.clsDtPosPrinter
                            sdaAdapter.Fill(dtPosPrinter)
                            ' Assign Our Row
                            If dtPosPrinter.Rows.Count > 0 Then
                                ' Only the first row is taken, so if several rows shared a
                                ' PosPrinterID, the rest would be dropped.
                                clsDrPosPrinterRecord = CType(dtPosPrinter.Rows(0), clsDbPosPrinter.clsDrPosPrinter)
                            End If
                        End Using

                    End Using
                End Using

                ' Return The Data
                GetDataRow = clsDrPosPrinterRecord

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataRow: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    '************************************************************************************ 
    'STRONGLY TYPED DATA TABLE
    '************************************************************************************ 

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataTable
    ' 
    ' Arguments: scConnection - The Connection To Use
    '
    ' Returns:   PosPrinterDataTable ( Strongly Typed )
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '*******************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbPosPrinter.clsDtPosPrinter
        ' Returns the entire table, unfiltered and unsorted, as a clsDtPosPrinter; an empty table,
        ' not Nothing, means there are no rows.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim strSql As String

                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Execute The Query To Populate The Data Table
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Populate The DataSet

                    Using sdaAdapter = New SqlDataAdapter(scCommand)
                        ' The table is created just before Fill, so it holds only this query's
                        ' rows and nothing from earlier calls.
                        GetDataTable = New clsDbPosPrinter.clsDtPosPrinter
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch t As Threading.ThreadAbortException
                ' A thread abort during the fill is traced and passed on as it is, so no partially
                ' filled table is returned.
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataTable Sorted By Any Field
    ' 
    ' Arguments: strOrderBy   - Field(s) To Sort By
    '            scConnection - The Connection To Use
    '
    ' Returns:   PosPrinterDataTable ( Strongly Typed )
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '*******************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbPosPrinter.clsDtPosPrinter
        ' strOrderBy is spliced into the SQL text rather than passed as a parameter, because ORDER
        ' BY cannot take column names from parameters; the check against g_strOrderByListPattern
        ' decides which strings may be appended.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim strSql As String

                ' Sort Expression May Only Hold Column Names
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Nothing skips the pattern test and falls through to the unordered default.
                    ' An empty string is still tested, so it reaches that default only if the
                    ' pattern accepts it.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                ' ORDER BY needs an expression after it, and (SELECT NULL) fills that slot without
                ' imposing any order. A value that passed the check is appended verbatim: if
                ' 'Name' is accepted, the query ends ORDER BY Name.
                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter] " & _
                       "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Execute The Query To Populate The Data Table
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' The sort is done by the server, so an ordering over many rows counts against
                    ' the same 60-second limit.
                    scCommand.CommandTimeout = 60


                    ' Populate The DataSet

                    Using sdaAdapter = New SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDbPosPrinter.clsDtPosPrinter
                        ' Rows arrive in the order the server produced, which the DataTable keeps.
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataTable
    ' 
    ' Arguments: scConnection - The Connection To Use
    '            
    '            aspParams - SqlParameterCollection
    '
    ' Returns:   PosPrinterDataTable ( Strongly Typed )
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '            All Values Must Match.
    '*******************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPrinter.clsDtPosPrinter
        ' Filtered version of GetDataTable: every given column must match its value exactly, and
        ' all matching rows come back in whatever order the server chooses.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim aryWheres As New List(Of String)
                Dim strSql As String
                Dim strWhere As String

                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Parameters To Filter Data
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Each parameter adds one equality, so @WidthChars = 42 yields [WidthChars] =
                    ' @WidthChars in the WHERE clause.
                    aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next spParam
                If aryWheres.Count > 0 Then
                    strWhere = " WHERE " & Join((aryWheres.ToArray), " AND ")

                    ' Where Statement
                    strSql += strWhere
                End If

                ' Execute The Query To Populate The Data Table
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter list holds the values for every placeholder just written into
                    ' the WHERE clause.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Populate The DataSet

                    Using sdaAdapter = New SqlDataAdapter(scCommand)
                        GetDataTable = New clsDbPosPrinter.clsDtPosPrinter
                        ' No matches give an empty clsDtPosPrinter rather than Nothing.
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataTable
    ' 
    ' Arguments: scConnection - The Connection To Use
    '
    '            strOrderBy   - Field(s) To Sort By
    '            
    '            aspParams - SqlParameterCollection
    '
    ' Returns:   PosPrinterDataTable ( Strongly Typed )
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '            All Values Must Match.
    '*******************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPrinter.clsDtPosPrinter
        ' Builds the WHERE clause first and appends ORDER BY after it, as SQL requires. The '@'
        ' checks run before the sort check, so a bad parameter name is reported ahead of a bad
        ' sort expression.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim aryWheres As New List(Of String)
                Dim strSql As String
                Dim strWhere As String

                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Parameters To Filter Data
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next spParam
                If aryWheres.Count > 0 Then
                    ' For example, @Active = True with strOrderBy 'Name' (if the pattern accepts
                    ' it) gives ...FROM [PosPrinter] WHERE [Active] = @Active ORDER BY Name.
                    strWhere = " WHERE " & Join((aryWheres.ToArray), " AND ")

                    ' Where Statement
                    strSql += strWhere
                End If
                ' Sort Expression May Only Hold Column Names
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The ApplicationException for a rejected sort is caught by the general
                    ' handler below and wrapped again, so the "Invalid sort expression" text
                    ' appears inside the outer message.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                ' Order By
                strSql += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Execute The Query To Populate The Data Table
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Only the filter values travel as parameters; the sort text is already part
                    ' of strSql.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Populate The DataSet

                    Using sdaAdapter = New SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDbPosPrinter.clsDtPosPrinter
                        ' The filled table holds just the matching rows, sorted by the server when
                        ' a sort was given.
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataTable
    ' 
    ' Arguments: scConnection - The Connection To Use
    '            
    '            aspParams - SqlParameterCollection
    '
    ' Returns:   PosPrinterDataTable ( Strongly Typed )
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '            All Values Must Match.
    '*******************************************************************************
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPrinter.clsDtPosPrinter
        ' Returns every row that passes the filters, with string values compared using LIKE and
        ' all other values with =, in the server's order.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim aryWheres As New List(Of String)
                Dim strSql As String
                Dim strWhere As String

                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Parameters To Filter Data
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The LIKE or = choice is made per parameter, so each parameter's own value
                    ' type decides its clause.
                    If TypeOf spParam.Value Is String Then
                        ' A value with no wildcard, such as 'Front', still goes through LIKE and
                        ' matches only text the collation treats as equal to Front.
                        aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If aryWheres.Count > 0 Then
                    strWhere = " WHERE " & Join((aryWheres.ToArray), " AND ")
                    ' Where Statement
                    strSql += strWhere
                End If

                ' Execute The Query To Populate The Data Table
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters must be fresh per call, because each one is now bound to this
                    ' command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Populate The DataSet

                    Using sdaAdapter = New SqlDataAdapter(scCommand)
                        ' The result is a new table, empty when no row passes every LIKE and
                        ' equality test.
                        GetDataTableLike = New clsDbPosPrinter.clsDtPosPrinter
                        sdaAdapter.Fill(GetDataTableLike)
                    End Using
                End Using

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '*******************************************************************************
    ' Purpose:   Returns A Strongly-Typed PosPrinterDataTable
    ' 
    ' Arguments: scConnection - The Connection To Use
    '
    '            strOrderBy   - Field(s) To Sort By
    '            
    '            aspParams - SqlParameterCollection
    '
    ' Returns:   PosPrinterDataTable ( Strongly Typed )
    '
    ' Notes:     scConnection Must Be A Valid SqlConnection
    '            All Values Must Match.
    '*******************************************************************************
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPrinter.clsDtPosPrinter
        ' Combines LIKE filtering with a validated sort: the WHERE clause comes first, then ORDER
        ' BY, either from strOrderBy or the (SELECT NULL) default.
        Using objTrace As TraceObject = New TraceObject()
            Try

                ' Variables
                Dim aryWheres As New List(Of String)
                Dim strSql As String
                Dim strWhere As String

                strSql = "SELECT " & _
                               "[PosPrinterID], " & _
                               "[Name], " & _
                               "[ReceiptName], " & _
                               "[Device], " & _
                               "[PrinterType], " & _
                               "[WidthChars], " & _
                               "[FontSize], " & _
                               "[CutDots], " & _
                               "[Active] " & _
                       "FROM " & _
                               "[PosPrinter]"

                ' Parameters To Filter Data
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' A String value selects LIKE, and every other value type selects an exact
                    ' match, just as in GetDataTableLike.
                    If TypeOf spParam.Value Is String Then
                        aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryWheres.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If aryWheres.Count > 0 Then
                    ' Pattern and exact clauses are joined with AND, and the ORDER BY appended
                    ' below always comes after this WHERE text.
                    strWhere = " WHERE " & Join((aryWheres.ToArray), " AND ")
                    ' Where Statement
                    strSql += strWhere
                End If
                ' Sort Expression May Only Hold Column Names
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The sort expression is checked only after all parameter names pass, and a
                    ' rejection here is wrapped by the general catch like any other error.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                ' Order By
                strSql += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Execute The Query To Populate The Data Table
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters supply the WHERE values, while the sort text is already fixed
                    ' in strSql.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Populate The DataSet

                    Using sdaAdapter = New SqlDataAdapter(scCommand)
                        GetDataTableLikeSort = New clsDbPosPrinter.clsDtPosPrinter
                        ' The table is filled with the filtered rows in the requested order, or in
                        ' no set order when strOrderBy is Nothing or empty.
                        sdaAdapter.Fill(GetDataTableLikeSort)
                    End Using
                End Using

            Catch t As Threading.ThreadAbortException
                objTrace.Exception(t)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                'CATCH ANY OTHER EXCEPTIONS
                Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
