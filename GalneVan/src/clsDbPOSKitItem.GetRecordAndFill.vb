' Reads rows of the POSKitItem table into DataSets, building one SELECT of the same thirteen
' columns in every method and varying only the WHERE and ORDER BY parts. The GetDataSet, GetRecord
' and GetRecordLike family runs on a connection and transaction the caller supplies and returns a
' new clsDsPOSKitItem. The Fill family opens its own connection from g_strConnectionString and
' loads rows into a DataSet the caller passes in. Filters come either from a single Guid matched
' against POSKitItemID or from SqlParameters whose names, minus the leading "@", must be column
' names, and the Like variants turn String values into LIKE tests. Every method uses a five-second
' command timeout, reports exceptions to a TraceObject, rethrows ThreadAbortException as it is and
' wraps anything else in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItem

#Region "Public Methods"


#Region "Methods using LINQ"

    ' Returns a dataset containing records in table "POSKitItem".
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem
        ' Builds a filtered, sorted query on the caller's connection and transaction and returns a
        ' fresh clsDsPOSKitItem. The TraceObject lives for the whole call and is disposed at End
        ' Using whether the method returns or throws.
        Using perfTrace As New TraceObject

            Try
                ' Assigned only inside the inner Using, so the Return below is reached only after
                ' the adapter's Fill has succeeded.
                Dim aDsData As clsDsPOSKitItem
                Dim aspParam As SqlParameter
                ' Holds one "[column] operator @name" fragment per parameter; the fragments are
                ' joined with AND after the loop.
                Dim alsConstraints As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem]"
                ' Add any parameters used in the WHERE clause.
                For Each aspParam In aspParams
                    ' Parameter names double as column names, so a name without "@" is rejected
                    ' before any SQL is sent. Because this throw is inside the Try, the outer
                    ' Catch wraps it, and the caller sees an ApplicationException whose message
                    ' starts with the method prefix and ends with this text.
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' String values become LIKE tests so the caller can put % or _ wildcards in
                    ' the value. For example, "@ProductCode" with value "AB%" gives "[ProductCode]
                    ' LIKE @ProductCode" and matches every code starting with AB. A string without
                    ' wildcards behaves like an equality test.
                    If TypeOf aspParam.Value Is String Then
                        ' Trim strips "@" from the ends of the name to get the column, so
                        ' "@POSKitID" maps to "[POSKitID]". The placeholder keeps the full name so
                        ' it lines up with the parameter object added to the command below.
                        alsConstraints.Add("[" & aspParam.ParameterName.Trim("@") & "]" & " LIKE " & aspParam.ParameterName)
                    Else
                        ' Guid, numeric, Boolean and date values, and DBNull, are not String, so
                        ' they get an exact "=" comparison.
                        alsConstraints.Add("[" & aspParam.ParameterName.Trim("@") & "]" & " = " & aspParam.ParameterName)
                    End If
                Next
                ' With no parameters the WHERE clause is left out, and every row of the table is
                ' returned, sorted only.
                If alsConstraints.Count > 0 Then
                    ' For example, "@POSKitID" (a Guid) and "@ProductCode" ("AB%") give " WHERE
                    ' [POSKitID] = @POSKitID AND [ProductCode] LIKE @ProductCode", so a row must
                    ' meet every condition.
                    strSQL &= " WHERE " & Join(alsConstraints.ToArray, " AND ")
                End If
                ' strOrderBy is appended verbatim after the WHERE, so it must already be valid
                ' ORDER BY text such as "[ProductCode], [POSKitItemQty] DESC". An empty string
                ' leaves a bare "ORDER BY", and the server rejects the statement.
                strSQL &= " ORDER BY " & strOrderBy
                ' Passing the transaction makes the read part of the caller's transaction.
                ' SqlClient requires this when the connection has an open local transaction.
                Using scmdData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Five seconds. A slower query raises a SqlException, which reaches the caller
                    ' wrapped in the ApplicationException below.
                    scmdData.CommandTimeout = 5
                    ' The caller's parameter objects supply the values for the placeholders built
                    ' above. SQL Server binds them by name, so their order does not matter.
                    scmdData.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                        aDsData = New clsDsPOSKitItem
                        ' The adapter opens the connection if it is closed and closes it again
                        ' afterwards, and it leaves an already open connection open. Rows go into
                        ' the table named "POSKitItem" of the new dataset.
                        sdaAdapter.Fill(aDsData, "POSKitItem")
                    End Using
                End Using

                Return aDsData
            Catch ex As System.Threading.ThreadAbortException
                ' This catch comes first so a thread abort is reported and passed on as itself
                ' rather than wrapped as an ApplicationException.
                perfTrace.Exception(ex)
                ' A bare Throw keeps the original exception and its stack trace.
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                ' Every other failure, including the "@" check and SQL errors, is reported and
                ' then wrapped with the table name and the original message, with the original
                ' kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function   ' GetDataSetLikeSort

    ''' <summary>
    ''' Returns a new clsDsPOSKitItem holding the rows whose POSKitItemID equals the given Guid,
    ''' read through the caller's connection and transaction. When nothing matches, the result is an
    ''' empty POSKitItem table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitItemID As Guid) As clsDsPOSKitItem
        Using perfTrace As New TraceObject

            Try
                Dim aDsData As clsDsPOSKitItem
                ' The filter here is fixed to the key column, so, unlike the parameter-array
                ' methods, no constraint list is built.
                Dim strSQL As String = "SELECT " & _
                   "[POSKitItemID], " & _
                   "[POSKitID], " & _
                   "[ProductCode], " & _
                   "[ProductCategoryID], " & _
                   "[ProductTypeID], " & _
                   "[ProductLocationID], " & _
                   "[ProductGrade], " & _
                   "[POSKitItemQty], " & _
                   "[POSKitItemTolerance], " & _
                   "[POSKitItmeAllowInterchange], " & _
                   "[POSKitItemIsActive], " & _
                   "[POSKitItemCreated], " & _
                   "[POSKitItemModified] " & _
                   "FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"
                Using scmdData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdData.CommandTimeout = 5
                    ' AddWithValue infers the uniqueidentifier type from the Guid, so the key is
                    ' sent as a typed parameter and never becomes part of the SQL text.
                    scmdData.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                        aDsData = New clsDsPOSKitItem
                        ' The SQL has no ORDER BY, so if several rows match, they come back in
                        ' whatever order the server returns them.
                        sdaAdapter.Fill(aDsData, "POSKitItem")
                    End Using
                End Using

                Return aDsData
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                ' Passes a thread abort on unchanged, the same as in GetDataSetLikeSort.
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                ' Wraps any other error with this method's prefix and keeps the original as
                ' InnerException.
                Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function   ' GetDataSet
