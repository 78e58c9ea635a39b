' Reads rows of the POSKit table into the typed clsDsPOSKit data set or its clsDtPOSKit table, and
' every query selects the same fifteen columns. Most methods take the caller's connection and
' optional transaction and differ only in the filter: none, a single POSKitID, or a WHERE clause
' built from the names of caller-supplied SqlParameters joined by AND. The Like variants compare
' string values with LIKE. The Sort variants append an ORDER BY only after EnsureSafeOrderBy
' accepts the expression. Fill instead opens its own connection from g_strConnectionString, and
' each method logs failures through a TraceObject and wraps them in an ApplicationException with a
' method-labelled message.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports GalneVan.modGlobals
Imports GalneVan.clsDsPOSKit

Partial Public NotInheritable Class clsDbPOSKit

#Region " Public Methods "

#Region " Single Field Public Methods "

#End Region
    ''' <summary>
    ''' Returns the typed table itself rather than a data set, filled with each POSKit row whose
    ''' POSKitID equals the given Guid; with no match the table comes back empty, not Nothing. The
    ''' connection and transaction belong to the caller and are never disposed here; only the
    ''' command and adapter are.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitID As System.Guid) As clsDbPOSKit.clsDtPOSKit
        Using trace As New TraceObject
            Try
                ' The key travels as a parameter and is never spliced into the text, so the Guid
                ' needs no quoting or formatting.
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so a query running longer than five seconds
                    ' fails with a SqlException, which the general Catch below then wraps.
                    cmSQL.CommandTimeout = 5
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid; Guid.Empty is
                    ' sent as an ordinary value, not as NULL, and matches only a row stored with
                    ' that exact key.
                    cmSQL.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dtDataTable As New clsDbPOSKit.clsDtPOSKit
                        ' SqlDataAdapter.Fill opens a closed connection and closes it again
                        ' afterwards, but leaves an already open one open; when the connection has
                        ' a pending transaction, stTransaction must be that transaction or
                        ' SqlClient refuses to run the command.
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                ' The abort is caught before the general Catch so it is logged and rethrown
                ' unchanged; otherwise it would be wrapped, and the runtime would raise the abort
                ' again at the end of that Catch anyway.
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                ' Every other failure, including SQL errors and timeouts, is rethrown as an
                ' ApplicationException whose message is this prefix followed by the original
                ' message, with the original kept as InnerException.
                Throw New System.ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the same single-key query as GetDataTable but ordered by a caller-supplied expression,
    ''' so the ordering only has an effect when several rows share the given POSKitID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitID As System.Guid) As clsDbPOSKit.clsDtPOSKit
        Using trace As New TraceObject
            Try
                ' The check runs before the SQL text is built, so a rejected expression never
                ' reaches the server; its ApplicationException is caught below and wrapped again,
                ' so callers see this method's prefix followed by 'Invalid sort expression: ...'.
                EnsureSafeOrderBy(strOrderBy)
                ' The expression is concatenated as raw SQL because ORDER BY cannot take a
                ' parameter; the EnsureSafeOrderBy call above is the only thing limiting what gets
                ' appended here.
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID ORDER BY " & strOrderBy
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dtDataTable As New clsDbPOSKit.clsDtPOSKit
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Loads the whole POSKit table, with no filter and no order, into a new clsDsPOSKit; an empty
    ''' table gives a data set whose POSKit table has no rows, and row order is whatever the server
    ''' returns.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                '  perform unfiltered select
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        ' Naming the source table "POSKit" sends the rows to the data set's table
                        ' of that name. If the typed data set already defines that table, its
                        ' columns receive the values by name instead of a new table being created.
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Unfiltered like GetDataSet, but sorted; for example strOrderBy = "[PosKitSortOrder] DESC,
    ''' POSKitDescription" produces '... FROM [POSKit] ORDER BY [PosKitSortOrder] DESC,
    ''' POSKitDescription'.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                '  perform unfiltered select
                EnsureSafeOrderBy(strOrderBy)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] ORDER BY " & strOrderBy
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                Dim astrParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each spParam In aspParams
                    ' A name without the leading '@' is refused here. The ApplicationException is
                    ' caught by this method's own general Catch and wrapped, so the message reads
                    ' 'clsDbPOSKit.GetDataSet: Error retrieving data from table "POSKit":
                    ' Parameter name missing leading '@'...'; a Nothing element fails the same way
                    ' with a wrapped NullReferenceException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends, so '@ProductCode' becomes the column
                    ' [ProductCode]. The value itself never enters the text and reaches the server
                    ' only through the parameter attached below.
                    astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With an empty ParamArray, astrParams stays empty, so no WHERE clause is appended
                ' and the query remains unfiltered.
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    ' AddRange attaches the caller's own SqlParameter objects, not copies, and a
                    ' SqlParameter may belong to only one SqlParameterCollection at a time, so the
                    ' same objects cannot be added to another command while this one still holds
                    ' them.
                    cmSQL.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the named-parameter equality filter with a sort. The WHERE clause is assembled
    ''' first and ORDER BY is appended after it, because SQL requires ORDER BY to follow WHERE.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                Dim astrParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                ' Validation happens after the filter is built but before any command exists, so a
                ' rejected expression still never reaches the server.
                EnsureSafeOrderBy(strOrderBy)
                strSQL &= " ORDER BY " & strOrderBy
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                Dim astrParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test looks at the runtime type of Value, not at SqlDbType, so a DBNull
                    ' or non-string value gets '='. Under SQL Server's default ANSI_NULLS setting,
                    ' '= NULL' matches no rows.
                    If TypeOf spParam.Value Is String Then
                        astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Applies the same LIKE-or-equality filter as GetDataSetLike and then appends the validated
    ''' ORDER BY, in that order.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                Dim astrParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                EnsureSafeOrderBy(strOrderBy)
                strSQL &= " ORDER BY " & strOrderBy
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the rows for one POSKitID inside a clsDsPOSKit, for callers that need the data set
    ''' rather than the bare clsDtPOSKit that GetDataTable gives; the POSKit table is empty when
    ''' nothing matches.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitID As System.Guid) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the same key query as the Guid overload of GetDataSet and returns the same shape;
    ''' nothing here limits the result to one row, so a single row comes back only when POSKitID
    ''' values are unique.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitID As System.Guid) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Builds the equality filter from named parameters exactly as the ParamArray GetDataSet does;
    ''' every matching row is returned, and an empty ParamArray returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                Dim astrParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The LIKE counterpart of GetRecord: string values are matched with LIKE, others with '=', and
    ''' all matching rows are returned, not just one.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using trace As New TraceObject
            Try
                Dim astrParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 5
                    cmSQL.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlDataAdapter(cmSQL)
                        Dim dsDataSet As New clsDsPOSKit
                        adAdapter.Fill(dsDataSet, "POSKit")
                        Return dsDataSet
                    End Using
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Unlike the other methods, fills a data set supplied by the caller and opens its own
    ''' connection from g_strConnectionString, so it runs outside any caller transaction. Rows go
    ''' into the data set's POSKit table; if that table has a primary key, rows with a matching key
    ''' are refreshed, otherwise a second call appends every row again.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using trace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmSQL As New SqlCommand(strSQL, cnConnection)
                        cmSQL.CommandTimeout = 5
                        Using adAdapter As New SqlDataAdapter(cmSQL)
                            ' Nothing is returned, so the results are visible only through
                            ' dsDataSet, and passing Nothing makes the adapter throw, which is
                            ' then wrapped below.
                            adAdapter.Fill(dsDataSet, "POSKit")
                        End Using
                    End Using
                    ' Close runs only on success; when an exception occurs, the Using block still
                    ' disposes and so closes the connection before the Catch wraps the error.
                    cnConnection.Close()
                End Using
            Catch Ex1 As Threading.ThreadAbortException
                trace.Exception(Ex1)
                Throw
            Catch Ex As System.Exception
                trace.Exception(Ex)
                Throw New System.ApplicationException("clsDbPOSKit.Fill: Error retrieving data from table ""POSKit"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

#End Region

    '  only column names, brackets, dots, commas, spaces and ASC/DESC may form a sort expression
    Private Shared Sub EnsureSafeOrderBy(ByVal strOrderBy As String)
        ' The pattern rejects Nothing and the empty string, since it needs at least one column
        ' name. Each name is plain or bracketed, optionally dotted and followed by ASC or DESC.
        ' "[PosKitSortOrder] DESC, POSKitDescription" passes, while anything else, such as a
        ' semicolon, quote, parenthesis, hyphen or further word, fails.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
            ' In Visual Basic, concatenating Nothing gives an empty string, so a missing
            ' expression produces just 'Invalid sort expression: '; each calling method's Try then
            ' wraps this exception with its own prefix.
            Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
        End If
    End Sub

End Class
