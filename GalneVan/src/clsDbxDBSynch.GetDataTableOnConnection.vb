' Reads rows of the xDBSynch table into typed ADO.NET containers: a clsDsxDBSynch data set, a
' clsDtxDBSynch table, or the first clsDrxDBSynch row of a result. Each method builds a SELECT of
' the same six columns. It may add a WHERE built from a Guid or from caller-supplied SqlParameters
' whose names are also used as column names, and it may add an ORDER BY checked against
' g_strOrderByListPattern. It then fills the result through a SqlDataAdapter. The data-set methods
' open and close their own connection from g_strConnectionString, while the row and table methods
' run on a connection the caller passes in. Each method runs inside a modPerformance.TraceObject
' and rethrows failures wrapped in ApplicationException, except ThreadAbortException, which passes
' through unchanged.
Option Explicit On 
Option Strict On
Option Infer Off

Imports System.Data
Imports System.Data.SqlClient
Imports System.Security

#Region "clsDbxDBSynch"
Partial Public NotInheritable Class clsDbxDBSynch
#Region "Methods"
#Region "GetDataSet"

    ''' <summary>
    ''' Returns the xDBSynch rows whose DBSynchID equals guidDBSynchID, sorted by strOrderBy, in a
    ''' new clsDsxDBSynch. A Nothing sort skips the pattern check and falls back to ORDER BY (SELECT
    ''' NULL), which keeps the statement valid but leaves row order to the server. An empty string
    ''' takes the same fallback only if g_strOrderByListPattern accepts it, because the check runs
    ''' on it first.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, guidDBSynchID As System.Guid) As clsDsxDBSynch
        ' The trace object is disposed when the function leaves, whether it returns or throws, and
        ' both catch blocks report the exception to it before rethrowing.
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dsReturn As clsDsxDBSynch
            Try
                ' The sort text is spliced into the SQL rather than passed as a parameter, so any
                ' text other than comma-separated column names, each with an optional ASC or DESC,
                ' is rejected before a connection is opened. What passes goes verbatim after
                ' ORDER BY and must be a valid column list for xDBSynch, e.g. "[DBSynchSiteName] DESC".
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' This is thrown inside the Try, so the general catch below wraps it again;
                    ' the caller sees an ApplicationException whose InnerException carries this
                    ' message.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                ' initialise variables
                Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                                        "FROM [xDBSynch] " &
                                        "WHERE [DBSynchID] = @DBSynchID " &
                                        "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened here rather than by the adapter and stays open for
                    ' the single Fill; the Using block closes it on both success and failure.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Sixty seconds, twice the SqlCommand default of 30, before the query
                        ' fails with a timeout that the general catch then wraps. AddWithValue
                        ' below infers uniqueidentifier from the Guid.
                        scCommand.CommandTimeout = 60
                        ' build parameter list
                        scCommand.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                        ' adapter and dataset
                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' fill the dataset
                            dsReturn = New clsDsxDBSynch()
                            ' Fill loads the result into the data set's table named xDBSynch. An
                            ' ID with no matching row still returns a data set, not Nothing, just
                            ' with no rows.
                            daAdapter.Fill(dsReturn, "xDBSynch")
                        End Using
                    End Using
                    ' This explicit Close runs before the Using disposes the connection; when an
                    ' exception is thrown this line is skipped and disposal alone closes it.
                    scConnection.Close()
                End Using

            Catch excError As Threading.ThreadAbortException
                ' A thread abort is reported and rethrown unchanged, so it is not hidden inside an
                ' ApplicationException like other failures.
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                ' Any other failure, including the invalid-sort exception above, becomes an
                ' ApplicationException naming the method and table, with the original kept as
                ' InnerException so the SQL error detail survives.
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Same query as GetDataSetSort without the ORDER BY: every xDBSynch row with this DBSynchID,
    ''' in whatever order the server returns them, in a new clsDsxDBSynch that is empty when the ID
    ''' is not found.
    ''' </summary>
    Friend Shared Function GetRecord(guidDBSynchID As System.Guid) As clsDsxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dsReturn As clsDsxDBSynch
            ' dsReturn is left unassigned above, yet returning it works because every path that
            ' reaches the Return passes the Fill below, and every failure leaves through a Throw.
            Try
                ' initialise variables
                Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                                        "FROM [xDBSynch] " &
                                        "WHERE [DBSynchID] = @DBSynchID"
                ' connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' build parameter list
                        scCommand.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                        ' adapter and dataset
                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' fill the dataset
                            dsReturn = New clsDsxDBSynch()
                            daAdapter.Fill(dsReturn, "xDBSynch")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dsReturn
        End Using
    End Function

    Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dsReturn As clsDsxDBSynch
            Try
                ' initialise variables
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aryParams As New List(Of String)
                strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                            "FROM [xDBSynch]"
                ' For example, @DBSynchIsActive set to True and @DBSynchIsClient set to False give
                ' WHERE [DBSynchIsActive] = @DBSynchIsActive AND [DBSynchIsClient] =
                ' @DBSynchIsClient.
                For Each spParam In aspParams
                    ' The name is checked before it is spliced into the SQL text; without the
                    ' leading @ the right-hand side would read as a column name instead of a
                    ' parameter reference, so the call is rejected before any connection is
                    ' opened.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips @ from both ends of the name, so @DBSynchURL becomes
                    ' [DBSynchURL]. The remaining name is not otherwise checked and must be an
                    ' existing xDBSynch column, or the query fails when it runs.
                    aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aryParams.Count > 0 Then
                    ' Join here is Visual Basic's Strings.Join, placing AND between conditions; a
                    ' single parameter gives one condition and no AND.
                    strSQL &= " WHERE " & Join(aryParams.ToArray(), " AND ")
                End If
                ' connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opening first means Fill finds the connection already open and leaves it
                    ' open, and the Using block closes it afterwards.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The caller's SqlParameter objects are added to this command as they are;
                        ' ADO.NET lets a parameter belong to only one collection at a time, so
                        ' these same instances cannot be passed to another query while still
                        ' attached here.
                        scCommand.CommandTimeout = 60
                        ' build parameter list
                        scCommand.Parameters.AddRange(aspParams)
                        ' adapter and dataset
                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' fill the dataset
                            dsReturn = New clsDsxDBSynch()
                            daAdapter.Fill(dsReturn, "xDBSynch")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Works like GetRecord with parameters, except that a parameter whose Value is a String is
    ''' compared with LIKE, so the caller controls matching with % and _ wildcards in the value. Any
    ''' other value, including Nothing or DBNull, is compared with =.
    ''' </summary>
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dsReturn As clsDsxDBSynch
            Try
                ' initialise variables
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aryParams As New List(Of String)
                strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                            "FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, @DBSynchSiteName set to "North%" and @DBSynchIsActive set to
                    ' True give [DBSynchSiteName] LIKE @DBSynchSiteName AND [DBSynchIsActive] =
                    ' @DBSynchIsActive.
                    If TypeOf spParam.Value Is String Then
                        aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A DBNull value lands here and compares [Col] = NULL at run time, which
                        ' SQL Server's default ANSI_NULLS setting treats as unknown, so such a
                        ' condition matches no rows.
                        aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParams.ToArray(), " AND ")
                End If
                ' connection and command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' build parameter list
                        scCommand.Parameters.AddRange(aspParams)
                        ' adapter and dataset
                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' fill the dataset
                            dsReturn = New clsDsxDBSynch()
                            daAdapter.Fill(dsReturn, "xDBSynch")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dsReturn
        End Using
    End Function

