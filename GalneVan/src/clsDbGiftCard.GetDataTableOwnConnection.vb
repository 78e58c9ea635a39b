' Reads rows of the GiftCard table from SQL Server into typed containers: a single clsDrGiftCard
' row, a clsDtGiftCard table or a clsDsGiftCard set. Each method builds a SELECT of the same seven
' columns, opens its own connection from g_strConnectionString, runs the command with a 60-second
' timeout, fills the result and closes the connection, so calls share no connection or
' transaction. Variants filter by an Int32 ID or by SqlParameters whose names double as column
' names, joined with AND and using LIKE for string values in the Like variants. Sorted variants
' pass their clause through CheckOrderBy before any SQL runs. Failures inside each Try are traced
' and wrapped in ApplicationException, except ThreadAbortException, which is rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.ServiceModel
Imports System.Text.RegularExpressions
Imports Valtatia.PosSync

Partial Public NotInheritable Class clsDbGiftCard

    ''' <summary>
    ''' Checks a caller-supplied ORDER BY clause against a fixed pattern and returns it unchanged,
    ''' because it is concatenated into the SQL text, where column names cannot be passed as
    ''' parameters. It throws rather than dropping bad parts, so a caller never gets a silently
    ''' different sort.
    ''' </summary>
    Private Shared Function CheckOrderBy(strOrderBy As String) As String

        'Only allow column names of the table, optionally with a sort direction
        Dim strColumn As String = "(\[?GiftCard\]?\.)?\[?(GiftCardID|Code|Created|Activated|InitialValue|CurrentValue|Active)\]?(\s+(ASC|DESC))?"

        ' The ^ and $ anchors make the whole string a list of such items, and matching ignores
        ' case. Example: " code desc, [GiftCard].[Created] " passes, "Code DESC Created" fails for
        ' lack of a comma, and an empty string fails because at least one column is required.
        ' Nothing is tested first because Regex.IsMatch throws ArgumentNullException for it.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*" & strColumn & "(\s*,\s*" & strColumn & ")*\s*$", RegexOptions.IgnoreCase) Then
            ' Callers build the SQL inside their Try, so their general catch wraps this exception,
            ' and the caller sees it as the inner exception of an "Error retrieving data" message.
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If

        ' The input comes back with its original spacing and casing, because the pattern only
        ' checks the clause and does not normalise it.
        Return strOrderBy

    End Function

    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDbGiftCard.clsDrGiftCard

        ' The Using disposes the trace object on every exit, whether by return or by exception;
        ' both catch blocks pass it the caught exception.
        Using clsTrace As New TraceObject

            ' Stays Nothing unless the fill produces at least one row.
            Dim drReturn As clsDbGiftCard.clsDrGiftCard = Nothing

            Try

                'Construct select statement
                Dim strSQL As String
                ' Holds one condition per parameter, in the order the parameters were passed.
                Dim list As New List(Of String)

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                For Each Param As SqlParameter In aspParams
                    ' Names without '@' are rejected before any SQL is built, because the same
                    ' name is written into the SQL text as the placeholder.
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    ' Trim("@") strips '@' from both ends of the name to form the bracketed
                    ' column, while the untrimmed name stays as the placeholder. Example:
                    ' "@CurrentValue" yields "[CurrentValue] = @CurrentValue".
                    list.Add("[" & Param.ParameterName.Trim("@") & "] = " & Param.ParameterName)
                Next

                ' Join puts " AND " between conditions, so @Code and @Active give " WHERE [Code] =
                ' @Code AND [Active] = @Active".
                If list.Count > 0 Then strSQL &= " WHERE " & Join(list.ToArray, " AND ")

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened once per call, and the Using releases it even if
                    ' Fill throws.
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        ' This is the number of seconds the command may run before SqlClient
                        ' raises a timeout exception, which the general catch then wraps.
                        cm.CommandTimeout = 60
                        ' The caller's own parameter objects are attached. A SqlParameter can
                        ' belong to only one parameter collection at a time, so each call needs
                        ' fresh instances, not ones already added to another command.
                        cm.Parameters.AddRange(aspParams)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            ' The table is disposed at the end of this block, but the row taken
                            ' from it is returned and still belongs to that table.
                            Using dt As New clsDbGiftCard.clsDtGiftCard
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' Only the first row is kept, even if several match. The
                                    ' assignment narrows a DataRow to clsDrGiftCard, which relies
                                    ' on the typed table creating rows of that type.
                                    drReturn = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' This catch comes before the general one so that a thread abort is traced and
                ' rethrown as it is. In the reverse order the general catch would take it first
                ' and wrap it.
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                ' Every other failure, including a rejected parameter name or sort clause, is
                ' traced and wrapped, with the original kept as InnerException.
                Throw New ApplicationException("clsDbGiftCard.GetDataRow: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return drReturn

        End Using

    End Function

    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDbGiftCard.clsDrGiftCard

        Using clsTrace As New TraceObject

            Dim drReturn As clsDbGiftCard.clsDrGiftCard = Nothing

            Try

                'Construct select statement
                Dim strSQL As String
                Dim list As New List(Of String)

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    ' The test is on the runtime type of Value, not on SqlDbType, so a parameter
                    ' declared as NVarChar but holding a non-string value still gets "=".
                    If TypeOf Param.Value Is String Then
                        list.Add("[" & Param.ParameterName.Trim("@") & "] LIKE " & Param.ParameterName)
                    Else
                        list.Add("[" & Param.ParameterName.Trim("@") & "] = " & Param.ParameterName)
                    End If

                Next

                ' Mixed conditions are joined with AND. For example, "@Code" = "GC%" and "@Active"
                ' = True give " WHERE [Code] LIKE @Code AND [Active] = @Active".
                If list.Count > 0 Then strSQL &= " WHERE " & Join(list.ToArray, " AND ")

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            Using dt As New clsDbGiftCard.clsDtGiftCard
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' Wildcards can match several rows, and without an ORDER BY it
                                    ' is not fixed which one comes first and is returned here.
                                    drReturn = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataRow: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Fetches a row by GiftCardID with a fixed parameterised query and returns Nothing when no row
    ''' has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(intGiftCardID As Int32) As clsDbGiftCard.clsDrGiftCard

        Using clsTrace As New TraceObject

            Dim drReturn As clsDbGiftCard.clsDrGiftCard = Nothing

            Try

                'Construct select statement
                Dim strSQL As String

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Int32 argument, so the
                        ' parameter is sent as an int.
                        cm.Parameters.AddWithValue("@GiftCardID", intGiftCardID)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            Using dt As New clsDbGiftCard.clsDtGiftCard

                                da.Fill(dt)
                                ' An empty result leaves drReturn as Nothing instead of throwing,
                                ' so callers must check for it.
                                If dt.Rows.Count > 0 Then
                                    drReturn = dt.Rows(0)
                                End If

                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataRow: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Loads every row of the table into a new clsDtGiftCard with no filter or order. An empty
    ''' table yields an empty table object, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDbGiftCard.clsDtGiftCard

        Using clsTrace As New TraceObject

            Dim dtReturn As clsDbGiftCard.clsDtGiftCard

            Try

                'Construct select statement
                Dim strSQL As String

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            ' The table is created inside the Using blocks but not disposed,
                            ' because it is the return value. If Fill throws, the catch rethrows
                            ' and dtReturn is never returned.
                            dtReturn = New clsDbGiftCard.clsDtGiftCard
                            da.Fill(dtReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Loads every row in the order given by a clause that CheckOrderBy accepts. For example,
    ''' "CurrentValue DESC, Code" sorts by CurrentValue descending, then by Code ascending.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDbGiftCard.clsDtGiftCard

        Using clsTrace As New TraceObject

            Dim dtReturn As clsDbGiftCard.clsDtGiftCard

            Try

                'Construct select statement
                Dim strSQL As String

                ' CheckOrderBy runs while the string is built, before the connection opens, so a
                ' rejected clause never reaches the database and comes back wrapped by the general
                ' catch.
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] ORDER BY " & CheckOrderBy(strOrderBy)

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dtReturn = New clsDbGiftCard.clsDtGiftCard

                            da.Fill(dtReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Returns every row matching all parameters by equality, under the same naming rule as
    ''' GetDataRow; with no parameters it returns the whole table. Unlike GetDataRow it keeps all
    ''' matches, and no match gives an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDbGiftCard.clsDtGiftCard

        Using clsTrace As New TraceObject

            Dim dtReturn As clsDbGiftCard.clsDtGiftCard

            Try

                'Construct select statement
                Dim strSQL As String
                Dim list As New List(Of String)

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    list.Add("[" & Param.ParameterName.Trim("@") & "] = " & Param.ParameterName)
                Next

                If list.Count > 0 Then strSQL &= " WHERE " & Join(list.ToArray, " AND ")

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        ' Parameters are attached only after every name has passed the '@' check,
                        ' so a bad name fails before the command holds any of them.
                        cm.Parameters.AddRange(aspParams)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dtReturn = New clsDbGiftCard.clsDtGiftCard
                            da.Fill(dtReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Combines the equality filter with a checked ORDER BY. The WHERE clause, if any, is added
    ''' first because ORDER BY must come last in the statement.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDbGiftCard.clsDtGiftCard

        Using clsTrace As New TraceObject

            Dim dtReturn As clsDbGiftCard.clsDtGiftCard

            Try

                'Construct select statement
                Dim strSQL As String
                Dim list As New List(Of String)

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    list.Add("[" & Param.ParameterName.Trim("@") & "] = " & Param.ParameterName)
                Next

                If list.Count > 0 Then strSQL &= " WHERE " & Join(list.ToArray, " AND ")
                ' The clause is appended whether or not there are parameters, so strOrderBy is
                ' required here, and Nothing or an empty string makes the call throw. Example:
                ' @Active = True with "Created DESC" gives "... WHERE [Active] = @Active ORDER BY
                ' Created DESC".
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dtReturn = New clsDbGiftCard.clsDtGiftCard
                            da.Fill(dtReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Returns every row matching the parameters, with LIKE for string values and "=" for all
    ''' others, as in GetDataRowLike; with no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDbGiftCard.clsDtGiftCard

        Using clsTrace As New TraceObject

            Dim dtReturn As clsDbGiftCard.clsDtGiftCard

            Try

                'Construct select statement
                Dim strSQL As String
                Dim list As New List(Of String)

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If


                    ' A string value without wildcards still matches exactly under LIKE, except
                    ' that characters such as %, _ and [ in the value are read as pattern
                    ' characters.
                    If TypeOf Param.Value Is String Then
                        list.Add("[" & Param.ParameterName.Trim("@") & "] LIKE " & Param.ParameterName)
                    Else
                        list.Add("[" & Param.ParameterName.Trim("@") & "] = " & Param.ParameterName)
                    End If

                Next

                If list.Count > 0 Then strSQL &= " WHERE " & Join(list.ToArray, " AND ")

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dtReturn = New clsDbGiftCard.clsDtGiftCard
                            da.Fill(dtReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Applies the LIKE filtering of GetDataTableLike and then a checked ORDER BY, which is
    ''' required here.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDbGiftCard.clsDtGiftCard

        Using clsTrace As New TraceObject

            Dim dtReturn As clsDbGiftCard.clsDtGiftCard

            Try

                'Construct select statement
                Dim strSQL As String
                Dim list As New List(Of String)

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If


                    If TypeOf Param.Value Is String Then
                        list.Add("[" & Param.ParameterName.Trim("@") & "] LIKE " & Param.ParameterName)
                    Else
                        list.Add("[" & Param.ParameterName.Trim("@") & "] = " & Param.ParameterName)
                    End If

                Next

                If list.Count > 0 Then strSQL &= " WHERE " & Join(list.ToArray, " AND ")
                ' The sort clause is checked only after every parameter name has passed, so a bad
                ' name is reported before a bad sort order.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dtReturn = New clsDbGiftCard.clsDtGiftCard
                            da.Fill(dtReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Returns the rows whose GiftCardID equals the argument as a table, which is empty when none
    ''' match, instead of a single row or Nothing as GetDataRow(Int32) does.
    ''' </summary>
    Friend Shared Function GetDataTable(intGiftCardID As Int32) As clsDbGiftCard.clsDtGiftCard

        Using clsTrace As New TraceObject

            Dim dtReturn As clsDbGiftCard.clsDtGiftCard

            Try

                'Construct select statement
                Dim strSQL As String

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddWithValue("@GiftCardID", intGiftCardID)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dtReturn = New clsDbGiftCard.clsDtGiftCard
                            da.Fill(dtReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Filters by ID and sorts with a checked ORDER BY; the sort applies only to the rows the ID
    ''' filter returns.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, intGiftCardID As Int32) As clsDbGiftCard.clsDtGiftCard

        Using clsTrace As New TraceObject

            Dim dtReturn As clsDbGiftCard.clsDtGiftCard

            Try

                'Construct select statement
                Dim strSQL As String

                ' CheckOrderBy runs while the string is built, before the parameter is added or
                ' the connection opens.
                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID ORDER BY " & CheckOrderBy(strOrderBy)

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddWithValue("@GiftCardID", intGiftCardID)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dtReturn = New clsDbGiftCard.clsDtGiftCard
                            da.Fill(dtReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dtReturn

        End Using

    End Function

    ''' <summary>
    ''' Fills a new typed dataset with the whole table, placing the rows in its table named
    ''' "GiftCard".
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsGiftCard

        Using clsTrace As New TraceObject

            Dim dsReturn As clsDsGiftCard

            Try

                'Construct select statement
                Dim strSQL As String

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dsReturn = New clsDsGiftCard
                            ' With no table mappings on the adapter, Fill puts the rows into the
                            ' dataset table with this name and creates that table if it is
                            ' missing. The name must match the typed dataset's table for its typed
                            ' accessors to see the rows.
                            da.Fill(dsReturn, "GiftCard")
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dsReturn

        End Using

    End Function

    ''' <summary>
    ''' Works like GetDataSet, with the rows ordered by a clause CheckOrderBy accepts; Nothing or an
    ''' empty clause throws before the connection opens.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsGiftCard

        Using clsTrace As New TraceObject

            Dim dsReturn As clsDsGiftCard

            Try

                'Construct select statement
                Dim strSQL As String

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] ORDER BY " & CheckOrderBy(strOrderBy)

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dsReturn = New clsDsGiftCard
                            da.Fill(dsReturn, "GiftCard")
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dsReturn

        End Using

    End Function

    ''' <summary>
    ''' Fills a dataset the way GetDataTable(ParamArray) fills a table: equality filters joined with
    ''' AND, and every row when no parameters are given.
    ''' </summary>
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsGiftCard

        Using clsTrace As New TraceObject

            Dim dsReturn As clsDsGiftCard

            Try

                'Construct select statement
                Dim strSQL As String
                Dim list As New List(Of String)

                strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    list.Add("[" & Param.ParameterName.Trim("@") & "] = " & Param.ParameterName)
                Next

                If list.Count > 0 Then strSQL &= " WHERE " & Join(list.ToArray, " AND ")

                'Execute select statement
                Using cn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New System.Data.SqlClient.SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cm)
                            dsReturn = New clsDsGiftCard
                            ' Each call creates its own dataset, so results of separate calls
                            ' never mix, and the caller owns the returned set.
                            da.Fill(dsReturn, "GiftCard")
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw

            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

            'Return
            Return dsReturn

        End Using

    End Function

End Class
