Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION

#Region "Data retrieval"

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a strongly-typed data set based on the requested parameters
    ''' with a filter that allows wildcards.
    ''' </summary>
    ''' <param name="aspParams">List of WHERE parameters to apply</param>
    ''' <returns>Strongly-typed data set with requested data</returns>
    ''' <remarks>Example of how this might be used:
    '''  clsDbTRANSACTION.GetDataSetLike(New SqlParameter() With {
    '''       .ParameterName("@fldLastname") = strLastname & "%",
    '''       .ParameterName("@fldFirstname") = strFirstname & "%"
    '''  }</remarks>
    Friend Shared Function GetDataSetLike( _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsTRANSACTION
        ' Using disposes the trace object on every exit, including exits by exception. Failures
        ' are passed to it before being rethrown.
        Using MyPerformanceTrace As New modPerformance.TraceObject
            Try
                ' Build list of parameters
                Dim strParamList As New List(Of String)

                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Cycle through list of supplied parameters and ensure each one has a leading @
                For Each spMyParam As SqlParameter In aspParams
                    ' The parameter name doubles as the column name. Trimming the '@' turns
                    ' "@fldProductCode" into "[fldProductCode] LIKE @fldProductCode". This
                    ' exception is raised inside the Try, so callers receive it wrapped by the
                    ' catch below, with this one as the inner exception.
                    If Not spMyParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spMyParam.ParameterName)
                    End If

                    ' Add parameter names without the leading @ so that they are suitable for the parameter list
                    ' If the data type is string, then use LIKE (with % wildcard)
                    If TypeOf (spMyParam.Value) Is String Then
                        ' Only a String value selects LIKE, and the caller supplies the wildcards.
                        ' For example, "ABC%" matches every value starting with ABC, while a value
                        ' with no % or _ compares as that exact text.
                        strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] LIKE " + spMyParam.ParameterName)
                    Else
                        ' Numbers, dates and other non-string values compare with '=', so
                        ' wildcards mean nothing for them. A Nothing value is not a String and
                        ' also lands here.
                        strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] = " + spMyParam.ParameterName)
                    End If
                Next

                ' If we have a filter, add the filter to the SQL statement
                If (strParamList.Count > 0) Then
                    ' All filters are joined with AND, so a row must satisfy every parameter. For
                    ' example, two parameters give "WHERE [fldProductCode] LIKE @fldProductCode
                    ' AND [fldBatchID] = @fldBatchID". An empty parameter array adds no WHERE and
                    ' returns the whole table.
                    strSQL += " WHERE " + Join(strParamList.ToArray(), " AND ")
                End If

                ' Allocate command based on SQL statement
                Using cmSelectLike As New SqlCommand(strSQL, scConnection)
                    ' Set command timeout
                    cmSelectLike.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelectLike.Parameters.AddRange(aspParams)

                    ' Fill opens a closed connection and closes it again afterwards, but leaves an
                    ' already open connection open. A query running past the 5-second timeout
                    ' raises a SqlException, which the catch below wraps.
                    Using daAdapter As New SqlDataAdapter(cmSelectLike)
                        ' The function name holds the return value. It is only handed back after
                        ' Fill succeeds, because every failure is rethrown.
                        GetDataSetLike = New clsDsTRANSACTION()
                        ' Rows go into the table named "TRANSACTION". This name must match the
                        ' typed data set's table so the rows land there rather than in a new
                        ' untyped table.
                        daAdapter.Fill(GetDataSetLike, "TRANSACTION")
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown unchanged, not wrapped, so callers
                ' still see the abort as its own type.
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                ' Every other failure reaches callers as an ApplicationException, including the
                ' '@' check above. The original exception is kept as InnerException and its
                ' message is appended.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a strongly-typed data set based on the requested parameters
    ''' with a filter that allows wildcards.
    ''' </summary>
    ''' <param name="aspParams">List of WHERE parameters to apply</param>
    ''' <param name="strOrderBy">List of columns to sort by (comma delimited)</param>
    ''' <returns>Strongly-typed data set with requested data</returns>
    ''' <remarks>Example of how this might be used:
    '''  clsDbTRANSACTION.GetDataSetLikeSort( _
    '''       "[fldLastname], [fldFirstname], [fldUserCode]", _
    '''       New SqlParameter() With {
    '''           .ParameterName("@fldLastname") = strLastname & "%",
    '''           .ParameterName("@fldFirstname") = strFirstname & "%"
    '''       }
    '''  )</remarks>
    Friend Shared Function GetDataSetLikeSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsTRANSACTION
        ' This builds the same filter as GetDataSetLike, then appends an ORDER BY after the WHERE
        ' clause.
        Using MyPerformanceTrace As New modPerformance.TraceObject
            Try
                ' Build list of parameters
                Dim strParamList As New List(Of String)

                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Cycle through list of supplied parameters and ensure each one has a leading @
                For Each spMyParam As SqlParameter In aspParams
                    ' The same '@' rule applies as in GetDataSetLike. The name without '@' becomes
                    ' the column being filtered.
                    If Not spMyParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spMyParam.ParameterName)
                    End If

                    ' Add parameter names without the leading @ so that they are suitable for the parameter list
                    ' If the data type is string, then use LIKE (with % wildcard)
                    If TypeOf (spMyParam.Value) Is String Then
                        ' String values use LIKE, so the caller's % and _ act as wildcards.
                        strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] LIKE " + spMyParam.ParameterName)
                    Else
                        strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] = " + spMyParam.ParameterName)
                    End If
                Next

                ' If we have a filter, add the filter to the SQL statement
                If (strParamList.Count > 0) Then
                    ' The WHERE clause must be appended before the ORDER BY, because SQL requires
                    ' that clause order.
                    strSQL += " WHERE " + Join(strParamList.ToArray(), " AND ")
                End If

                ' Only allow column names, brackets, commas and sort keywords in the sort list
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The sort list is pasted into the SQL text rather than passed as a parameter,
                    ' so it is limited to a comma-separated list of column names, each plain or
                    ' bracketed, optionally dotted and followed by ASC or DESC.
                    ' "[fldTransactionDateTime] DESC, [fldTransactionID]" passes. A list containing
                    ' a quote, semicolon, dash, parenthesis or further word is refused. Only a list
                    ' that is not Nothing is checked.
                    Throw New System.ApplicationException("Invalid sort column list: " + strOrderBy)
                End If

                ' Now add the list of columns to order the data by
                strSQL += " ORDER BY " + strOrderBy

                ' Allocate command based on SQL statement
                Using cmSelectLike As New SqlCommand(strSQL, scConnection)
                    ' Set command timeout
                    cmSelectLike.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelectLike.Parameters.AddRange(aspParams)

                    ' Fill opens and closes the connection itself when it is closed. A timeout or
                    ' SQL error surfaces from here and is wrapped below.
                    Using daAdapter As New SqlDataAdapter(cmSelectLike)
                        GetDataSetLikeSort = New clsDsTRANSACTION()
                        daAdapter.Fill(GetDataSetLikeSort, "TRANSACTION")
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                ' An abort is passed through with its own type, after logging.
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                ' The caller receives an ApplicationException whose InnerException holds the
                ' original failure, including a refused sort list.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a strongly-typed data set based on the requested parameters
    ''' </summary>
    ''' <param name="lngfldTransactionID">fldTransactionID value</param>
    ''' <returns>Strongly-typed data set with requested data</returns>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldTransactionID As Long _
            ) As clsDsTRANSACTION
        ' This is an exact lookup by transaction ID. The SQL text is fixed and only the ID is sent
        ' as a parameter.
        Using MyPerformanceTrace As New modPerformance.TraceObject
            Try
                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "WHERE [fldTransactionID] = @fldTransactionID"

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelect.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                    ' AddWithValue with a Long sends the ID as a bigint parameter. An ID with no
                    ' match leaves the TRANSACTION table empty rather than raising an error.
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetDataSet = New clsDsTRANSACTION()
                        ' An empty result still returns a data set, so callers check the row count
                        ' rather than testing for Nothing.
                        daAdapter.Fill(GetDataSet, "TRANSACTION")
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                ' Database errors reach callers as an ApplicationException, with the original kept
                ' as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a strongly-typed data set based on the requested parameters
    ''' </summary>
    ''' <param name="lngfldTransactionID">fldTransactionID value</param>
    ''' <param name="strOrderBy">List of columns to sort by (comma delimited)</param>
    ''' <returns>Strongly-typed data set with requested data</returns>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldTransactionID As Long _
            ) As clsDsTRANSACTION
        Using MyPerformanceTrace As New modPerformance.TraceObject
            ' Unlike GetDataSetLikeSort, this method checks the sort list before any SQL is built.
            Try
                ' Only allow column names, brackets, commas and sort keywords in the sort list
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The sort list is concatenated into the SQL text, so only column names, each
                    ' with an optional ASC or DESC, are allowed. This exception is wrapped by the
                    ' catch below.
                    Throw New System.ApplicationException("Invalid sort column list: " + strOrderBy)
                End If

                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "WHERE [fldTransactionID] = @fldTransactionID " & _
                    "ORDER BY " & strOrderBy

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelect.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                    ' The ORDER BY applies only within the rows that share the requested ID.
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetDataSetSort = New clsDsTRANSACTION()
                        daAdapter.Fill(GetDataSetSort, "TRANSACTION")
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a strongly-typed data set based on the requested parameters
    ''' </summary>
    ''' <param name="lngfldTransactionID">fldTransactionID value</param>
    ''' <returns>Strongly-typed data set with requested data</returns>
    ''' <remarks>This will return the exact same information as GetDataSet, but only in row 0.</remarks>
    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldTransactionID As Long _
            ) As clsDsTRANSACTION
        ' This runs the same query as GetDataSet and returns the whole data set. Callers read row
        ' 0 of its TRANSACTION table and must first check that the table has rows, because an
        ' unmatched ID yields none.
        Using MyPerformanceTrace As New modPerformance.TraceObject
            Try
                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "WHERE [fldTransactionID] = @fldTransactionID"

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelect.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        ' A new data set is created on every call, so results from separate calls
                        ' never share rows.
                        GetRecord = New clsDsTRANSACTION()
                        daAdapter.Fill(GetRecord, "TRANSACTION")
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                ' The message names GetRecord so failures can be told apart from the GetDataSet
                ' overloads.
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a strongly-typed data set based on the requested parameters
    ''' </summary>
    ''' <param name="aspParams">List of WHERE parameters to apply</param>
    ''' <returns>Strongly-typed data set with requested data</returns>
    ''' <returns>This will return the exact same information as GetDataSet, but only in row 0.</returns>
    ''' <remarks>Example of how this might be used:
    '''  clsDbTRANSACTION.GetRecord(New SqlParameter() With {
    '''       .ParameterName("@fldLastname") = strLastname,
    '''       .ParameterName("@fldFirstname") = strFirstname
    '''  }</remarks>
    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsTRANSACTION
        ' Unlike GetRecordLike, every parameter uses '=', even strings, so a '%' in a value is
        ' compared as a literal character.
        Using MyPerformanceTrace As New modPerformance.TraceObject
            Try
                ' Build list of parameters
                Dim strParamList As New List(Of String)

                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Cycle through list of supplied parameters and ensure each one has a leading @
                For Each spMyParam As SqlParameter In aspParams
                    ' The name without its '@' becomes the column in the equality test. For
                    ' example, "@fldBatchID" gives "[fldBatchID] = @fldBatchID".
                    If Not spMyParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spMyParam.ParameterName)
                    End If

                    ' Add parameter names without the leading @ so that they are suitable for the parameter list
                    strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] = " + spMyParam.ParameterName)
                Next

                ' If we have a filter, add the filter to the SQL statement
                If (strParamList.Count > 0) Then
                    ' An empty parameter array leaves out the WHERE, and the whole table is
                    ' returned.
                    strSQL += " WHERE " + Join(strParamList.ToArray(), " AND ")
                End If

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelect.Parameters.AddRange(aspParams)

                    ' Every matching row is loaded, even though callers read only row 0.
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetRecord = New clsDsTRANSACTION()
                        daAdapter.Fill(GetRecord, "TRANSACTION")
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a strongly-typed data set based on the requested parameters
    ''' with a filter that allows wildcards.
    ''' </summary>
    ''' <param name="aspParams">List of WHERE parameters to apply</param>
    ''' <returns>Strongly-typed data set with requested data</returns>
    ''' <returns>This will return the exact same information as GetDataSet, but only in row 0.</returns>
    ''' <remarks>Example of how this might be used:
    '''  clsDbTRANSACTION.GetRecordLike(New SqlParameter() With {
    '''       .ParameterName("@fldLastname") = strLastname & "%",
    '''       .ParameterName("@fldFirstname") = strFirstname & "%"
    '''  }</remarks>
    Friend Shared Function GetRecordLike( _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsTRANSACTION
        ' This uses the same LIKE-or-equals filter as GetDataSetLike and returns the full data
        ' set, with the wanted record expected in row 0.
        Using MyPerformanceTrace As New modPerformance.TraceObject
            Try
                ' Build list of parameters
                Dim strParamList As New List(Of String)

                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Cycle through list of supplied parameters and ensure each one has a leading @
                For Each spMyParam As SqlParameter In aspParams
                    If Not spMyParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spMyParam.ParameterName)
                    End If

                    ' Add parameter names without the leading @ so that they are suitable for the parameter list
                    ' If the parameter is a string type, then use the LIKE operator (with a % wildcard in the value)
                    If TypeOf (spMyParam.Value) Is String Then
                        ' A String value selects LIKE, so the caller must add % to match a prefix.
                        ' Without a wildcard the value compares as exact text.
                        strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] LIKE " + spMyParam.ParameterName)
                    Else
                        strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] = " + spMyParam.ParameterName)
                    End If
                Next

                ' If we have a filter, add the filter to the SQL statement
                If (strParamList.Count > 0) Then
                    ' Conditions are joined with AND, so each added parameter narrows the match.
                    strSQL += " WHERE " + Join(strParamList.ToArray(), " AND ")
                End If

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetRecordLike = New clsDsTRANSACTION()
                        ' With a wildcard, several rows can match. All of them are loaded, and row
                        ' 0 is whichever the server returned first.
                        daAdapter.Fill(GetRecordLike, "TRANSACTION")
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                ' The original exception stays available as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a single data row based on the requested parameters
    ''' </summary>
    ''' <returns>Data row with requested information</returns>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction _
            ) As clsDbTRANSACTION.clsDrTRANSACTION

        ' The result stays Nothing when the query returns no rows, so callers test for Nothing
        ' rather than catching an error.
        GetDataRow = Nothing
        Using MyPerformanceTrace As New modPerformance.TraceObject
            ' There is no WHERE clause, so the whole table is read and only the first row is kept.
            ' With no ORDER BY, SQL Server does not fix which row comes first.
            Try
                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' The command is enlisted in stTransaction. ADO.NET refuses to run a command
                    ' on a connection with an open SqlTransaction unless the command is enlisted
                    ' in it, which is why callers pass the transaction.
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        ' The returned row still belongs to dtData after this block, and stays
                        ' reachable through the returned reference.
                        Using dtData As New clsDtTRANSACTION()
                            ' Fill data table
                            daAdapter.Fill(dtData)

                            ' Check that we got back at least one record
                            If (dtData.Rows.Count > 0) Then
                                ' Have at least one row, return the first row.
                                GetDataRow = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a single data row based on the requested parameters
    ''' </summary>
    ''' <param name="aspParams">List of WHERE parameters to apply</param>
    ''' <returns>Data row with requested information</returns>
    ''' <remarks>Example of how this might be used:
    '''  clsDbTRANSACTION.GetDataRow(
    '''       scCN,
    '''       stMyTrans,
    '''       New SqlParameter() With {
    '''           .ParameterName("@fldLastname") = strLastname,
    '''           .ParameterName("@fldFirstname") = strFirstname
    '''       }
    '''  )
    ''' If this is used within an UPDATE, INSERT, or DELETE, stTransaction should
    ''' be passed, otherwise stTransaction should be Nothing.</remarks>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDbTRANSACTION.clsDrTRANSACTION

        ' The result stays Nothing when no row matches the filters.
        GetDataRow = Nothing
        Using MyPerformanceTrace As New modPerformance.TraceObject
            ' Every parameter is compared with '=', whatever its type, so a '%' in a string is
            ' taken literally.
            Try
                ' Build list of parameters
                Dim strParamList As New List(Of String)

                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Cycle through list of supplied parameters and ensure each one has a leading @
                For Each spMyParam As SqlParameter In aspParams
                    If Not spMyParam.ParameterName.StartsWith("@") Then
                        ' The name without its '@' becomes the column being tested.
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spMyParam.ParameterName)
                    End If

                    ' Add parameter names without the leading @ so that they are suitable for the parameter list
                    strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] = " + spMyParam.ParameterName)
                Next

                ' If we have a filter, add the filter to the SQL statement
                If (strParamList.Count > 0) Then
                    ' Conditions are joined with AND. An empty parameter array leaves out the
                    ' WHERE and reads the whole table.
                    strSQL += " WHERE " + Join(strParamList.ToArray(), " AND ")
                End If

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        ' Only the first matching row is returned and any others are dropped. With
                        ' no ORDER BY, the server decides which row comes first.
                        Using dtData As New clsDtTRANSACTION()
                            ' Fill data table
                            daAdapter.Fill(dtData)

                            ' Check that we got back at least one record
                            If (dtData.Rows.Count > 0) Then
                                ' Have at least one row, return the first row.
                                GetDataRow = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                ' Database and validation errors reach callers as an ApplicationException, with
                ' the original kept as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a single data row based on the requested parameters
    ''' that allows wildcards.
    ''' </summary>
    ''' <param name="aspParams">List of WHERE parameters to apply</param>
    ''' <returns>Data row with requested information</returns>
    ''' <remarks>Example of how this might be used:
    '''  clsDbTRANSACTION.GetDataRowLike(
    '''       scCN,
    '''       stMyTrans,
    '''       New SqlParameter() With {
    '''           .ParameterName("@fldLastname") = strLastname & "%",
    '''           .ParameterName("@fldFirstname") = strFirstname & "%"
    '''       }
    '''  )
    ''' If this is used within an UPDATE, INSERT, or DELETE, stTransaction should
    ''' be passed, otherwise stTransaction should be Nothing.</remarks>
    Friend Shared Function GetDataRowLike( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDbTRANSACTION.clsDrTRANSACTION

        ' The result stays Nothing when no row matches the pattern.
        GetDataRowLike = Nothing
        Using MyPerformanceTrace As New modPerformance.TraceObject
            ' String values use LIKE and other values use '='. The command runs inside
            ' stTransaction when one is given.
            Try
                ' Build list of parameters
                Dim strParamList As New List(Of String)

                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Cycle through list of supplied parameters and ensure each one has a leading @
                For Each spMyParam As SqlParameter In aspParams
                    If Not spMyParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spMyParam.ParameterName)
                    End If

                    ' Add parameter names without the leading @ so that they are suitable for the parameter list
                    ' If the parameter is a string type, then use the LIKE operator (with a % wildcard in the value)
                    If TypeOf (spMyParam.Value) Is String Then
                        ' The caller's % and _ act as wildcards here. For example, "ABC%" takes
                        ' the first row whose value starts with ABC.
                        strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] LIKE " + spMyParam.ParameterName)
                    Else
                        strParamList.Add("[" + spMyParam.ParameterName.Trim(New Char() {"@"}) + "] = " + spMyParam.ParameterName)
                    End If
                Next

                ' If we have a filter, add the filter to the SQL statement
                If (strParamList.Count > 0) Then
                    ' Every condition must hold. With no parameters, the first row of the whole
                    ' table is returned.
                    strSQL += " WHERE " + Join(strParamList.ToArray(), " AND ")
                End If

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelect.Parameters.AddRange(aspParams)

                    ' A wildcard can match many rows, but all of them are read before only the
                    ' first is returned.
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        Using dtData As New clsDtTRANSACTION()
                            ' Fill data table
                            daAdapter.Fill(dtData)

                            ' Check that we got back at least one record
                            If (dtData.Rows.Count > 0) Then
                                ' Have at least one row, return the first row.
                                GetDataRowLike = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                ' The original exception is kept as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Return a single data row based on the requested parameters.
    ''' </summary>
    ''' <param name="lngfldTransactionID">fldTransactionID value</param>
    ''' <returns>Data row with requested information</returns>
    ''' <remarks>If this is used within an UPDATE, INSERT, or DELETE, stTransaction should
    ''' be passed, otherwise stTransaction should be Nothing.</remarks>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal lngfldTransactionID As Long _
            ) As clsDbTRANSACTION.clsDrTRANSACTION

        ' The result stays Nothing when no transaction has this ID.
        GetDataRow = Nothing
        Using MyPerformanceTrace As New modPerformance.TraceObject
            ' This is an exact lookup by ID, enlisted in stTransaction when one is passed. A
            ' command on a connection with an open SqlTransaction must be enlisted in it.
            Try
                ' Request full record set
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                                "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
                                "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
                                "[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], " & _
                                "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                                "[fldTransactionPC], " & _
                                "[fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], " & _
                                "[fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "WHERE [fldTransactionID] = @fldTransactionID"

                ' Allocate command based on SQL statement
                Using cmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Set command timeout
                    cmSelect.CommandTimeout = 5

                    ' Add parameters to command
                    cmSelect.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                    ' The Long ID is sent as a bigint parameter via AddWithValue. Fill opens the
                    ' connection itself if it is closed.
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        ' The returned row stays attached to dtData after this block ends.
                        Using dtData As New clsDtTRANSACTION()
                            ' Fill data table
                            daAdapter.Fill(dtData)

                            ' Check that we got back at least one record
                            If (dtData.Rows.Count > 0) Then
                                ' Have at least one row, return the first row.
                                GetDataRow = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch tae As System.Threading.ThreadAbortException
                MyPerformanceTrace.Exception(tae)
                Throw
            Catch ex As Exception
                MyPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " + ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
