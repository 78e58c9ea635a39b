Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION

#Region "DataSet, DataTable, and CommandBuilder"

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <returns>clsDtTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataTable is
    ''' to keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtTRANSACTION
        ' The catch handlers sit inside this Using, so they report to the trace object before it
        ' is disposed. Disposal then runs on every exit, whether the method returns or throws.
        Using mtb As New modPerformance.TraceObject()
            ' Every method here selects the same 25 columns in the same order, so adding, removing
            ' or renaming a column needs the same edit in each one. Fill matches columns to the
            ' typed table by name. With the default MissingSchemaAction, a selected column absent
            ' from the table is added as an untyped column.
            Try
                ' Create the SQL statement that returns all rows from the table
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataTable.
                        Dim dtToReturn As New clsDtTRANSACTION
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, and leaves an already open connection open. When the
                        ' connection has a pending local transaction, stTransaction must be that
                        ' transaction or SqlClient refuses to run the command. No matching rows
                        ' gives an empty table, never Nothing.
                        daAdapter.Fill(dtToReturn)
                        ' Returning inside the Using blocks still disposes the adapter and the
                        ' command. The filled table does not depend on either, so it stays usable.
                        Return dtToReturn
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' This handler must stay ahead of the general Exception handler. Visual Basic
                ' tries Catch clauses in order, so the general one would otherwise take the abort
                ' and wrap it.
                mtb.Exception(ex)
                ' A plain Throw keeps the original exception and stack trace, so a thread abort
                ' reaches callers as an abort and not as a data-access failure.
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                ' Every other failure is wrapped, with the original kept as the InnerException. A
                ' query running past the 5-second timeout arrives here as a SqlException and
                ' leaves as an ApplicationException whose message ends with the SqlClient timeout
                ' text.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="strOrderBy">ORDER BY clause for collation name.</param>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <returns>clsDtTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataTable is
    ''' to keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            ' strOrderBy is placed into the SQL text as given, e.g. "[fldTransactionDateTime]
            ' DESC, [fldTransactionID]". An empty or invalid value makes the statement fail at
            ' Fill and comes back as a wrapped ApplicationException.
            Try
                ' Create the SQL statement that returns all rows from the table sorted
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "ORDER BY " & strOrderBy

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataTable.
                        Dim dtToReturn As New clsDtTRANSACTION
                        daAdapter.Fill(dtToReturn)
                        Return dtToReturn
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Kept ahead of the general handler so the abort is not wrapped.
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                ' The message prefix names GetDataTable here as in every data-table method, so use
                ' the inner exception's stack trace to tell which method failed.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <param name="aspParams">Variable length array of SqlParameter objects
    ''' containing the columns and parameter values used to filter the data.</param>
    ''' <returns>clsDtTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataTable is
    ''' to keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            Try
                ' Create the SQL statement that returns all rows from the table
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Add the WHERE clause
                Dim lstParams As New List(Of String)
                ' Conditions are joined with AND in array order. An empty array adds no WHERE and
                ' returns every row, as the unfiltered overload does. A Nothing element fails on
                ' ParameterName and comes back as a wrapped NullReferenceException. The same
                ' parameter objects are later added to this command's collection.
                ' SqlParameterCollection refuses a parameter that already belongs to another
                ' collection, so pass newly created SqlParameter objects to each call.
                For Each spParam As SqlParameter In aspParams
                    ' This exception is raised inside the Try, so the general handler below wraps
                    ' it again. Callers see "clsDbTRANSACTION.GetDataTable: Error retrieving data
                    ' from table "TRANSACTION": Parameter name missing leading '@'. ..." with this
                    ' exception as the InnerException.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' The column name is the parameter name with its '@' removed, so
                    ' "@fldProductCode" yields "[fldProductCode] = @fldProductCode". The parameter
                    ' name must therefore be a column of TRANSACTION, or the statement fails when
                    ' filled. Trim also strips any trailing '@'.
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Without this guard an empty array would leave a bare " WHERE " and the statement
                ' would not parse.
                If (lstParams.Count > 0) Then
                    strSql = strSql & " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataTable.
                        Dim dtToReturn As New clsDtTRANSACTION
                        daAdapter.Fill(dtToReturn)
                        Return dtToReturn
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="strOrderBy">ORDER BY clause for collation name.</param>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <param name="aspParams">Variable length array of SqlParameter objects
    ''' containing the columns and parameter values used to filter the data.</param>
    ''' <returns>clsDtTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataTable is
    ''' to keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            ' strOrderBy follows the WHERE clause verbatim and must be a valid ORDER BY list for
            ' the selected columns.
            Try
                ' Create the SQL statement that returns all rows from the table
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Add the WHERE clause
                Dim lstParams As New List(Of String)
                ' Same rules as the filtered GetDataTable. Names need a leading '@' and must name
                ' a column. An empty array means no WHERE, and parameter objects must not already
                ' belong to another command.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        ' Wrapped again by the general handler below, like every exception raised
                        ' in the Try.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' For example, "@fldBatchID" becomes "[fldBatchID] = @fldBatchID".
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The WHERE must be complete before ORDER BY is appended after it. Reversing the
                ' two steps would produce invalid SQL.
                If (lstParams.Count > 0) Then
                    strSql = strSql & " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' Add the ORDER BY clause
                strSql = strSql & " ORDER BY " & strOrderBy

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataTable.
                        Dim dtToReturn As New clsDtTRANSACTION
                        ' An empty result is an empty typed table.
                        daAdapter.Fill(dtToReturn)
                        Return dtToReturn
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Must stay before the general Exception handler so the abort passes through
                ' unwrapped.
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <param name="aspParams">Variable length array of SqlParameter objects
    ''' containing the columns and parameter values used to filter the data.</param>
    ''' <returns>clsDtTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataTable is
    ''' to keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            Try
                ' Create the SQL statement that returns all rows from the table
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Add the WHERE clause
                Dim lstParams As New List(Of String)
                ' String values get LIKE and all other values get "=". The type of Value decides
                ' the operator, not SqlDbType, so a VarChar parameter holding a number still uses
                ' "=".
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        ' Raised inside the Try, so it reaches callers wrapped in the general
                        ' ApplicationException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' For string parameters, use LIKE instead of = operator
                    If (TypeOf spParam.Value Is String) Then
                        ' String values are compared with LIKE, so a caller passing "ABC%" gets
                        ' every value that starts with ABC, while "ABC" with no wildcard matches
                        ' only ABC. Percent and underscore characters inside the value always act
                        ' as wildcards here, so a literal one must be escaped by the caller.
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Every value that is not a String takes this branch, DBNull included.
                        ' Under SqlClient's default ANSI_NULLS setting "= NULL" matches no row, so
                        ' a DBNull filter returns an empty table rather than the rows whose column
                        ' is null. A Value of Nothing is not sent at all, and SQL Server then
                        ' reports the parameter as not supplied.
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' An empty array returns every row, with no WHERE.
                If (lstParams.Count > 0) Then
                    strSql = strSql & " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataTable.
                        Dim dtToReturn As New clsDtTRANSACTION
                        daAdapter.Fill(dtToReturn)
                        Return dtToReturn
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="strOrderBy">ORDER BY clause for collation name.</param>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <param name="aspParams">Variable length array of SqlParameter objects
    ''' containing the columns and parameter values used to filter the data.</param>
    ''' <returns>clsDtTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataTable is
    ''' to keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            ' strOrderBy is appended verbatim after the WHERE clause, so it must parse as an ORDER
            ' BY list.
            Try
                ' Create the SQL statement that returns all rows from the table
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Add the WHERE clause
                Dim lstParams As New List(Of String)
                ' Filters are built before ORDER BY is appended. The operator rule is the same as
                ' in GetDataTableLike.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' For string parameters, use LIKE instead of = operator
                    If (TypeOf spParam.Value Is String) Then
                        ' Same rule as the unsorted pattern search: String values become LIKE
                        ' patterns and the caller supplies the wildcards, e.g. "%123" for values
                        ' ending in 123.
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, DBNull and Nothing included, use "=", which never
                        ' matches a null column.
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' ORDER BY is appended after this, so a bare WHERE would break the whole
                ' statement.
                If (lstParams.Count > 0) Then
                    strSql = strSql & " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' Add the ORDER BY clause
                strSql = strSql & " ORDER BY " & strOrderBy

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataTable.
                        Dim dtToReturn As New clsDtTRANSACTION
                        daAdapter.Fill(dtToReturn)
                        Return dtToReturn
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table for fldTransactionID.</summary>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <param name="lngfldTransactionID">Used as part of WHERE clause for filtering data.</param>
    ''' <returns>clsDtTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataTable is
    ''' to keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionID As Long) As clsDtTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            ' The Long is sent as BigInt, the type AddWithValue infers for Long. No row with that
            ' number gives an empty table.
            Try
                ' Create the SQL statement that returns the matching rows from the table
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "WHERE [fldTransactionID] = @fldTransactionID"

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Add parameters
                    cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataTable.
                        Dim dtToReturn As New clsDtTRANSACTION
                        ' With no match, Fill leaves the typed table empty and returns it.
                        daAdapter.Fill(dtToReturn)
                        Return dtToReturn
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Kept ahead of the general handler so an abort is rethrown unchanged.
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table for fldTransactionID.</summary>
    ''' <param name="strOrderBy">ORDER BY clause for collation name.</param>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <param name="lngfldTransactionID">Used as part of WHERE clause for filtering data.</param>
    ''' <returns>clsDtTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataTable is
    ''' to keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionID As Long) As clsDtTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            ' Sorting only affects the result when several rows share the number. An invalid
            ' strOrderBy still fails the whole query.
            Try
                ' Create the SQL statement that returns the matching rows from the table sorted
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "WHERE [fldTransactionID] = @fldTransactionID " & _
                    "ORDER BY " & strOrderBy

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Add parameters
                    cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataTable.
                        Dim dtToReturn As New clsDtTRANSACTION
                        daAdapter.Fill(dtToReturn)
                        Return dtToReturn
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <returns>clsDsTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataSet is to
    ''' keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            Try
                ' Create the SQL statement that returns all rows from the table
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataSet.
                        Dim dsDataSet As New clsDsTRANSACTION
                        ' Rows go into the data set's table named "TRANSACTION". If the set holds
                        ' no table by that name, Fill adds a new untyped one, so this name must
                        ' match the typed set's table.
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                        ' The adapter and command are disposed on return. The data set keeps its
                        ' rows.
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                ' Data-set methods use the GetDataSet prefix, with the original exception kept as
                ' the InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="strOrderBy">ORDER BY clause for collation name.</param>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <returns>clsDsTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataSet is to
    ''' keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            ' strOrderBy is inserted as text, e.g. "[fldTransactionID] DESC". An empty value
            ' leaves "ORDER BY" with nothing after it and the fill fails.
            Try
                ' Create the SQL statement that returns all rows from the table sorted
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "ORDER BY " & strOrderBy

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataSet.
                        Dim dsDataSet As New clsDsTRANSACTION
                        ' Same table name rule as GetDataSet: "TRANSACTION" must match the typed
                        ' set's table.
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''************************************************************************
    ''' <summary>Retrieve rows from TRANSACTION table.</summary>
    ''' <param name="scConnection">SqlConnection to use for retrieving data.</param>
    ''' <param name="stTransaction">SqlTransaction to use for retrieving data.</param>
    ''' <param name="aspParams">Variable length array of SqlParameter objects
    ''' containing the columns and parameter values used to filter the data.</param>
    ''' <returns>clsDsTRANSACTION.</returns>
    ''' <remarks>The primary management reason for returning a DataSet is to
    ''' keep the bulk of data access code out of the user interface (UI)
    ''' tier.</remarks>
    '''************************************************************************
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION
        Using mtb As New modPerformance.TraceObject()
            Try
                ' Create the SQL statement that returns all rows from the table
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' Add the WHERE clause
                Dim lstParams As New List(Of String)
                ' Same filter rules as the filtered GetDataTable: a leading '@', a column name
                ' after it, AND in array order, and no WHERE for an empty array.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' For example, "@fldOperatorCode" becomes "[fldOperatorCode] =
                    ' @fldOperatorCode". A DBNull value matches no row.
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If (lstParams.Count > 0) Then
                    strSql = strSql & " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' Create the SqlCommand
                Using cmdToExecute As SqlCommand = _
                    New SqlCommand(strSql, scConnection, stTransaction)

                    ' Set command timeout to 5 seconds
                    cmdToExecute.CommandTimeout = 5

                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Execute the command
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Fill the DataSet.
                        Dim dsDataSet As New clsDsTRANSACTION
                        ' The filtered rows land in the "TRANSACTION" table of the typed data set.
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Must stay before the general handler so the abort is not reported as a data-set
                ' failure.
                mtb.Exception(ex)
                Throw
            Catch ex As Exception
                mtb.Exception(ex)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function


#End Region

End Class