#End Region    ' Methods using LINQ

#End Region    ' Public Methods

#Region "Public Methods"


#Region "Methods using LINQ"

    ' Returns a dataset containing records in table "POSKitItem".
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitItemID As Guid) As clsDsPOSKitItem
        ' Runs the same single-Guid query as GetDataSet and returns its own new dataset. The two
        ' methods differ only in the method name placed in the error message.
        Using perfTrace As New TraceObject

            Try
                Dim aDsData As clsDsPOSKitItem
                Dim strSQL As String = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"
                ' Uses the caller's connection and transaction; this method neither opens nor
                ' disposes the connection.
                Using scmdData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdData.CommandTimeout = 5
                    ' The placeholder name "@POSKitItemID" in the SQL text must match the name
                    ' given here exactly.
                    scmdData.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                        aDsData = New clsDsPOSKitItem
                        ' A new dataset is created on each call, so two calls never share rows.
                        sdaAdapter.Fill(aDsData, "POSKitItem")
                    End Using
                End Using

                Return aDsData
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                ' The message prefix names GetRecord, so errors from this overload and the
                ' parameter-array overload read the same.
                Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function


    ' Returns a dataset containing records in table "POSKitItem".
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem
        ' Exact-match counterpart of GetRecordLike. Every parameter, String or not, becomes an "="
        ' test, and no ORDER BY is added.
        Using perfTrace As New TraceObject

            Try
                Dim aDsData As clsDsPOSKitItem
                Dim aspParam As SqlParameter
                ' Filled one fragment per parameter, in the order the caller passed them.
                Dim alsConstraints As New System.Collections.Generic.List(Of String)

                Dim strSQL As String = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem]"
                ' Add any parameters used in the WHERE clause.
                For Each aspParam In aspParams
                    ' Same rule as in the other methods: the name must start with "@". The
                    ' exception raised here is caught and wrapped by the outer Catch.
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' Because no LIKE is used, "@ProductCode" with "AB%" here matches only a code
                    ' literally equal to "AB%": the percent sign is not a wildcard under "=".
                    alsConstraints.Add("[" & aspParam.ParameterName.Trim("@") & "]" & " = " & aspParam.ParameterName)
                Next
                ' Calling with no parameters returns every row of the table, unsorted.
                If alsConstraints.Count > 0 Then
                    strSQL &= " WHERE " & Join(alsConstraints.ToArray, " AND ")
                End If

                Using scmdData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdData.CommandTimeout = 5
                    ' The same parameter objects that named the columns above now carry the
                    ' values.
                    scmdData.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                        aDsData = New clsDsPOSKitItem
                        ' Rows go into the "POSKitItem" table of the new dataset; zero matches
                        ' give an empty table.
                        sdaAdapter.Fill(aDsData, "POSKitItem")
                    End Using
                End Using

                Return aDsData
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ' Returns a dataset containing records in table "POSKitItem".
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem
        ' The same as GetDataSetLikeSort without the ORDER BY. String parameters become LIKE tests
        ' and others "=" tests, all joined with AND and read on the caller's connection and
        ' transaction.
        Using perfTrace As New TraceObject

            Try
                Dim aDsData As clsDsPOSKitItem
                Dim aspParam As SqlParameter
                Dim alsConstraints As New System.Collections.Generic.List(Of String)

                Dim strSQL As String = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem]"
                ' Add any parameters used in the WHERE clause.
                For Each aspParam In aspParams
                    ' A name without "@" ends the call before the command is created, wrapped by
                    ' the outer Catch.
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' The test is on the runtime type of Value, so a String held in an Object
                    ' still gives LIKE, while a number passed as text also gives LIKE rather than
                    ' "=".
                    If TypeOf aspParam.Value Is String Then
                        alsConstraints.Add("[" & aspParam.ParameterName.Trim("@") & "]" & " LIKE " & aspParam.ParameterName)
                    Else
                        ' A Guid value, for example "@POSKitID", gives "[POSKitID] = @POSKitID".
                        alsConstraints.Add("[" & aspParam.ParameterName.Trim("@") & "]" & " = " & aspParam.ParameterName)
                    End If
                Next
                ' With no parameters the whole table is read.
                If alsConstraints.Count > 0 Then
                    strSQL &= " WHERE " & Join(alsConstraints.ToArray, " AND ")
                End If

                Using scmdData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scmdData.CommandTimeout = 5
                    ' The placeholders built above are bound by name to these parameter objects.
                    scmdData.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                        aDsData = New clsDsPOSKitItem
                        ' With no ORDER BY, the row order is whatever the server returns.
                        sdaAdapter.Fill(aDsData, "POSKitItem")
                    End Using
                End Using

                Return aDsData
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                ' Reports failures under the GetRecord prefix, keeping the original exception as
                ' InnerException.
                Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region    ' Methods using LINQ