#End Region
#Region "GetDataRow"

    ''' <summary>
    ''' Returns the first row of an unfiltered, unordered SELECT over xDBSynch on the caller's
    ''' connection, or Nothing when the table is empty; when there are several rows, which one comes
    ''' first is up to the server.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection) As clsDrxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim drReturn As clsDrxDBSynch = Nothing
            Try
                ' initialise variables
                Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                                        "FROM [xDBSynch]"
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        Using dtTable As New clsDtxDBSynch()
                            ' No Open call is needed: SqlDataAdapter.Fill opens a closed
                            ' connection and closes it again afterwards, and leaves an already
                            ' open one open, so the caller may pass either.
                            daAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                ' The typed table creates its rows as clsDrxDBSynch, which this
                                ' cast relies on. The table is disposed at End Using, but the
                                ' returned row still belongs to it, and every other loaded row is
                                ' dropped.
                                drReturn = DirectCast(dtTable.Rows(0), clsDrxDBSynch)
                            End If
                        End Using
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Applies the same @-name to column equality filter as GetRecord, but on the caller's
    ''' connection, and returns only the first matching row, or Nothing if none match. With no
    ''' parameters it behaves like the connection-only GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDrxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim drReturn As clsDrxDBSynch = Nothing
            ' drReturn starts as Nothing, which is what the caller receives when the filter
            ' matches no rows.
            Try
                ' initialise variables
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aryParams As New List(Of String)
                strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                            "FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aryParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParams.ToArray(), " AND ")
                End If
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' build parameter list
                    scCommand.Parameters.AddRange(aspParams)
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        Using dtTable As New clsDtxDBSynch()
                            daAdapter.Fill(dtTable)
                            ' There is no ORDER BY, so when the filter matches several rows, which
                            ' one is returned is not fixed.
                            If dtTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtTable.Rows(0), clsDrxDBSynch)
                            End If
                        End Using
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' First-row counterpart of GetRecordLike: String values compare with LIKE and other values
    ''' with =, and only the first match is returned, or Nothing when there is none.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDrxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim drReturn As clsDrxDBSynch = Nothing
            Try
                ' initialise variables
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aryParams As New List(Of String)
                strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                            "FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType, so a parameter typed NVarChar but holding Nothing gets = instead
                    ' of LIKE.
                    If TypeOf spParam.Value Is String Then
                        aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParams.ToArray(), " AND ")
                End If
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' build parameter list
                    scCommand.Parameters.AddRange(aspParams)
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        Using dtTable As New clsDtxDBSynch()
                            ' The whole filtered result is read into the table before the first
                            ' row is taken, so a broad LIKE pattern still reads every match from
                            ' the server.
                            daAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtTable.Rows(0), clsDrxDBSynch)
                            End If
                        End Using
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows by DBSynchID on the caller's connection and returns the first, or Nothing when
    ''' no row has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, guidDBSynchID As System.Guid) As clsDrxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim drReturn As clsDrxDBSynch = Nothing
            Try
                ' initialise variables
                Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                                        "FROM [xDBSynch] " &
                                        "WHERE [DBSynchID] = @DBSynchID"
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' build parameter list
                    scCommand.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        Using dtTable As New clsDtxDBSynch()
                            daAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtTable.Rows(0), clsDrxDBSynch)
                            End If
                        End Using
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return drReturn
        End Using
    End Function

