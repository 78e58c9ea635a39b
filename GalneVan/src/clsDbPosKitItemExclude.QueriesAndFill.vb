' Reads rows of the PosKitItemExclude table through ADO.NET into a typed table
' (clsDtPosKitItemExclude), a typed data set (clsDsPosKitItemExclude) or a caller's DataSet. Every
' query selects the same six columns and filters in one of two ways: a single ID bound as
' @PosKitItemExcludeID, or caller SqlParameters whose names, without the '@', become column names
' joined with AND, where the Like variants compare string values with LIKE. Sorting variants pass
' caller text through BuildOrderBy, which rebuilds the ORDER BY list from the fixed name array
' s_astrSortColumns and throws on anything else. Fill and FillSort open their own connection from
' g_strConnectionString, while the other methods run on the caller's connection and transaction.
' Each method reports exceptions to a TraceObject, rethrows ThreadAbortException as is and wraps
' other errors in ApplicationException.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports GalneVan.modPerformance


Partial Public NotInheritable Class clsDbPosKitItemExclude


    ' Retrieves all data from "PosKitItemExclude" with filter as datatable
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosKitItemExcludeID As Guid) As clsDtPosKitItemExclude
        ' The TraceObject scope encloses the whole Try, so both Catch blocks can still report
        ' through objTrace before it is disposed at End Using.
        Using objTrace As New TraceObject
            Try
                ' This six-column list is repeated in every query of the file; a column added to
                ' or removed from the table has to be changed in each string and in
                ' s_astrSortColumns alike.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                ' The caller owns scConnection and stTransaction and this method never opens or
                ' closes them; passing the transaction enlists the command in it, and Nothing runs
                ' the command outside any transaction.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds replaces the SqlCommand default of thirty, and every command
                    ' in the file uses the same value.
                    cmdCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, so the parameter is sent as
                    ' uniqueidentifier.
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtPosKitItemExclude As New clsDtPosKitItemExclude()
                        ' Fill executes the command and loads the rows into the typed table; when
                        ' no row matches, the table comes back empty rather than Nothing.
                        adpAdapter.Fill(dtPosKitItemExclude)
                        ' Returning from inside the Using blocks disposes the adapter and command,
                        ' but the filled table holds its rows in memory and stays usable.
                        Return dtPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                ' Every other failure reaches callers as ApplicationException with the method name
                ' in the message and the original exception as InnerException, so code that needs
                ' the SqlException must look there.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves all data from "PosKitItemExclude" with filter and sort as DataTable
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosKitItemExcludeID As Guid) As clsDtPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                ' BuildOrderBy runs before any command exists; its ArgumentNullException or
                ' ArgumentException is caught by the general handler below and wrapped like a
                ' database error. For example, "productcode desc" becomes ORDER BY [ProductCode]
                ' DESC.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dtPosKitItemExclude As New clsDtPosKitItemExclude()
                        adpAdapter.Fill(dtPosKitItemExclude)
                        Return dtPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves all data from "PosKitItemExclude"
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                ' No WHERE clause, so every row of the table is loaded.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        ' Fill maps the result into the set's table named PosKitItemExclude,
                        ' creating that table if the set does not already hold one.
                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves all data from "PosKitItemExclude" sorted by strOrderBy
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                ' Same full-table read as GetDataSet, with the row order taken from the rebuilt
                ' ORDER BY list.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves all data from "PosKitItemExclude" with filter
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                ' Collects one comparison per parameter; the list order follows aspParams, which
                ' fixes the order of the AND terms.
                Dim lstParamAndSQL As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    ' The parameter name serves both as the SQL placeholder and, with '@' removed,
                    ' as the column name, so a name without the prefix is rejected before any SQL
                    ' is built.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@ProductCode" yields
                    ' "[ProductCode] = @ProductCode". The column part is not checked against
                    ' s_astrSortColumns; a name that matches no column fails on the server, and
                    ' that error arrives wrapped in ApplicationException.
                    lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' With an empty ParamArray no WHERE is added and all rows are returned, just as in
                ' the unfiltered overload.
                If lstParamAndSQL.Count > 0 Then
                    ' Two parameters @PosKitItemID and @ProductCode give " WHERE [PosKitItemID] =
                    ' @PosKitItemID AND [ProductCode] = @ProductCode".
                    strSQL = strSQL & " WHERE " & Join(lstParamAndSQL.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The caller's SqlParameter instances are added to this command's collection,
                    ' and ADO.NET lets one instance belong to only one collection, so they can't
                    ' be added to another command afterwards unless they are removed from this one
                    ' first.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves all data from "PosKitItemExclude" with filter and sort
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                Dim lstParamAndSQL As New List(Of String)
                Dim strSQL As String

                ' Builds the same filter as the unsorted parameter overload of GetDataSet; only
                ' the ORDER BY step below differs.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If lstParamAndSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstParamAndSQL.ToArray, " AND ")
                End If
                ' ORDER BY must follow the WHERE clause. With @PosKitItemID and
                ' "PosKitItemExcludeCreated DESC" the query ends "WHERE [PosKitItemID] =
                ' @PosKitItemID ORDER BY [PosKitItemExcludeCreated] DESC".
                strSQL = strSQL & " ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves all data from "PosKitItemExclude" as Like filter
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                Dim lstParamAndSQL As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The runtime type of Value picks the operator: a String uses LIKE, and
                    ' anything else, including DBNull or Nothing, uses equality.
                    If TypeOf spParam.Value Is String Then
                        ' The caller supplies the wildcards. A value "AB%" matches codes starting
                        ' with AB, while a value without % or _ matches only the exact text, as
                        ' equality would.
                        lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values such as a Guid for PosKitItemID or a Boolean for
                        ' PosKitItemExcludeIsActive get an exact comparison.
                        lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstParamAndSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstParamAndSQL.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves all data from "PosKitItemExclude" as like filter and sort
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                Dim lstParamAndSQL As New List(Of String)
                Dim strSQL As String

                ' Same LIKE-or-equality filter as GetDataSetLike, followed by the sort list from
                ' BuildOrderBy.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstParamAndSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstParamAndSQL.ToArray, " AND ")
                End If
                ' With @ProductCode valued "X%" and sort "ProductCode", the query ends "WHERE
                ' [ProductCode] LIKE @ProductCode ORDER BY [ProductCode]".
                strSQL = strSQL & " ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves data from "PosKitItemExclude" with filter
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosKitItemExcludeID As Guid) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                ' Runs the same ID query as GetDataTable but returns the rows inside the typed
                ' data set instead of a standalone table.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves a single record from "PosKitItemExclude" with filter
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosKitItemExcludeID As Guid) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                ' The query has no TOP clause, so the result holds every row that matches the ID,
                ' and zero rows give an empty table in the set.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves a single record from "PosKitItemExclude" with filter
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                Dim lstParamAndSQL As New List(Of String)
                Dim strSQL As String

                ' Uses the same equality filter as the parameter overload of GetDataSet and
                ' likewise returns every matching row, not just the first.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If lstParamAndSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstParamAndSQL.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Retrieves a single record from "PosKitItemExclude" with filter as Like
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using objTrace As New TraceObject
            Try
                Dim lstParamAndSQL As New List(Of String)
                Dim strSQL As String

                ' Uses the same LIKE-or-equality filter as GetDataSetLike; a wildcard value can
                ' return several rows.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParamAndSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstParamAndSQL.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstParamAndSQL.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsPosKitItemExclude As New clsDsPosKitItemExclude

                        adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                        Return dsPosKitItemExclude
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Function


    ' Fills DataSet with data from "PosKitItemExclude"
    Friend Shared Sub Fill(dsDataSet As DataSet)
        Using objTrace As New TraceObject
            Try
                ' Reads the whole table, like the unfiltered GetDataSet, but into a DataSet the
                ' caller already holds.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                ' The connection is opened here from g_strConnectionString, so this read runs
                ' outside any transaction the caller may hold on another connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60

                        Using adpAdapter As New SqlDataAdapter(cmdCommand)
                            ' Fill adds rows to an existing PosKitItemExclude table in the set;
                            ' when that table has a primary key, rows with matching keys are
                            ' refreshed instead of duplicated.
                            adpAdapter.Fill(dsDataSet, "PosKitItemExclude")
                        End Using
                    End Using
                    ' Closing before End Using only makes the order explicit, since disposing the
                    ' connection would close it anyway.
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                ' Wraps errors from opening the connection as well as from the query.
                Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Sub


    ' Fills DataSet with data from "PosKitItemExclude" sorted by strOrderBy
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)
        Using objTrace As New TraceObject
            Try
                ' The sort string comes second here, unlike the other sort methods; it goes
                ' through the same BuildOrderBy check. Rows appended to a table that already has
                ' rows follow the existing ones.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] ORDER BY " & BuildOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60

                        Using adpAdapter As New SqlDataAdapter(cmdCommand)
                            adpAdapter.Fill(dsDataSet, "PosKitItemExclude")
                        End Using
                    End Using
                    ' Closes the connection before End Using; disposing it would also close it.
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & exError.Message, exError)

            End Try
        End Using
    End Sub


    ' Columns of "PosKitItemExclude" that may be used for sorting
    Private Shared ReadOnly s_astrSortColumns As String() = {"PosKitItemExcludeID", "PosKitItemID", "ProductCode", "PosKitItemExcludeIsActive", "PosKitItemExcludeCreated", "PosKitItemExcludeModified"}


    ' Builds an ORDER BY list from strOrderBy using only the columns of "PosKitItemExclude"
    Private Shared Function BuildOrderBy(strOrderBy As String) As String
        ' Nothing is rejected outright. An empty or blank string gets past this check but splits
        ' into one term with no parts and is rejected below.
        If strOrderBy Is Nothing Then
            Throw New ArgumentNullException("strOrderBy")
        End If

        Dim lstTerms As New List(Of String)
        ' Each comma-separated term is checked on its own, so a trailing comma as in
        ' "ProductCode," produces an empty term that throws.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Splitting on spaces, tabs and line breaks with empty entries removed lets
            ' "ProductCode   DESC" yield exactly the two parts column and direction.
            Dim astrParts As String() = strTerm.Trim().Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            ' A term may hold only a column name and an optional direction; "ProductCode DESC
            ' NULLS" has three parts and is rejected as a whole.
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
                Throw New ArgumentException("Invalid sort expression: " & strOrderBy, "strOrderBy")
            End If

            ' Brackets are dropped so "[ProductCode]" and "ProductCode" compare the same, and so
            ' "[PosKitItemExclude].[ProductCode]" becomes a plain prefixed name.
            Dim strColumn As String = astrParts(0).Replace("[", "").Replace("]", "")
            ' An optional table prefix in any letter case is removed, so
            ' "poskititemexclude.ProductCode" leaves "ProductCode".
            If strColumn.StartsWith("PosKitItemExclude.", StringComparison.OrdinalIgnoreCase) Then
                strColumn = strColumn.Substring("PosKitItemExclude.".Length)
            End If

            ' The case-insensitive lookup returns the array's own spelling, so "productcode"
            ' becomes "ProductCode".
            Dim strMatch As String = Array.Find(s_astrSortColumns, Function(strName As String) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase))
            ' Any name outside s_astrSortColumns stops the build, so no SQL is produced from a
            ' term that fails this lookup.
            If strMatch Is Nothing Then
                Throw New ArgumentException("Invalid sort column: " & astrParts(0), "strOrderBy")
            End If

            ' The term is rebuilt from the array entry rather than from the caller's text, so only
            ' listed column names and the fixed keywords ASC and DESC reach the SQL.
            Dim strSortTerm As String = "[" & strMatch & "]"
            ' A term without a direction gets none, which leaves SQL Server's ascending default.
            If astrParts.Length = 2 Then
                If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) Then
                    strSortTerm = strSortTerm & " ASC"
                ElseIf String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                    strSortTerm = strSortTerm & " DESC"
                Else
                    Throw New ArgumentException("Invalid sort direction: " & astrParts(1), "strOrderBy")
                End If
            End If
            lstTerms.Add(strSortTerm)
        Next

        ' "productcode desc, PosKitItemExcludeCreated" returns "[ProductCode] DESC,
        ' [PosKitItemExcludeCreated]". A repeated column passes this check, but SQL Server rejects
        ' a column listed twice in ORDER BY, and that error reaches callers wrapped.
        Return String.Join(", ", lstTerms)
    End Function


End Class
