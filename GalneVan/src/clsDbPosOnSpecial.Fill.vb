' Loads rows of the PosOnSpecial table into a table named PosOnSpecial in the caller's DataSet,
' through overloads that differ in filter, sort and connection source. Every overload selects the
' same seven columns. It may then add a WHERE clause, either built from named SqlParameters
' (equality, or LIKE for string values in the Like variants) or fixed to an ID. It may also add an
' ORDER BY whose text CheckOrderByClause must accept first. Overloads without a connection
' argument open and close their own connection from g_strConnectionString, while the others run on
' the caller's connection, and one of them also in the caller's transaction. Each overload reports
' exceptions to a TraceObject, rethrows thread aborts unchanged and wraps anything else in an
' ApplicationException that keeps the original as InnerException.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Valtatia


Partial Public NotInheritable Class clsDbPosOnSpecial

    ''' <summary>
    ''' Loads every row of the table, ordered by strOrderBy, on a connection opened just for this
    ''' call. An unacceptable sort clause surfaces as an ApplicationException that wraps the one
    ''' thrown by CheckOrderByClause.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' The trace object spans the whole call, so the Exception calls in both handlers run
        ' before it is disposed.
        Using oTrace As New modPerformance.TraceObject

            Try
                ' The sort text is spliced into the SQL as text because ORDER BY cannot take
                ' column names from parameters. CheckOrderByClause throws before any connection is
                ' opened if the text is not a list of known columns; accepted text such as
                ' "DateStart DESC, ID" is kept verbatim.
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial] " _
                            & "ORDER BY " & CheckOrderByClause(strOrderBy)

                ' A fresh connection from the shared connection string. Using closes it even when
                ' Fill throws, so the explicit Close below only matters on the normal path.
                Using cnDataConnection As New SqlConnection(g_strConnectionString)

                    cnDataConnection.Open()

                    Using cmdDataCommand As New SqlCommand(strSQL, cnDataConnection)
                        ' Sixty seconds, twice the SqlCommand default of 30, before the query is
                        ' cancelled with a SqlException that the general handler wraps.
                        cmdDataCommand.CommandTimeout = 60

                        Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                            ' Fill creates the PosOnSpecial table in the DataSet if it is absent.
                            ' Otherwise it appends rows, or refreshes rows with matching key
                            ' values when the table has a primary key, so callers wanting only
                            ' this result must clear the table first.
                            oAdapter.Fill(dsDataSet, "PosOnSpecial")
                        End Using
                    End Using

                    ' Returns the connection to the pool on success, before the Using block
                    ' disposes it.
                    cnDataConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown with Throw so the original type and stack
                ' trace reach the caller. This handler must stay ahead of the general Exception
                ' handler, which would otherwise catch the abort first.
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Every other failure, including a rejected sort clause or a server error, becomes
                ' an ApplicationException carrying the original message and keeping the original
                ' exception as InnerException.
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                Dim oParam As SqlParameter
                Dim oParamConditions As New List(Of String)

                ' Loop round generating conditions for each parameter
                For Each oParam In aspParams
                    ' A name without the leading @ would not be a parameter placeholder in the
                    ' SQL, so it is refused before any connection work is done. One bad name
                    ' aborts the whole call.
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' Trim strips @ from both ends, so "@DateEnd" names the column [DateEnd]. The
                    ' name is not checked against the table's columns, so an unknown name fails at
                    ' the server and is wrapped by the general handler.
                    oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next
                ' Without this check, an empty ParamArray would leave a bare WHERE and produce
                ' invalid SQL.
                If oParamConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(oParamConditions.ToArray, " AND ")
                End If

                Using cnDataConnection As New SqlConnection(g_strConnectionString)

                    cnDataConnection.Open()

                    Using cmdDataCommand As New SqlCommand(strSQL, cnDataConnection)
                        cmdDataCommand.CommandTimeout = 60
                        ' The caller's parameter objects are attached directly, not copied. A
                        ' SqlParameter can belong to only one command's collection, so each call
                        ' needs parameter objects that are not already in another command. A
                        ' DBNull value yields "= NULL", which under SQL Server's default null
                        ' handling matches no rows.
                        cmdDataCommand.Parameters.AddRange(aspParams)

                        Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                            oAdapter.Fill(dsDataSet, "PosOnSpecial")
                        End Using
                    End Using

                    cnDataConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Combines the equality filter of the parameter Fill with the checked sort of FillSort, on a
    ''' connection opened for this call.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                Dim oParam As SqlParameter
                Dim oParamConditions As New List(Of String)

                ' Loop round generating conditions for each parameter
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next
                If oParamConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(oParamConditions.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE in SQL, so this append stays after the condition
                ' join. Because it runs after the parameter loop, a bad parameter name is reported
                ' before a bad sort clause.
                strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                Using cnDataConnection As New SqlConnection(g_strConnectionString)

                    cnDataConnection.Open()

                    Using cmdDataCommand As New SqlCommand(strSQL, cnDataConnection)
                        cmdDataCommand.CommandTimeout = 60
                        ' The placeholders written into the WHERE clause are exactly these
                        ' parameters' names, so each placeholder has a value when the command
                        ' executes.
                        cmdDataCommand.Parameters.AddRange(aspParams)

                        Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                            oAdapter.Fill(dsDataSet, "PosOnSpecial")
                        End Using
                    End Using

                    cnDataConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Works like the parameter Fill, except that a parameter whose Value is a String is compared
    ''' with LIKE. The caller therefore supplies any % or _ wildcards inside the value.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                Dim oParam As SqlParameter
                Dim oParamConditions As New List(Of String)

                ' Loop round generating conditions for each parameter
                For Each oParam In aspParams
                    ' The prefix check runs for each parameter before its condition is built, so
                    ' no connection is opened when any name lacks the @.
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on SqlDbType. For
                    ' example, @ProductCode = "AB%" and @Enabled = True give WHERE [ProductCode]
                    ' LIKE @ProductCode AND [Enabled] = @Enabled.
                    If TypeOf oParam.Value Is String Then
                        ' Without wildcards, LIKE matches the whole value, so "AB" does not find
                        ' "ABC".
                        oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        ' Non-string values, including DBNull and Nothing, still use equality.
                        oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next
                If oParamConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(oParamConditions.ToArray, " AND ")
                End If

                Using cnDataConnection As New SqlConnection(g_strConnectionString)

                    cnDataConnection.Open()

                    Using cmdDataCommand As New SqlCommand(strSQL, cnDataConnection)
                        cmdDataCommand.CommandTimeout = 60
                        cmdDataCommand.Parameters.AddRange(aspParams)

                        Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                            oAdapter.Fill(dsDataSet, "PosOnSpecial")
                        End Using
                    End Using

                    cnDataConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Applies FillLike's mixed LIKE and equality filter and then the checked ORDER BY, on a
    ''' connection opened for this call.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                Dim oParam As SqlParameter
                Dim oParamConditions As New List(Of String)

                ' Loop round generating conditions for each parameter
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    If TypeOf oParam.Value Is String Then
                        oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next
                If oParamConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(oParamConditions.ToArray, " AND ")
                End If
                ' Appended after the WHERE clause, in the same order as in the other sorted
                ' parameter overloads.
                strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                Using cnDataConnection As New SqlConnection(g_strConnectionString)

                    cnDataConnection.Open()

                    Using cmdDataCommand As New SqlCommand(strSQL, cnDataConnection)
                        cmdDataCommand.CommandTimeout = 60
                        cmdDataCommand.Parameters.AddRange(aspParams)

                        Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                            oAdapter.Fill(dsDataSet, "PosOnSpecial")
                        End Using
                    End Using

                    cnDataConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intID As Integer)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial] " _
                            & "WHERE [ID] = @ID"

                Using cnDataConnection As New SqlConnection(g_strConnectionString)

                    cnDataConnection.Open()

                    Using cmdDataCommand As New SqlCommand(strSQL, cnDataConnection)
                        cmdDataCommand.CommandTimeout = 60
                        ' AddWithValue infers SqlDbType.Int from the Integer argument, matching
                        ' the @ID placeholder in the fixed SQL.
                        cmdDataCommand.Parameters.AddWithValue("@ID", intID)

                        Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                            oAdapter.Fill(dsDataSet, "PosOnSpecial")
                        End Using
                    End Using

                    cnDataConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Uses the same ID filter as the Integer Fill overload, with a checked ORDER BY after the
    ''' WHERE clause. Sorting changes the result only when more than one row carries that ID.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intID As Integer)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial] " _
                            & "WHERE [ID] = @ID " _
                            & "ORDER BY " & CheckOrderByClause(strOrderBy)

                Using cnDataConnection As New SqlConnection(g_strConnectionString)

                    cnDataConnection.Open()

                    Using cmdDataCommand As New SqlCommand(strSQL, cnDataConnection)
                        cmdDataCommand.CommandTimeout = 60
                        cmdDataCommand.Parameters.AddWithValue("@ID", intID)

                        Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                            oAdapter.Fill(dsDataSet, "PosOnSpecial")
                        End Using
                    End Using

                    cnDataConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Loads the whole table, unsorted, on a connection the caller owns, and neither opens, closes
    ''' nor disposes it here. SqlDataAdapter.Fill opens a closed connection for the duration of the
    ''' fill and closes it again, and it leaves an already open connection open.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                ' Only the command is disposed here. No transaction is assigned, so SqlClient
                ' refuses to run the command on a connection with a pending local transaction, and
                ' that error is wrapped below.
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection)
                    cmdDataCommand.CommandTimeout = 60

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Caller-connection counterpart of the unfiltered FillSort. The sort text is validated while
    ''' the SQL is built, before the command is created.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial] " _
                            & "ORDER BY " & CheckOrderByClause(strOrderBy)
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection)
                    cmdDataCommand.CommandTimeout = 60

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Equality filter on the caller's connection. Overload resolution sends a SqlConnection
    ''' followed by SqlParameter arguments here, while an Integer after the connection selects the
    ''' ID overload.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                Dim oParam As SqlParameter
                Dim oParamConditions As New List(Of String)

                ' Loop round generating conditions for each parameter
                For Each oParam In aspParams
                    ' As in the self-connecting overloads, a missing @ aborts the call before the
                    ' command touches the caller's connection.
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next
                If oParamConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(oParamConditions.ToArray, " AND ")
                End If
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection)
                    cmdDataCommand.CommandTimeout = 60
                    ' The parameters stay attached to this command's collection after the call, so
                    ' reusing the same objects with another command fails.
                    cmdDataCommand.Parameters.AddRange(aspParams)

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Builds the WHERE clause from the parameters, then adds the checked ORDER BY, and runs the
    ''' query on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                Dim oParam As SqlParameter
                Dim oParamConditions As New List(Of String)

                ' Loop round generating conditions for each parameter
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next
                If oParamConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(oParamConditions.ToArray, " AND ")
                End If
                ' Must stay after the condition join, because SQL requires ORDER BY to follow
                ' WHERE.
                strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection)
                    cmdDataCommand.CommandTimeout = 60
                    cmdDataCommand.Parameters.AddRange(aspParams)

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Uses LIKE for string values and equality for everything else, on the caller's connection,
    ''' which is left open or closed as it was.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                Dim oParam As SqlParameter
                Dim oParamConditions As New List(Of String)

                ' Loop round generating conditions for each parameter
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' Chosen by the runtime type of Value, as in FillLike, so the caller controls
                    ' matching through the wildcards in string values.
                    If TypeOf oParam.Value Is String Then
                        oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next
                If oParamConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(oParamConditions.ToArray, " AND ")
                End If
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection)
                    cmdDataCommand.CommandTimeout = 60
                    cmdDataCommand.Parameters.AddRange(aspParams)

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Combines the mixed LIKE and equality filter with the checked sort on the caller's
    ''' connection. Validation of both the parameter names and the sort text happens before the
    ''' command is created.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                Dim oParam As SqlParameter
                Dim oParamConditions As New List(Of String)

                ' Loop round generating conditions for each parameter
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    If TypeOf oParam.Value Is String Then
                        oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        oParamConditions.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next
                If oParamConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(oParamConditions.ToArray, " AND ")
                End If
                ' A rejected clause throws here, before the caller's connection is used.
                strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection)
                    cmdDataCommand.CommandTimeout = 60
                    cmdDataCommand.Parameters.AddRange(aspParams)

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Loads rows with the given ID on the caller's connection. Like the other connection
    ''' overloads, it does not open or close that connection itself.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intID As Integer)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial] " _
                            & "WHERE [ID] = @ID"
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection)
                    cmdDataCommand.CommandTimeout = 60
                    ' Int is inferred from intID, the same as in the self-connecting ID overload.
                    cmdDataCommand.Parameters.AddWithValue("@ID", intID)

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' ID filter plus checked sort, run on the caller's connection. The ORDER BY text is validated
    ''' while the SQL string is built.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intID As Integer)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial] " _
                            & "WHERE [ID] = @ID " _
                            & "ORDER BY " & CheckOrderByClause(strOrderBy)
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection)
                    cmdDataCommand.CommandTimeout = 60
                    cmdDataCommand.Parameters.AddWithValue("@ID", intID)

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Loads the whole table inside the caller's transaction, so it sees that transaction's
    ''' uncommitted changes. It can run on a connection that has a pending local transaction, where
    ''' SqlClient requires the command's Transaction to be set.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Using oTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "SELECT " _
                            & "[ID], " _
                            & "[ProductCode], " _
                            & "[DateStart], " _
                            & "[DateEnd], " _
                            & "[PriceIncTax], " _
                            & "[Enabled], " _
                            & "[IsDeleted] " _
                            & "FROM [PosOnSpecial]"
                ' The transaction must belong to scConnection; otherwise SqlClient throws and the
                ' general handler wraps the error.
                Using cmdDataCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdDataCommand.CommandTimeout = 60

                    Using oAdapter As New SqlDataAdapter(cmdDataCommand)
                        oAdapter.Fill(dsDataSet, "PosOnSpecial")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' Accepts only sort clauses made of this table's columns, each optionally followed by ASC or DESC
    Private Shared Function CheckOrderByClause(ByVal strOrderBy As String) As String
        ' Nothing is rejected here because Split below needs a string. The message then shows only
        ' its prefix.
        If strOrderBy Is Nothing Then
            Throw New ApplicationException("Invalid sort clause: " & strOrderBy)
        End If
        ' The allowed names are the seven columns the SELECT lists. A column added to the SELECT
        ' but not to this list cannot be used for sorting.
        Dim astrColumns() As String = {"ID", "ProductCode", "DateStart", "DateEnd", "PriceIncTax", "Enabled", "IsDeleted"}
        ' Each term may have an optional PosOnSpecial. or [PosOnSpecial]. prefix, a bare or
        ' bracketed name of word characters, an optional ASC or DESC, and surrounding whitespace.
        ' IgnoreCase lets "desc" through. Semicolons, parentheses, expressions or spaces inside
        ' brackets fail the match.
        Dim rxTerm As New Regex("^\s*(?:(?:\[PosOnSpecial\]|PosOnSpecial)\.)?(?:\[(?<col>\w+)\]|(?<col>\w+))(?:\s+(?:ASC|DESC))?\s*$", RegexOptions.IgnoreCase)
        ' Each comma-separated term is checked on its own. For example, "ProductCode, [DateStart]
        ' DESC" gives "ProductCode" and " [DateStart] DESC", and both are accepted. An empty
        ' string or a trailing comma yields an empty term, which the pattern rejects.
        For Each strTerm As String In strOrderBy.Split(","c)
            Dim mTerm As Match = rxTerm.Match(strTerm)
            If Not mTerm.Success Then
                Throw New ApplicationException("Invalid sort clause: " & strOrderBy)
            End If
            ' Both alternatives in the pattern use the group name col, so this holds the column
            ' name whether or not it was bracketed.
            Dim strColumn As String = mTerm.Groups("col").Value
            ' A term can match the pattern and still name an unknown column. For example, "Price
            ' ASC" is refused here. The comparison ignores case, so "productcode" passes.
            If Not Array.Exists(astrColumns, Function(c) String.Equals(c, strColumn, StringComparison.OrdinalIgnoreCase)) Then
                Throw New ApplicationException("Invalid sort clause: " & strOrderBy)
            End If
        Next
        ' The original text is returned rather than a rebuilt clause, so accepted input reaches
        ' the SQL with its own spacing, case and brackets.
        Return strOrderBy
    End Function

End Class