#End Region
#Region "GetDataTable"

    ''' <summary>
    ''' Loads every xDBSynch row, unordered, into a new clsDtxDBSynch on the caller's connection; an
    ''' empty table gives an empty clsDtxDBSynch, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection) As clsDtxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dtReturn As clsDtxDBSynch
            Try
                ' initialise variables
                Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                                        "FROM [xDBSynch]"
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        dtReturn = New clsDtxDBSynch()
                        ' Unlike the data-set methods, Fill here takes the typed table directly,
                        ' so no table name is passed.
                        daAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all xDBSynch rows in the order given by strOrderBy, on the caller's connection; a
    ''' Nothing sort falls back to ORDER BY (SELECT NULL) and leaves the order to the server.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection) As clsDtxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dtReturn As clsDtxDBSynch
            Try
                ' The sort text is joined into the SQL as written, so anything but a column list
                ' is rejected here, before the command is built. This exception is
                ' caught below and rethrown wrapped in an ApplicationException.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                ' initialise variables
                Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                                        "FROM [xDBSynch] " &
                                        "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        dtReturn = New clsDtxDBSynch()
                        ' When a sort is given, the rows of the returned table appear in that
                        ' order.
                        daAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Table counterpart of GetRecord with parameters: every row matching all the @-named equality
    ''' conditions, on the caller's connection, with no ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDtxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dtReturn As clsDtxDBSynch
            Try
                ' initialise variables
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aryParams As New List(Of String)
                strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                            "FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aryParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParams.ToArray(), " AND ")
                End If
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' build parameter list
                    scCommand.Parameters.AddRange(aspParams)
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        dtReturn = New clsDtxDBSynch()
                        daAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Combines the parameter filter with a sort: the WHERE is built first and the ORDER BY
    ''' appended after it, since T-SQL requires that order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDtxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dtReturn As clsDtxDBSynch
            Try
                ' initialise variables
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aryParams As New List(Of String)
                strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                            "FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aryParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParams.ToArray(), " AND ")
                End If
                ' Here the sort is checked after the parameter names, so a bad parameter name is
                ' reported before a bad sort text; either way the exception is thrown before the
                ' command is built.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                ' For example, with @DBSynchIsActive and a sort of [DBSynchSiteName] DESC, the
                ' statement ends FROM [xDBSynch] WHERE [DBSynchIsActive] = @DBSynchIsActive ORDER
                ' BY [DBSynchSiteName] DESC.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' build parameter list
                    scCommand.Parameters.AddRange(aspParams)
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        dtReturn = New clsDtxDBSynch()
                        daAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Table counterpart of GetRecordLike: String-valued parameters filter with LIKE, all others
    ''' with =, joined with AND; with no parameters the whole table is returned.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDtxDBSynch
        Using TracePoint As New modPerformance.TraceObject()
            ' initialise variables
            Dim dtReturn As clsDtxDBSynch
            Try
                ' initialise variables
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim aryParams As New List(Of String)
                strSQL = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " &
                            "FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParams.ToArray(), " AND ")
                End If
                ' command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' build parameter list
                    scCommand.Parameters.AddRange(aspParams)
                    ' adapter and datatable
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' fill the datatable
                        dtReturn = New clsDtxDBSynch()
                        daAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                TracePoint.Exception(excError)
                Throw

            Catch excError As Exception
                TracePoint.Exception(excError)
                ' All four table methods use the same GetDataTable prefix in this message.
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & excError.Message, excError)

            End Try
            ' return value
            Return dtReturn
        End Using
    End Function

#End Region
#End Region
End Class
#End Region
