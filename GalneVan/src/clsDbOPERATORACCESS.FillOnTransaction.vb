Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOPERATORACCESS

#Region "Defined SQL Strings"
#Region "Fill SQL Strings"
    ''' <summary>
    ''' Every Fill selects these three columns, so the dataset's OPERATORACCESS table has the same
    ''' shape whichever overload fills it.
    ''' </summary>
    Private Const cSQLFill As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
    Private Const cSQLFillPK As String = cSQLFill & " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
#End Region
#Region "Delete SQL Strings"
    Private Const cSQLDelete As String = "DELETE FROM [OPERATORACCESS]"
    Private Const cSQLDeletePK As String = cSQLDelete & " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
#End Region
#End Region

#Region "Defined LIKE filtering SQL code"
    ''' <summary>
    ''' The spaces on both sides let this sit directly between the bracketed column and the
    ''' parameter name.
    ''' </summary>
    Private Const cFilterLike As String = " LIKE "
#End Region

    ''' <summary>
    ''' Checks that an Order By clause holds only column names, separators and sort directions.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' ORDER BY text cannot be passed as a SqlParameter, so it is joined into the statement and
        ' this check is the only gate on it. Only a comma-separated list of column names, each
        ' plain or bracketed, optionally dotted and followed by ASC or DESC, passes, and Nothing is
        ' rejected. For example "[fldAccessID] DESC, fldOperatorCode" passes, but any other text,
        ' such as a semicolon, quote, dash, parenthesis or further word, throws.
        If strOrderBy Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The input is returned unchanged so a caller can check it and append it in one
        ' expression.
        Return strOrderBy
    End Function

#Region "Fill and FillByPrimaryKey methods"

