Imports Valtatia.Utilities.StringParsing
Imports Valtatia.Logging
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductBarcodes

    ''' <summary>
    ''' Populate a DataSet from the ProductBarcodes table in the database.
    ''' </summary>
    ''' <param name="scConnection">The connection to the database to read the data from.</param>
    ''' <param name="stTransaction">The transaction to read the data in. Need to pass in a null if you are not using a transaction</param>
    ''' <param name="strfldProductCode">fldProductCode to read the data for.</param>
    ''' <param name="lngfldProductAltBarcodes">lngfldProductAltBarcodes to read the data for.</param>
    ''' <returns>A DataSet containing the matching records or a DataSet with no records</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long) As clsDsProductBarcodes

        ' Reads the rows for one product code and alternate barcode on the caller's
        ' connection. stTransaction may be Nothing. When it is given, it must belong to
        ' scConnection, or ADO.NET rejects the command. The adapter opens a closed connection
        ' and closes it again afterwards, and leaves an open one open.
        Using clsTrace As New TraceObject

            Dim strSQL As String
            Dim dsTemp As clsDsProductBarcodes

            Try
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' This allows 60 seconds, twice the ADO.NET default of 30. A timeout
                    ' arrives as a SqlException and is wrapped below.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET value: nvarchar for the
                    ' String and bigint for the Long. A Nothing product code leaves the
                    ' parameter with no value, and SQL Server then reports it as a parameter
                    ' that was not supplied.
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsTemp = New clsDsProductBarcodes()
                        ' Fill puts the rows into the table named ProductBarcodes and creates
                        ' that table if the data set does not have one.
                        sdaAdapter.Fill(dsTemp, "ProductBarcodes")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler, so it is rethrown
                ' unchanged with its original stack instead of being wrapped. The runtime
                ' would raise it again at the end of this catch block in any case.
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Every other failure, including SQL errors, timeouts and the checks in this
                ' class, reaches callers as an ApplicationException. The original exception is
                ' kept as InnerException and its message is appended.
                Throw New System.ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

            ' This line is reached only when the fill succeeded, since every catch above
            ' rethrows. When no row matches, an empty data set is returned, not Nothing.
            Return dsTemp

        End Using

    End Function

    ''' <summary>
    ''' Populate a DataSet from the ProductBarcodes table in the database. This can be used in a transaction.
    ''' </summary>
    ''' <param name="scConnection">The connection to the database to read the data from.</param>
    ''' <param name="strfldProductCode">fldProductCode to read the data for.</param>
    ''' <param name="lngfldProductAltBarcodes">lngfldProductAltBarcodes to read the data for.</param>
    ''' <returns>A DataSet containing the matching records or a DataSet with no records</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long) As clsDsProductBarcodes

        ' Same query and rules as GetDataSet.
        Using clsTrace As New TraceObject

            Dim strSQL As String
            Dim dsTemp As clsDsProductBarcodes

            Try
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsTemp = New clsDsProductBarcodes()
                        sdaAdapter.Fill(dsTemp, "ProductBarcodes")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

            Return dsTemp

        End Using

    End Function

    ''' <summary>
    ''' Populate a DataSet from the ProductBarcodes table in the database. Parameters are used to build a WHERE clause in the SQL.
    ''' </summary>
    ''' <param name="scConnection">The connection to the database to read the data from.</param>
    ''' <param name="stTransaction">The transaction to read the data in. Need to pass in a null if you are not using a transaction</param>
    ''' <param name="aspParams">An array of query parameters. Column names are taken from the parameter name less the @ at the start. AND is applied between parameters.</param>
    ''' <returns>A DataSet containing the matching records or a DataSet with no records</returns>
    ''' <remarks>
    ''' If aspParams is empty, an unfiltered dataset is returned.
    ''' </remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductBarcodes

        ' Filters on any number of columns, one per parameter, joined with AND. The connection
        ' and transaction rules are the same as for GetDataSet.
        Using clsTrace As New TraceObject

            Dim strSQL As String
            Dim dsTemp As clsDsProductBarcodes

            Try
                Dim asWhere As New List(Of String)
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                ' Passing Nothing explicitly, instead of leaving out the parameters, makes
                ' this loop throw a NullReferenceException. It comes back wrapped in
                ' ApplicationException.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The name serves as both placeholder and column name, so a name without a
                    ' leading '@' is rejected before any SQL is built. The
                    ' ApplicationException thrown here is caught below and wrapped a second
                    ' time.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name comes from the parameter name, so
                    ' "@fldProductAltSupplier" becomes "[fldProductAltSupplier] =
                    ' @fldProductAltSupplier". Trim removes every '@' at either end, not only
                    ' the first one.
                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters the list stays empty and no WHERE is added, so every row
                ' of the table is returned. Appending " WHERE " with nothing after it would
                ' make the SQL invalid.
                If asWhere.Count > 0 Then strSQL += " WHERE " & Join(asWhere.ToArray(), " AND ")

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The caller's own parameter objects are added to this command. ADO.NET
                    ' lets a parameter belong to only one parameter collection at a time. A
                    ' parameter still held by another command's collection is rejected with an
                    ' ArgumentException.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsTemp = New clsDsProductBarcodes()
                        sdaAdapter.Fill(dsTemp, "ProductBarcodes")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

            Return dsTemp

        End Using

    End Function

    ''' <summary>
    ''' Populate a DataSet from the ProductBarcodes table in the database. Parameters are used to build a LIKE clause for strings in the SQL.
    ''' </summary>
    ''' <param name="scConnection">The connection to the database to read the data from.</param>
    ''' <param name="stTransaction">The transaction to read the data in. Need to pass in a null if you are not using a transaction</param>
    ''' <param name="aspParams">An array of query parameters. Column names are taken from the parameter name less the @ at the start. The SQL comparison operation is "=" unless the paramter value is a string, in which case it is "LIKE". AND is applied between parameters.</param>
    ''' <returns>A DataSet containing the matching records or a DataSet with no records</returns>
    ''' <remarks>
    ''' If aspParams is empty, an unfiltered dataset is returned.
    ''' </remarks>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductBarcodes

        ' Like the parameter overload of GetRecord, except that String values are matched with
        ' LIKE.
        Using clsTrace As New TraceObject

            Dim strSQL As String
            Dim dsTemp As clsDsProductBarcodes

            Try
                Dim asWhere As New List(Of String)
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The operator depends on the .NET type of Value, not on SqlDbType. A
                    ' String value gets LIKE, so '%' and '_' in it act as wildcards and '['
                    ' opens a character set. For example "ABC%" matches every code starting
                    ' with ABC, and a value with no wildcard compares like "=". A SqlString, a
                    ' number, Nothing or DBNull.Value gets "=". Under SQL Server's default
                    ' ANSI_NULLS setting, a comparison with NULL matches no row.
                    If TypeOf spParam.Value Is String Then
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If asWhere.Count > 0 Then strSQL += " WHERE " & Join(asWhere.ToArray(), " AND ")

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsTemp = New clsDsProductBarcodes()
                        sdaAdapter.Fill(dsTemp, "ProductBarcodes")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

            Return dsTemp

        End Using

    End Function

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        ' Opens its own connection from g_strConnectionString, so the read never runs inside a
        ' caller's transaction. It reads the whole table.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' Rows are added to whatever the caller's data set already holds,
                            ' and columns the table lacks are added as well. If the
                            ' ProductBarcodes table there has a primary key, a row with a
                            ' matching key is refreshed in place instead of being added twice.
                            sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database. Sorted by.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' Reads the whole table on a new connection, in the order given by strOrderBy.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                ' strOrderBy goes into the SQL text as it is, not as a parameter, so it is
                ' checked before the statement is built. If the check fails it throws, and no
                ' query is sent.
                CheckOrderBy(strOrderBy)
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] ORDER BY " & strOrderBy

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database. Parameters are used to build a WHERE clause in the SQL.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="aspParams">An array of query parameters. Column names are taken from the parameter name less the @ at the start. AND is applied between parameters.</param>
    ''' <remarks>
    ''' If aspParams is empty, an unfiltered dataset is returned.
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Filters with the caller's parameters on a new connection. With no parameters it
        ' reads the whole table.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)

                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If asWhere.Count > 0 Then strSQL += " WHERE " & Join(asWhere.ToArray(), " AND ")

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database. Parameters are used to build a WHERE clause in the SQL.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="aspParams">An array of query parameters. Column names are taken from the parameter name less the @ at the start. AND is applied between parameters.</param>
    ''' <remarks>
    ''' If aspParams is empty, an unfiltered dataset is returned.
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Filters with the caller's parameters, then sorts, on a new connection.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)

                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If asWhere.Count > 0 Then strSQL += " WHERE " & Join(asWhere.ToArray(), " AND ")

                ' SQL requires ORDER BY to follow WHERE, so the sort is appended after the
                ' filter has been built.
                CheckOrderBy(strOrderBy)
                strSQL += " ORDER BY " & strOrderBy

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database. Parameters are used to build a LIKE clause for strings in the SQL.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="aspParams">An array of query parameters. Column names are taken from the parameter name less the @ at the start. The SQL comparison operation is "=" unless the paramter value is a string, in which case it is "LIKE". AND is applied between parameters.</param>
    ''' <remarks>
    ''' If aspParams is empty, an unfiltered dataset is returned.
    ''' </remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Like the parameter overload of Fill, except that String values are matched with
        ' LIKE.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)

                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same operator rule as GetRecordLike: String values use LIKE with
                    ' wildcards, and every other value uses "=".
                    If TypeOf spParam.Value Is String Then
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If asWhere.Count > 0 Then strSQL += " WHERE " & Join(asWhere.ToArray(), " AND ")

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database. Parameters are used to build a LIKE clause for strings in the SQL.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="aspParams">An array of query parameters. Column names are taken from the parameter name less the @ at the start. The SQL comparison operation is "=" unless the paramter value is a string, in which case it is "LIKE". AND is applied between parameters.</param>
    ''' <remarks>
    ''' If aspParams is empty, an unfiltered dataset is returned.
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Pattern filter and sort on a new connection. The ORDER BY is added after the WHERE.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)

                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same operator rule as GetRecordLike.
                    If TypeOf spParam.Value Is String Then
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If asWhere.Count > 0 Then strSQL += " WHERE " & Join(asWhere.ToArray(), " AND ")

                ' This is checked before being appended, because the text goes into the SQL
                ' unparameterised.
                CheckOrderBy(strOrderBy)
                strSQL += " ORDER BY " & strOrderBy

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="strfldProductCode">
    ''' fldProductCode to read the data for.
    ''' </param>
    ''' <param name="lngfldProductAltBarcodes">
    ''' lngfldProductAltBarcodes to read the data for.
    ''' </param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long)

        ' Reads the rows for one product code and alternate barcode on a new connection,
        ' outside any caller's transaction.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="strfldProductCode">
    ''' fldProductCode to read the data for.
    ''' </param>
    ''' <param name="lngfldProductAltBarcodes">
    ''' lngfldProductAltBarcodes to read the data for.
    ''' </param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long)

        ' Sorts only the rows already limited to one product code and alternate barcode.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                ' This is checked before the SQL is built, because the text is concatenated
                ' into it.
                CheckOrderBy(strOrderBy)
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes ORDER BY " & strOrderBy

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database. This can be used in a transaction.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="scConnection">The connection to the database to read the data from.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)

        ' Uses the caller's connection. The adapter opens it if it is closed and closes it
        ' again afterwards, and leaves an open one open.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database. This can be used in a transaction.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    ''' <param name="scConnection">The connection to the database to read the data from.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)

        ' Whole table, sorted, on the caller's connection.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                ' This is checked before concatenation, as in the other sorted overloads.
                CheckOrderBy(strOrderBy)
                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] ORDER BY " & strOrderBy

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a DataSet from the ProductBarcodes table in the database. This can be used in a transaction. Parameters are used to build a WHERE clause in the SQL.
    ''' </summary>
    ''' <param name="dsDataSet">
    ''' A DataSet to fill with data from the ProductBarcodes table. Don't mind 
    ''' what typed DataSet, you can pass in any DataSet as long as it's 
    ''' got a table that is suitable to fill with this data.
    ''' </param>
    ''' <param name="scConnection">The connection to the database to read the data from.</param>
    ''' <param name="aspParams">An array of query parameters. Column names are taken from the parameter name less the @ at the start. AND is applied between parameters.</param>
    ''' <remarks>
    ''' If aspParams is empty, an unfiltered dataset is returned.
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Parameter filter on the caller's connection. With no parameters it reads the whole
        ' table.
        Using clsTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim asWhere As New List(Of String)

                strSQL = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If asWhere.Count > 0 Then strSQL += " WHERE " & Join(asWhere.ToArray(), " AND ")

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' A parameter still held by another command's collection is rejected here,
                    ' as in GetRecord.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Accepts only a list of column names, each optionally followed by ASC or DESC.
    ''' </summary>
    ''' <param name="strOrderBy">Columns to sort by.</param>
    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)

        ' One column reference is either a bracketed name with no brackets inside it or a run
        ' of word characters. It may be qualified by dotted parts, as in
        ' "[ProductBarcodes].[fldProductCode]", and may be followed by ASC or DESC and
        ' trailing whitespace. In .NET, \w also matches digits and non-ASCII letters. A bare
        ' number such as "2" therefore matches, and SQL Server reads it as a position in the
        ' select list.
        Const strColumn As String = "(\[[^\[\]]+\]|\w+)(\.(\[[^\[\]]+\]|\w+))*(\s+(ASC|DESC))?\s*"

        ' The pattern is anchored at both ends, so the whole text must be one or more column
        ' references separated by commas. Nothing and the empty string both fail, because at
        ' least one column is required. For example "[fldProductCode] DESC,
        ' fldProductAltBarcodes" passes, while "fldProductCode; SELECT 1" fails on the
        ' semicolon and "1 + 1" fails on the plus sign. IgnoreCase lets "asc" and "Desc"
        ' through. Column names are not checked against the table, so an unknown name passes
        ' here and fails at the server.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*" & strColumn & "(,\s*" & strColumn & ")*$", RegexOptions.IgnoreCase) Then
            Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
        End If

    End Sub

End Class
