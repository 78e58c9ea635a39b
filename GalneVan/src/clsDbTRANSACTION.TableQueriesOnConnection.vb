' Reads rows from the TRANSACTION table into typed containers over a caller-supplied
' SqlConnection, either as a clsDtTRANSACTION table or as a clsDsTRANSACTION data set. Every query
' selects the same fixed column list. The overloads differ in whether they build a WHERE clause
' from SqlParameter names, use LIKE for string filters, filter by a single transaction ID, or
' append a caller-written ORDER BY. Each method runs its command with a five-second timeout, fills
' the result through a SqlDataAdapter, and disposes the command and adapter before returning.
' Failures go through trace.Exception and are rethrown wrapped in an ApplicationException, while a
' thread abort is rethrown unwrapped.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION
#Region " Data Member Declarations "

#End Region
#Region " Typed DataTable "
    ''' <summary>
    ''' Returns every row of TRANSACTION ordered by strOrderBy, which is appended to the SQL text
    ''' exactly as given. It must be a valid ordering list such as "[fldTransactionDateTime] DESC,
    ''' [fldTransactionID]". An empty string leaves a bare "ORDER BY", and the resulting syntax
    ''' error surfaces as an ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtTRANSACTION

        ' The Return and both Throw statements sit inside this Using block, so the trace object is
        ' disposed whether the method leaves by returning or by throwing.
        Using trace As New TraceObject()
            Try
                ' This column list is repeated verbatim in every query in the class, so adding or
                ' renaming a column means editing each copy. Fill matches the result columns to
                ' the typed table's columns by name.
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]" & " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds. A query still running after five seconds fails
                    ' with a SqlException, which the general handler below wraps.
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtTRANSACTION
                        ' Fill opens scConnection if it is closed and closes it again afterwards,
                        ' and it leaves an already open connection open, so the caller controls
                        ' the connection's lifetime. A query that matches nothing returns an empty
                        ' table, not Nothing.
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' The abort is caught separately so it is not wrapped in an ApplicationException
                ' and still reaches the runtime as a ThreadAbortException. Throw without an
                ' argument keeps the original stack trace.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, including a SQL error or a timeout, is rethrown as an
                ' ApplicationException whose message names the table. Its InnerException holds the
                ' original error for callers that need the SqlException details.
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns rows whose columns equal the given parameters, combined with AND. Each parameter's
    ''' name, minus the '@', is used as the column name, so every parameter must be named exactly
    ''' after a TRANSACTION column. With no parameters the WHERE clause is omitted and the whole
    ''' table is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION

        Using trace As New TraceObject()
            Try
                ' Holds one "[column] = @name" condition per parameter, in the order the
                ' parameters were passed.
                Dim alstrFields As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

                For Each spParam As SqlParameter In aspParams
                    ' A name without '@' would produce a condition that refers to no SQL variable,
                    ' so it is rejected before any SQL is sent. This ApplicationException is
                    ' caught below and wrapped in a second one.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@fldBatchID" yields the
                    ' condition "[fldBatchID] = @fldBatchID". The full parameter name is kept as
                    ' the placeholder so that it binds to the same SqlParameter.
                    alstrFields.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                If alstrFields.Count > 0 Then
                    ' For example, parameters @fldProductCode and @fldBatchID give " WHERE
                    ' [fldProductCode] = @fldProductCode AND [fldBatchID] = @fldBatchID". A
                    ' parameter whose Value is DBNull yields "= NULL", which matches no rows while
                    ' ANSI_NULLS is on.
                    strSQL &= " WHERE " & Join(alstrFields.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The caller's SqlParameter objects are attached to this command's collection.
                    ' A SqlParameter can belong to only one SqlParameterCollection, so each call
                    ' needs parameter objects that are not already attached to another command.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtTRANSACTION
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters the same way as the parameter overload of GetDataTable, then appends strOrderBy
    ''' after the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim alstrFields As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alstrFields.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                If alstrFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(alstrFields.ToArray, " AND ")
                End If

                ' SQL requires ORDER BY to follow WHERE, so this is appended last, giving SELECT
                ' ... FROM [TRANSACTION] WHERE ... ORDER BY .... strOrderBy goes in as literal SQL
                ' text, not as a parameter.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtTRANSACTION
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter overload of GetDataTable, except that string-valued parameters are
    ''' compared with LIKE so the caller can supply wildcards. All other values, including DBNull
    ''' and Nothing, use equality.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim alstrFields As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test is on the runtime type of Value, not on SqlDbType, so a parameter
                    ' declared as NVarChar but holding a non-string value still gets "=". TypeOf
                    ' Nothing Is String is False.
                    If TypeOf spParam.Value Is String Then
                        ' For example, @fldProductCode with the value "AB%" gives
                        ' "[fldProductCode] LIKE @fldProductCode", which matches codes starting
                        ' with AB. A value without % or _ behaves like an equality test, and any %
                        ' or _ inside the value acts as a wildcard.
                        alstrFields.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstrFields.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alstrFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(alstrFields.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtTRANSACTION
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE-or-equality filtering of GetDataTableLike with the trailing ORDER BY of
    ''' GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim alstrFields As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        alstrFields.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstrFields.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alstrFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(alstrFields.ToArray, " AND ")
                End If

                ' strOrderBy follows the WHERE clause. For example, "[fldTransactionDateTime]"
                ' sorts the filtered rows oldest first.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtTRANSACTION
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose fldTransactionID equals the given value, and an unmatched ID returns
    ''' an empty table. The method does not limit the result to one row.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long) As clsDtTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] WHERE [fldTransactionID] = @fldTransactionID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Long argument, which gives a
                    ' bigint parameter.
                    scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtTRANSACTION
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up a transaction by ID and adds an ORDER BY. strOrderBy only orders the rows that
    ''' share the given ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long) As clsDtTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] WHERE [fldTransactionID] = @fldTransactionID" & " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtResult As New clsDtTRANSACTION
                        sdaAdapter.Fill(dtResult)
                        Return dtResult
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region
#Region " Typed DataSet "
    ''' <summary>
    ''' Returns every row of TRANSACTION inside a new clsDsTRANSACTION data set rather than as a
    ''' standalone table. Failures are reported under the GetDataSet name.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsReturn As New clsDsTRANSACTION
                        ' The table-name argument sends the rows to the data set table named
                        ' "TRANSACTION", and Fill creates that table if the data set has none by
                        ' that name. Callers read the result through that table.
                        sdaAdapter.Fill(dsReturn, "TRANSACTION")
                        Return dsReturn
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set counterpart of GetDataTableSort: it returns all rows, ordered by the literal
    ''' strOrderBy text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]" & " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsReturn As New clsDsTRANSACTION
                        sdaAdapter.Fill(dsReturn, "TRANSACTION")
                        Return dsReturn
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set counterpart of the parameter overload of GetDataTable. It joins equality conditions
    ''' with AND, omits WHERE when no parameters are passed, and places the rows in the
    ''' "TRANSACTION" table of the returned data set.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim alstrFields As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alstrFields.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                If alstrFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(alstrFields.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The parameters bind by name to the placeholders built above, so each
                    ' condition's placeholder has a matching SqlParameter.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsReturn As New clsDsTRANSACTION
                        sdaAdapter.Fill(dsReturn, "TRANSACTION")
                        Return dsReturn
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set counterpart of the sorted parameter overload. It builds the equality WHERE clause
    ''' first, then appends strOrderBy, and fills the rows into the "TRANSACTION" table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION

        Using trace As New TraceObject()
            Try
                Dim alstrFields As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alstrFields.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                If alstrFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(alstrFields.ToArray, " AND ")
                End If

                ' For example, the parameter @fldBatchID with strOrderBy "[fldTransactionID] DESC"
                ' gives "... WHERE [fldBatchID] = @fldBatchID ORDER BY [fldTransactionID] DESC".
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsReturn As New clsDsTRANSACTION
                        sdaAdapter.Fill(dsReturn, "TRANSACTION")
                        Return dsReturn
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

End Class