#Region "Fill using SQL code based on Parameters (Like Searching)"

    ''' <summary>
    ''' Fills a dataset with values from a data source using the supplied SqlParameters. 
    ''' This method uses a select statement with "LIKE" to pick the records to retrieve. 
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="aspParams">The parameters to filter the Select Statement</param>
    ''' <remarks><para>If more than one parameter is specified the Where clauses will be joined with 'AND'.
    ''' A leading "@" on the parameter names is required.
    ''' </para><para>If the value of the parameter is not of type string then it will be filtered normally.
    ''' i.e. "Where [fld...] = @fld..."</para></remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String
                Dim lst As New List(Of String)
                strSelect = cSQLFill
                For Each sp As SqlParameter In aspParams
                    ' require leading @
                    If Not sp.ParameterName.StartsWith("@") Then
                        ' The name is used both as the SQL placeholder and, with "@" trimmed, as
                        ' the bracketed column name, so it has to start with "@" to be a valid
                        ' placeholder. This exception is thrown inside the Try, so the caller
                        ' receives it wrapped in the outer ApplicationException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' use LIKE for strings 
                    If TypeOf sp.Value Is String Then
                        ' A String value becomes a LIKE match, so the caller puts any wildcards in
                        ' the value itself. For example, "@fldAccessID" holding a String gives
                        ' "[fldAccessID] LIKE @fldAccessID". The column name is the parameter name
                        ' with "@" trimmed from both ends.
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "]" & cFilterLike & sp.ParameterName)
                    Else
                        ' Values of any other type, including DBNull, are compared with "=". A
                        ' pattern search therefore only happens when the value is passed as a
                        ' String.
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next sp
                ' With no parameters the WHERE clause is left off and every row of the table is
                ' returned.
                If lst.Count > 0 Then
                    strSelect &= " WHERE " & Join(lst.ToArray, " AND ")
                End If
                Using scmSelect As New SqlCommand(strSelect, scConnection)
                    ' The command gets five seconds to run. A longer query raises a SqlException,
                    ' which the Catch below wraps.
                    scmSelect.CommandTimeout = 5
                    ' A SqlParameter can belong to only one parameter collection at a time, so the
                    ' objects passed in cannot be added to another command later. Build new
                    ' parameter objects for each call. The same name strings appear in the SQL
                    ' text and in this collection, and that shared name is what ties each value to
                    ' its clause.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        ' Rows are added to the dataset's "OPERATORACCESS" table, which is created
                        ' if it is absent. Filling the same dataset twice adds to the rows already
                        ' there unless that table has a primary key. A closed connection is opened
                        ' and closed again by Fill; an open one is left open.
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general clause so it is logged and
                ' rethrown with its own type instead of being wrapped. Moving this clause below
                ' Catch ex As Exception would change what the caller sees.
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                ' Every other failure reaches the caller as an ApplicationException with the
                ' original as InnerException. This includes a timeout, a bad parameter name and a
                ' rejected ORDER BY.
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a dataset with values from a data source using the supplied SqlParameters and sort order. 
    ''' This method uses a select statement with "LIKE" to pick the records to retrieve. 
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="strOrderBy">The order by clause of the Select Statement</param>
    ''' <param name="aspParams">The parameters to filter the Select Statement</param>
    ''' <remarks><para>If more than one parameter is specified the Where clauses will be joined with 'AND'.
    ''' A leading "@" on the parameter names is required.
    ''' </para><para>If the value of the parameter is not of type string then it will be filtered normally.
    ''' i.e. "Where [fld...] = @fld..."</para></remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String
                Dim lst As New List(Of String)
                strSelect = cSQLFill
                For Each sp As SqlParameter In aspParams
                    ' require leading @
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' use LIKE for strings 
                    If TypeOf sp.Value Is String Then
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "]" & cFilterLike & sp.ParameterName)
                    Else
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next sp
                If lst.Count > 0 Then
                    strSelect &= " WHERE " & Join(lst.ToArray, " AND ")
                End If
                ' The sort must follow the WHERE clause. CheckOrderBy throws before any command is
                ' built when the text fails the check.
                strSelect &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scmSelect As New SqlCommand(strSelect, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill or FillByPRimaryKey without SqlTransaction"

    ''' <summary>
    ''' Fills a dataset with values from a data source using the supplied Primary Key of the table. 
    ''' This version uses it's own SqlConnection object that is user supplied and creates and disposes 
    ''' of it's own SqlCommand object. 
    ''' </summary>
    ''' <param name="dsDataSet">A Dataset to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="shtfldOperatorCode">The operator code of the record to select.</param>
    ''' <param name="lngfldAccessID">The access ID of the record to select.</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String
                strSelect = cSQLFillPK

                Using scmSelect As New SqlCommand(strSelect, scConnection)
                    scmSelect.CommandTimeout = 5
                    ' AddWithValue takes the SQL type from the .NET value, so Short is sent as
                    ' smallint and Long as bigint.
                    scmSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a dataset with values from a data source using the supplied Primary Key of the table and a sort order. 
    ''' This version uses it's own SqlConnection object that is user supplied and creates and disposes 
    ''' of it's own SqlCommand object. 
    ''' </summary>
    ''' <param name="dsDataSet">A Dataset to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="strOrderBy">The Order By clause of the Select Statement.</param>
    ''' <param name="shtfldOperatorCode">The operator code of the record to select.</param>
    ''' <param name="lngfldAccessID">The access ID of the record to select.</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String
                ' When operator code and access ID form the table's key, this returns at most one
                ' row, so the ORDER BY does not change the result. The text is still checked and
                ' can throw.
                strSelect = cSQLFillPK & " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scmSelect As New SqlCommand(strSelect, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill or FillByPrimary key with SqlTransaction"

    ''' <summary>
    ''' Fills a dataset with all records using the supplied SqlTransaction. 
    ''' This version uses a user supplied SqlConnection and SqlTransaction and creates it's 
    ''' own SqlCommand object.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="stTransaction">The Sqltransaction to use.</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String = cSQLFill
                ' The transaction must belong to scConnection. When that connection has an open
                ' local transaction, SqlClient rejects a command that is not given it.
                Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a dataset with all records using the supplied SqlTransaction and sort order. 
    ''' This version uses a user supplied SqlConnection and SqlTransaction and creates it's 
    ''' own SqlCommand object.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="strOrderBy">The Order By clause of the Select Statement.</param>
    ''' <param name="stTransaction">The Sqltransaction to use.</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String = cSQLFill & " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill using SQL code Based on Parameters "

    ''' <summary>
    ''' Fills a dataset with values from a data source using the supplied SqlParameters. 
    ''' This version uses a select statement to pick the records to retrieve.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="stTransaction">The sql transaction to wrap this call in.</param>
    ''' <param name="aspParams">The parameters to filter the Select Statement</param>
    ''' <remarks>If more than one parameter is specified the Where clauses will be joined with 'AND'.
    ''' A leading "@" on the parameter names is required.
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String
                Dim lst As New List(Of String)
                strSelect = cSQLFill
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Unlike FillLike, every parameter here is compared with "=", even a String,
                    ' so a "%" in a value is matched literally.
                    lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next sp
                If lst.Count > 0 Then
                    ' Clauses keep the order of the arguments and must all hold. For example,
                    ' "@fldOperatorCode" and "@fldAccessID" give "WHERE [fldOperatorCode] =
                    ' @fldOperatorCode AND [fldAccessID] = @fldAccessID".
                    strSelect &= " WHERE " & Join(lst.ToArray, " AND ")
                End If
                Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the Fill overload above, with strOrderBy checked by CheckOrderBy and appended after
    ''' the WHERE clause.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String
                Dim lst As New List(Of String)
                strSelect = cSQLFill
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next sp
                If lst.Count > 0 Then
                    strSelect &= " WHERE " & Join(lst.ToArray, " AND ")
                End If
                strSelect &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill using SQL code based on Parameters (Like Searching)"

    ''' <summary>
    ''' Fills a dataset with values from a data source using the supplied SqlParameters. 
    ''' This method uses a select statement with "LIKE" to pick the records to retrieve. 
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="stTransaction">The sql transaction to wrap this call in.</param>
    ''' <param name="aspParams">The parameters to filter the Select Statement</param>
    ''' <remarks><para>If more than one parameter is specified the Where clauses will be joined with 'AND'.
    ''' A leading "@" on the parameter names is required.
    ''' </para><para>If the value of the parameter is not of type string then it will be filtered normally.
    ''' i.e. "Where [fld...] = @fld..."</para></remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String
                Dim lst As New List(Of String)
                strSelect = cSQLFill
                For Each sp As SqlParameter In aspParams
                    ' require leading @
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' use LIKE for strings 
                    If TypeOf sp.Value Is String Then
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "]" & cFilterLike & sp.ParameterName)
                    Else
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next sp
                If lst.Count > 0 Then
                    strSelect &= " WHERE " & Join(lst.ToArray, " AND ")
                End If
                Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a dataset with values from a data source using the supplied SqlParameters and sort order. 
    ''' This method uses a select statement with "LIKE" to pick the records to retrieve. 
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet to fill with records.</param>
    ''' <param name="scConnection">The SqlConnection used to connect to the database.</param>
    ''' <param name="strOrderBy">The sort order to use.</param>
    ''' <param name="stTransaction">The sql transaction to wrap this call in.</param>
    ''' <param name="aspParams">The parameters to filter the Select Statement</param>
    ''' <remarks><para>If more than one parameter is specified the Where clauses will be joined with 'AND'.
    ''' A leading "@" on the parameter names is required.
    ''' </para><para>If the value of the parameter is not of type string then it will be filtered normally.
    ''' i.e. "Where [fld...] = @fld..."</para></remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String
                Dim lst As New List(Of String)
                strSelect = cSQLFill
                For Each sp As SqlParameter In aspParams
                    ' require leading @
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' use LIKE for strings 
                    If TypeOf sp.Value Is String Then
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "]" & cFilterLike & sp.ParameterName)
                    Else
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next sp
                If lst.Count > 0 Then
                    strSelect &= " WHERE " & Join(lst.ToArray, " AND ")
                End If
                strSelect &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill using the primary key"

    ''' <summary>
    ''' Selects by operator code and access ID inside stTransaction. The connection must be the
    ''' transaction's own.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSelect As String = cSQLFillPK
                Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#End Region

