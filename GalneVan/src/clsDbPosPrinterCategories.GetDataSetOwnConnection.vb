' Reads rows of the PosPrinterCategories table, either into the typed dataset
' clsDsPosPrinterCategories or as a single typed row. Each dataset method builds a SELECT of the
' three columns and opens its own connection from g_strConnectionString. Some methods add a WHERE
' clause made from the names of the caller's SqlParameters, using equality, or LIKE for string
' values in the Like variants. The Sort variants add an ORDER BY text that CheckOrderByClause has
' checked first. The DataRow methods run the same kind of query on a connection the caller
' supplies and return only the first row, or Nothing. Every Get method runs inside a
' modPerformance.TraceObject scope, reports errors to it, rethrows thread aborts unchanged and
' wraps all other errors in ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPrinterCategories
#Region "GetDataSet(S)"
    ''' <summary>
    ''' Accepts one or more comma-separated sort items. Each item is a name made of word characters,
    ''' optionally in square brackets, optionally preceded by one such name and a dot, and
    ''' optionally followed by ASC or DESC in any case. For example "p.[PosPrinterID] desc,
    ''' CategoryID" matches. "LEN(CategoryID)", "a.b.c", a trailing comma and an empty string do not
    ''' match, because each item needs at least one word character and only these tokens, commas and
    ''' whitespace may appear.
    ''' </summary>
    Private Shared ReadOnly s_rxOrderBy As New Regex("^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*(,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*)*$", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Returns the text unchanged when it matches s_rxOrderBy, so callers can append it directly to
    ''' their SQL; Nothing or any non-matching text raises ApplicationException instead. Every
    ''' caller invokes it inside its own Try block, so this exception is caught by the caller's
    ''' general Catch and arrives wrapped a second time.
    ''' </summary>
    Private Shared Function CheckOrderByClause(ByVal strOrderBy As String) As String
        ' OrElse short-circuits, so IsMatch is never given Nothing; Regex.IsMatch would otherwise
        ' raise ArgumentNullException instead of the ApplicationException below.
        If strOrderBy Is Nothing OrElse Not s_rxOrderBy.IsMatch(strOrderBy) Then
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Returns every row of the table, with no WHERE clause, sorted by the caller's ORDER BY text,
    ''' for example "CategoryID DESC".
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosPrinterCategories
        ' Using disposes the trace object on every exit path, including a Return or a rethrow, so
        ' the traced span covers the whole call.
        Using otrace As New modPerformance.TraceObject
            ' Assigned only inside the Try block; every failure path throws, so the Return below
            ' is reached only after a successful Fill.
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Table: PosPrinterCategories
                Dim strSQL As String = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "ORDER BY " & CheckOrderByClause(strOrderBy)

                ' A fresh connection is opened for each call; the ORDER BY text has already been
                ' checked while the SQL string was built, so a rejected clause fails before any
                ' connection is opened.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        ' The server gets up to 60 seconds for the query; a timeout surfaces as a
                        ' SqlException, which the general Catch wraps like any other error.
                        cm.CommandTimeout = 60

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' Fill puts the rows into the dataset table named
                            ' "PosPrinterCategories". If the typed dataset had no table of that
                            ' name, the adapter would add a plain one instead, so this name must
                            ' match the typed table for the rows to land in it.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    ' Disposal at End Using would also close the connection; the explicit Close
                    ' just returns it to the pool at the same point.
                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                ' Throw without an argument keeps the original stack trace and lets the abort
                ' continue as itself instead of becoming the ApplicationException produced below.
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                ' Any other failure is reported as ApplicationException with the original kept as
                ' InnerException and its message appended. This covers a SqlException, a timeout,
                ' or the rejection from CheckOrderByClause.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Build SQL
                Dim strSQL As String
                ' Holds one condition per parameter, in the order the arguments were passed.
                Dim listWhere As New List(Of String)
                strSQL = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"
                For Each p As SqlParameter In aspParams
                    ' Each name serves both as the column name and as the placeholder, so it must
                    ' begin with "@". A name without it is rejected before any SQL runs, and the
                    ' general Catch below wraps that rejection again.
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' Trim strips "@" from both ends of the name, so "@CategoryID" becomes the
                    ' column "[CategoryID]". The untrimmed name stays as the placeholder, and the
                    ' parameter object added to the command later binds to it by that name.
                    listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                ' With no parameters the WHERE keyword is left out entirely, since an empty
                ' condition list would leave invalid SQL.
                If listWhere.Count > 0 Then
                    ' Join is the Visual Basic string function; a single entry comes back alone
                    ' with no " AND ", and two entries give "A AND B".
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        ' The caller's SqlParameter objects are attached to this command just
                        ' below, and their values fill the placeholders written by the loop above.
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddRange(aspParams)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' The filled typed dataset may hold zero, one or many rows; no row
                            ' limit is applied.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                ' Same handling as in GetDataSetSort: the abort passes through unwrapped once the
                ' trace has recorded it.
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                ' The message prefix names GetDataSet; the table name and the inner exception
                ' carry the details.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Build SQL
                Dim strSQL As String
                Dim listWhere As New List(Of String)
                strSQL = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"
                ' Parameter names are checked before the ORDER BY text, so a name lacking "@" is
                ' reported even when the sort text is also invalid.
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If
                ' ORDER BY is appended after the optional WHERE, as SQL requires, whether or not
                ' any parameters were given. A rejected clause throws here, before the connection
                ' is opened.
                strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddRange(aspParams)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' The sort applies only to the rows that passed the filter; an empty
                            ' result still yields a dataset with an empty table.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                ' Rethrown as-is, matching the other methods, so callers see ThreadAbortException
                ' rather than ApplicationException.
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Build SQL
                Dim strSQL As String
                Dim listWhere As New List(Of String)
                strSQL = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"
                For Each p As SqlParameter In aspParams
                    ' As in the other filter builders, the "@" check runs before the comparison is
                    ' chosen.
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value. A Guid, a number, Nothing
                    ' or DBNull.Value is not a String and gets "=" instead. This code adds no
                    ' wildcards, so a string without % or _ must match the whole column value.
                    If TypeOf p.Value Is String Then
                        listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        ' For non-strings LIKE is redundant
                        listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                ' Mixed calls are allowed, for example one string parameter using LIKE and one
                ' Guid parameter using "=", joined with AND.
                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddRange(aspParams)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' The result has the same shape as GetDataSet: the typed table holds
                            ' every row that matched.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                ' The abort is logged by the trace and then allowed to continue unchanged.
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE filter of GetDataSetLike with a sort checked by CheckOrderByClause. The
    ''' filter text is built first and the ORDER BY text is appended last.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Build SQL
                Dim strSQL As String
                Dim listWhere As New List(Of String)
                strSQL = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' A string value yields LIKE and any other value yields "=", the same
                    ' per-parameter rule as GetDataSetLike.
                    If TypeOf p.Value Is String Then
                        listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        ' For non-strings LIKE is redundant
                        listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If
                ' Appended after the WHERE clause; an invalid sort text throws here and is wrapped
                ' by the general Catch below.
                strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddRange(aspParams)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' The rows arrive in the server's sorted order inside the typed table.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                ' The message carries the GetDataSet prefix even for this Like and Sort variant.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Fixed single-condition query on PosPrinterCategoryID. AddWithValue infers the parameter type
    ''' from the Guid, so the value is sent as a uniqueidentifier and no name check is needed.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidPosPrinterCategoryID As Guid) As clsDsPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Table: PosPrinterCategories
                Dim strSQL As String = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        ' A 60-second limit, the same as every other query in this file.
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' The dataset holds every row whose PosPrinterCategoryID equals the
                            ' argument, or none.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                ' Passes the abort on unwrapped after the trace has recorded it.
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Same filter as GetDataSet(Guid), plus a checked ORDER BY. CheckOrderByClause runs while the
    ''' SQL string is initialised inside the Try block, so its rejection is wrapped like any other
    ''' error.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPosPrinterCategoryID As Guid) As clsDsPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Table: PosPrinterCategories
                Dim strSQL As String = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID " & _
                    "ORDER BY " & CheckOrderByClause(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' Any sort applies only within the rows sharing that ID.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ' Use this to get just one record
    Friend Shared Function GetRecord(ByVal guidPosPrinterCategoryID As Guid) As clsDsPosPrinterCategories
        ' Same query and parameter as GetDataSet(Guid); only the error prefix, GetRecord, differs.
        ' The result is still a whole dataset, holding every row whose PosPrinterCategoryID equals
        ' the argument.
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Table: PosPrinterCategories
                Dim strSQL As String = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories] " & _
                    "WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' The number of rows filled is not checked, so an empty table is a
                            ' normal result rather than an error.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                ' The GetRecord prefix distinguishes failures of this method from those of the
                ' GetDataSet overloads.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality WHERE as GetDataSet(ParamArray). No row limit is applied, so every
    ''' matching row is returned in the dataset despite the name.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Build SQL
                Dim strSQL As String
                Dim listWhere As New List(Of String)
                strSQL = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' Same conversion as elsewhere: "@PosPrinterID" becomes "[PosPrinterID] =
                    ' @PosPrinterID".
                    listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddRange(aspParams)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            ' All matches land in the typed table; callers wanting one record read
                            ' the first row themselves.
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' The LIKE rules of GetDataSetLike with the GetRecord error prefix; every matching row is
    ''' returned.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim ds As clsDsPosPrinterCategories
            Try
                ' Build SQL
                Dim strSQL As String
                Dim listWhere As New List(Of String)
                strSQL = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' A String value gets LIKE; anything else, including Nothing, gets equality.
                    If TypeOf p.Value Is String Then
                        listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        ' For non-strings LIKE is redundant
                        listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSQL, cn)
                        cm.CommandTimeout = 60

                        ' Add parameters
                        cm.Parameters.AddRange(aspParams)

                        ' Fill dataset
                        Using da As New SqlDataAdapter(cm)
                            ds = New clsDsPosPrinterCategories
                            da.Fill(ds, "PosPrinterCategories")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                ' Wrapped with the GetRecord prefix and the original exception as InnerException.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

#End Region

#Region "DataRow Retrieval"

    ''' <summary>
    ''' Runs on the caller's connection and never opens, closes or disposes it itself.
    ''' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards, and leaves an
    ''' open one open, so either state works. Without WHERE or ORDER BY, the returned row is
    ''' whichever the server delivers first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPosPrinterCategories.clsDrPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim drResult As clsDbPosPrinterCategories.clsDrPosPrinterCategories = Nothing
            Try
                ' Table: PosPrinterCategories
                Dim strSQL As String = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"

                ' Create command
                Using cm As New SqlCommand(strSQL, scConnection)
                    ' Applies to this query only; the caller's connection is left as it was.
                    cm.CommandTimeout = 60

                    ' Fill table
                    Using da As New SqlDataAdapter(cm)
                        ' The typed table is filled directly, without a dataset. It is disposed
                        ' when this block ends, but the returned row keeps its reference to this
                        ' table.
                        Using dt As New clsDbPosPrinterCategories.clsDtPosPrinterCategories
                            da.Fill(dt)

                            ' Assign first record
                            If dt.Rows.Count > 0 Then
                                ' Only the first row is kept; with no rows drResult stays Nothing,
                                ' so callers must test for it. DirectCast throws
                                ' InvalidCastException if the table produced rows of another
                                ' class, and the general Catch wraps that.
                                drResult = DirectCast(dt.Rows(0), clsDbPosPrinterCategories.clsDrPosPrinterCategories)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            ' Nothing here means the query returned no rows; a query error would have thrown
            ' instead.
            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Same equality filter as GetDataSet(ParamArray), run on the caller's connection. If several
    ''' rows match, the first one delivered is returned and the rest are discarded with the table.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPrinterCategories.clsDrPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim drResult As clsDbPosPrinterCategories.clsDrPosPrinterCategories = Nothing
            Try
                ' Build SQL
                Dim strSQL As String
                Dim listWhere As New List(Of String)
                strSQL = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' Each parameter adds one "[Column] = @Column" condition, as in the other
                    ' equality builders.
                    listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' Create command
                Using cm As New SqlCommand(strSQL, scConnection)
                    cm.CommandTimeout = 60

                    ' Add parameters
                    cm.Parameters.AddRange(aspParams)

                    ' Fill table
                    Using da As New SqlDataAdapter(cm)
                        Using dt As New clsDbPosPrinterCategories.clsDtPosPrinterCategories
                            ' Fill opens and then closes the caller's connection only if it
                            ' arrived closed.
                            da.Fill(dt)

                            ' Assign first record
                            If dt.Rows.Count > 0 Then
                                ' Only row 0 is taken; the order among several matches is not
                                ' defined because there is no ORDER BY.
                                drResult = DirectCast(dt.Rows(0), clsDbPosPrinterCategories.clsDrPosPrinterCategories)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Applies the LIKE rules of GetDataSetLike on the caller's connection and returns only the
    ''' first match. For example a string value "A%" gives the first row whose column starts with A;
    ''' with no match the result is Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPrinterCategories.clsDrPosPrinterCategories
        Using otrace As New modPerformance.TraceObject
            Dim drResult As clsDbPosPrinterCategories.clsDrPosPrinterCategories = Nothing
            Try
                ' Build SQL
                Dim strSQL As String
                Dim listWhere As New List(Of String)
                strSQL = _
                    "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] " & _
                    "FROM [PosPrinterCategories]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' String values get LIKE and all other values, Nothing included, get "=".
                    If TypeOf p.Value Is String Then
                        listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        ' For non-strings LIKE is redundant
                        listWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' Create command
                Using cm As New SqlCommand(strSQL, scConnection)
                    cm.CommandTimeout = 60

                    ' Add parameters
                    cm.Parameters.AddRange(aspParams)

                    ' Fill table
                    Using da As New SqlDataAdapter(cm)
                        Using dt As New clsDbPosPrinterCategories.clsDtPosPrinterCategories
                            da.Fill(dt)

                            ' Assign first record
                            If dt.Rows.Count > 0 Then
                                ' A typed row from the first match, or Nothing when the filter
                                ' matched no rows.
                                drResult = DirectCast(dt.Rows(0), clsDbPosPrinterCategories.clsDrPosPrinterCategories)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' This exception gets thrown when the sub closes the form
                otrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otrace.Exception(ex)
                ' Wrapped under the GetDataRow prefix, with the original exception kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
            Return drResult
        End Using
    End Function

#End Region

End Class
