' Reads rows of the OPERATORACCESS table, always the same three columns, into a DataSet under the
' table name "OPERATORACCESS". GetRecord and GetRecordLike create a new clsDsOPERATORACCESS, run
' on the caller's connection and transaction, and return it. The Fill family loads a DataSet the
' caller supplies, either over a new connection built from g_strConnectionString or over a
' connection the caller passes in. Optional SqlParameters become the WHERE clause, and each
' parameter name is also used as the column name. The Sort variants append a caller-written ORDER
' BY. Every method runs inside a modPerformance.TraceObject, reports failures to it, and rethrows
' them wrapped in ApplicationException, except thread aborts, which pass through unchanged.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbOPERATORACCESS

#Region "Methods"

#Region "Create"


#End Region

#Region "Get"

    ''' <summary>
    ''' Runs the query on the caller's connection within stTransaction and returns a new
    ''' clsDsOPERATORACCESS that belongs to the caller. Each parameter adds an equality test, ANDed
    ''' with the others; with no parameters every row comes back. The connection is not opened or
    ''' closed here. When stTransaction is set, SqlClient requires it to belong to scConnection, or
    ''' the command fails. The command is given 5 seconds; a timeout surfaces as the wrapped
    ''' ApplicationException described below.
    ''' </summary>
    Friend Overloads Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsOPERATORACCESS
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim objDsData As clsDsOPERATORACCESS
                Dim strSqlText As String
                Dim pspParam As SqlParameter
                ' Holds one condition per parameter, in the order the parameters were passed, to
                ' be joined with AND.
                Dim lstWhere As New List(Of String)

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'check if searching
                For Each pspParam In aspParams

                    ' The name has to start with '@' because it does two jobs: it is the
                    ' placeholder in the SQL, and once the '@' is trimmed from both ends it is the
                    ' column name. For example "@fldAccessID" yields "[fldAccessID] =
                    ' @fldAccessID". The check runs before any SQL is sent.
                    If (Not pspParam.ParameterName.StartsWith("@")) Then
                        ' The general Catch below receives this throw, logs it and wraps it again,
                        ' so callers see it as the InnerException of the table-error
                        ' ApplicationException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
                    End If

                    'add this to the list
                    lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)

                Next

                'check if adding where
                If lstWhere.Count > 0 Then
                    ' With parameters @fldOperatorCode and @fldAccessID, in that order, the
                    ' statement ends "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID]
                    ' = @fldAccessID"; with none, no WHERE is added at all.
                    strSqlText &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                'create the command
                Using cmdCommand As New SqlCommand(strSqlText, scConnection, stTransaction)

                    'set command timeout
                    cmdCommand.CommandTimeout = 5

                    'add the params
                    cmdCommand.Parameters.AddRange(aspParams)

                    'create new sql data adapter
                    Using sdaAdapter As New SqlDataAdapter(cmdCommand)

                        'create a new dataset to hold the values
                        objDsData = New clsDsOPERATORACCESS()

                        'fill the dataset
                        sdaAdapter.Fill(objDsData, "OPERATORACCESS")

                    End Using
                End Using

                'return the dataset
                GetRecord = objDsData
            Catch exThread As System.Threading.ThreadAbortException
                ' Thread aborts are handled before the general Catch so they are logged and then
                ' propagate with their own type instead of being wrapped.
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                ' Every other failure is logged and rethrown with the original kept as
                ' InnerException and its message appended. This covers SQL errors, the 5-second
                ' timeout, and the name check above.
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetRecord: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Works like GetRecord, except that a parameter whose Value is a String is compared with LIKE
    ''' instead of =. No wildcards are added, so a caller who wants a prefix match must put them in
    ''' the value itself, for example "AB%".
    ''' </summary>
    Friend Overloads Shared Function GetRecordLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsOPERATORACCESS
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim objDsData As clsDsOPERATORACCESS
                Dim strSqlText As String
                Dim pspParam As SqlParameter
                ' Collects the mixed LIKE and = conditions in parameter order.
                Dim lstWhere As New List(Of String)

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'check if searching
                For Each pspParam In aspParams

                    If (Not pspParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
                    End If

                    'check if this is a string
                    If TypeOf pspParam.Value Is String Then
                        ' The choice depends on the runtime type of Value, not on the parameter's
                        ' SqlDbType. A parameter holding Nothing or DBNull.Value is not a String,
                        ' so it falls to the = branch.
                        lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
                    Else
                        'add this to the list
                        lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                    End If
                Next

                'check if adding where
                If lstWhere.Count > 0 Then
                    ' For example, @fldAccessID holding the string "12%" followed by
                    ' @fldOperatorCode holding Int16 3 gives "WHERE [fldAccessID] LIKE
                    ' @fldAccessID AND [fldOperatorCode] = @fldOperatorCode".
                    strSqlText &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                'create the command
                Using cmdCommand As New SqlCommand(strSqlText, scConnection, stTransaction)

                    'set command timeout
                    cmdCommand.CommandTimeout = 5

                    'add the params
                    cmdCommand.Parameters.AddRange(aspParams)

                    'create new sql data adapter
                    Using sdaAdapter As New SqlDataAdapter(cmdCommand)

                        'create a new dataset to hold the values
                        objDsData = New clsDsOPERATORACCESS()

                        'fill the dataset
                        sdaAdapter.Fill(objDsData, "OPERATORACCESS")

                    End Using
                End Using

                'return the dataset
                GetRecordLike = objDsData
            Catch exThread As System.Threading.ThreadAbortException
                ' As in GetRecord, a thread abort leaves with its own type after being logged.
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                ' Any other failure, including the '@' name check, is logged and rethrown wrapped,
                ' with the original as InnerException.
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetRecord: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every row into dsDataSet's "OPERATORACCESS" table, which Fill creates if the DataSet
    ''' lacks it, over a connection that exists only for this call. Rows are added to whatever the
    ''' table already holds. On a table with no primary key a second call therefore duplicates every
    ''' row; with a primary key, matching rows are refreshed instead.
    ''' </summary>
    Friend Overloads Shared Sub Fill(dsDataSet As DataSet)
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'create the connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Because the connection is already open, the adapter leaves it open. The
                    ' Using block still disposes it when Fill throws and the Close further down is
                    ' skipped.
                    scConnection.Open()
                    ' No transaction is attached, so this read runs on its own and is separate
                    ' from any transaction the caller holds on another connection.
                    Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                        'set the timeout
                        cmdCommand.CommandTimeout = 5

                        'create new sql data adapter
                        Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                            'fill the dataset
                            sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' strOrderBy is inserted into the statement exactly as written, so it must be a valid ORDER BY
    ''' list over the selected columns, such as "[fldAccessID] DESC, [fldOperatorCode]". An empty
    ''' string leaves a bare ORDER BY, and the resulting SQL error arrives wrapped in
    ''' ApplicationException.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]" & _
                             " ORDER BY " & strOrderBy

                'create the connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opened here and disposed by the Using block, as in the plain Fill.
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                        'set the timeout
                        cmdCommand.CommandTimeout = 5

                        'create new sql data adapter
                        Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                            'fill the dataset
                            sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the private connection of the plain Fill with the equality filter of GetRecord;
    ''' with no parameters it loads the whole table.
    ''' </summary>
    Friend Overloads Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String
                Dim pspParam As SqlParameter
                Dim lstWhere As New List(Of String)

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'check if searching
                For Each pspParam In aspParams

                    ' The name check runs before the connection is opened, so a bad name fails
                    ' without a trip to the database.
                    If (Not pspParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
                    End If

                    'add this to the list
                    lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)

                Next

                'check if adding where
                If lstWhere.Count > 0 Then
                    strSqlText &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                'create the connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    ' AddRange below attaches the caller's SqlParameter objects to this command's
                    ' collection. SqlClient refuses to add a parameter that already sits in
                    ' another collection, so each call needs its own parameter instances.
                    Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                        'set the timeout
                        cmdCommand.CommandTimeout = 5

                        'add the params
                        cmdCommand.Parameters.AddRange(aspParams)

                        'create new sql data adapter
                        Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                            'fill the dataset
                            sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Filtered and sorted load over a private connection. The parameters follow the same '@'
    ''' naming rule as Fill, and strOrderBy the same form as FillSort.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String
                Dim pspParam As SqlParameter
                Dim lstWhere As New List(Of String)

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'check if searching
                For Each pspParam In aspParams

                    If (Not pspParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
                    End If

                    'add this to the list
                    lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)

                Next

                'check if adding where
                If lstWhere.Count > 0 Then
                    strSqlText &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' SQL requires WHERE before ORDER BY, so the conditions are appended first and the
                ' sort text last. For example, one parameter @fldOperatorCode with "[fldAccessID]"
                ' ends the statement "WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY
                ' [fldAccessID]".
                strSqlText &= " ORDER BY " & strOrderBy

                'create the connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                        'set the timeout
                        cmdCommand.CommandTimeout = 5

                        'add the params
                        cmdCommand.Parameters.AddRange(aspParams)

                        'create new sql data adapter
                        Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                            'fill the dataset
                            sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Chooses LIKE or = per parameter as GetRecordLike does, but the rows go into the caller's
    ''' DataSet over a new connection with no transaction.
    ''' </summary>
    Friend Overloads Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String
                Dim pspParam As SqlParameter
                Dim lstWhere As New List(Of String)

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'check if searching
                For Each pspParam In aspParams

                    If (Not pspParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
                    End If

                    'check if this is a string
                    If TypeOf pspParam.Value Is String Then
                        ' The caller must supply any wildcard in the string value; a value with
                        ' none is matched by LIKE as written.
                        lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
                    Else
                        'add this to the list
                        lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                    End If
                Next

                'check if adding where
                If lstWhere.Count > 0 Then
                    strSqlText &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                'create the connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                        'set the timeout
                        cmdCommand.CommandTimeout = 5

                        'add the params
                        cmdCommand.Parameters.AddRange(aspParams)

                        'create new sql data adapter
                        Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                            'fill the dataset
                            sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Mixed LIKE and = filter followed by a caller-written ORDER BY, over a private connection.
    ''' </summary>
    Friend Overloads Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String
                Dim pspParam As SqlParameter
                Dim lstWhere As New List(Of String)

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'check if searching
                For Each pspParam In aspParams

                    If (Not pspParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
                    End If

                    'check if this is a string
                    If TypeOf pspParam.Value Is String Then
                        lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
                    Else
                        'add this to the list
                        lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                    End If
                Next

                'check if adding where
                If lstWhere.Count > 0 Then
                    strSqlText &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' Added after the WHERE clause. For example, a string parameter @fldAccessID and
                ' "[fldOperatorCode]" end the statement "WHERE [fldAccessID] LIKE @fldAccessID
                ' ORDER BY [fldOperatorCode]".
                strSqlText &= " ORDER BY " & strOrderBy

                'create the connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                        'set the timeout
                        cmdCommand.CommandTimeout = 5

                        'add the params
                        cmdCommand.Parameters.AddRange(aspParams)

                        'create new sql data adapter
                        Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                            'fill the dataset
                            sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows matching one fldOperatorCode and fldAccessID pair. The SQL and parameter
    ''' names are fixed, so there is no '@' check and no loop. Rows are added to dsDataSet under the
    ''' same rules as the other Fill overloads.
    ''' </summary>
    Friend Overloads Shared Sub Fill(dsDataSet As DataSet, shtfldOperatorCode As Int16, lngfldAccessID As Int64)
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String

                'SQL Statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]" & _
                             " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                'create the connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                        'set the timeout
                        cmdCommand.CommandTimeout = 5

                        'add the params
                        cmdCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        ' AddWithValue takes the SQL type from the .NET type of the value, so the
                        ' Int16 code is sent as smallint and the Int64 id as bigint.
                        cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        'create new sql data adapter
                        Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                            'fill the dataset
                            sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same two-column lookup as the matching Fill, with strOrderBy appended after the fixed WHERE
    ''' clause. It takes the same ORDER BY form as FillSort.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, shtfldOperatorCode As Int16, lngfldAccessID As Int64)
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String

                'SQL Statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]" & _
                             " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID ORDER BY " & _
                strOrderBy

                'create the connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                        'set the timeout
                        cmdCommand.CommandTimeout = 5

                        'add the params
                        cmdCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        ' Parameter names match the placeholders in the fixed SQL above, so
                        ' renaming one means changing both.
                        cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        'create new sql data adapter
                        Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                            'fill the dataset
                            sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the caller's connection and never opens, closes or disposes it. If it is closed,
    ''' SqlDataAdapter.Fill opens it for the fill and closes it again, so it comes back in the state
    ''' it was passed. No transaction is set, so SqlClient rejects the command if the caller has a
    ''' local transaction pending on this connection.
    ''' </summary>
    Friend Overloads Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                ' Only the command and adapter are disposed here; the connection stays with the
                ' caller.
                Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                    'set the timeout
                    cmdCommand.CommandTimeout = 5

                    'create new sql data adapter
                    Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                        'fill the dataset
                        sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Sorted load on the caller's connection. The connection follows the same rules as
    ''' Fill(dsDataSet, scConnection), and strOrderBy the same form as FillSort.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]" & _
                             " ORDER BY " & strOrderBy

                ' The adapter restores a closed connection after the fill; an open one is left
                ' open.
                Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                    'set the timeout
                    cmdCommand.CommandTimeout = 5

                    'create new sql data adapter
                    Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                        'fill the dataset
                        sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter on the caller's connection, without a transaction. With no parameters it
    ''' loads the whole table, as the plain connection overload does.
    ''' </summary>
    Friend Overloads Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String
                Dim pspParam As SqlParameter
                Dim lstWhere As New List(Of String)

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'check if searching
                For Each pspParam In aspParams

                    ' Rejected names fail here, before the caller's connection is used.
                    If (Not pspParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
                    End If

                    'add this to the list
                    lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)

                Next

                'check if adding where
                If lstWhere.Count > 0 Then
                    strSqlText &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' The parameters passed in are attached to this command, so they cannot be reused
                ' in a later call.
                Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                    'set the timeout
                    cmdCommand.CommandTimeout = 5

                    'add the params
                    cmdCommand.Parameters.AddRange(aspParams)

                    'create new sql data adapter
                    Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                        'fill the dataset
                        sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Filter plus sort on the caller's connection, combining the rules of the connection overloads
    ''' with those of FillSort.
    ''' </summary>
    Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        'store this in the performance log
        Using objTracer As New modPerformance.TraceObject()
            Try
                Dim strSqlText As String
                Dim pspParam As SqlParameter
                Dim lstWhere As New List(Of String)

                'SQL statement
                strSqlText = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                             " FROM [OPERATORACCESS]"

                'check if searching
                For Each pspParam In aspParams

                    If (Not pspParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
                    End If

                    'add this to the list
                    lstWhere.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)

                Next

                'check if adding where
                If lstWhere.Count > 0 Then
                    strSqlText &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' The sort text comes after any WHERE clause; with no parameters the statement is
                ' simply the SELECT followed by ORDER BY.
                strSqlText &= " ORDER BY " & strOrderBy

                ' No transaction is attached, so the caller's connection must not have a local
                ' transaction pending.
                Using cmdCommand As New SqlCommand(strSqlText, scConnection)

                    'set the timeout
                    cmdCommand.CommandTimeout = 5

                    'add the params
                    cmdCommand.Parameters.AddRange(aspParams)

                    'create new sql data adapter
                    Using sdsAdapter As New SqlDataAdapter(cmdCommand)

                        'fill the dataset
                        sdsAdapter.Fill(dsDataSet, "OPERATORACCESS")

                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTracer.Exception(exThread)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                ' The failure is logged above and rethrown wrapped, with the original as
                ' InnerException.
                Throw New ApplicationException("clsDbOPERATORACCESS.Fill: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#End Region

End Class
