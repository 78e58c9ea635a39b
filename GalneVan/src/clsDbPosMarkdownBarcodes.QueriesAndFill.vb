' Reads rows of the PosMarkdownBarcodes table (ID, Barcode, Amount and Enabled) through ADO.NET.
' Results go either into a new clsDsPosMarkdownBarcodes or into a DataSet the caller supplies. The
' GetDataSet and GetRecord methods run on a connection and transaction the caller owns, so their
' reads happen inside that transaction. The Fill methods open their own connection from
' g_strConnectionString and use no transaction. Filtered overloads build the WHERE clause from the
' names of the SqlParameter objects passed in, one column test per parameter joined by AND, and
' the Like variants use LIKE for string values. Each method reports failures to a TraceObject and
' rethrows them as ApplicationException, except thread aborts, which are rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosMarkdownBarcodes
    ' ***********************************************************************
    ' Selects records from the database and returns a data set.
    '
    ' ***********************************************************************

    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        ' Runs an equality-filtered, sorted query on the caller's connection and transaction and
        ' returns a new clsDsPosMarkdownBarcodes with the matching rows. The TraceObject spans the
        ' whole call, so both Catch blocks can report to it before it is disposed.
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            ' Holds one column test per parameter. The tests are later joined with AND, so each
            ' extra parameter narrows the result further rather than widening it.
            Dim strWhereList As New List(Of String)

            ' Everything from SQL building to Fill sits inside this Try, so a bad parameter name
            ' and a database error both reach the same Catch blocks.
            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                ' Each parameter name is also the column name. With an empty ParamArray the loop
                ' adds nothing, no WHERE clause is built and every row of the table comes back.
                For Each spParameter In aspParams
                    ' This check runs before any database work. Its ApplicationException is caught
                    ' by the generic Catch below and wrapped again, so callers see the method
                    ' prefix followed by this message.
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' Trim removes '@' from both ends of the name, so "@Barcode" gives "[Barcode]
                    ' = @Barcode". The bracketed text must therefore match a column of the table,
                    ' or SQL Server rejects the query when Fill executes it.
                    strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                ' For example, parameters @Barcode and @Enabled give "SELECT ... FROM
                ' [PosMarkdownBarcodes] WHERE [Barcode] = @Barcode AND [Enabled] = @Enabled".
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' strOrderBy is appended exactly as given and must come after the WHERE clause, so
                ' it has to be a complete sort list such as "[Barcode], [ID] DESC".
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up command object
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Allows each query 60 seconds, double the SqlCommand default of 30.
                    cmdToExecute.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached directly rather than copied.
                    ' A SqlParameter can belong to only one SqlParameterCollection, so passing the
                    ' same objects to a second call makes AddRange throw; build fresh parameters
                    ' for each call.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the DataSet
                    Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                        ' A new typed data set per call, so results from separate calls never
                        ' share a table.
                        Dim dsPosMarkdownBarcodes As New clsDsPosMarkdownBarcodes()
                        ' The data adapter opens and closes the connection itself only when it is
                        ' closed. A connection already open for the transaction is left open for
                        ' the caller. Rows go into the data set's table named PosMarkdownBarcodes.
                        dadPosMarkdownBarcodes.Fill(dsPosMarkdownBarcodes, "PosMarkdownBarcodes")
                        ' Returning inside the Using blocks still disposes the adapter and the
                        ' command on the way out. The returned data set is not disposed and
                        ' belongs to the caller.
                        Return dsPosMarkdownBarcodes
                    End Using
                End Using

            Catch ex As ThreadAbortException
                ' A thread abort is logged and then rethrown with Throw, which keeps its type and
                ' stack trace instead of wrapping it like other errors.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Logs the original exception before wrapping, so the trace records the real
                ' failure rather than the ApplicationException raised below.
                objTrace.Exception(ex)
                ' The original exception stays reachable as InnerException, and its message is
                ' appended to the method prefix.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same read as GetDataSetSort but with no ORDER BY, and string values are matched with LIKE.
    ''' Callers put any wildcards into the parameter value itself.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        ' Traces the call as GetDataSetSort does, on the caller's connection and transaction.
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            Dim strWhereList As New List(Of String)

            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                ' An empty ParamArray again means no WHERE clause, so the whole table is returned.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Only the runtime type of Value picks the operator. A String value "12%" on
                    ' @Barcode gives "[Barcode] LIKE @Barcode" and matches barcodes starting with
                    ' 12, while an Integer on @ID gives "[ID] = @ID". A string with no % or _
                    ' behaves much like an exact match.
                    If TypeOf spParameter.Value Is String Then
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                ' With no ORDER BY, rows come back in whatever order SQL Server produces.
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' Set up command object
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    ' Parameters are attached as given, so the SqlParameter types and values the
                    ' caller set are what the server compares against.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the DataSet
                    Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                        Dim dsPosMarkdownBarcodes As New clsDsPosMarkdownBarcodes()
                        ' Filled through the caller's connection, so the rows reflect that
                        ' transaction's own uncommitted changes.
                        dadPosMarkdownBarcodes.Fill(dsPosMarkdownBarcodes, "PosMarkdownBarcodes")
                        Return dsPosMarkdownBarcodes
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                ' Rethrown as is, so the abort is not turned into an ApplicationException.
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE filtering of GetDataSetLike with the verbatim sort list of GetDataSetSort,
    ''' on the caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            Dim strWhereList As New List(Of String)

            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                ' Names are checked one at a time, so a bad name after valid ones still stops the
                ' call before any query runs.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' A numeric, Boolean or DBNull value is not a String, so it keeps the "=" form
                    ' here.
                    If TypeOf spParameter.Value Is String Then
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                ' The WHERE clause must come before ORDER BY, which is why the sort is appended
                ' only after this line.
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' "(SELECT NULL)" keeps ORDER BY syntactically valid while imposing no order, so
                ' an empty or Nothing strOrderBy leaves the order unspecified. A value of
                ' "[Amount] DESC" gives "... ORDER BY [Amount] DESC". It is inserted as SQL text
                ' rather than as a parameter, so it must be valid T-SQL.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up command object
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    ' Parameter names in the SQL and in this collection come from the same
                    ' objects, so they always line up.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the DataSet
                    Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                        Dim dsPosMarkdownBarcodes As New clsDsPosMarkdownBarcodes()
                        dadPosMarkdownBarcodes.Fill(dsPosMarkdownBarcodes, "PosMarkdownBarcodes")
                        Return dsPosMarkdownBarcodes
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose ID equals intID, on the caller's connection and transaction. An ID
    ''' with no matching row gives a data set with an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer) As clsDsPosMarkdownBarcodes
        Using objTrace As New TraceObject()
            Dim strSql As String

            ' Unlike the ParamArray overloads, the SQL here is fixed, so the only failures come
            ' from the database or the connection.
            Try
                ' Create SQL for parameterized query
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]" & _
                    " WHERE [ID] = @ID"

                ' Set up command object
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Integer argument, so @ID is sent
                    ' as int.
                    cmdToExecute.Parameters.AddWithValue("@ID", intID)

                    ' Fill the DataSet
                    Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                        Dim dsPosMarkdownBarcodes As New clsDsPosMarkdownBarcodes()
                        ' Each call builds a new data set, so the caller gets only the rows for
                        ' this ID.
                        dadPosMarkdownBarcodes.Fill(dsPosMarkdownBarcodes, "PosMarkdownBarcodes")
                        Return dsPosMarkdownBarcodes
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet(scConnection, stTransaction, intID) and returns the same
    ''' shape. Only the method name in its error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer) As clsDsPosMarkdownBarcodes
        Using objTrace As New TraceObject()
            Dim strSql As String

            Try
                ' Create SQL for parameterized query
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]" & _
                    " WHERE [ID] = @ID"

                ' Set up command object
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    ' The ID is sent as a typed parameter rather than joined into the SQL text.
                    cmdToExecute.Parameters.AddWithValue("@ID", intID)

                    ' Fill the DataSet
                    Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                        Dim dsPosMarkdownBarcodes As New clsDsPosMarkdownBarcodes()
                        dadPosMarkdownBarcodes.Fill(dsPosMarkdownBarcodes, "PosMarkdownBarcodes")
                        ' The caller reads the row, if any, from the PosMarkdownBarcodes table of
                        ' the returned set.
                        Return dsPosMarkdownBarcodes
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality-filtered read without ORDER BY on the caller's connection and transaction, the
    ''' unsorted form of GetDataSetSort.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            Dim strWhereList As New List(Of String)

            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                ' Same name-to-column mapping as GetDataSetSort: each parameter adds one "[Column]
                ' = @Column" test.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' A parameter named "@Enabled" with value True gives "[Enabled] = @Enabled".
                    strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                ' With no parameters there is no WHERE clause, so every row of the table is
                ' returned rather than a single record.
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' Set up command object
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    ' Parameters become attached to this command, so the same SqlParameter objects
                    ' cannot be passed to a later call.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the DataSet
                    Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                        Dim dsPosMarkdownBarcodes As New clsDsPosMarkdownBarcodes()
                        dadPosMarkdownBarcodes.Fill(dsPosMarkdownBarcodes, "PosMarkdownBarcodes")
                        Return dsPosMarkdownBarcodes
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Failures, including a missing '@', come back as ApplicationException with the
                ' GetRecord prefix and the original as InnerException.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The GetRecord counterpart of GetDataSetLike: string values are matched with LIKE and
    ''' everything else with "=", with no sort, on the caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            Dim strWhereList As New List(Of String)

            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' The value's type is checked after any caller conversion, so a number passed
                    ' as a string such as "5" is compared with LIKE, not "=".
                    If TypeOf spParameter.Value Is String Then
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                ' The clauses are joined with AND, so a row must pass every LIKE and "=" test to
                ' be returned.
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' Set up command object
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill the DataSet
                    Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                        Dim dsPosMarkdownBarcodes As New clsDsPosMarkdownBarcodes()
                        dadPosMarkdownBarcodes.Fill(dsPosMarkdownBarcodes, "PosMarkdownBarcodes")
                        ' The data set holds only rows that matched when the query ran inside the
                        ' caller's transaction.
                        Return dsPosMarkdownBarcodes
                    End Using
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into a DataSet the caller supplies. It uses its own connection and no
    ''' transaction, so it does not depend on any connection the caller holds.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using objTrace As New TraceObject()
            ' The SQL has no WHERE or ORDER BY, so the table is read in full in unspecified order.
            Dim strSql As String

            Try
                ' Create SQL for parameterized query
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                ' Open DB connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened here, so the data adapter finds it open and leaves
                    ' it open for the Close call that follows the fill.
                    scConnection.Open()

                    ' Set up command object
                    Using cmdToExecute As New SqlCommand(strSql, scConnection)
                        ' The 60-second limit applies to the whole read of the table.
                        cmdToExecute.CommandTimeout = 60

                        ' Fill the DataSet
                        Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                            ' Rows are added to the caller's existing data set. If its
                            ' PosMarkdownBarcodes table has a primary key, rows with matching keys
                            ' are refreshed instead of duplicated; without one, a second Fill
                            ' doubles the rows.
                            dadPosMarkdownBarcodes.Fill(dsDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using

                    ' Close DB connection
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wraps errors such as a failed Open or a bad g_strConnectionString in an
                ' ApplicationException with the Fill prefix.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row into the caller's data set in the order strOrderBy names, on its own
    ''' connection. An empty or Nothing strOrderBy falls back to "(SELECT NULL)", so the order is
    ''' unspecified.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using objTrace As New TraceObject()
            Dim strSql As String

            Try
                ' Create SQL for parameterized query
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open DB connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection comes from g_strConnectionString, which must hold a valid
                    ' connection string by the time this runs.
                    scConnection.Open()

                    ' Set up command object
                    Using cmdToExecute As New SqlCommand(strSql, scConnection)
                        cmdToExecute.CommandTimeout = 60

                        ' Fill the DataSet
                        Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                            ' Rows are added to the DataTable in the order the query returns them,
                            ' so the sort carries over to the table's row order.
                            dadPosMarkdownBarcodes.Fill(dsDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using

                    ' Close DB connection
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality-filtered load into the caller's data set on a new connection with no transaction.
    ''' Use GetRecord instead when the read must happen inside a transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            Dim strWhereList As New List(Of String)

            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                ' Each '@'-prefixed parameter name becomes a column test, exactly as in
                ' GetDataSetSort.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                ' For example, a single parameter "@ID" = 7 gives "... WHERE [ID] = @ID" and loads
                ' at most the rows with that ID.
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' Open DB connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened only after the SQL is built, so a bad parameter
                    ' name fails without any connection being made.
                    scConnection.Open()

                    ' Set up command object
                    Using cmdToExecute As New SqlCommand(strSql, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' Attaching the caller's parameters here ties them to this command, so
                        ' each call needs fresh SqlParameter objects.
                        cmdToExecute.Parameters.AddRange(aspParams)

                        ' Fill the DataSet
                        Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                            ' Matching rows are merged into whatever the caller's
                            ' PosMarkdownBarcodes table already holds.
                            dadPosMarkdownBarcodes.Fill(dsDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using

                    ' Close DB connection
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality-filtered and sorted load into the caller's data set on its own connection, the Fill
    ''' counterpart of GetDataSetSort.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            Dim strWhereList As New List(Of String)

            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' One "[Column] = @Column" test per parameter, all combined with AND.
                    strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' The sort list follows the WHERE clause, so "[Barcode]" with @Enabled gives "...
                ' WHERE [Enabled] = @Enabled ORDER BY [Barcode]".
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open DB connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Set up command object
                    Using cmdToExecute As New SqlCommand(strSql, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)

                        ' Fill the DataSet
                        Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                            ' The rows keep the ORDER BY sequence in the table.
                            dadPosMarkdownBarcodes.Fill(dsDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using

                    ' Close DB connection
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows that match into the caller's data set, using LIKE for string values and "="
    ''' for others, on a new connection with no transaction.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            Dim strWhereList As New List(Of String)

            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' A String value "%9" on @Barcode gives "[Barcode] LIKE @Barcode" and matches
                    ' barcodes ending in 9.
                    If TypeOf spParameter.Value Is String Then
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                ' An empty ParamArray loads the whole table, just as Fill(dsDataSet) does.
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' Open DB connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Set up command object
                    Using cmdToExecute As New SqlCommand(strSql, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' Parameter values, wildcards included, go to the server as given; this
                        ' method adds no % or _ of its own.
                        cmdToExecute.Parameters.AddRange(aspParams)

                        ' Fill the DataSet
                        Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                            dadPosMarkdownBarcodes.Fill(dsDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using

                    ' Close DB connection
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE-filtered and sorted load into the caller's data set on its own connection, the Fill
    ''' counterpart of GetDataSetLikeSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject()
            ' Declare variables
            Dim strSql As String
            Dim spParameter As SqlParameter
            Dim strWhereList As New List(Of String)

            Try
                ' Create SQL for parameterized query, & add list of parameters to the SQL command text
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]"

                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)

                    ' The operator depends on each value's type, so string and non-string
                    ' parameters can be mixed in one call.
                    If TypeOf spParameter.Value Is String Then
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        strWhereList.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If strWhereList.Count > 0 Then strSql = strSql & " WHERE " & Join(strWhereList.ToArray, " AND ")

                ' Appended after the WHERE clause, so an empty filter still gives a valid "...
                ' FROM [PosMarkdownBarcodes] ORDER BY ..." statement.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open DB connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Set up command object
                    Using cmdToExecute As New SqlCommand(strSql, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)

                        ' Fill the DataSet
                        Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                            ' Sorted, matching rows are added to the caller's existing table
                            ' rather than replacing its contents.
                            dadPosMarkdownBarcodes.Fill(dsDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using

                    ' Close DB connection
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows whose ID equals intID into the caller's data set on its own connection. When
    ''' no row matches, nothing is added, and the table is left as it was, or created empty if it
    ''' did not exist yet.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intID As Integer)
        Using objTrace As New TraceObject()
            Dim strSql As String

            Try
                ' Create SQL for parameterized query
                strSql = "SELECT [ID], [Barcode], [Amount], [Enabled]" & _
                    " FROM [PosMarkdownBarcodes]" & _
                    " WHERE [ID] = @ID"

                ' Open DB connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Set up command object
                    Using cmdToExecute As New SqlCommand(strSql, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' AddWithValue sends intID as an int parameter, so the value never becomes
                        ' part of the SQL text.
                        cmdToExecute.Parameters.AddWithValue("@ID", intID)

                        ' Fill the DataSet
                        Using dadPosMarkdownBarcodes As New SqlDataAdapter(cmdToExecute)
                            ' With a primary key on the table, loading the same ID again refreshes
                            ' that row instead of adding a duplicate.
                            dadPosMarkdownBarcodes.Fill(dsDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using

                    ' Close DB connection
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Fill: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
