' Reads rows of the PRODUCTTYPE table over a connection the caller supplies and returns them as a
' typed data set, a typed data table or a single typed row. Every method selects the same five
' columns, then optionally adds a WHERE clause and an ORDER BY checked against the shared
' g_strOrderByColumnListPattern, and fills the result through a SqlDataAdapter with a five-second
' timeout. The WHERE clause is either a fixed ID filter or one condition per SqlParameter, where
' the parameter's name without '@' names the column. The DataRow and DataTable methods run their
' command inside the caller's transaction, while the DataSet methods pass none. Each call wraps
' its work in a TraceObject, hands any exception to it, rethrows a thread abort unchanged and
' wraps every other failure in an ApplicationException. Nothing is kept between calls, and the
' caller owns the connection and the transaction.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPRODUCTTYPE


#Region "Data Retrieval Functions"

#Region "Functions that return the DataSet type"

    ''' <summary>
    ''' Returns every row matching all the given parameters, sorted by strOrderBy. Each parameter
    ''' whose Value is a String becomes a LIKE test, so the caller supplies any % or _ wildcards in
    ''' the value. Every other parameter becomes an equality test. With no parameters the WHERE
    ''' clause is left out, and all rows come back sorted.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLikeSort( _
                                      ByVal strOrderBy As String, _
                                      ByVal scConnection As SqlConnection, _
                                      ByVal ParamArray aspParams() As SqlParameter _
                                                    ) As clsDsPRODUCTTYPE

        ' The TraceObject covers the whole call, including the Return, and is disposed whether the
        ' call succeeds or throws.
        Using tmPerf As New TraceObject()
            Dim clsData As clsDsPRODUCTTYPE

            Try
                Dim strSelectCommandText As String
                Dim astrWhereParts As New List(Of String)

                Dim spParam As SqlParameter
                ' The column list is fixed and in the same order in every method here, so the
                ' typed containers filled below always receive the same five columns.
                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    ' A parameter named "@fldProductTypeActive" yields the condition
                    ' "[fldProductTypeActive] = @fldProductTypeActive". A name without '@' is
                    ' rejected before any SQL runs. This throw is inside the Try, so the caller
                    ' sees it wrapped in the outer ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                   "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The test looks at the runtime type of Value. A Value of Nothing or DBNull is
                    ' not a String, so it gets "=". Under standard SQL null comparison, "= NULL"
                    ' selects no rows.
                    If TypeOf spParam.Value Is String Then
                        ' Trim("@"c) strips every '@' from both ends. For example,
                        ' "@fldProductTypeDescription" with Value "Wid%" gives
                        ' "[fldProductTypeDescription] LIKE @fldProductTypeDescription".
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                             "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                             "] = " & spParam.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND, so a row must satisfy every parameter. Two
                ' parameters give "WHERE [a] = @a AND [b] LIKE @b".
                If (astrWhereParts.Count > 0) Then
                    strSelectCommandText &= " WHERE " & _
                                        Join(astrWhereParts.ToArray(), " AND ")
                End If

                ' ORDER BY cannot be passed as a parameter, so the text is appended directly. It
                ' must first be a comma-separated list of column names, each plain or bracketed,
                ' optionally dotted and followed by ASC or DESC. "[fldProductTypeOrder] DESC,
                ' fldProductTypeID" passes, while Nothing, an empty string, or text containing
                ' quotes, semicolons, hyphens, parentheses or further words is rejected.
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then _
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                ' The sort is appended only after the WHERE clause, because SQL requires ORDER BY
                ' to come last. A bad sort throws before any command exists, so it never reaches
                ' the server.
                strSelectCommandText &= " ORDER BY " & strOrderBy

                ' No transaction is passed here. If the connection has a pending local
                ' transaction, ADO.NET refuses to run the command.
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                      scConnection)
                    ' The timeout is in seconds. A query that runs longer raises a SqlException,
                    ' which the general Catch below wraps.
                    scmSelect.CommandTimeout = 5
                    ' The caller's own SqlParameter objects are attached, so their names must
                    ' match the placeholders built above. A parameter that already belongs to
                    ' another command's collection makes AddRange throw.
                    scmSelect.Parameters.AddRange(aspParams)

                    ' Fill opens the connection if it is closed and closes it again afterwards. A
                    ' connection that is already open is left open.
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDsPRODUCTTYPE()
                        ' Rows go into the table named "PRODUCTTYPE" in the returned set. If
                        ' nothing matches, the set is returned with that table empty, not Nothing.
                        sdaAdapter.Fill(clsData, "PRODUCTTYPE")
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                ' The thread abort is handed to the trace object and then rethrown with a bare
                ' Throw, which keeps its stack. This Catch must stay before the general one, or
                ' the abort would be wrapped.
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended.
                ' Callers therefore see one exception type for SQL errors, timeouts and the
                ' argument checks above.
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try

            ' Every Catch rethrows, so this line is reached only after Fill succeeded and clsData
            ' is assigned.
            Return clsData
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose fldProductTypeID equals the given value, with no sort. The ID always
    ''' travels as a parameter, never as text in the SQL.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet( _
                                      ByVal scConnection As SqlConnection, _
                                      ByVal intfldProductTypeID As Integer _
                                                    ) As clsDsPRODUCTTYPE

        Using tmPerf As New TraceObject()
            Dim clsData As clsDsPRODUCTTYPE

            Try
                Dim strSelectCommandText As String

                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]" & _
                          " FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"
                
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                          scConnection)
                    scmSelect.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Integer argument. An ID with no
                    ' matching row gives an empty PRODUCTTYPE table.
                    scmSelect.Parameters.AddWithValue("@fldProductTypeID", _
                                             intfldProductTypeID)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDsPRODUCTTYPE()
                        ' The same target table name is used as in the other DataSet methods, so
                        ' callers can read the result the same way whichever overload filled it.
                        sdaAdapter.Fill(clsData, "PRODUCTTYPE")
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try

            Return clsData
        End Using
    End Function

    ''' <summary>
    ''' Filters by a single ID like GetDataSet, but also appends a validated sort. When only one row
    ''' matches, the sort has no visible effect.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort( _
                                      ByVal strOrderBy As String, _
                                      ByVal scConnection As SqlConnection, _
                                      ByVal intfldProductTypeID As Integer _
                                                    ) As clsDsPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsData As clsDsPRODUCTTYPE

            Try
                Dim strSelectCommandText As String

                ' The check runs inside the Try. An invalid sort, for example "fldProductTypeID;
                ' DROP", reaches the caller as an ApplicationException whose InnerException
                ' carries "Invalid sort order".
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then _
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]" & _
                                                " FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID" & _
                                                " ORDER BY " & strOrderBy
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                              scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddWithValue("@fldProductTypeID", _
                                             intfldProductTypeID)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDsPRODUCTTYPE()
                        sdaAdapter.Fill(clsData, "PRODUCTTYPE")
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try

            Return clsData
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as the ID overload of GetDataSet and returns a set in the same form.
    ''' Only the method name in its error message differs.
    ''' </summary>
    Friend Overloads Shared Function GetRecord( _
                                      ByVal scConnection As SqlConnection, _
                                      ByVal intfldProductTypeID As Integer _
                                                    ) As clsDsPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsData As clsDsPRODUCTTYPE

            Try
                Dim strSelectCommandText As String

                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]" & _
                    " FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                              scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddWithValue("@fldProductTypeID", _
                                             intfldProductTypeID)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDsPRODUCTTYPE()
                        sdaAdapter.Fill(clsData, "PRODUCTTYPE")
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try

            Return clsData
        End Using
    End Function

    ''' <summary>
    ''' Matches every parameter by equality only, even for String values, unlike the Like variants.
    ''' Calling GetRecord(conn) with no further arguments binds to this ParamArray overload rather
    ''' than the Integer one, and returns every row.
    ''' </summary>
    Friend Overloads Shared Function GetRecord( _
                                      ByVal scConnection As SqlConnection, _
                                      ByVal ParamArray aspParams() As SqlParameter _
                                                    ) As clsDsPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsData As clsDsPRODUCTTYPE

            Try
                Dim strSelectCommandText As String
                Dim astrWhereParts As New List(Of String)
                Dim spParam As SqlParameter
                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                         "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value such as "Wid%" is compared with "=", so the % is matched as a
                    ' literal character rather than as a wildcard.
                    astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                   "] = " & spParam.ParameterName)
                Next
                If (astrWhereParts.Count > 0) Then
                    strSelectCommandText &= " WHERE " & _
                                         Join(astrWhereParts.ToArray(), " AND ")
                End If
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                              scConnection)
                    scmSelect.CommandTimeout = 5
                    ' The parameters added here are the same objects whose names produced the
                    ' WHERE text, so each placeholder is bound exactly once.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDsPRODUCTTYPE()
                        sdaAdapter.Fill(clsData, "PRODUCTTYPE")
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " _
                           & ex.Message, ex)
            End Try

            Return clsData
        End Using
    End Function

    ''' <summary>
    ''' Uses the same per-parameter LIKE and equality rule as GetDataSetLikeSort but adds no ORDER
    ''' BY, so the row order is whatever the server returns.
    ''' </summary>
    Friend Overloads Shared Function GetRecordLike( _
                                      ByVal scConnection As SqlConnection, _
                                      ByVal ParamArray aspParams() As SqlParameter _
                                                    ) As clsDsPRODUCTTYPE

        Using tmPerf As New TraceObject()
            Dim clsData As clsDsPRODUCTTYPE

            Try
                Dim strSelectCommandText As String
                Dim astrWhereParts As New List(Of String)

                Dim spParam As SqlParameter
                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                   "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only String values switch to LIKE. A numeric ID passed here still gets an
                    ' exact "=" match.
                    If TypeOf spParam.Value Is String Then
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                             "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                             "] = " & spParam.ParameterName)
                    End If
                Next
                If (astrWhereParts.Count > 0) Then
                    strSelectCommandText &= " WHERE " & _
                                        Join(astrWhereParts.ToArray(), " AND ")
                End If

                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                      scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDsPRODUCTTYPE()
                        sdaAdapter.Fill(clsData, "PRODUCTTYPE")
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try

            Return clsData
        End Using
    End Function

