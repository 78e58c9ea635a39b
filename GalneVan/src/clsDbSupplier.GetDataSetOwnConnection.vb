' Reads rows of the Supplier table into either the typed table clsDtSupplier or the typed data set
' clsDsSupplier, with one shared function for each mix of filter style, sort and return type. Each
' function builds the same sixteen-column SELECT text and may add a WHERE clause made from the
' names of the caller's SqlParameter objects and an ORDER BY taken from caller text. It then opens
' its own connection from g_strConnectionString, runs the command through a SqlDataAdapter and
' returns the filled object. The functions share only that connection string, and nothing carries
' over between calls. Any failure other than a thread abort goes to a TraceObject and is rethrown
' as an ApplicationException that wraps the original.
Imports System.Data.SqlClient
Imports Valtatia.PropertyGridEditors

Partial Public NotInheritable Class clsDbSupplier

#Region " DataTable Methods "

#Region " Get "

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtSupplier
        ' The TraceObject is created outside the Try so both Catch blocks can use it, and it is
        ' disposed after them whether the function returns or throws.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                ' Collects one condition text per parameter, in the order the parameters were
                ' passed.
                Dim asWhere As New List(Of String)
                'Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]"
                'Build WHERE
                ' Build parameter section
                For Each aspParam As SqlParameter In aspParams
                    ' The check runs before any SQL is sent. The exception it raises is caught by
                    ' the general Catch below, so the caller gets it wrapped in a second
                    ' ApplicationException with the clsDbSupplier prefix.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@fldSupplierTerms" gives
                    ' "[fldSupplierTerms] = @fldSupplierTerms". The name is written into the SQL
                    ' as a column name, so it must exactly match a Supplier column or the server
                    ' rejects the query.
                    asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' Add parameters to sql statement
                If asWhere.Count > 0 Then
                    ' Conditions are ANDed, so every parameter must match. With an empty array no
                    ' WHERE is added and every row is returned. strOrderBy is appended next
                    ' exactly as given, so it must be valid ORDER BY text such as
                    ' "[fldSupplierName] DESC".
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If


                'Add the ORDER BY
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' When strOrderBy is Nothing or empty, the clause just added reads ORDER BY
                ' (SELECT NULL), which SQL Server accepts without imposing any order, so the
                ' statement has the same shape in both cases.
                Using objDb As New SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly, and Fill leaves an already open
                    ' connection open, so the enclosing Using is what finally releases it.
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        ' Sixty seconds, where the SqlCommand default is thirty.
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddRange(aspParams)
                        ' The parameters were added to the command after the WHERE text was built
                        ' from their names, so each @name in the text has its value in the
                        ' collection.
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            ' Fill maps result columns onto the typed table's columns by name, so
                            ' the SELECT list and clsDtSupplier share these field names.
                            Dim objDt As New clsDtSupplier
                            ' A query that matches nothing still leaves an empty clsDtSupplier to
                            ' return, not Nothing.
                            objAdaptor.Fill(objDt)
                            ' Returning from inside the Using blocks disposes the adapter, then
                            ' the command, then the connection on the way out.
                            Return objDt
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are caught before the general Catch so they are rethrown as they
                ' are, not wrapped, and a bare Throw keeps the original stack trace.
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                ' Every other failure, such as a failed connection, bad ORDER BY text, an unknown
                ' column from a parameter name or the '@' check above, is handed to objTrace and
                ' then rethrown with the original as InnerException and its message appended.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtSupplier
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)
                'Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]"
                'Build WHERE
                ' Build parameter section
                For Each aspParam As SqlParameter In aspParams
                    ' A name without '@' would leave the condition pointing at an undeclared
                    ' variable, so it is refused here with a clear message instead.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' TypeOf tests the runtime value. DBNull.Value, Integer and Boolean values are
                    ' not String, so they take the '=' branch, and a DBNull compared with '='
                    ' matches no rows under SQL Server's default null handling.
                    If TypeOf (aspParam.Value) Is String Then
                        ' For "@fldSupplierName" = "%Steel%" this adds "[fldSupplierName] LIKE
                        ' @fldSupplierName", a match anywhere in the name.
                        asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' For "@fldSupplierActive" = True this adds "[fldSupplierActive] =
                        ' @fldSupplierActive".
                        asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' Add parameters to sql statement
                If asWhere.Count > 0 Then
                    ' With "@fldSupplierCity" = "Mel%" followed by "@fldSupplierActive" = True,
                    ' the text becomes WHERE [fldSupplierCity] LIKE @fldSupplierCity AND
                    ' [fldSupplierActive] = @fldSupplierActive.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If


                ' No order by for LIKE statement 

                Using objDb As New SqlConnection(g_strConnectionString)
                    ' With no ORDER BY, rows come back in whatever order the server produces,
                    ' which can change between runs.
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDt As New clsDtSupplier
                            ' An empty match gives an empty clsDtSupplier with its columns in
                            ' place.
                            objAdaptor.Fill(objDt)
                            Return objDt
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                ' Rethrown unwrapped so the abort still reaches the thread as its own exception
                ' type.
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                ' The wrapping keeps the server's message visible to callers that show only the
                ' outer message.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtSupplier
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)
                'Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]"
                'Build WHERE
                ' Build parameter section
                For Each aspParam As SqlParameter In aspParams
                    ' The '@' check must come before the Trim below, because Trim would otherwise
                    ' make a name without '@' look valid in the column part.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The LIKE or '=' choice is made per parameter, so one call can mix pattern
                    ' tests on text columns with exact tests on others.
                    If TypeOf (aspParam.Value) Is String Then
                        asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' Add parameters to sql statement
                If asWhere.Count > 0 Then
                    ' Conditions are joined with AND, so a row must satisfy every pattern and
                    ' every equality to be returned.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If


                'Add the ORDER BY
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using objDb As New SqlConnection(g_strConnectionString)
                    ' The connection opens only after all the SQL text is complete, so a rejected
                    ' parameter name never opens one.
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDt As New clsDtSupplier
                            objAdaptor.Fill(objDt)
                            ' The sort is applied by the server, so the rows arrive in the table
                            ' already in strOrderBy order.
                            Return objDt
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Same wrapping as the other functions; the original exception stays reachable as
                ' InnerException.
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function


    ' Lookup 
    Friend Shared Function GetDataTable(ByVal strfldSupplierCode As String) As clsDtSupplier
        ' Fetches the rows whose [fldSupplierCode] equals the given code, using a fixed WHERE, and
        ' returns an empty table when none match.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                ' Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier] " & _
                               "WHERE [fldSupplierCode] = @fldSupplierCode"

                ' One connection per call, as in the parameter-based functions above.
                Using objDb As New SqlConnection(g_strConnectionString)
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)
                        ' AddWithValue infers the type from the String argument. If
                        ' strfldSupplierCode is Nothing, the parameter has no value and the server
                        ' reports it as not supplied, which reaches the caller as the wrapped
                        ' ApplicationException.
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDt As New clsDtSupplier
                            objAdaptor.Fill(objDt)
                            ' The table holds every row with that exact code, since the text uses
                            ' '=' and not LIKE.
                            Return objDt
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function
    ''' <summary>
    ''' A call whose second argument is a String binds to this overload rather than the ParamArray
    ''' one, because a String is not a SqlParameter. The ORDER BY, with the same (SELECT NULL)
    ''' fallback, is part of the one statement and only orders rows that share the given code.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal strfldSupplierCode As String) As clsDtSupplier
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                ' Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier] " & _
                               "WHERE [fldSupplierCode] = @fldSupplierCode" & _
                           " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The sort text is already in strSQL, so this block runs the same way as the
                ' unsorted lookup.
                Using objDb As New SqlConnection(g_strConnectionString)
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDt As New clsDtSupplier
                            objAdaptor.Fill(objDt)
                            ' Returned in strOrderBy order, or in server order when no sort was
                            ' given.
                            Return objDt
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Errors in the sort text surface here, since the server only checks it when the
                ' command runs.
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

