' Reads rows of the POSKitItem table over a connection the caller passes in, and returns them as a
' single typed row, a typed table or a typed dataset. Every query selects the same thirteen
' columns. Filters come either from a fixed POSKitItemID value or from SqlParameters whose names,
' minus the '@', become column names. Sort text is passed through CheckedOrderBy before it is
' appended. Each method builds its SQL, runs it through a SqlDataAdapter with a five-second
' timeout, and disposes the command and adapter before returning. Failures other than thread
' aborts are logged through a TraceObject and rethrown as an ApplicationException that wraps the
' original error.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPOSKitItem

    ''' <summary>
    ''' Sort text for the ORDER BY clause is spliced into the SQL as written, so this check is the
    ''' only guard on it. Only a comma-separated list of column names (word characters, square
    ''' brackets and dots), each optionally followed by ASC or DESC, passes.
    ''' That rules out quotes, semicolons, parentheses and hyphens, so no literals, comments or
    ''' further statements can get in. For example, "[ProductCode] DESC, POSKitItemQty" passes and
    ''' "ProductCode; SELECT 1" is rejected.
    ''' </summary>
    Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
        ' Only column names, brackets, dots, commas and sort keywords may be used
        Const strItem As String = "(?:\[[\w\s\.,]+\]|\w+)(?:\.(?:\[[\w\s\.,]+\]|\w+))*(?:\s+(?:ASC|DESC))?"
        ' The whole string must match, with optional whitespace around it, and IgnoreCase lets asc
        ' or Desc through. Bracketed names may hold spaces, dots and commas: "[Kit Item].Qty asc"
        ' matches [Kit Item] as a bracketed name, then .Qty, then a space and asc. A Nothing
        ' argument skips the test and is returned as is.
        If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:" & strItem & "(?:\s*,\s*" & strItem & ")*)?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            ' Callers call this inside their Try blocks, so they see this exception wrapped in
            ' their own ApplicationException, with this one as the inner exception.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The checked text is returned unchanged, spacing and case included, so exactly what was
        ' tested is what gets spliced into the SQL.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Returns the first POSKitItem row that meets every supplied parameter, or Nothing when no row
    ''' does. String values are compared with LIKE and all other values with =, and with no
    ''' parameters every row qualifies. No ORDER BY is sent, so when several rows match, the
    ''' database decides which one comes first.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDrPOSKitItem

        ' The TraceObject is disposed at End Using on every exit, whether the method returns or
        ' throws.
        Using Trace As New TraceObject

            ' Stays Nothing unless the query yields at least one row, and that Nothing is the
            ' not-found result the caller receives.
            Dim drReturn As clsDrPOSKitItem = Nothing

            Try

                Dim strSQL As String
                ' Holds one condition per parameter, and they are later joined with AND so that a
                ' row must meet all of them.
                Dim asWhere As New List(Of String)

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]"

                ' A ParamArray called with no parameters gives an empty array, so the loop is
                ' skipped and no WHERE clause is added.
                For Each sp As SqlParameter In aspParams
                    ' The parameter name doubles as the column name, so it must start with '@' and
                    ' the rest must name a POSKitItem column. A wrong column name only fails when
                    ' the server runs the query.
                    If Not sp.ParameterName.StartsWith("@") Then
                        ' Thrown inside the Try, so the general Catch below wraps this exception
                        ' too.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    Else
                        ' The test is on the runtime type of Value. A String picks LIKE, while a
                        ' Guid, number, date or DBNull picks =. The String "5" therefore uses
                        ' LIKE, but the Integer 5 uses =.
                        If TypeOf sp.Value Is String Then
                            ' Trim removes '@' from both ends, so @ProductCode becomes
                            ' [ProductCode] LIKE @ProductCode. The caller supplies any wildcards:
                            ' the value AB% matches codes beginning with AB, while a value without
                            ' % or _ has to match the whole code.
                            asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                        Else
                            ' For example, @POSKitID with a Guid value yields [POSKitID] =
                            ' @POSKitID. Under SQL Server's default settings, a comparison with =
                            ' against DBNull matches no rows.
                            asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                        End If
                    End If
                Next
                If asWhere.Count > 0 Then
                    ' Conditions keep the order in which the parameters were passed. @POSKitID and
                    ' @ProductCode (with a String value) give WHERE [POSKitID] = @POSKitID AND
                    ' [ProductCode] LIKE @ProductCode.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The timeout is in seconds, and a slower query raises a SqlException that the
                    ' Catch wraps. AddRange below attaches the caller's own SqlParameter objects,
                    ' not copies. ADO.NET refuses a parameter that already sits in another
                    ' command's collection, so the same objects cannot be handed to a second query
                    ' as they are.
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        ' The typed table is what makes the rows come back as clsDrPOSKitItem.
                        ' Fill opens a closed connection and closes it again afterwards, and
                        ' leaves an already open connection open.
                        Using dsDataSet As New clsDtPOSKitItem()
                            ' Fill the data table
                            daAdaptor.Fill(dsDataSet)
                            ' Take the first row, if any
                            If dsDataSet.Rows.Count > 0 Then
                                ' DirectCast relies on the typed table creating clsDrPOSKitItem
                                ' rows, and any other row type would throw here and be wrapped
                                ' below. Any further matching rows are discarded.
                                drReturn = DirectCast(dsDataSet.Rows(0), clsDrPOSKitItem)
                            End If
                        End Using
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                ' This clause comes first because VB tries Catch clauses in order. It lets a
                ' thread abort be logged and rethrown unchanged instead of being wrapped by the
                ' general handler.
                Trace.Exception(thrEx)
                ' Throw with no argument keeps the original exception and its stack trace.
                Throw
            Catch ex As Exception
                ' Every other failure is logged before wrapping, so the trace holds the raw error
                ' even though the caller only sees the wrapper.
                Trace.Exception(ex)
                ' The original exception becomes InnerException and its message is appended.
                ' Callers therefore get one exception type for connection, SQL, timeout,
                ' parameter-name and cast failures.
                Throw New ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            ' Reached only when nothing was thrown, so Nothing here always means that no row
            ' matched.
            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Looks up rows by POSKitItemID and returns the first one, or Nothing when no row has that
    ''' value. Unlike GetDataRowLike, the SQL text is fixed and only the parameter value varies.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
                                      ByVal guidPOSKitItemID As System.Guid) As clsDrPOSKitItem

        Using Trace As New TraceObject

            ' Remains Nothing when no row carries the given ID.
            Dim drReturn As clsDrPOSKitItem = Nothing

            Try

                Dim strSQL As String

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]" & _
                         " WHERE [POSKitItemID] = @POSKitItemID"

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Five seconds, as for every query here. AddWithValue below infers the
                    ' uniqueidentifier type from the Guid value.
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        Using dsDataSet As New clsDtPOSKitItem()
                            ' Fill the data table
                            daAdaptor.Fill(dsDataSet)
                            ' Take the first row, if any
                            If dsDataSet.Rows.Count > 0 Then
                                ' If more than one row carried the ID, only the first would be
                                ' returned.
                                drReturn = DirectCast(dsDataSet.Rows(0), clsDrPOSKitItem)
                            End If
                        End Using
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Same wrapping as GetDataRowLike, with the lookup failure as the inner exception.
                Throw New ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            ' Nothing here means the ID was not found.
            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Returns every POSKitItem row, unfiltered and unsorted, in a new typed table. A call that
    ''' passes only a connection binds to this overload rather than the ParamArray one, because VB
    ''' prefers a candidate that needs no ParamArray expansion.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPOSKitItem

        Using Trace As New TraceObject

            ' Assigned only inside the Try, and every failure leaves the method by a throw, so
            ' Return never sees it unassigned.
            Dim dt As clsDtPOSKitItem

            Try

                Dim strSQL As String

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]"

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        ' Not in a Using block, unlike the table in GetDataRow, because this table
                        ' is the result that the caller receives and keeps.
                        dt = New clsDtPOSKitItem()
                        ' Fill the data table
                        daAdaptor.Fill(dt)
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            ' An empty table, not Nothing, is returned when POSKitItem has no rows.
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns every POSKitItem row, ordered by the caller's sort text. "ProductCode DESC" ends the
    ''' SQL with ORDER BY ProductCode DESC.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPOSKitItem

        Using Trace As New TraceObject

            Dim dt As clsDtPOSKitItem

            Try

                ' The sort text is checked while this string is built. Invalid text therefore
                ' throws before any command exists and reaches the caller through the Catch below.
                Dim strSQL As String

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]" & _
                         " ORDER BY " & CheckedOrderBy(strOrderBy)

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        ' Rows arrive in the database's sort order, and the table keeps them in
                        ' that order.
                        dt = New clsDtPOSKitItem()
                        ' Fill the data table
                        daAdaptor.Fill(dt)
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns the rows that meet every supplied parameter, each compared with = even when its
    ''' value is a String; GetDataTableLike is the variant that switches strings to LIKE. An
    ''' explicitly empty parameter array returns all rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtPOSKitItem

        Using Trace As New TraceObject

            Dim dt As clsDtPOSKitItem

            Try

                Dim strSQL As String
                Dim asWhere As New List(Of String)

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]"

                For Each sp As SqlParameter In aspParams
                    ' Same '@' rule as the other filtered queries: the remainder of the name is
                    ' used as the column name.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    Else
                        ' Here @ProductCode with the value AB% looks for the literal code AB%,
                        ' because = does not treat % as a wildcard.
                        asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                If asWhere.Count > 0 Then
                    ' With no parameters this is skipped, and the plain SELECT returns the whole
                    ' table.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        dt = New clsDtPOSKitItem()
                        ' Fill the data table
                        daAdaptor.Fill(dt)
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Combines the = filter of the ParamArray GetDataTable with a checked ORDER BY, so rows must
    ''' meet every parameter and arrive in the requested order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtPOSKitItem

        Using Trace As New TraceObject

            Dim dt As clsDtPOSKitItem

            Try

                Dim strSQL As String
                Dim asWhere As New List(Of String)

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    Else
                        ' Every condition uses = here, so string values are matched exactly,
                        ' wildcards and all.
                        asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                If asWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                ' ORDER BY has to follow WHERE. For example, @POSKitID with the sort text
                ' POSKitItemQty DESC gives ... WHERE [POSKitID] = @POSKitID ORDER BY POSKitItemQty
                ' DESC.
                strSQL = strSQL & " ORDER BY " & CheckedOrderBy(strOrderBy)

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        dt = New clsDtPOSKitItem()
                        ' Fill the data table
                        daAdaptor.Fill(dt)
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Uses the same filter rules as GetDataRowLike, LIKE for String values and = for the rest, but
    ''' returns every matching row in a typed table instead of only the first.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtPOSKitItem

        Using Trace As New TraceObject

            Dim dt As clsDtPOSKitItem

            Try

                Dim strSQL As String
                Dim asWhere As New List(Of String)

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    Else
                        ' Because the choice follows the value's type, changing a parameter's
                        ' value from a String to another type silently switches that column from
                        ' LIKE to =.
                        If TypeOf sp.Value Is String Then
                            asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                        Else
                            asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                        End If
                    End If
                Next

                If asWhere.Count > 0 Then
                    ' With no parameters there is no WHERE clause, and every row is returned.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        dt = New clsDtPOSKitItem()
                        ' Fill the data table
                        daAdaptor.Fill(dt)
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtPOSKitItem

        Using Trace As New TraceObject

            Dim dt As clsDtPOSKitItem

            Try

                Dim strSQL As String
                Dim asWhere As New List(Of String)

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    Else
                        ' Same String-means-LIKE test as in GetDataTableLike.
                        If TypeOf sp.Value Is String Then
                            asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                        Else
                            asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                        End If
                    End If
                Next

                If asWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                ' Appended after the WHERE clause is complete, because the reverse order would be
                ' invalid SQL.
                strSQL = strSQL & " ORDER BY " & CheckedOrderBy(strOrderBy)

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        dt = New clsDtPOSKitItem()
                        ' Fill the data table
                        daAdaptor.Fill(dt)
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Same query as GetDataRow, but it returns the whole typed table, which is empty rather than
    ''' Nothing when no row has that ID.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidPOSKitItemID As System.Guid) As clsDtPOSKitItem

        Using Trace As New TraceObject

            Dim dt As clsDtPOSKitItem

            Try

                Dim strSQL As String

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]" & _
                         " WHERE [POSKitItemID] = @POSKitItemID"

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        ' Every row that carries the ID is kept, not just the first.
                        dt = New clsDtPOSKitItem()
                        ' Fill the data table
                        daAdaptor.Fill(dt)
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Filters on POSKitItemID and orders any matches by the checked sort text. CheckedOrderBy runs
    ''' while the SQL string is built, before the command is created.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPOSKitItemID As System.Guid) As clsDtPOSKitItem

        Using Trace As New TraceObject

            Dim dt As clsDtPOSKitItem

            Try

                Dim strSQL As String

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]" & _
                         " WHERE [POSKitItemID] = @POSKitItemID" & _
                         " ORDER BY " & CheckedOrderBy(strOrderBy)

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The ID is sent as a parameter, and only the checked sort text is spliced
                    ' into the SQL text.
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        dt = New clsDtPOSKitItem()
                        ' Fill the data table
                        daAdaptor.Fill(dt)
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Loads every POSKitItem row into a new typed dataset, under the table name POSKitItem.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPOSKitItem

        Using Trace As New TraceObject

            ' Assigned only inside the Try. The dataset is returned undisposed because the caller
            ' receives and keeps it.
            Dim ds As clsDsPOSKitItem

            Try

                Dim strSQL As String

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]"

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Same five-second limit. Fill below opens and closes the connection just as
                    ' it does for the table-returning queries.
                    scCommand.CommandTimeout = 5
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        ' Initialise the dataset
                        ds = New clsDsPOSKitItem()
                        ' Fill the dataset - specifying the table is vital,
                        '  otherwise the default table is created. 
                        daAdaptor.Fill(ds, "POSKitItem")
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            ' The rows sit in the dataset's POSKitItem table, and an empty table there means no
            ' rows.
            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Dataset form of GetDataTableSort: all rows, ordered by the checked sort text, loaded into
    ''' the POSKitItem table of a new typed dataset.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPOSKitItem

        Using Trace As New TraceObject

            Dim ds As clsDsPOSKitItem

            ' Invalid sort text is thrown from inside this Try and wrapped like any query failure.
            Try

                Dim strSQL As String

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]" & _
                         " ORDER BY " & CheckedOrderBy(strOrderBy)

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        ' Initialise the dataset
                        ds = New clsDsPOSKitItem()
                        ' Fill the dataset - specifying the table is vital,
                        '  otherwise the default table is created. 
                        daAdaptor.Fill(ds, "POSKitItem")
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Dataset form of the ParamArray GetDataTable: every condition uses =, string values included,
    ''' and all conditions are joined with AND.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItem

        Using Trace As New TraceObject

            Dim ds As clsDsPOSKitItem

            Try

                Dim strSQL As String
                Dim asWhere As New List(Of String)

                ' Build the SQL string
                strSQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID]" & _
                         ", [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated]" & _
                         ", [POSKitItemModified]" & _
                         " FROM [POSKitItem]"

                For Each sp As SqlParameter In aspParams
                    ' Names without a leading '@' are rejected before any SQL runs, and the Catch
                    ' wraps that rejection too.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    Else
                        ' @POSKitID becomes [POSKitID] = @POSKitID, and the caller's parameter
                        ' object then supplies the value.
                        asWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                If asWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                ' Initialise the command and data adapter, passing them the
                '  SQL string and connection object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Same five-second limit. AddRange below attaches the caller's own parameter
                    ' objects to this command.
                    scCommand.CommandTimeout = 5
                    ' Add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    ' Initialise the data adapter
                    Using daAdaptor As New SqlDataAdapter(scCommand)
                        ' Initialise the dataset
                        ds = New clsDsPOSKitItem()
                        ' Fill the dataset - specifying the table is vital,
                        '  otherwise the default table is created. 
                        daAdaptor.Fill(ds, "POSKitItem")
                    End Using
                End Using

            Catch thrEx As System.Threading.ThreadAbortException
                Trace.Exception(thrEx)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table """ & "POSKitItem" & """: " & ex.Message, ex)
            End Try

            ' Reached only when the query succeeded, so the dataset always holds the POSKitItem
            ' table that Fill loaded.
            Return ds

        End Using

    End Function

End Class