#End Region

#Region "Functions that return the DataRow type"

    ''' <summary>
    ''' Reads the whole table inside the given transaction and returns only the first row delivered.
    ''' With no WHERE clause or ORDER BY, which row comes first is up to the server. Nothing is
    ''' returned when the table is empty.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow( _
                                              ByVal scConnection As SqlConnection, _
                                              ByVal stTransaction As SqlTransaction _
                                            ) As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsRecord As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE = Nothing
            Try
                Dim strSelectCommandText As String

                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                ' The transaction is passed to the command. If the connection has a pending
                ' transaction, a command created without it is refused by ADO.NET.
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                              scConnection, _
                                              stTransaction)
                    scmSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        Using tblPRODUCTTYPE As New _
                              clsDtPRODUCTTYPE()
                            ' The adapter fills a local typed table that this method creates, and
                            ' the table is disposed at the end of its Using block.
                            sdaAdapter.Fill(tblPRODUCTTYPE)

                            ' Only row zero is kept and any further rows are discarded. The
                            ' Nothing set at the declaration stays as the result when no rows
                            ' arrive.
                            If tblPRODUCTTYPE.Rows.Count > 0 Then
                                clsRecord = tblPRODUCTTYPE.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try
            Return clsRecord
        End Using
    End Function

    ''' <summary>
    ''' Builds an equality-only WHERE clause from the parameters and returns the first matching row,
    ''' or Nothing. With no parameters it behaves like the two-argument GetDataRow.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow( _
                                              ByVal scConnection As SqlConnection, _
                                              ByVal stTransaction As SqlTransaction, _
                                              ByVal ParamArray aspParams() As SqlParameter _
                                              ) As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsRecord As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE = Nothing
            Try
                Dim strSelectCommandText As String
                Dim astrWhereParts As New List(Of String)
                Dim spParam As SqlParameter
                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                         "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Each parameter contributes exactly one condition, so passing the same name
                    ' twice produces two conditions and two placeholders with the same name.
                    astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                   "] = " & spParam.ParameterName)
                Next
                If (astrWhereParts.Count > 0) Then
                    strSelectCommandText &= " WHERE " & _
                                         Join(astrWhereParts.ToArray(), " AND ")
                End If
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                              scConnection, _
                                                              stTransaction)
                    scmSelect.CommandTimeout = 5
                    ' The parameter objects are attached to a command that runs inside the
                    ' transaction. They have to match the "@" names checked above.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        Using tblPRODUCTTYPE As New _
                              clsDtPRODUCTTYPE()
                            sdaAdapter.Fill(tblPRODUCTTYPE)

                            ' When several rows match, the first one returned wins. No ORDER BY is
                            ' applied, so the result is not tied to any column order.
                            If tblPRODUCTTYPE.Rows.Count > 0 Then
                                clsRecord = tblPRODUCTTYPE.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex2 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex2)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try
            Return clsRecord
        End Using
    End Function

    ''' <summary>
    ''' The single-row counterpart of GetRecordLike. String values are matched with LIKE, all others
    ''' with "=", and the first matching row or Nothing is returned.
    ''' </summary>
    Friend Overloads Shared Function GetDataRowLike( _
                                          ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction, _
                                          ByVal ParamArray aspParams() As SqlParameter _
                                          ) As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsRecord As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE = Nothing
            Try
                Dim strSelectCommandText As String
                Dim astrWhereParts As New List(Of String)
                Dim spParam As SqlParameter
                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                           "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A pattern such as "A%" can match many descriptions, and only the first of
                    ' them is returned.
                    If TypeOf spParam.Value Is String Then
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                             "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                             "] = " & spParam.ParameterName)
                    End If
                Next
                If (astrWhereParts.Count > 0) Then
                    strSelectCommandText &= " WHERE " & _
                                         Join(astrWhereParts.ToArray(), " AND ")
                End If
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                              scConnection, _
                                                              stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        Using tblPRODUCTTYPE As New _
                              clsDtPRODUCTTYPE()
                            sdaAdapter.Fill(tblPRODUCTTYPE)

                            If tblPRODUCTTYPE.Rows.Count > 0 Then
                                clsRecord = tblPRODUCTTYPE.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex2 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex2)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try
            Return clsRecord
        End Using
    End Function

    ''' <summary>
    ''' Fetches the row for one fldProductTypeID within the transaction. It returns Nothing when no
    ''' row has that ID, so callers must check for Nothing before using the row.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow( _
                 ByVal scConnection As SqlConnection, _
                 ByVal stTransaction As SqlTransaction, _
                 ByVal intfldProductTypeID As Integer _
                 ) As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsRecord As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE = Nothing
            Try
                Dim strSelectCommandText As String

                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]" & _
                    " FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                              scConnection, _
                                                              stTransaction)
                    scmSelect.CommandTimeout = 5
                    ' The ID is bound as an Integer parameter, so its value never becomes part of
                    ' the SQL text.
                    scmSelect.Parameters.AddWithValue("@fldProductTypeID", _
                                             intfldProductTypeID)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        Using tblPRODUCTTYPE As New clsDtPRODUCTTYPE()
                            sdaAdapter.Fill(tblPRODUCTTYPE)
                            ' The ID filter normally yields zero or one row. The Count check keeps
                            ' an unknown ID from indexing into an empty collection.
                            If tblPRODUCTTYPE.Rows.Count > 0 Then
                                clsRecord = tblPRODUCTTYPE.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try
            Return clsRecord
        End Using
    End Function