#End Region    ' Public Methods

#Region "Public Methods"


#Region "Methods using LINQ"

    ' Fills a dataset with records in table "POSKitItem".
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Loads the whole table, unfiltered and unsorted, into the caller's DataSet over a private
        ' connection, so this read is never part of a caller's transaction.
        Using perfTrace As New TraceObject

            Try
                Dim strSQL As String = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem]"
                ' g_strConnectionString is read on each call, and the connection is opened and
                ' disposed within this method.
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    ' Opened explicitly so that the same open connection serves the command and
                    ' the adapter.
                    sqlConn.Open()
                    Using scmdData As New SqlClient.SqlCommand(strSQL, sqlConn)
                        scmdData.CommandTimeout = 5
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                            ' Rows go into the dataset's "POSKitItem" table, which is created if
                            ' it is absent. Rows already there stay, and an incoming row that
                            ' matches an existing primary key refreshes that row instead of being
                            ' added again.
                            sdaAdapter.Fill(dsDataSet, "POSKitItem")
                        End Using
                    End Using
                    ' If an exception is thrown, this line is skipped, and the connection is
                    ' closed when the Using disposes it.
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                ' The caller gets an ApplicationException with this prefix and the original error
                ' as InnerException. Rows loaded before the failure may already be in the dataset.
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ' Fills a dataset with records in table "POSKitItem".
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' Loads the whole table in the order given by strOrderBy, which is appended as raw text
        ' right after FROM.
        Using perfTrace As New TraceObject

            Try
                ' For example, strOrderBy "[POSKitItemCreated] DESC" gives "... FROM [POSKitItem]
                ' ORDER BY [POSKitItemCreated] DESC", newest first. An empty value leaves a bare
                ' ORDER BY that the server rejects.
                Dim strSQL As String = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem] " & _
                    "ORDER BY " & strOrderBy
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using scmdData As New SqlClient.SqlCommand(strSQL, sqlConn)
                        ' Covers the whole sorted read; a table too large to read in five seconds
                        ' fails with a timeout.
                        scmdData.CommandTimeout = 5
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                            ' The sort controls the order in which rows are appended to the
                            ' dataset table, unless a primary key causes existing rows to be
                            ' refreshed in place.
                            sdaAdapter.Fill(dsDataSet, "POSKitItem")
                        End Using
                    End Using
                    ' Skipped on an exception; disposal at End Using closes the connection
                    ' instead.
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ' Fills a dataset with records in table "POSKitItem".
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match filter on its own connection. Each parameter adds "[column] = @name", the
        ' fragments are joined with AND, and with no parameters the method loads the whole table
        ' like Fill(DataSet).
        Using perfTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asp As SqlParameter
                Dim alsConstraints As New System.Collections.Generic.List(Of String)
                strSQL = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem]"
                For Each asp In aspParams
                    ' A name without "@" stops the call before any connection is opened.
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If

                    ' "@POSKitID" with a Guid value gives "[POSKitID] = @POSKitID"; a String value
                    ' is also compared with "=", so wildcards have no effect here.
                    alsConstraints.Add("[" & asp.ParameterName.Trim("@") & "]" & " = " & asp.ParameterName)
                Next
                If alsConstraints.Count > 0 Then
                    ' For example, two parameters give " WHERE [POSKitID] = @POSKitID AND
                    ' [POSKitItemIsActive] = @POSKitItemIsActive".
                    strSQL &= " WHERE " & Join(alsConstraints.ToArray, " AND ")
                End If
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using scmdData As New SqlClient.SqlCommand(strSQL, sqlConn)
                        scmdData.CommandTimeout = 5
                        ' These parameters supply the values for the placeholders named in the
                        ' WHERE clause.
                        scmdData.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                            sdaAdapter.Fill(dsDataSet, "POSKitItem")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ' Fills a dataset with records in table "POSKitItem".
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match filter plus caller-supplied ordering, on its own connection.
        Using perfTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asp As SqlParameter
                Dim alsConstraints As New System.Collections.Generic.List(Of String)
                strSQL = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem]"
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If

                    ' Every value, String or not, gets "=" here; use FillLikeSort for wildcard
                    ' matching.
                    alsConstraints.Add("[" & asp.ParameterName.Trim("@") & "]" & " = " & asp.ParameterName)
                Next
                If alsConstraints.Count > 0 Then
                    ' Conditions are joined with AND, so a row must match every parameter.
                    strSQL &= " WHERE " & Join(alsConstraints.ToArray, " AND ")
                End If
                ' Appended after the WHERE clause, as SQL requires; strOrderBy must be valid ORDER
                ' BY text.
                strSQL &= " ORDER BY " & strOrderBy
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using scmdData As New SqlClient.SqlCommand(strSQL, sqlConn)
                        scmdData.CommandTimeout = 5
                        ' With no parameters this adds nothing, and the query becomes the whole
                        ' table sorted.
                        scmdData.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                            sdaAdapter.Fill(dsDataSet, "POSKitItem")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ' Fills a dataset with records in table "POSKitItem".
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Wildcard-capable filter on its own connection. String parameters become LIKE tests and
        ' the others "=" tests, with no ordering.
        Using perfTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asp As SqlParameter
                Dim alsConstraints As New System.Collections.Generic.List(Of String)
                strSQL = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem]"
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If

                    ' The same rule as GetRecordLike: the runtime type of Value chooses between
                    ' LIKE and "=".
                    If TypeOf asp.Value Is String Then
                        ' For example, "@ProductGrade" with "A%" gives "[ProductGrade] LIKE
                        ' @ProductGrade".
                        alsConstraints.Add("[" & asp.ParameterName.Trim("@") & "]" & " LIKE " & asp.ParameterName)
                    Else
                        alsConstraints.Add("[" & asp.ParameterName.Trim("@") & "]" & " = " & asp.ParameterName)
                    End If
                Next
                If alsConstraints.Count > 0 Then
                    ' When no parameters are given, the whole table is loaded.
                    strSQL &= " WHERE " & Join(alsConstraints.ToArray, " AND ")
                End If
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using scmdData As New SqlClient.SqlCommand(strSQL, sqlConn)
                        scmdData.CommandTimeout = 5
                        scmdData.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                            ' Rows are added to the caller's "POSKitItem" table alongside any rows
                            ' already there.
                            sdaAdapter.Fill(dsDataSet, "POSKitItem")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ' Fills a dataset with records in table "POSKitItem".
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Combines the LIKE filtering of FillLike with the ordering of FillSort, on its own
        ' connection.
        Using perfTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asp As SqlParameter
                Dim alsConstraints As New System.Collections.Generic.List(Of String)
                strSQL = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem]"
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If

                    ' Strings get LIKE and everything else gets "=", the same as in FillLike.
                    If TypeOf asp.Value Is String Then
                        alsConstraints.Add("[" & asp.ParameterName.Trim("@") & "]" & " LIKE " & asp.ParameterName)
                    Else
                        alsConstraints.Add("[" & asp.ParameterName.Trim("@") & "]" & " = " & asp.ParameterName)
                    End If
                Next
                If alsConstraints.Count > 0 Then
                    strSQL &= " WHERE " & Join(alsConstraints.ToArray, " AND ")
                End If
                ' Placed after the WHERE clause. For example, strOrderBy "[ProductCode]" gives
                ' "... WHERE [ProductCode] LIKE @ProductCode ORDER BY [ProductCode]".
                strSQL &= " ORDER BY " & strOrderBy
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using scmdData As New SqlClient.SqlCommand(strSQL, sqlConn)
                        scmdData.CommandTimeout = 5
                        ' With an empty parameter array the command has no parameters and no WHERE
                        ' clause.
                        scmdData.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                            sdaAdapter.Fill(dsDataSet, "POSKitItem")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Sub


    ' Fills a dataset with records in table "POSKitItem".
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPOSKitItemID As Guid)
        ' Loads the rows whose POSKitItemID equals the given Guid into the caller's DataSet, using
        ' a private connection.
        Using perfTrace As New TraceObject

            Try
                Dim strSQL As String = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using scmdData As New SqlClient.SqlCommand(strSQL, sqlConn)
                        scmdData.CommandTimeout = 5
                        ' The Guid is sent as a typed uniqueidentifier parameter, so the SQL text
                        ' stays fixed.
                        scmdData.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                            ' With no match, nothing is added; if the table did not exist, it is
                            ' still created, because the adapter adds the schema even when no rows
                            ' come back.
                            sdaAdapter.Fill(dsDataSet, "POSKitItem")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ' Fills a dataset with records in table "POSKitItem".
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPOSKitItemID As Guid)
        ' Single-Guid lookup with a caller-supplied ORDER BY, on its own connection.
        Using perfTrace As New TraceObject

            Try
                ' The space after "@POSKitItemID" keeps the parameter and the appended ORDER BY
                ' from running together into one token.
                Dim strSQL As String = "SELECT " & _
                    "[POSKitItemID], " & _
                    "[POSKitID], " & _
                    "[ProductCode], " & _
                    "[ProductCategoryID], " & _
                    "[ProductTypeID], " & _
                    "[ProductLocationID], " & _
                    "[ProductGrade], " & _
                    "[POSKitItemQty], " & _
                    "[POSKitItemTolerance], " & _
                    "[POSKitItmeAllowInterchange], " & _
                    "[POSKitItemIsActive], " & _
                    "[POSKitItemCreated], " & _
                    "[POSKitItemModified] " & _
                    "FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID " & _
                    "ORDER BY " & strOrderBy
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using scmdData As New SqlClient.SqlCommand(strSQL, sqlConn)
                        scmdData.CommandTimeout = 5
                        ' Binds the only placeholder in the statement; strOrderBy adds no
                        ' parameters of its own.
                        scmdData.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmdData)
                            sdaAdapter.Fill(dsDataSet, "POSKitItem")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                perfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                perfTrace.Exception(ex)
                ' As in every method here, failures come back as an ApplicationException with the
                ' original exception as InnerException.
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Sub


#End Region    ' Methods using LINQ

#End Region    ' Public Methods

End Class
