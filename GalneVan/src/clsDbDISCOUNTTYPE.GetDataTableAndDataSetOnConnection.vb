' Builds and runs SELECT queries over the four DISCOUNTTYPE columns on a caller-supplied
' SqlConnection, and returns the rows either in a clsDtDISCOUNTTYPE table or in a
' clsDsDISCOUNTTYPE data set. The parameter-array overloads turn each SqlParameter name into a
' column test joined with AND. The Like overloads switch string-valued tests to LIKE, the Sort
' overloads append an ORDER BY clause that first passes through SafeOrderBy, and the Int64
' overloads filter on fldDiscountTypeID alone. Every query runs with a five-second timeout inside
' a TraceObject scope. Failures are reported to the tracer; thread aborts are then rethrown as
' they are, while any other error is wrapped in an ApplicationException that names the
' GetDataTable or GetDataSet family and the table.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbDISCOUNTTYPE

    ''' <summary>
    ''' Rejects an ORDER BY clause that is not a list of column names, each with an optional ASC or
    ''' DESC.
    ''' </summary>
    ''' <param name="strOrderBy">The field(s) to order the data by.</param>
    ''' <returns>The unchanged ORDER BY clause.</returns>
    Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String
        ' The check runs only for a non-null clause, so Nothing is returned untouched. Any other
        ' text must match the shared pattern g_strOrderByListPattern, or an ApplicationException
        ' carrying the rejected text is thrown before the caller's SQL is finished. Because the
        ' Sort methods call this inside their own Try, the rejection reaches their callers wrapped
        ' once more, with this exception as the InnerException.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New Global.System.ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' The text is returned exactly as given, not quoted or rewritten, so whatever passes the
        ' pattern is concatenated verbatim after " ORDER BY ".
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" (multiple-row optimised) - based on a WHERE clause in the form "[Field] = @Field" AND "[Field2] = @Field2".
    ''' </summary>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDtDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtDISCOUNTTYPE
        ' The TraceObject encloses the whole body so both catch blocks can report through it, and
        ' the Using ends its scope on every exit, whether the table is returned or an exception
        ' leaves.
        Using otiTracer As New TraceObject()
            Try
                Dim strSql As String
                Dim asSqlParts As New List(Of String)
                Dim spParam As SqlParameter
                'Get the SQL
                strSql = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                'Build WHERE clause with ALL params
                For Each spParam In aspParams
                    ' Each name needs a leading '@' because it serves both as the SQL placeholder
                    ' and, once stripped, as the column name. A name such as
                    ' "fldDiscountTypeActive" is rejected here. A Nothing entry in the array fails
                    ' on ParameterName instead, and the general catch below wraps that failure.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New Global.System.ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", spParam.ParameterName))
                    ' Trim removes '@' from both ends of the name to give the bracketed column.
                    ' For example, "@fldDiscountTypeActive" becomes "[fldDiscountTypeActive] =
                    ' @fldDiscountTypeActive". The column is whatever the name says, so a name
                    ' that is not a DISCOUNTTYPE column only fails when SQL Server executes the
                    ' query.
                    asSqlParts.Add(String.Format("[{0}] = {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                Next
                ' With no parameters the list stays empty and no WHERE is added, so every row is
                ' returned. With @fldDiscountTypeActive and @fldDiscountTypePercentage, the clause
                ' reads "WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive AND
                ' [fldDiscountTypePercentage] = @fldDiscountTypePercentage".
                If asSqlParts.Count > 0 Then strSql &= " WHERE " & Join(asSqlParts.ToArray, " AND ")
                'Do the query
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    ' CommandTimeout is measured in seconds. A query still running after five
                    ' raises a SqlException, which the general catch reports and wraps.
                    scmCommand.CommandTimeout = 5
                    ' The caller's own SqlParameter objects are attached to this command and
                    ' supply the values for the placeholders just written into the WHERE text. An
                    ' empty array adds nothing.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dtDataTable As New clsDtDISCOUNTTYPE
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards, and leaves an already open connection open. A query that
                        ' matches nothing yields an empty table rather than Nothing.
                        sdaAdapter.Fill(dtDataTable)
                        ' Returning from inside the nested Using blocks still disposes the adapter
                        ' and the command first. The filled table does not depend on either of
                        ' them and stays usable.
                        Return dtDataTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is reported and then rethrown with a plain Throw, which keeps its
                ' type and stack instead of wrapping it like other failures.
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                ' Any other failure is reported and rethrown as an ApplicationException whose
                ' message ends with the original message and whose InnerException holds the
                ' original exception. This covers the '@' check above, an unknown column and a
                ' timeout alike.
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" (multiple-row optimised) - based on a WHERE clause in the form "[Field] = @Field" AND "[Field2] = @Field2".
    ''' </summary>
    ''' <param name="strOrderBy">The field(s) to order the data by.</param>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDtDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                Dim strSql As String
                Dim asSqlParts As New List(Of String)
                Dim spParam As SqlParameter
                'Get the SQL
                strSql = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                'Build WHERE clause with ALL params
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New Global.System.ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", spParam.ParameterName))
                    asSqlParts.Add(String.Format("[{0}] = {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                Next
                If asSqlParts.Count > 0 Then strSql &= " WHERE " & Join(asSqlParts.ToArray, " AND ")
                ' The ORDER BY is appended only after the WHERE clause, because SQL requires that
                ' clause order. With @fldDiscountTypeActive and a clause that passes SafeOrderBy,
                ' the text ends "WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive ORDER BY "
                ' followed by that clause. A rejected clause throws here, before any command is
                ' created, so nothing is sent to the server.
                strSql &= " ORDER BY " & SafeOrderBy(strOrderBy)
                'Do the query
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dtDataTable As New clsDtDISCOUNTTYPE
                        sdaAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                ' A rejection from SafeOrderBy arrives here as an ApplicationException and is
                ' wrapped a second time, so the rejected clause shows in both the outer message
                ' and the inner exception.
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" (multiple-row optimised) - based on a WHERE clause in the form "[Field] = @Field" or "[Field] LIKE @Field" (use this when one or more parameters are strings to search for).
    ''' </summary>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDtDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                Dim strSql As String
                Dim asSqlParts As New List(Of String)
                Dim spParam As SqlParameter
                'Get the SQL
                strSql = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                'Build WHERE clause with ALL params
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New Global.System.ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", spParam.ParameterName))
                    ' The comparison is chosen from the runtime type of each Value. A String
                    ' Value, such as "%Trade%" on @fldDiscountTypeDescription, produces
                    ' "[fldDiscountTypeDescription] LIKE @fldDiscountTypeDescription". No
                    ' wildcards are added here, so a string without % or _ acts as an exact LIKE
                    ' pattern.
                    If TypeOf spParam.Value Is String Then
                        asSqlParts.Add(String.Format("[{0}] LIKE {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                    Else
                        ' A non-string Value, such as a Boolean for fldDiscountTypeActive or an
                        ' Int64 ID, keeps the equality test that GetDataTable uses.
                        asSqlParts.Add(String.Format("[{0}] = {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                    End If
                Next
                ' LIKE and equality parts mix freely under AND, so a row is returned only when
                ' every condition holds.
                If asSqlParts.Count > 0 Then strSql &= " WHERE " & Join(asSqlParts.ToArray, " AND ")
                'Do the query
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    ' The string values bound here are the LIKE patterns themselves, so any
                    ' wildcard in them takes effect on the server.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dtDataTable As New clsDtDISCOUNTTYPE
                        sdaAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" (multiple-row optimised) - based on a WHERE clause in the form "[Field] = @Field" or "[Field] LIKE @Field" (use this when one or more parameters are strings to search for).
    ''' </summary>
    ''' <param name="strOrderBy">The field(s) to order the data by.</param>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDtDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                Dim strSql As String
                Dim asSqlParts As New List(Of String)
                Dim spParam As SqlParameter
                'Get the SQL
                strSql = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                'Build WHERE clause with ALL params
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New Global.System.ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", spParam.ParameterName))
                    If TypeOf spParam.Value Is String Then
                        asSqlParts.Add(String.Format("[{0}] LIKE {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                    Else
                        asSqlParts.Add(String.Format("[{0}] = {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                    End If
                Next
                If asSqlParts.Count > 0 Then strSql &= " WHERE " & Join(asSqlParts.ToArray, " AND ")
                ' Combines the LIKE-or-equality choice above with the ORDER BY handling of
                ' GetDataTableSort. The clause is validated after the WHERE text is complete and
                ' before the command exists.
                strSql &= " ORDER BY " & SafeOrderBy(strOrderBy)
                'Do the query
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dtDataTable As New clsDtDISCOUNTTYPE
                        sdaAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" (single-row optimised).
    ''' </summary>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <param name="lngfldDiscountTypeID">Record to load.</param>
    ''' <returns>clsDtDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Int64) As clsDtDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                ' The filter is fixed to fldDiscountTypeID, so no caller parameter names are
                ' inspected and the '@' rule does not apply. The ID still travels as a parameter
                ' rather than as text.
                Dim strSql As String = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Int64 argument, which gives
                    ' bigint. An ID with no matching row, such as 0, returns an empty table rather
                    ' than an error.
                    scmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dtDataTable As New clsDtDISCOUNTTYPE
                        sdaAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" (single-row optimised).
    ''' </summary>
    ''' <param name="strOrderBy">The field(s) to order the data by.</param>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <param name="lngfldDiscountTypeID">Record to load.</param>
    ''' <returns>clsDtDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Int64) As clsDtDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                ' SafeOrderBy runs while the string is being built, so an invalid clause throws
                ' before the command exists. The ORDER BY follows the fixed WHERE and orders
                ' whatever rows carry the requested ID.
                Dim strSql As String = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID ORDER BY " & SafeOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    ' The parameter name matches the placeholder in the fixed WHERE text above, so
                    ' the two must change together.
                    scmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dtDataTable As New clsDtDISCOUNTTYPE
                        sdaAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE".
    ''' </summary>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDsDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                ' There is no filter at all here, so every row of DISCOUNTTYPE is read.
                Dim strSql As String = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    Dim dsDataSet As New clsDsDISCOUNTTYPE
                    ' Rows are loaded into the DataSet table named "DISCOUNTTYPE". The adapter
                    ' uses a table of that name if the DataSet already has one and creates it
                    ' otherwise, so callers should look the rows up by that name.
                    sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                ' The DataSet overloads report under the GetDataSet name, which sets their
                ' messages apart from the DataTable family.
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE".
    ''' </summary>
    ''' <param name="strOrderBy">The field(s) to order the data by.</param>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDsDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                ' The clause is validated and concatenated in one expression. A rejection
                ' therefore stops the method before the command is created, and the general catch
                ' below wraps it.
                Dim strSql As String = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] ORDER BY " & SafeOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                    Dim dsDataSet As New clsDsDISCOUNTTYPE
                    sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" - based on a WHERE clause in the form "[Field] = @Field" AND "[Field2] = @Field2".
    ''' </summary>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDsDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                Dim strSql As String
                Dim asSqlParts As New List(Of String)
                Dim spParam As SqlParameter
                'Get the SQL
                strSql = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                'Build WHERE clause with ALL params
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New Global.System.ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", spParam.ParameterName))
                    ' The WHERE text is built exactly as in the parameter-array GetDataTable, with
                    ' each '@' name stripped to form its column and the parts joined with AND.
                    asSqlParts.Add(String.Format("[{0}] = {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                Next
                If asSqlParts.Count > 0 Then strSql &= " WHERE " & Join(asSqlParts.ToArray, " AND ")
                'Do the query
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsDISCOUNTTYPE
                        ' The result lands in the "DISCOUNTTYPE" table of a new DataSet rather
                        ' than in a standalone table. An empty match leaves that table present but
                        ' with no rows.
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" - based on a WHERE clause in the form "[Field] = @Field" AND "[Field2] = @Field2".
    ''' </summary>
    ''' <param name="strOrderBy">The field(s) to order the data by.</param>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDsDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                Dim strSql As String
                Dim asSqlParts As New List(Of String)
                Dim spParam As SqlParameter
                'Get the SQL
                strSql = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                'Build WHERE clause with ALL params
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New Global.System.ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", spParam.ParameterName))
                    asSqlParts.Add(String.Format("[{0}] = {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                Next
                If asSqlParts.Count > 0 Then strSql &= " WHERE " & Join(asSqlParts.ToArray, " AND ")
                ' The ORDER BY is appended after the optional WHERE, in the same order and with
                ' the same SafeOrderBy check as GetDataTableSort.
                strSql &= " ORDER BY " & SafeOrderBy(strOrderBy)
                'Do the query
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsDISCOUNTTYPE
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" - based on a WHERE clause in the form "[Field] = @Field" or "[Field] LIKE @Field" (use this when one or more parameters are strings to search for).
    ''' </summary>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDsDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                Dim strSql As String
                Dim asSqlParts As New List(Of String)
                Dim spParam As SqlParameter
                'Get the SQL
                strSql = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                'Build WHERE clause with ALL params
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New Global.System.ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", spParam.ParameterName))
                    ' As in GetDataTableLike, a String Value turns its test into LIKE and uses the
                    ' caller's own wildcards, while every other Value type keeps "=".
                    If TypeOf spParam.Value Is String Then
                        asSqlParts.Add(String.Format("[{0}] LIKE {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                    Else
                        asSqlParts.Add(String.Format("[{0}] = {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                    End If
                Next
                If asSqlParts.Count > 0 Then strSql &= " WHERE " & Join(asSqlParts.ToArray, " AND ")
                'Do the query
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    ' The same parameter objects that decided LIKE or "=" above are bound here, so
                    ' the value type seen in the loop is the one sent to the server.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsDISCOUNTTYPE
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE" - based on a WHERE clause in the form "[Field] = @Field" or "[Field] LIKE @Field" (use this when one or more parameters are strings to search for).
    ''' </summary>
    ''' <param name="strOrderBy">The field(s) to order the data by.</param>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <returns>clsDsDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                Dim strSql As String
                Dim asSqlParts As New List(Of String)
                Dim spParam As SqlParameter
                'Get the SQL
                strSql = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                'Build WHERE clause with ALL params
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New Global.System.ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", spParam.ParameterName))
                    If TypeOf spParam.Value Is String Then
                        asSqlParts.Add(String.Format("[{0}] LIKE {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                    Else
                        asSqlParts.Add(String.Format("[{0}] = {1}", spParam.ParameterName.Trim("@"c), spParam.ParameterName))
                    End If
                Next
                If asSqlParts.Count > 0 Then strSql &= " WHERE " & Join(asSqlParts.ToArray, " AND ")
                ' The ordering applies to the rows left after the LIKE and equality filters. A
                ' clause rejected by SafeOrderBy throws before the command is built.
                strSql &= " ORDER BY " & SafeOrderBy(strOrderBy)
                'Do the query
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsDISCOUNTTYPE
                        ' Filling by the table name "DISCOUNTTYPE" keeps this overload's result in
                        ' the same place as the other DataSet overloads.
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieve data from table "DISCOUNTTYPE".
    ''' </summary>
    ''' <param name="scConnection">Connected SqlConnection.</param>
    ''' <param name="lngfldDiscountTypeID">Record to load.</param>
    ''' <returns>clsDsDISCOUNTTYPE object.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Int64) As clsDsDISCOUNTTYPE
        Using otiTracer As New TraceObject()
            Try
                ' As with the single-row GetDataTable, the filter is fixed to fldDiscountTypeID
                ' and no caller parameters are involved.
                Dim strSql As String = "SELECT [fldDiscountTypeID]," & _
                " [fldDiscountTypeDescription]," & _
                " [fldDiscountTypeActive]," & _
                " [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 5
                    ' The Int64 ID is bound as a bigint parameter. An ID with no matching row
                    ' leaves the DataSet's "DISCOUNTTYPE" table empty rather than raising an
                    ' error.
                    scmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsDISCOUNTTYPE
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                ' Failures here, including a timeout after five seconds, are wrapped the same way
                ' as in the other DataSet overloads, with the original exception kept as the
                ' InnerException.
                Throw New Global.System.ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
