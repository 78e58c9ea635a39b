' Reads rows of the PosPermissions table into typed datasets or a single typed row, and every
' query selects the same four columns. The dataset and record functions open a new connection from
' g_strConnectionString on each call and dispose it when the call ends, while the DataRow
' functions run on a connection the caller supplies. Filters come from SqlParameter arrays: each
' parameter's name, without its '@', names the column it is compared with, and the conditions are
' joined by AND. The Like variants compare String values with LIKE, and the Sort variants pass the
' caller's ORDER BY text through CheckOrderBy before adding it to the SQL. Any failure other than
' a thread abort goes to TO_Trace.Exception and is rethrown inside an ApplicationException that
' keeps the original as its inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPermissions

#Region " Get DataSet procs "

    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
        ' strOrderBy is placed in the SQL text itself, not passed as a parameter, so only a
        ' comma-separated list of column names (plain or in square brackets, optionally
        ' dot-qualified), each optionally followed by ASC or DESC, is let through, e.g.
        ' "[PermissionName] DESC, PrivilegeID". Quotes, semicolons, dashes and parentheses throw.
        ' A Nothing value is not tested.
        Dim strName As String = "(?:\w+|\[[\w\s.]+\])"
        ' Each item is a name, any number of dot-joined further names, and then an optional
        ' direction, so "dbo.[PosPermissions].PrivilegeID asc" is one item.
        ' RegexOptions.IgnoreCase makes the lower-case "asc" match.
        Dim strItem As String = strName + "(?:\." + strName + ")*(?:\s+(?:ASC|DESC))?"
        ' The list as a whole is optional, so an empty string passes here, and callers then put
        ' "(SELECT NULL)" in its place. A trailing comma such as "PrivilegeID, " fails, because
        ' every comma must be followed by another item.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(?:" + strItem + "(?:\s*,\s*" + strItem + ")*)?\s*$", RegexOptions.IgnoreCase) Then
            ' This throw happens inside the caller's Try, so the caller's general Catch wraps it
            ' again. The final message reads "clsDbPosPermissions.GetDataSet: Error retrieving
            ' data from table "PosPermissions": Invalid sort order: ...".
            Throw New ApplicationException("Invalid sort order: " + strOrderBy)
        End If
    End Sub

    ''' <summary>
    ''' Returns the whole table with no WHERE clause, sorted by the caller's checked ORDER BY text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosPermissions

        ' TO_Trace is disposed when the function leaves this block, whether it returns or throws.
        Using TO_Trace As New TraceObject

            ' CheckOrderBy runs first, inside the Try, so an invalid sort string fails before any
            ' connection is opened.
            Try
                '---check the sort order---
                CheckOrderBy(strOrderBy)

                '---get the SQL---
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Each call uses its own connection. The Using block disposes it when Return
                ' leaves the nested blocks, and on any exception.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' CommandTimeout is in seconds. A query that runs longer raises a
                        ' SqlException, which the general Catch wraps.
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            ' Fill puts the rows into the dataset table named "PosPermissions" and
                            ' creates that table if the dataset has none with that name.
                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")
                            ' The dataset holds its rows after the adapter, command and connection
                            ' are disposed, so the caller can use it without a connection.
                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as it is, so it is never wrapped in an
                ' ApplicationException like other errors.
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                ' The original exception is kept as InnerException, and its message is appended
                ' after the fixed "GetDataSet" prefix. Every dataset function in this file uses
                ' that same prefix.
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns the rows whose columns equal every given parameter. With no parameters it returns
    ''' the whole table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---define the SQL command---
                Dim lspParamList As New List(Of String)
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                ' Each parameter name must start with '@'. A name without it throws before any
                ' connection is opened, and the general Catch then wraps that error.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' The parameter name is also the column name. For example, "@PrivilegeID"
                    ' gives "[PrivilegeID] = @PrivilegeID". Trim removes '@' from both ends of the
                    ' name.
                    lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next
                ' Two parameters, "@PrivilegeID" and "@PermissionName", give "WHERE [PrivilegeID]
                ' = @PrivilegeID AND [PermissionName] = @PermissionName". An empty array leaves
                ' out the WHERE clause.
                If lspParamList.Count > 0 Then strSql += " WHERE " + String.Join(" AND ", lspParamList.ToArray)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The placeholders written into the WHERE clause are resolved by name
                        ' against these same parameter objects, so each name must match its column
                        ' exactly.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Combines the equality filter of GetDataSet(ParamArray) with a checked ORDER BY. The sort
    ''' string comes first because the parameters are a ParamArray.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---check the sort order---
                CheckOrderBy(strOrderBy)

                '---define the SQL command---
                Dim lspParamList As New List(Of String)
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next
                ' The WHERE clause has to be added before the ORDER BY clause below, because SQL
                ' requires WHERE to come before ORDER BY.
                If lspParamList.Count > 0 Then strSql += " WHERE " + String.Join(" AND ", lspParamList.ToArray)
                ' An ORDER BY clause is always added. When strOrderBy is Nothing or empty,
                ' "(SELECT NULL)" keeps the SQL valid and does not fix any row order.
                strSql += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Works like GetDataSet(ParamArray), except that String values are matched as patterns instead
    ''' of by equality.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---define the SQL command---
                Dim lspParamList As New List(Of String)
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of the value. A String such as
                    ' "Refund%" for "@PermissionName" gives "[PermissionName] LIKE
                    ' @PermissionName" and matches names starting with "Refund". A Guid, a number,
                    ' Nothing or DBNull gives "=".
                    If TypeOf spParam.Value Is String Then
                        ' Under LIKE, the characters '%', '_' and '[' in the value act as
                        ' wildcards, so a value without them behaves much like an equality test.
                        lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                ' Equality and LIKE conditions can be mixed in one query, and all of them are
                ' joined with AND.
                If lspParamList.Count > 0 Then strSql += " WHERE " + String.Join(" AND ", lspParamList.ToArray)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Pattern filtering as in GetDataSetLike, plus a checked ORDER BY that is added after the
    ''' WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---check the sort order---
                CheckOrderBy(strOrderBy)

                '---define the SQL command---
                Dim lspParamList As New List(Of String)
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' As in GetDataSetLike, only String values use LIKE, and any other value type
                    ' is compared with "=".
                    If TypeOf spParam.Value Is String Then
                        lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                If lspParamList.Count > 0 Then strSql += " WHERE " + String.Join(" AND ", lspParamList.ToArray)
                ' An empty or Nothing sort again becomes "(SELECT NULL)", so the clause is always
                ' valid.
                strSql += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Looks up rows by PosPermissionID. The result has no rows when nothing matches.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidPosPermissionID As Guid) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---define the SQL command---
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        '---add the parameter---
                        scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Same lookup by PosPermissionID, followed by the checked ORDER BY text or "(SELECT NULL)".
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPosPermissionID As Guid) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---check the sort order---
                CheckOrderBy(strOrderBy)

                '---define the SQL command---
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        '---add the parameter---
                        scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