#End Region

#Region "Functions that return the DataTable type"

    ''' <summary>
    ''' Returns every row of the table as a typed table, read within the caller's transaction, with
    ''' no filter and no sort.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction _
                  ) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSelectCommandText As String

                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                              scConnection, _
                                              stTransaction)
                    scmSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDbPRODUCTTYPE.clsDtPRODUCTTYPE()
                        ' Fill here takes no table name because the adapter writes straight into
                        ' the typed table. An empty table is returned when there are no rows.
                        sdaAdapter.Fill(clsData)
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try
            Return clsData
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows inside the transaction, sorted by the validated strOrderBy. For example,
    ''' "fldProductTypeOrder ASC" gives "... FROM [PRODUCTTYPE] ORDER BY fldProductTypeOrder ASC".
    ''' </summary>
    Friend Overloads Shared Function GetDataTableSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction _
              ) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSelectCommandText As String

                ' The sort text must pass the same check as the other sorted queries
                ' before it is appended.
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then _
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                ' With no WHERE clause, ORDER BY follows FROM directly. This is the only place in
                ' this method where caller text enters the SQL.
                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]" & _
                " FROM [PRODUCTTYPE] ORDER BY " & strOrderBy

                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                              scConnection, _
                                              stTransaction)
                    scmSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDbPRODUCTTYPE.clsDtPRODUCTTYPE()
                        sdaAdapter.Fill(clsData)
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try
            Return clsData
        End Using
    End Function


    ''' <summary>
    ''' Returns every row matching all the parameters by equality, as a typed table read within the
    ''' transaction. An empty parameter list returns the whole table.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable( _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal stTransaction As SqlTransaction, _
                                         ByVal ParamArray aspParams() As SqlParameter _
                                      ) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using tmPerf As New TraceObject()
            Dim clsData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSelectCommandText As String
                Dim astrWhereParts As New List(Of String)
                Dim spParam As SqlParameter
                strSelectCommandText = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                         "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Equality is used even for String values here, so wildcard characters in a
                    ' value are matched literally.
                    astrWhereParts.Add("[" & spParam.ParameterName.Trim("@"c) & _
                                   "] = " & spParam.ParameterName)
                Next
                If (astrWhereParts.Count > 0) Then
                    strSelectCommandText &= " WHERE " & _
                                         Join(astrWhereParts.ToArray(), " AND ")
                End If
                Using scmSelect As New SqlCommand(strSelectCommandText, _
                                                              scConnection, _
                                                              stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        clsData = New clsDbPRODUCTTYPE.clsDtPRODUCTTYPE()
                        ' All matching rows are kept, unlike GetDataRow, which keeps only the
                        ' first.
                        sdaAdapter.Fill(clsData)
                    End Using
                End Using
            Catch ex1 As System.Threading.ThreadAbortException
                tmPerf.Exception(ex1)
                Throw
            Catch ex As Exception
                tmPerf.Exception(ex)
                Throw New ApplicationException( _
                          "clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " _
                          & ex.Message, ex)
            End Try
            ' Every Catch rethrows, so a table is returned only after a successful Fill.
            Return clsData
        End Using
    End Function

#End Region

#End Region

End Class