#Region "Delete methods"

#Region "Delete using the primary key"
    ''' <summary>
    ''' Opens and disposes its own connection from modGlobals.g_strConnectionString, so the caller
    ''' needs no connection. The affected-row count is not read, so deleting a pair that does not
    ''' exist raises no error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSql As String = cSQLDeletePK
                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using scmDeleteCmd As New SqlCommand(strSql, cn)
                        scmDeleteCmd.CommandTimeout = 5
                        scmDeleteCmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        scmDeleteCmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        scmDeleteCmd.ExecuteNonQuery()
                    End Using
                    cn.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Delete: Error deleting data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Delete using the SQL code generated from the supplied params"

    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSql As String
                Dim lst As New List(Of String)
                strSql = cSQLDelete
                ' The Using block disposes the connection on every exit, including when a
                ' parameter name is rejected after the connection has been opened.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    For Each sp As SqlParameter In aspParams
                        If Not sp.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                        End If
                        lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    Next sp
                    ' With no parameters the statement has no WHERE clause and deletes every row
                    ' in OPERATORACCESS.
                    If lst.Count > 0 Then
                        strSql &= " WHERE " & Join(lst.ToArray, " AND ")
                    End If
                    Using scmDeleteCmd As New SqlCommand(strSql, scConnection)
                        scmDeleteCmd.CommandTimeout = 5
                        scmDeleteCmd.Parameters.AddRange(aspParams)
                        scmDeleteCmd.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Delete: Error deleting data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete using primary key and given connection"

    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSql As String = cSQLDeletePK
                Using scmDeleteCmd As New SqlCommand(strSql, scConnection)
                    scmDeleteCmd.CommandTimeout = 5
                    scmDeleteCmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmDeleteCmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    ' ExecuteNonQuery needs scConnection already open; unlike Fill, it does not
                    ' open a closed connection. A pair that does not exist deletes nothing and
                    ' raises no error.
                    scmDeleteCmd.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Delete: Error deleting data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete using given parameters and connection"

    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSql As String
                Dim lst As New List(Of String)
                strSql = cSQLDelete
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next sp
                ' As in the overload above, an empty parameter list leaves the DELETE without a
                ' WHERE clause, so it removes every row.
                If lst.Count > 0 Then
                    strSql &= " WHERE " & Join(lst.ToArray, " AND ")
                End If
                ' scConnection must already be open. When it carries a local transaction, this
                ' overload cannot be used, because the command is created without that
                ' transaction.
                Using scmDeleteCmd As New SqlCommand(strSql, scConnection)
                    scmDeleteCmd.CommandTimeout = 5
                    scmDeleteCmd.Parameters.AddRange(aspParams)
                    scmDeleteCmd.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Delete: Error deleting data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete using primary key and given Transaction"

    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long)
        Using tobPerfomance As New TraceObject
            Try
                Dim strSql As String = cSQLDeletePK
                ' The command joins stTransaction, so a rollback by the caller undoes the delete.
                Using scmDeleteCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scmDeleteCmd.CommandTimeout = 5
                    scmDeleteCmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmDeleteCmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    scmDeleteCmd.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                tobPerfomance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tobPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Delete: Error deleting data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#End Region

End Class