#End Region

#Region " Get Record procs "

    ''' <summary>
    ''' Runs the same query as GetDataSet(Guid) and returns the same kind of result. Only the prefix
    ''' of the wrapped error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal guidPosPermissionID As Guid) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---define the SQL command---
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        '---add the parameter---
                        scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                ' The prefix here is "GetRecord", so a traced failure shows which group of
                ' functions raised it.
                Throw New ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Builds the same equality filter as GetDataSet(ParamArray). An empty array returns every row,
    ''' not a single record.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---define the SQL command---
                Dim lspParamList As New List(Of String)
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next
                If lspParamList.Count > 0 Then strSql += " WHERE " + String.Join(" AND ", lspParamList.ToArray)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        '---add the parameter(s)---
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Uses the LIKE rule for String values, but its error messages carry the "GetRecord" prefix
    ''' and not a "Like" name.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions

        Using TO_Trace As New TraceObject

            Try
                '---define the SQL command---
                Dim lspParamList As New List(Of String)
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' Nothing and DBNull are not Strings, so those values are compared with "="
                    ' and not with LIKE.
                    If TypeOf spParam.Value Is String Then
                        lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                If lspParamList.Count > 0 Then strSql += " WHERE " + String.Join(" AND ", lspParamList.ToArray)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        '---add the parameter(s)---
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Dim dsPosPermissions As New clsDsPosPermissions

                            sdaAdapter.Fill(dsPosPermissions, "PosPermissions")

                            Return dsPosPermissions
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

        End Using

    End Function

#End Region

#Region " Get DataRow procs "

    ''' <summary>
    ''' Takes the caller's connection and neither opens nor disposes it. SqlDataAdapter.Fill opens a
    ''' closed connection for the duration of the fill and then closes it again, and it leaves an
    ''' already open connection open.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosPermissions

        Using TO_Trace As New TraceObject

            ' Declared outside the Try so the Return after End Try sees the value. It stays
            ' Nothing when the query returns no rows.
            Dim drPosPermissions As clsDrPosPermissions = Nothing

            Try
                '---get the SQL---
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtPosPermissions As New clsDtPosPermissions
                            ' Fill is given a single table here, not a dataset, and only its first
                            ' row is kept.
                            sdaAdapter.Fill(dtPosPermissions)
                            ' With no WHERE or ORDER BY, the server decides which row comes first.
                            If dtPosPermissions.Rows.Count > 0 Then drPosPermissions = dtPosPermissions.Rows(0)
                        End Using
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                ' The message has the "GetDataRow" prefix, and the original exception is kept as
                ' its inner exception.
                Throw New ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

            ' Returns the first row, or Nothing when the query returned no rows.
            Return drPosPermissions

        End Using

    End Function

    ''' <summary>
    ''' Equality-filtered form of GetDataRow on the caller's connection. When several rows match,
    ''' only the first row returned is kept.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPermissions

        Using TO_Trace As New TraceObject

            Dim drPosPermissions As clsDrPosPermissions = Nothing

            Try
                '---define the SQL command---
                Dim lspParamList As New List(Of String)
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next
                If lspParamList.Count > 0 Then strSql += " WHERE " + String.Join(" AND ", lspParamList.ToArray)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter objects are attached to this command, and their names must
                    ' match the placeholders built in the loop above.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtPosPermissions As New clsDtPosPermissions
                            sdaAdapter.Fill(dtPosPermissions)
                            ' A query with no match leaves drPosPermissions as Nothing and does
                            ' not throw.
                            If dtPosPermissions.Rows.Count > 0 Then drPosPermissions = dtPosPermissions.Rows(0)
                        End Using
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

            Return drPosPermissions

        End Using

    End Function

    ''' <summary>
    ''' LIKE-filtered form of GetDataRow, using the same rule as the other Like functions: String
    ''' values use LIKE and all other values use "=".
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPermissions

        Using TO_Trace As New TraceObject

            Dim drPosPermissions As clsDrPosPermissions = Nothing

            Try
                '---define the SQL command---
                Dim lspParamList As New List(Of String)
                Dim strSql As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' For example, "@PermissionName" with "Void%" and "@PrivilegeID" with a Guid
                    ' give "[PermissionName] LIKE @PermissionName AND [PrivilegeID] =
                    ' @PrivilegeID".
                    If TypeOf spParam.Value Is String Then
                        lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        lspParamList.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next
                If lspParamList.Count > 0 Then strSql += " WHERE " + String.Join(" AND ", lspParamList.ToArray)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtPosPermissions As New clsDtPosPermissions
                            sdaAdapter.Fill(dtPosPermissions)
                            ' Only the first matching row is returned, and any other matches are
                            ' dropped.
                            If dtPosPermissions.Rows.Count > 0 Then drPosPermissions = dtPosPermissions.Rows(0)
                        End Using
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                TO_Trace.Exception(ex)
                Throw

            Catch exp As Exception
                TO_Trace.Exception(exp)
                ' Like the other DataRow functions, this one uses the "GetDataRow" prefix, so the
                ' message does not say that the LIKE form failed.
                Throw New ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions"": " + exp.Message, exp)

            End Try

            Return drPosPermissions

        End Using

    End Function

#End Region

End Class
