' Reads rows of the SubOperation table into typed data sets, or returns a single typed row, over a
' SqlConnection that the caller supplies. Every method builds the same fourteen-column SELECT and
' may narrow it, either with a WHERE built from the names of the SqlParameter objects it is given
' or with a fixed ID filter. Some methods then append an ORDER BY, and the query runs through a
' SqlDataAdapter with a 60-second timeout. The data-set methods fill a new clsDsSubOperation under
' the table name "SubOperation". The GetDataRow family runs inside the supplied transaction, fills
' a clsDtSubOperation and returns only its first row. Each call is wrapped in a TraceObject that
' is told of any failure, and every failure other than a thread abort comes back as an
' ApplicationException with the original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSubOperation

#Region "Get Data Set"

    ''' <summary>
    ''' Returns SubOperation rows that equal every parameter, sorted by strOrderBy. strOrderBy is
    ''' pasted into the SQL text as is, so it must be a valid ORDER BY list such as
    ''' "[fldSubOperationDate] DESC".
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        ' The TraceObject spans the whole call, catch blocks included, so it is still alive when a
        ' failure is reported to it. It is disposed only after the rethrow leaves the Using block.
        Using objPerf As New TraceObject()
            ' Everything runs inside this Try, including the parameter-name check below, so the
            ' ApplicationException thrown for a bad name is itself caught by the general handler.
            ' It is then wrapped again with the 'Error retrieving data' prefix.
            Try

                'make the query string and list of where clauses
                Dim strQuery As String
                ' Each entry becomes one comparison, and the entries are later joined with AND, so
                ' a row must satisfy every parameter to be returned.
                Dim asWhere As New List(Of String)

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                'add params to where clauses
                For Each spParam As SqlParameter In aspParams
                    ' The WHERE text uses ParameterName both as the column name and as the
                    ' placeholder, so the name must be the column name with a leading '@'. A name
                    ' such as 'fldOperatorCode' without the '@' is rejected here, before any SQL
                    ' is built or sent.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim strips '@' from both ends of the name, so '@fldOperatorCode' yields
                    ' "[fldOperatorCode] = @fldOperatorCode". The parameter's value never enters
                    ' the SQL text; it travels to the server as a bound parameter.
                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE is left out and every row of the table is returned.
                ' Two parameters give, for example, " WHERE [fldOperatorCode] = @fldOperatorCode
                ' AND [fldProductTypeID] = @fldProductTypeID". The ORDER BY keyword is always
                ' appended after this, so an empty or Nothing strOrderBy is replaced by (SELECT
                ' NULL), a constant that SQL Server accepts as a sort key and that leaves the row
                ' order to the server.
                If asWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                'add the sorting
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'create the command object and fill the data set
                Using cmdToExecute As New SqlCommand(strQuery, scConnection)
                    ' CommandTimeout is in seconds; 60 replaces the SqlCommand default of 30 for
                    ' this query only.
                    cmdToExecute.CommandTimeout = 60&

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Fill opens the connection if it is closed and closes it again afterwards,
                    ' but it leaves an already open connection open, so the caller controls the
                    ' connection's lifetime. This command carries no transaction, so SqlClient
                    ' refuses to run it on a connection that has a pending local transaction; the
                    ' GetDataRow methods cover that case.
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        'fill the dataset
                        GetDataSetSort = New clsDsSubOperation()
                        ' Filling under the name 'SubOperation' puts the rows into the data set's
                        ' table of that name. When nothing matches, the function still returns the
                        ' new, empty data set rather than Nothing.
                        daAdapter.Fill(GetDataSetSort, "SubOperation")
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                ' A thread abort is only reported and then rethrown unchanged. Wrapping it would
                ' not help, because the runtime raises the abort again at the end of the catch
                ' block anyway.
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                ' Every other failure, including SQL errors, timeouts and the name check above,
                ' surfaces as an ApplicationException with this fixed prefix and with the original
                ' in InnerException. Callers that catch SqlException directly will therefore not
                ' see one.
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters like the parameter form of GetDataSetSort, except that string-valued parameters are
    ''' matched with LIKE. No ORDER BY is added, so the rows come back in whatever order the server
    ''' returns them.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using objPerf As New TraceObject()
            Try

                'make the query string and list of where clauses
                Dim strQuery As String
                Dim asWhere As New List(Of String)

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                'add params to where clauses
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The operator is chosen from the runtime type of Value, and only a String
                    ' gets LIKE. No wildcards are added here, so the caller writes '%' or '_' into
                    ' the value: 'AB%' matches every value that starts with AB, while 'AB' alone
                    ' matches only the text AB.
                    If TypeOf spParam.Value Is String Then
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, dates and booleans are compared with equality. A DBNull value
                        ' is not a String, so it also gets '=', and under SQL Server's default
                        ' ANSI_NULLS setting a comparison with NULL matches no row.
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' As in the equality form, an empty parameter list means no WHERE, so the whole
                ' table is read.
                If asWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                'create the command object and fill the data set
                Using cmdToExecute As New SqlCommand(strQuery, scConnection)
                    cmdToExecute.CommandTimeout = 60&

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        'fill the dataset
                        GetDataSetLike = New clsDsSubOperation()
                        ' Even with no matching rows, a new, empty clsDsSubOperation is returned.
                        daAdapter.Fill(GetDataSetLike, "SubOperation")
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                ' The message prefix names GetDataSet, the same text the other data-set methods
                ' use, so a logged message does not say which of them failed.
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE filtering of GetDataSetLike with the sorting of GetDataSetSort. strOrderBy
    ''' goes into the SQL text verbatim.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using objPerf As New TraceObject()
            Try

                'make the query string and list of where clauses
                Dim strQuery As String
                Dim asWhere As New List(Of String)

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                'add params to where clauses
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Makes the same LIKE-or-equality choice as GetDataSetLike, string values
                    ' getting LIKE and all others '='.
                    If TypeOf spParam.Value Is String Then
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' The WHERE is appended before the sort text because ORDER BY has to come last in
                ' the statement. For example, strOrderBy '[fldSubOperationDate] DESC' with one
                ' string parameter '@fldSubOperationProductCode' gives "... WHERE
                ' [fldSubOperationProductCode] LIKE @fldSubOperationProductCode ORDER BY
                ' [fldSubOperationDate] DESC".
                If asWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                'add the sorting
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'create the command object and fill the data set
                Using cmdToExecute As New SqlCommand(strQuery, scConnection)
                    cmdToExecute.CommandTimeout = 60&

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        'fill the dataset
                        GetDataSetLikeSort = New clsDsSubOperation()
                        ' As in the other data-set methods, the rows go into the table named
                        ' SubOperation of the new data set.
                        daAdapter.Fill(GetDataSetLikeSort, "SubOperation")
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up SubOperation rows by fldSubOperationID and returns a data set whose SubOperation
    ''' table holds the matching rows, or none.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldSubOperationID As Long) As clsDsSubOperation
        Using objPerf As New TraceObject()
            Try

                'make the query string
                Dim strQuery As String

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                'create the command object and fill the data set
                Using cmdToExecute As New SqlCommand(strQuery, scConnection)
                    ' The ID is bound through AddWithValue, which infers bigint from the Long, so
                    ' the statement text stays identical for every ID and only the parameter value
                    ' changes.
                    cmdToExecute.CommandTimeout = 60&

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        'fill the dataset
                        GetDataSet = New clsDsSubOperation()
                        daAdapter.Fill(GetDataSet, "SubOperation")
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same ID lookup as GetDataSet, with strOrderBy appended verbatim after ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldSubOperationID As Long) As clsDsSubOperation
        ' Overload resolution tells this apart from the ParamArray form. A Long third argument
        ' selects this ID lookup, while SqlParameter arguments select the filtered one. With an ID
        ' filter the sort only has an effect when several rows share that ID.
        Using objPerf As New TraceObject()
            Try

                'make the query string
                Dim strQuery As String

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'create the command object and fill the data set
                Using cmdToExecute As New SqlCommand(strQuery, scConnection)
                    ' An empty strOrderBy again becomes (SELECT NULL), so the statement stays
                    ' valid after the appended ORDER BY.
                    cmdToExecute.CommandTimeout = 60&

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        'fill the dataset
                        GetDataSetSort = New clsDsSubOperation()
                        daAdapter.Fill(GetDataSetSort, "SubOperation")
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region
#Region "Get Record"

    ''' <summary>
    ''' Runs the same query as GetDataSet for an ID and returns the same data set, but its errors
    ''' carry the 'clsDbSubOperation.GetRecord' prefix.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldSubOperationID As Long) As clsDsSubOperation
        Using objPerf As New TraceObject()
            Try

                'make the query string
                Dim strQuery As String

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                'create the command object and fill the data set
                Using cmdToExecute As New SqlCommand(strQuery, scConnection)
                    cmdToExecute.CommandTimeout = 60&

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        'fill the dataset
                        GetRecord = New clsDsSubOperation()
                        daAdapter.Fill(GetRecord, "SubOperation")
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                Throw New ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the equality-only filter of the parameter form of GetDataSetSort, without a sort. The
    ''' returned data set holds every matching row, not just one.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using objPerf As New TraceObject()
            Try

                'make the query string and list of where clauses
                Dim strQuery As String
                Dim asWhere As New List(Of String)

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                'add params to where clauses
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If asWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                'create the command object and fill the data set
                Using cmdToExecute As New SqlCommand(strQuery, scConnection)
                    ' The timeout is written here as the Integer 60, the same 60 seconds that the
                    ' Long literal 60& gives in the methods above.
                    cmdToExecute.CommandTimeout = 60

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        'fill the dataset
                        GetRecord = New clsDsSubOperation()
                        daAdapter.Fill(GetRecord, "SubOperation")
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                Throw New ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the LIKE-for-strings filtering of GetDataSetLike and returns every matching row;
    ''' failures are reported under the GetRecord prefix.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using objPerf As New TraceObject()
            Try

                'make the query string and list of where clauses
                Dim strQuery As String
                Dim asWhere As New List(Of String)

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                'add params to where clauses
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values get LIKE with whatever wildcards the caller put in them; every
                    ' other value gets equality.
                    If TypeOf spParam.Value Is String Then
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                'create the command object and fill the data set
                Using cmdToExecute As New SqlCommand(strQuery, scConnection)
                    cmdToExecute.CommandTimeout = 60

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)

                        'fill the dataset
                        GetRecordLike = New clsDsSubOperation()
                        daAdapter.Fill(GetRecordLike, "SubOperation")
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                ' This handler shares the GetRecord prefix with the equality-only GetRecord
                ' overloads.
                Throw New ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region
#Region "Get Data Row"

    ''' <summary>
    ''' Reads the whole table and returns only its first row, or Nothing when the table is empty.
    ''' There is no WHERE or ORDER BY, so the server chooses which row comes first, and repeated
    ''' calls need not return the same row.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDrSubOperation
        Using objPerf As New TraceObject()
            ' Declared outside the Try so it can be returned after the handlers; it stays Nothing
            ' unless a row is found.
            Dim drSubOperation As clsDrSubOperation = Nothing
            Try

                'make the query string
                Dim strQuery As String

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                'create the command object and fill the data table
                Using cmdToExecute As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' The command is created with stTransaction, so it can run on a connection
                    ' that has a pending local transaction and it sees that transaction's
                    ' uncommitted changes. Nothing may be passed when no transaction is open.
                    cmdToExecute.CommandTimeout = 60

                    ' Every row the query returns is loaded into the table, even though only the
                    ' first one is kept.
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        ' The row handed back is one of this table's rows, and the table object
                        ' goes out of scope when this block ends.
                        Using dtSubOperation As New clsDtSubOperation

                            'fill the datatable
                            daAdapter.Fill(dtSubOperation)

                            'return the row
                            If dtSubOperation.Rows.Count > 0 Then
                                ' DirectCast relies on the table creating its rows as
                                ' clsDrSubOperation. Any other row type raises
                                ' InvalidCastException, which the general handler wraps.
                                drSubOperation = DirectCast(dtSubOperation.Rows(0), clsDrSubOperation)
                            End If
                        End Using
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                ' Reporting and wrapping work as in the data-set methods, with the GetDataRow
                ' prefix. After a failure the exception leaves the method, so the Return below is
                ' not reached.
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                Throw New ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            'return value
            Return drSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Builds the equality filter from the parameter names and returns the first matching row, or
    ''' Nothing. When several rows match, which one comes first is not fixed, because no ORDER BY is
    ''' added.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSubOperation
        Using objPerf As New TraceObject()
            Dim drSubOperation As clsDrSubOperation = Nothing
            Try

                'make the query string and list of where clauses
                Dim strQuery As String
                Dim asWhere As New List(Of String)

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                'add params to where clauses
                For Each spParam As SqlParameter In aspParams
                    ' The same '@' rule as in the data-set methods is checked for each parameter
                    ' before any SQL runs.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If asWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                'create the command object and fill the data table
                Using cmdToExecute As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' The transaction is passed to the command for the same reason as in the
                    ' unfiltered GetDataRow.
                    cmdToExecute.CommandTimeout = 60

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        Using dtSubOperation As New clsDtSubOperation

                            'fill the datatable
                            daAdapter.Fill(dtSubOperation)

                            'return the row
                            If dtSubOperation.Rows.Count > 0 Then
                                ' Only the first matching row is kept; any further rows are filled
                                ' into the table but are not returned.
                                drSubOperation = DirectCast(dtSubOperation.Rows(0), clsDrSubOperation)
                            End If
                        End Using
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                Throw New ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            'return value
            Return drSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row that matches the LIKE-for-strings filter within stTransaction, or
    ''' Nothing. A pattern such as 'AB%' can match many rows, and only one of them, in the order the
    ''' server returns them, comes back.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSubOperation
        Using objPerf As New TraceObject()
            Dim drSubOperation As clsDrSubOperation = Nothing
            Try

                'make the query string and list of where clauses
                Dim strQuery As String
                Dim asWhere As New List(Of String)

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                'add params to where clauses
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Chooses the operator as GetDataSetLike does: LIKE for string values and
                    ' equality for all others.
                    If TypeOf spParam.Value Is String Then
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(asWhere.ToArray, " AND ")
                End If

                'create the command object and fill the data table
                Using cmdToExecute As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' The command runs inside stTransaction, as in the other GetDataRow overloads.
                    cmdToExecute.CommandTimeout = 60

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        Using dtSubOperation As New clsDtSubOperation

                            'fill the datatable
                            daAdapter.Fill(dtSubOperation)

                            'return the row
                            If dtSubOperation.Rows.Count > 0 Then
                                drSubOperation = DirectCast(dtSubOperation.Rows(0), clsDrSubOperation)
                            End If
                        End Using
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                ' Failures here carry the same GetDataRow prefix as the equality overloads, so the
                ' message does not show that LIKE matching was used.
                Throw New ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            'return value
            Return drSubOperation
        End Using
    End Function

    ''' <summary>
    ''' Fetches the row with the given fldSubOperationID inside stTransaction and returns Nothing
    ''' when no row carries that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldSubOperationID As Long) As clsDrSubOperation
        Using objPerf As New TraceObject()
            Dim drSubOperation As clsDrSubOperation = Nothing
            Try

                'make the query string
                Dim strQuery As String

                'start the select statement
                strQuery = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], " & _
                    "[fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], " & _
                    "[SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                'create the command object and fill the data table
                Using cmdToExecute As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' Binding the ID as a parameter keeps the statement text fixed; AddWithValue
                    ' sends the Long as bigint.
                    cmdToExecute.CommandTimeout = 60

                    'add params for each of the filters
                    cmdToExecute.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        Using dtSubOperation As New clsDtSubOperation

                            'fill the datatable
                            daAdapter.Fill(dtSubOperation)

                            'return the row
                            If dtSubOperation.Rows.Count > 0 Then
                                ' Only the first returned row is used; if more than one row had
                                ' the same ID, the others would be ignored.
                                drSubOperation = DirectCast(dtSubOperation.Rows(0), clsDrSubOperation)
                            End If
                        End Using
                    End Using
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objPerf.Exception(tex)

                Throw
            Catch ex As Exception
                objPerf.Exception(ex)

                Throw New ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try

            'return value
            Return drSubOperation
        End Using
    End Function

#End Region

End Class