#End Region 'Get

#End Region 'DataTable Methods

#Region " DataSet Methods "

#Region " Get "

    ' No where clause 
    Friend Shared Function GetDataSet() As clsDsSupplier
        ' Returns every Supplier row, unfiltered and unsorted, inside a clsDsSupplier.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                ' Build the SQL String
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]"

                ' No parameters are involved, so the command is run straight from the fixed text.
                Using objDb As New SqlConnection(g_strConnectionString)
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDs As New clsDsSupplier
                            ' Passing "Supplier" makes Fill load the data set's table of that name
                            ' rather than a default "Table", so callers read the rows through that
                            ' table.
                            objAdaptor.Fill(objDs, "Supplier")
                            Return objDs
                        End Using
                    End Using   'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

    ''' <summary>
    ''' Returns all suppliers in the order given by strOrderBy, which is appended to the SQL text as
    ''' written.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsSupplier
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                ' Build the SQL String
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]" & _
                           " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using objDb As New SqlConnection(g_strConnectionString)
                    ' The ORDER BY text is checked by the server only here, so an unknown column
                    ' in strOrderBy fails at this point.
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDs As New clsDsSupplier
                            ' The rows enter the "Supplier" table in the order the server sorted
                            ' them.
                            objAdaptor.Fill(objDs, "Supplier")
                            Return objDs
                        End Using
                    End Using   'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message prefix names the data-set functions, so a logged error shows which
                ' return type was requested.
                Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

    ' Where clauses
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsSupplier
        ' Filters by equality on every parameter and returns the rows in a clsDsSupplier. A call
        ' with no arguments binds to the parameterless overload instead, which returns the same
        ' unfiltered rows.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)
                ' Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]"
                'Build WHERE
                ' Build parameter section
                For Each aspParam As SqlParameter In aspParams
                    ' Each parameter is validated before any SQL runs, so one bad name rejects the
                    ' whole call.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Example: "@fldSupplierExcludeExport" = False gives
                    ' "[fldSupplierExcludeExport] = @fldSupplierExcludeExport".
                    asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' Add parameters to sql statement
                If asWhere.Count > 0 Then
                    ' With no parameters, asWhere is empty and the statement is the plain SELECT.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If


                Using objDb As New SqlConnection(g_strConnectionString)
                    ' Opened only after the text is final, so a validation failure never opens a
                    ' connection.
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDs As New clsDsSupplier
                            ' The filtered rows fill the data set's "Supplier" table.
                            objAdaptor.Fill(objDs, "Supplier")
                            Return objDs
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

    ''' <summary>
    ''' Returns rows that equal every parameter, loaded into the "Supplier" table of a clsDsSupplier
    ''' in strOrderBy order, or in no set order when strOrderBy is empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSupplier
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)
                ' Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]"
                'Build WHERE
                ' Build parameter section
                For Each aspParam As SqlParameter In aspParams
                    ' Validation comes first, so the '@' is known to be present before the column
                    ' name is derived from it.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Every parameter here uses '=', even string values, so "%" in a value is
                    ' compared literally rather than as a wildcard.
                    asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' Add parameters to sql statement
                If asWhere.Count > 0 Then
                    ' The WHERE clause must come before the ORDER BY that follows, as SQL
                    ' requires.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If


                'Add the ORDER BY
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using objDb As New SqlConnection(g_strConnectionString)
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        ' The sixty-second limit covers the whole filtered, sorted query.
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDs As New clsDsSupplier
                            objAdaptor.Fill(objDs, "Supplier")
                            ' The sorted rows sit in the data set's "Supplier" table.
                            Return objDs
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

    ''' <summary>
    ''' Data-set form of GetDataTableLike. String values become LIKE tests and all other values use
    ''' '=', and no ORDER BY is added.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSupplier
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)
                ' Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]"
                'Build WHERE
                ' Build parameter section
                For Each aspParam As SqlParameter In aspParams
                    ' Rejected names raise the error before any condition is added, so no
                    ' half-built WHERE text is ever run.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The choice depends on the value, not on the column type, so a numeric column
                    ' given a String value still gets LIKE.
                    If TypeOf (aspParam.Value) Is String Then
                        ' A string value such as "2%" on "@fldSupplierPostCode" matches every post
                        ' code starting with 2.
                        asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Non-string values keep exact matching, as in GetDataSet.
                        asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' Add parameters to sql statement
                If asWhere.Count > 0 Then
                    ' The conditions appear in the order of the parameter array.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                'No order by for LIKE statement

                Using objDb As New SqlConnection(g_strConnectionString)
                    ' The rows come back unordered, since no ORDER BY was appended.
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDs As New clsDsSupplier
                            ' An empty match still leaves the "Supplier" table present, with no
                            ' rows.
                            objAdaptor.Fill(objDs, "Supplier")
                            Return objDs
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

    ''' <summary>
    ''' Data-set form of GetDataTableLikeSort: LIKE for string values, '=' for the rest, and
    ''' strOrderBy or (SELECT NULL) as the sort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSupplier
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)
                ' Build the SQL Array
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier]"
                'Build WHERE
                ' Build parameter section
                For Each aspParam As SqlParameter In aspParams
                    ' Same guard as the other parameter-based functions, and its error is
                    ' rewrapped by the Catch below.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' A String value holding only "%" matches every non-null value of that column.
                    If TypeOf (aspParam.Value) Is String Then
                        asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        asWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' Add parameters to sql statement
                If asWhere.Count > 0 Then
                    ' The patterns and equalities are ANDed before the ORDER BY is appended.
                    strSQL = strSQL & " WHERE " & Join(asWhere.ToArray, " AND ")
                End If


                'Add the ORDER BY
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The command runs only after the WHERE and ORDER BY text are both in place.
                Using objDb As New SqlConnection(g_strConnectionString)
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDs As New clsDsSupplier
                            ' Rows arrive in the "Supplier" table already sorted by the server.
                            objAdaptor.Fill(objDs, "Supplier")
                            Return objDs
                        End Using
                    End Using  'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                ' Sort and filter errors both end up here, wrapped with the table name in the
                ' message.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function


    ' Lookup
    Friend Shared Function GetDataSet(ByVal strfldSupplierCode As String) As clsDsSupplier
        ' Loads the rows with exactly the given supplier code into the data set's "Supplier"
        ' table. A String argument binds here, while SqlParameter arguments bind to the ParamArray
        ' overload.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                ' Build the SQL String
                strSQL = "SELECT [fldSupplierCode], " & _
                               "[fldSupplierName], " & _
                               "[fldSupplierAddress], " & _
                               "[fldSupplierCity], " & _
                               "[fldSupplierPostCode], " & _
                               "[fldSupplierTel], " & _
                               "[fldSupplierFax], " & _
                               "[fldSupplierEmail], " & _
                               "[fldSupplierWeb], " & _
                               "[fldSupplierABN], " & _
                               "[fldSupplierContact1], " & _
                               "[fldSupplierContact2], " & _
                               "[fldSupplierActive], " & _
                               "[fldSupplierState], " & _
                               "[fldSupplierTerms], " & _
                               "[fldSupplierExcludeExport] " & _
                           "FROM [Supplier] " & _
                               "WHERE [fldSupplierCode] = @fldSupplierCode"

                Using objDb As New SqlConnection(g_strConnectionString)
                    ' A separate connection per call, so the lookup does not depend on other open
                    ' connections.
                    objDb.Open()
                    Using objCmd As New SqlCommand(strSQL, objDb)
                        objCmd.CommandTimeout = 60
                        ' Add parameters to sql statement
                        objCmd.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)
                        ' The same AddWithValue rule applies as in GetDataTable: a Nothing code
                        ' leaves the parameter unsupplied, and the call fails with the wrapped
                        ' error.
                        Using objAdaptor As New SqlDataAdapter(objCmd)
                            Dim objDs As New clsDsSupplier
                            objAdaptor.Fill(objDs, "Supplier")
                            ' The data set's "Supplier" table holds the matching rows, or none if
                            ' no row has that code.
                            Return objDs
                        End Using
                    End Using   'objCmd
                    objDb.Close()
                End Using  'objDB

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)  ' Don't log
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wrapped with the GetDataSet prefix, and the original exception stays available
                ' as InnerException.
                Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using  'objTrace
    End Function

#End Region 'Get

#End Region 'DataSet Methods

End Class
