Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSpecialProducts

#Region "DATASET DATABASE FUNCTIONS"

    '******************************************************************************
    ' Summary: 
    '    Retrieves one or more records into a custom dataset from the database 
    '    table [PosSpecialProducts], sorted in the order specified by the caller, 
    '    that match the given search criteria.
    '
    ' Returns: 
    '    The retrieved records as an instance of clsDsPosSpecialProducts
    '
    ' Remarks: 
    '    Returns an empty dataset if no records are found.
    '
    ' Arguments:
    '    strOrderBy - order in which to sort in the columns(s) and direction(s). 
    '                      For example, "[ColA] ASC, [ColB] DESC"
    '    scConnection - SqlConnection to use for the database operations
    '    aspParams - an array of SqlParameter objects containing values to 
    '                       search for
    '*******************************************************************************
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts

        ' Exact-match search with a caller-given order. Every parameter becomes an "=" test joined
        ' with AND.
        Dim strSql As String
        Dim dsDataSet As clsDsPosSpecialProducts
        Dim sqlParam As SqlParameter
        Dim lstQueryCriteria As List(Of String) = New List(Of String)
        Using mtoTracker As New TraceObject()
            Try
                strSql = "SELECT [SpecialProductID], " & _
                            "[SpecialProductSpecialID], " & _
                            "[SpecialProductProductCode], " & _
                            "[SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                'Add the search criteria to the query
                For Each sqlParam In aspParams
                    ' The name must carry the '@' because the same text becomes the placeholder in
                    ' the SQL. A Nothing entry in aspParams fails here and also arrives wrapped.
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        ' This is thrown inside the Try, so the caller receives it wrapped by the
                        ' general catch below, with this exception as InnerException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' The parameter name doubles as the column name, so "@SpecialProductSpecialID"
                    ' becomes "[SpecialProductSpecialID] = @SpecialProductSpecialID". A name that
                    ' is not a column of PosSpecialProducts makes SQL Server reject the query,
                    ' which surfaces as the wrapped ApplicationException below. Trim strips '@'
                    ' from both ends of the name.
                    lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                Next sqlParam
                'If any (valid) search criteria was supplied then include the WHERE clause in the query
                If lstQueryCriteria.Count > 0 Then
                    ' With no parameters there is no WHERE and the whole table is returned. With
                    ' two parameters the clause reads "WHERE [SpecialProductSpecialID] =
                    ' @SpecialProductSpecialID AND [SpecialProductProductCode] =
                    ' @SpecialProductProductCode".
                    strSql &= " WHERE " & Join(lstQueryCriteria.ToArray(), " AND ")
                End If
                ' strOrderBy is pasted into the SQL text because a sort order cannot be sent as a
                ' parameter, so it must pass this check first. Nothing or an empty string fails,
                ' so the sorted overloads always need an order. Example: "[SpecialProductQuantity]
                ' DESC, SpecialProductID" passes, while "NEWID()" or any text with a semicolon
                ' fails.
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' The text from strOrderBy is appended unchanged, so only the regex check above
                ' guards it.
                strSql &= " ORDER BY " & strOrderBy
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    ' Allows sixty seconds instead of the SqlCommand default of thirty.
                    scmCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one command's collection at a time, so
                    ' pass new parameter objects on each call rather than ones already added to
                    ' another command. Passing the same name twice declares the variable twice,
                    ' and SQL Server rejects that.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosSpecialProducts()
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards; a connection that is already open is left open. Rows go into
                        ' the dataset table named PosSpecialProducts, and Fill adds a new untyped
                        ' table if the dataset has none by that name.
                        sdaDataAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                ' Every other failure is wrapped here with the original kept as InnerException.
                ' That includes the validation throws above, unknown columns, timeouts and
                ' connection errors.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            ' Only reached after Fill succeeded, because every catch path throws, so dsDataSet is
            ' never Nothing here. The dataset is empty when no rows match.
            Return dsDataSet
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves one or more records into a custom dataset from the database 
    '    table [PosSpecialProducts] that match the given search criteria.
    '
    ' Returns: 
    '    The retrieved records as an instance of clsDsPosSpecialProducts
    '
    ' Remarks: 
    '    Returns an empty dataset if no records are found.
    '
    ' Arguments:
    '    scConnection - SqlConnection to use for the database operations
    '    aspParams - an array of SqlParameter objects containing values to 
    '                       search for
    '*******************************************************************************
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts

        ' The same as GetDataSetLike-style matching without a sort, so the row order is whatever
        ' SQL Server returns.
        Dim strSql As String
        Dim dsDataSet As clsDsPosSpecialProducts
        Dim sqlParam As SqlParameter
        Dim lstQueryCriteria As List(Of String) = New List(Of String)
        Using mtoTracker As New TraceObject()
            Try
                strSql = "SELECT [SpecialProductID], " & _
                            "[SpecialProductSpecialID], " & _
                            "[SpecialProductProductCode], " & _
                            "[SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                'Add the search criteria to the query
                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' Only values that are already a String are compared with LIKE, so the caller
                    ' puts the wildcards into the value: "ABC%" matches every product code
                    ' starting with ABC, while a string with no % or _ acts much like an exact
                    ' match. Guid, numeric and DBNull values stay on "=", and a DBNull compared
                    ' with "=" matches no row under SQL Server's default ANSI_NULLS setting.
                    If TypeOf sqlParam.Value Is String Then
                        lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " + sqlParam.ParameterName)
                    Else
                        lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " + sqlParam.ParameterName)
                    End If
                Next sqlParam
                'If any (valid) search criteria was supplied then include the WHERE clause in the query
                If lstQueryCriteria.Count > 0 Then
                    ' Criteria are joined with AND, so a row must satisfy every pattern and
                    ' equality test.
                    strSql &= " WHERE " & Join(lstQueryCriteria.ToArray(), " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosSpecialProducts()
                        sdaDataAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dsDataSet
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves one or more records into a custom dataset from the database 
    '    table [PosSpecialProducts], sorted in the order specified by the caller, 
    '    that match the given search criteria.
    '
    ' Returns: 
    '    The retrieved records as an instance of clsDsPosSpecialProducts
    '
    ' Remarks: 
    '    Returns an empty dataset if no records are found.
    '
    ' Arguments:
    '    strOrderBy - order in which to sort in the columns(s) and direction(s). 
    '                      For example, "[ColA] ASC, [ColB] DESC"
    '    scConnection - SqlConnection to use for the database operations
    '    aspParams - an array of SqlParameter objects containing values to 
    '                       search for
    '*******************************************************************************
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts

        ' Like GetDataSetLike, plus a caller-given order. The order is checked after the WHERE is
        ' built but before any database call.
        Dim strSql As String
        Dim dsDataSet As clsDsPosSpecialProducts
        Dim sqlParam As SqlParameter
        Dim lstQueryCriteria As List(Of String) = New List(Of String)
        Using mtoTracker As New TraceObject()
            Try
                strSql = "SELECT [SpecialProductID], " & _
                            "[SpecialProductSpecialID], " & _
                            "[SpecialProductProductCode], " & _
                            "[SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                'Add the search criteria to the query
                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' Strings use LIKE with caller-supplied wildcards; every other value type uses
                    ' "=".
                    If TypeOf sqlParam.Value Is String Then
                        lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " + sqlParam.ParameterName)
                    Else
                        lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " + sqlParam.ParameterName)
                    End If
                Next sqlParam
                'If any (valid) search criteria was supplied then include the WHERE clause in the query
                If lstQueryCriteria.Count > 0 Then
                    ' Criteria are joined with AND, so a row must satisfy every pattern and
                    ' equality test.
                    strSql &= " WHERE " & Join(lstQueryCriteria.ToArray(), " AND ")
                End If
                ' Checked because strOrderBy goes into the SQL text as it stands.
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' The text from strOrderBy is appended unchanged, so only the regex check above
                ' guards it.
                strSql &= " ORDER BY " & strOrderBy
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosSpecialProducts()
                        sdaDataAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dsDataSet
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves a record into a custom dataset from the database table 
    '    [PosSpecialProducts] for the given primary key.
    '
    ' Returns: 
    '    The retrieved record as an instance of clsDsPosSpecialProducts
    '*******************************************************************************
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidSpecialProductID As Guid) _
                        As clsDsPosSpecialProducts
        ' Returns an empty dataset, not Nothing, when no row has this SpecialProductID.
        Dim strSql As String
        Dim dsDataSet As clsDsPosSpecialProducts

        Using mtoTracker As New TraceObject()
            Try

                strSql = "SELECT [SpecialProductID], " & _
                     "[SpecialProductSpecialID], " & _
                     "[SpecialProductProductCode], " & _
                     "[SpecialProductQuantity] " & _
                 "FROM [PosSpecialProducts] " & _
                "WHERE [SpecialProductID] = @SpecialProductID"

                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers the uniqueidentifier type from the Guid, so no size or
                    ' type needs setting.
                    scmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosSpecialProducts()
                        sdaDataAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dsDataSet
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves a record into a custom dataset from the database table 
    '    [PosSpecialProducts], sorted in the order specified by the caller, for 
    '    the given primary key.
    '
    ' Returns: 
    '    The retrieved record as an instance of clsDsPosSpecialProducts
    '*******************************************************************************
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
        ByVal guidSpecialProductID As Guid) As clsDsPosSpecialProducts
        ' The sort is validated before the SQL is built because it is concatenated into the text.
        Dim strSql As String
        Dim dsDataSet As clsDsPosSpecialProducts

        Using mtoTracker As New TraceObject()
            Try
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                strSql = "SELECT [SpecialProductID], " & _
                     "[SpecialProductSpecialID], " & _
                     "[SpecialProductProductCode], " & _
                     "[SpecialProductQuantity] " & _
                 "FROM [PosSpecialProducts] " & _
                "WHERE [SpecialProductID] = @SpecialProductID " & _
                "ORDER BY " & strOrderBy

                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        ' Primary-key lookup: the sort makes no difference when at most one row
                        ' comes back.
                        dsDataSet = New clsDsPosSpecialProducts()
                        sdaDataAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dsDataSet
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves one record into a custom dataset from the database table 
    '    [PosSpecialProducts] for the given primary key.
    '
    ' Returns: 
    '    The retrieved record as an instance of clsDsPosSpecialProducts
    '*******************************************************************************
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
        ByVal guidSpecialProductID As Guid) As clsDsPosSpecialProducts

        ' Runs the same query as GetDataSet for a single ID and returns the same result; only the
        ' prefix of the error message differs.
        Dim strSql As String
        Dim dsDataSet As clsDsPosSpecialProducts

        Using mtoTracker As New TraceObject()
            Try


                strSql = "SELECT [SpecialProductID], " & _
                    "[SpecialProductSpecialID], " & _
                    "[SpecialProductProductCode], " & _
                    "[SpecialProductQuantity] " & _
                "FROM [PosSpecialProducts] " & _
                "WHERE [SpecialProductID] = @SpecialProductID"

                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosSpecialProducts()
                        sdaDataAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dsDataSet
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves one or more records into a custom dataset from the database 
    '    table [PosSpecialProducts] that match the given search criteria.
    '
    ' Returns: 
    '    The retrieved records as an instance of clsDsPosSpecialProducts
    '
    ' Remarks: 
    '    Returns an empty dataset if no records are found.
    '
    ' Arguments:
    '    scConnection - SqlConnection to use for the database operations
    '    aspParams - an array of SqlParameter objects containing values to 
    '                       search for
    '*******************************************************************************
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts

        ' Despite the name, this returns every matching row, and the whole table when no
        ' parameters are given.
        Dim strSql As String
        Dim dsDataSet As clsDsPosSpecialProducts
        Dim sqlParam As SqlParameter
        Dim lstQueryCriteria As List(Of String) = New List(Of String)
        Using mtoTracker As New TraceObject()
            Try

                strSql = "SELECT [SpecialProductID], " & _
                            "[SpecialProductSpecialID], " & _
                            "[SpecialProductProductCode], " & _
                            "[SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                'Add the search criteria to the query
                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' Exact match only; use GetRecordLike for patterns.
                    lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                Next sqlParam
                'If any (valid) search criteria was supplied then include the WHERE clause in the query
                If lstQueryCriteria.Count > 0 Then
                    ' Criteria are joined with AND, so every supplied parameter must match.
                    strSql &= " WHERE " & Join(lstQueryCriteria.ToArray, " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosSpecialProducts()
                        sdaDataAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dsDataSet
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves one or more records into a custom dataset from the database 
    '    table [PosSpecialProducts] that match the given search criteria.
    '
    ' Returns: 
    '    The retrieved records as an instance of clsDsPosSpecialProducts
    '
    ' Remarks: 
    '    Returns an empty dataset if no records are found.
    '
    ' Arguments:
    '    scConnection - SqlConnection to use for the database operations
    '    aspParams - an array of SqlParameter objects containing values to 
    '                       search for
    '*******************************************************************************
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts

        ' Despite the name, this returns every row matching the patterns, and the whole table when
        ' no parameters are given.
        Dim strSql As String
        Dim dsDataSet As clsDsPosSpecialProducts
        Dim sqlParam As SqlParameter
        Dim lstQueryCriteria As List(Of String) = New List(Of String)
        Using mtoTracker As New TraceObject()
            Try

                strSql = "SELECT [SpecialProductID], " & _
                            "[SpecialProductSpecialID], " & _
                            "[SpecialProductProductCode], " & _
                            "[SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                'Add the search criteria to the query
                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' A String value switches the test to LIKE, so "%" alone matches every
                    ' non-null value in that column.
                    If TypeOf sqlParam.Value Is String Then
                        lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " + sqlParam.ParameterName)
                    Else
                        lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " + sqlParam.ParameterName)
                    End If
                Next sqlParam
                'If any (valid) search criteria was supplied then include the WHERE clause in the query
                If lstQueryCriteria.Count > 0 Then
                    ' Criteria are joined with AND, so a row must satisfy every pattern and
                    ' equality test.
                    strSql &= " WHERE " & Join(lstQueryCriteria.ToArray, " AND ")
                End If
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosSpecialProducts()
                        sdaDataAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dsDataSet
        End Using
    End Function

#End Region

#Region "DATA READER DATABASE FUNCTIONS"

#End Region

#Region "DATATABLE AND DATAROW DATABASE FUNCTIONS"

    '******************************************************************************
    ' Summary: 
    '    Retrieves the first record into a DataRow from the database table 
    '    [PosSpecialProducts] .
    '
    ' Returns: 
    '    The first row in the table as a clsDrPosSpecialProducts if found
    '*******************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction) _
                        As clsDbPosSpecialProducts.clsDrPosSpecialProducts
        ' Returns one row from the unfiltered table. Every row is fetched first, so the cost grows
        ' with the table size.
        Dim strSql As String
        Dim drDataRow As clsDbPosSpecialProducts.clsDrPosSpecialProducts = Nothing

        Using mtoTracker As New TraceObject()
            Try
                strSql = "SELECT [SpecialProductID], " & _
                     "[SpecialProductSpecialID], " & _
                     "[SpecialProductProductCode], " & _
                     "[SpecialProductQuantity] " & _
                 "FROM [PosSpecialProducts]"

                ' stTransaction must be the transaction pending on scConnection, or Nothing when
                ' there is none. SqlCommand throws if the connection has a pending local
                ' transaction that the command is not enlisted in.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        Using dtDataTable = New clsDbPosSpecialProducts.clsDtPosSpecialProducts()
                            sdaDataAdapter.Fill(dtDataTable)
                            ' There is no ORDER BY, so which row comes first is up to SQL Server
                            ' and may change between calls once the table holds more than one row.
                            ' Fill reads the whole result into the table before the first row is
                            ' taken.
                            If dtDataTable.Rows.Count > 0 Then
                                ' The row keeps its Table reference after the Using block disposes
                                ' the table, because disposing a DataTable does not remove its
                                ' rows.
                                drDataRow = dtDataTable.Rows(0)
                            End If
                            ' Else drDataRow remains nothing.
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: " & _
                    "Error retrieving data from table ""PosSpecialProducts"": " & _
                    exError.Message, exError)
            End Try
            ' Nothing when the table is empty; callers must test for it.
            Return drDataRow
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves the first record into a DataRow from the database table
    '    [PosSpecialProducts] for the given search criteria.
    '
    ' Returns: 
    '    The first row in the table as a clsDrPosSpecialProducts if found
    '*******************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction, _
                                      ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDbPosSpecialProducts.clsDrPosSpecialProducts
        ' Exact-match filter; only the first of possibly many matches is returned, in no defined
        ' order.
        Dim strSql As String
        Dim drDataRow As clsDbPosSpecialProducts.clsDrPosSpecialProducts = Nothing
        Dim sqlParam As SqlParameter
        Dim lstQueryCriteria As List(Of String) = New List(Of String)
        Using mtoTracker As New TraceObject()
            Try

                strSql = "SELECT [SpecialProductID], " & _
                            "[SpecialProductSpecialID], " & _
                            "[SpecialProductProductCode], " & _
                            "[SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                'Add the search criteria to the query
                For Each sqlParam In aspParams
                    ' Names must start with '@', because the same text serves as both placeholder
                    ' and column name.
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                Next sqlParam
                'If any (valid) search criteria was supplied then include the WHERE clause in the query
                If lstQueryCriteria.Count > 0 Then
                    strSql &= " WHERE " & Join(lstQueryCriteria.ToArray, " AND ")
                End If

                ' The transaction rules above apply: pass the transaction pending on this
                ' connection, or Nothing.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        Using dtDataTable = New clsDbPosSpecialProducts.clsDtPosSpecialProducts()
                            sdaDataAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                ' When several rows match, the one returned is not fixed, because
                                ' the query has no ORDER BY.
                                drDataRow = dtDataTable.Rows(0)
                            End If
                            ' Else drDataRow remains nothing.
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                ' The general catch logs before wrapping, so the trace holds the original
                ' exception even though the caller sees ApplicationException.
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: " & _
                    "Error retrieving data from table ""PosSpecialProducts"": " & _
                    exError.Message, exError)
            End Try
            ' Nothing when no row matches or the table is empty.
            Return drDataRow
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves the first record into a DataRow from the database table
    '    [PosSpecialProducts] for the given search criteria.
    '
    ' Returns: 
    '    The first row in the table as a clsDrPosSpecialProducts if found
    '*******************************************************************************
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction, _
                                      ByVal ParamArray aspParams() As SqlParameter) _
                        As clsDbPosSpecialProducts.clsDrPosSpecialProducts
        ' Pattern form of GetDataRow: String values use LIKE, others "=". Only the first match in
        ' server order is returned.
        Dim strSql As String
        Dim drDataRow As clsDbPosSpecialProducts.clsDrPosSpecialProducts = Nothing
        Dim sqlParam As SqlParameter
        Dim lstQueryCriteria As List(Of String) = New List(Of String)
        Using mtoTracker As New TraceObject()
            Try

                strSql = "SELECT [SpecialProductID], " & _
                            "[SpecialProductSpecialID], " & _
                            "[SpecialProductProductCode], " & _
                            "[SpecialProductQuantity] " & _
                        "FROM [PosSpecialProducts]"
                'Add the search criteria to the query
                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    If TypeOf sqlParam.Value Is String Then
                        lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " + sqlParam.ParameterName)
                    Else
                        lstQueryCriteria.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " + sqlParam.ParameterName)
                    End If
                Next sqlParam
                'If any (valid) search criteria was supplied then include the WHERE clause in the query
                If lstQueryCriteria.Count > 0 Then
                    ' Criteria are joined with AND, so a row must satisfy every pattern and
                    ' equality test.
                    strSql &= " WHERE " & Join(lstQueryCriteria.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        Using dtDataTable = New clsDbPosSpecialProducts.clsDtPosSpecialProducts()
                            sdaDataAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                ' With a broad pattern, many rows may be fetched here, but only
                                ' this one is kept.
                                drDataRow = dtDataTable.Rows(0)
                            End If
                            ' Else drDataRow remains nothing.
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: " & _
                    "Error retrieving data from table ""PosSpecialProducts"": " & _
                    exError.Message, exError)
            End Try
            Return drDataRow
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves a record into a DataRow from the database table
    '    [PosSpecialProducts] for the given primary key.
    '
    ' Returns: 
    '    The row in the table as a clsDrPosSpecialProducts if found
    '*******************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidSpecialProductID As Guid) As clsDbPosSpecialProducts.clsDrPosSpecialProducts
        ' Returns Nothing, not an empty row, when no row has this SpecialProductID.
        Dim strSql As String
        Dim drDataRow As clsDbPosSpecialProducts.clsDrPosSpecialProducts = Nothing
        Using mtoTracker As New TraceObject()
            Try


                strSql = "SELECT [SpecialProductID], " & _
                     "[SpecialProductSpecialID], " & _
                     "[SpecialProductProductCode], " & _
                     "[SpecialProductQuantity] " & _
                 "FROM [PosSpecialProducts] " & _
                "WHERE [SpecialProductID] = @SpecialProductID"

                ' The command joins stTransaction, so it sees changes not yet committed in that
                ' transaction.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        Using dtDataTable = New clsDbPosSpecialProducts.clsDtPosSpecialProducts()
                            sdaDataAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If
                            ' Else drDataRow remains nothing.
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: " & _
                    "Error retrieving data from table ""PosSpecialProducts"": " & _
                    exError.Message, exError)
            End Try
            Return drDataRow
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves all records from the database table [PosSpecialProducts] into 
    '    a clsDtPosSpecialProducts object.
    '
    ' Returns: 
    '    A DataTable of clsDrPosSpecialProducts
    '*******************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                        ByVal stTransaction As SqlTransaction) _
                        As clsDbPosSpecialProducts.clsDtPosSpecialProducts
        ' Reads the whole table; the result is empty, never Nothing, when the table has no rows.
        Dim strSql As String
        Dim dtDataTable As clsDbPosSpecialProducts.clsDtPosSpecialProducts
        Using mtoTracker As New TraceObject()
            Try

                strSql = "SELECT [SpecialProductID], " & _
                     "[SpecialProductSpecialID], " & _
                     "[SpecialProductProductCode], " & _
                     "[SpecialProductQuantity] " & _
                 "FROM [PosSpecialProducts]"

                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        ' A new typed table is created on each call, so callers never share rows
                        ' between calls.
                        dtDataTable = New clsDbPosSpecialProducts.clsDtPosSpecialProducts()
                        sdaDataAdapter.Fill(dtDataTable)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                ' Failures such as a closed connection or a mismatched transaction arrive here and
                ' are wrapped with the original as InnerException.
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dtDataTable
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Retrieves all records from the database table [PosSpecialProducts] into 
    '    a clsDtPosSpecialProducts object sorted in the order specified by the 
    '    caller.
    '
    ' Returns: 
    '    A DataTable of clsDrPosSpecialProducts objects.
    '*******************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
                                            ByVal stTransaction As SqlTransaction) _
                        As clsDbPosSpecialProducts.clsDtPosSpecialProducts
        ' The sorted form of GetDataTable. An order that fails the check throws before any
        ' database call.
        Dim strSql As String
        Dim dtDataTable As clsDbPosSpecialProducts.clsDtPosSpecialProducts
        Using mtoTracker As New TraceObject()
            Try
                If Not IsSafeOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' strOrderBy goes into the SQL unchanged, so it must have passed IsSafeOrderBy
                ' above.
                strSql = "SELECT [SpecialProductID], " & _
                     "[SpecialProductSpecialID], " & _
                     "[SpecialProductProductCode], " & _
                     "[SpecialProductQuantity] " & _
                     "FROM [PosSpecialProducts] " & _
                "ORDER BY " & strOrderBy

                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaDataAdapter = New SqlDataAdapter(scmCommand)
                        dtDataTable = New clsDbPosSpecialProducts.clsDtPosSpecialProducts()
                        sdaDataAdapter.Fill(dtDataTable)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                mtoTracker.Exception(exError)
                Throw
            Catch exError As Exception
                mtoTracker.Exception(exError)

                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: " & _
                                               "Error retrieving data from table ""PosSpecialProducts"": " & _
                                               exError.Message, exError)
            End Try
            Return dtDataTable
        End Using
    End Function

    '******************************************************************************
    ' Summary: 
    '    Checks that a sort order only lists column names, each optionally 
    '    followed by ASC or DESC.
    '*******************************************************************************
    Private Shared Function IsSafeOrderBy(ByVal strOrderBy As String) As Boolean
        ' Accepts a comma-separated list of column names. Each name may have one "prefix."
        ' qualifier, optional square brackets and an optional ASC or DESC. Case and surrounding
        ' whitespace are ignored. Parentheses, quotes, semicolons, comment markers and expressions
        ' all fail. \w admits letters, digits and underscore, and Nothing returns False, so
        ' callers need no null check of their own.
        Return strOrderBy IsNot Nothing AndAlso _
            System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, _
                "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", _
                System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

#End Region

End Class
