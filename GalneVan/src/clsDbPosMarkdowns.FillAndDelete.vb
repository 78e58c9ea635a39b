' Reads, deletes and filters rows of the PosMarkdowns table through ADO.NET SqlClient, all as
' shared members of clsDbPosMarkdowns. The Param* factories build SqlParameter objects whose names
' are column names with a leading '@'. The Fill, FillLike and Delete overloads turn each such
' parameter back into a "[column] = @column" (or LIKE) condition and join them with AND, so
' callers filter just by passing parameters. Fill variants load rows into a DataSet table named
' "PosMarkdowns", which the Lookup functions can then filter in memory with DataTable.Select. Each
' method traces exceptions through a modPerformance.TraceObject and rethrows other failures as
' ApplicationException with the original kept as the inner exception.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbPosMarkdowns

    ' ===========================================================================
    '   FILL
    ' ===========================================================================
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        ' Loads the rows matching all supplied parameters into dsDataSet; with no parameters the
        ' WHERE clause is omitted and the whole table is read. The connection and transaction are
        ' the caller's; SqlDataAdapter.Fill opens a closed connection itself and closes it
        ' afterwards.
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String
                Dim aList As New List(Of String)
                Dim sqlParam As SqlParameter

                strSqlText = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                ' Each parameter name doubles as the column name: "@POSMarkdownType" yields
                ' "[POSMarkdownType] = @POSMarkdownType", so only parameters named after real
                ' columns produce valid SQL.
                For Each sqlParam In aspParams
                    ' This throw is inside the Try, so the caller receives it wrapped in a second
                    ' ApplicationException by the general catch below.
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, leaving the bare column name to
                    ' put in brackets.
                    aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    ' Two parameters give, for example, " WHERE [POSMarkdownType] =
                    ' @POSMarkdownType AND [POSMarkdownEnabled] = @POSMarkdownEnabled".
                    strSqlText &= " WHERE " & String.Join(" AND ", aList.ToArray())
                End If

                ' When stTransaction is given, SqlClient requires it to belong to scConnection,
                ' and the read then sees that transaction's uncommitted changes.
                Using cmSqlCommand As New SqlCommand(strSqlText, scConnection, stTransaction)
                    ' Sixty seconds replaces the SqlCommand default of thirty.
                    cmSqlCommand.CommandTimeout = 60
                    ' The same parameter objects that produced the condition text supply the
                    ' values, so the names in the text and in the collection always agree.
                    cmSqlCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmSqlCommand)
                        ' Rows are added to the "PosMarkdowns" table of the DataSet, which is
                        ' created if absent; existing rows remain, and if the table has a primary
                        ' key, incoming rows with a matching key overwrite the existing rows
                        ' instead of being duplicated.
                        daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged rather than wrapped, so callers
                ' still see a ThreadAbortException.
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' Any other failure becomes an ApplicationException naming the method and table,
                ' with the original exception kept as InnerException.
                Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Runs the same parameter-built query as Fill and adds an ORDER BY clause.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String
                Dim aList As New List(Of String)
                Dim sqlParam As SqlParameter

                strSqlText = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSqlText &= " WHERE " & String.Join(" AND ", aList.ToArray())
                End If

                ' strOrderBy is inserted into the SQL text verbatim and is not parameterized. It
                ' must be a valid ORDER BY list such as "[POSMarkdownName] DESC".
                strSqlText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' When strOrderBy is Nothing or empty, "(SELECT NULL)" fills the always-appended
                ' ORDER BY with a constant, which keeps the SQL valid while imposing no particular
                ' row order.
                Using cmSqlCommand As New SqlCommand(strSqlText, scConnection, stTransaction)
                    cmSqlCommand.CommandTimeout = 60
                    cmSqlCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmSqlCommand)
                        daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Works like Fill, except that String-valued parameters are compared with LIKE, so any
    ''' wildcards in their values take effect. Values of other types still use =.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String
                Dim aList As New List(Of String)
                Dim sqlParam As SqlParameter

                strSqlText = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' The branch depends on the runtime type of Value, not on SqlDbType. A
                    ' parameter from ParamPOSMarkdownName yields "[POSMarkdownName] LIKE
                    ' @POSMarkdownName"; for a contains-search, pair it with
                    ' LikeParamPOSMarkdownName.
                    If TypeOf (sqlParam.Value) Is String Then
                        aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        ' Numeric, Boolean and DBNull values are not Strings, so they take this
                        ' equality branch.
                        aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    strSqlText &= " WHERE " & String.Join(" AND ", aList.ToArray())
                End If

                Using cmSqlCommand As New SqlCommand(strSqlText, scConnection, stTransaction)
                    cmSqlCommand.CommandTimeout = 60
                    cmSqlCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmSqlCommand)
                        daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Combines FillLike's LIKE conditions with FillSort's ORDER BY handling, including the
    ''' "(SELECT NULL)" default when no sort is given.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String
                Dim aList As New List(Of String)
                Dim sqlParam As SqlParameter

                strSqlText = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    If TypeOf (sqlParam.Value) Is String Then
                        aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    strSqlText &= " WHERE " & String.Join(" AND ", aList.ToArray())
                End If

                ' strOrderBy is inserted into the SQL text verbatim and is not parameterized. It
                ' must be a valid ORDER BY list.
                strSqlText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmSqlCommand As New SqlCommand(strSqlText, scConnection, stTransaction)
                    cmSqlCommand.CommandTimeout = 60
                    cmSqlCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmSqlCommand)
                        daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Loads only the rows whose key equals intPOSMarkdownID; the key is bound as a parameter
    ''' rather than concatenated into the text.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, intPOSMarkdownID As Integer)
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String

                strSqlText = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

                Using cmCommand As New SqlCommand(strSqlText, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.Int from the Integer argument.
                    cmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

                    Using adpDataAdapter As New SqlDataAdapter(cmCommand)
                        ' If no row has that ID, no rows are added and no error is raised.
                        adpDataAdapter.Fill(dsDataSet, "PosMarkdowns")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ===========================================================================
    '   DELETE (convenience)
    ' ===========================================================================
    Friend Shared Sub Delete(intPOSMarkdownID As Integer)
        ' Deletes by key on a private connection built from g_strConnectionString, so the delete
        ' commits on its own and cannot join a caller's transaction.
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String

                strSqlText = "DELETE FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection must be opened explicitly here because ExecuteNonQuery,
                    ' unlike SqlDataAdapter.Fill, does not open it.
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSqlText, scConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
                        ' The affected-row count is discarded, so deleting an ID that does not
                        ' exist completes without error.
                        cmCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Delete: Error deleting data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Deletes every row matching all parameters, using its own connection; with no parameters no
    ''' WHERE is added and the statement removes every row in the table.
    ''' </summary>
    Friend Shared Sub Delete(ParamArray aspParams() As SqlParameter)
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String
                Dim aList As New List(Of String)
                Dim sqlParam As SqlParameter

                strSqlText = "DELETE FROM [PosMarkdowns]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The names are checked only after the connection is open, so a bad name
                    ' leaves through End Using, which closes the connection before the wrapping
                    ' catch runs.
                    scConnection.Open()

                    For Each sqlParam In aspParams
                        If Not sqlParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                        End If
                        ' For example, "@POSMarkdownEnabled" becomes "[POSMarkdownEnabled] =
                        ' @POSMarkdownEnabled", with its value supplied from the same parameter.
                        aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                    Next

                    If aList.Count > 0 Then
                        strSqlText &= " WHERE " & String.Join(" AND ", aList.ToArray())
                    End If

                    Using cmSqlCommand As New SqlCommand(strSqlText, scConnection)
                        cmSqlCommand.CommandTimeout = 60
                        cmSqlCommand.Parameters.AddRange(aspParams)
                        cmSqlCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Delete: Error deleting data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ===========================================================================
    '   DELETE
    ' ===========================================================================
    Friend Shared Sub Delete(scConnection As SqlConnection, intPOSMarkdownID As Integer)
        ' Uses the caller's connection, which must already be open. No transaction is attached, so
        ' SqlClient rejects the command if the connection has a pending local transaction.
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String

                strSqlText = "DELETE FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

                Using cmCommand As New SqlCommand(strSqlText, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
                    ' As in the other overloads, the number of deleted rows is not checked.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Delete: Error deleting data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        ' Builds its conditions on the caller's open connection without a transaction; an empty
        ' parameter list deletes all rows.
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String
                Dim aList As New List(Of String)
                Dim sqlParam As SqlParameter

                strSqlText = "DELETE FROM [PosMarkdowns]"

                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSqlText &= " WHERE " & String.Join(" AND ", aList.ToArray())
                End If

                Using cmSqlCommand As New SqlCommand(strSqlText, scConnection)
                    cmSqlCommand.CommandTimeout = 60
                    cmSqlCommand.Parameters.AddRange(aspParams)
                    cmSqlCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Delete: Error deleting data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, intPOSMarkdownID As Integer)
        ' Runs inside the caller's transaction, so the delete is undone if the caller rolls back;
        ' stTransaction must belong to scConnection.
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String

                strSqlText = "DELETE FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

                Using cmCommand As New SqlCommand(strSqlText, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Delete: Error deleting data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        ' Applies the condition-built delete within the caller's transaction; as elsewhere, no
        ' parameters means no WHERE clause.
        Using oTrace As New modPerformance.TraceObject
            Try
                Dim strSqlText As String
                Dim aList As New List(Of String)
                Dim sqlParam As SqlParameter

                strSqlText = "DELETE FROM [PosMarkdowns]"

                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    aList.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSqlText &= " WHERE " & String.Join(" AND ", aList.ToArray())
                End If

                Using cmSqlCommand As New SqlCommand(strSqlText, scConnection, stTransaction)
                    cmSqlCommand.CommandTimeout = 60
                    cmSqlCommand.Parameters.AddRange(aspParams)
                    cmSqlCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.Delete: Error deleting data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ===========================================================================
    '   LOOKUP DATATABLE
    ' ===========================================================================
    Friend Shared Function LookupDataRowFromTable(dtTable As clsDtPosMarkdowns, ParamArray aspParams() As SqlParameter) As clsDrPosMarkdowns
        ' Filters an already loaded clsDtPosMarkdowns in memory and returns its first matching
        ' row, or Nothing if none match; no database access takes place.
        Using oTrace As New modPerformance.TraceObject
            Dim aList As New List(Of String)
            Try
                Dim sqlParam As SqlParameter
                Dim drFilteredRows() As clsDrPosMarkdowns

                ' Each parameter becomes a DataTable.Select expression rather than SQL. Values are
                ' written into the text as literals, and the column name is the parameter name
                ' without '@' and without brackets.
                For Each sqlParam In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    If TypeOf (sqlParam.Value) Is String Then
                        ' Single quotes are doubled to stay inside the literal, so O'Brien gives
                        ' POSMarkdownName = 'O''Brien'.
                        aList.Add(sqlParam.ParameterName.Substring(1) & " = '" & CType(sqlParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf (sqlParam.Value) Is Boolean Then
                        ' Concatenating a Boolean yields "True" or "False", which the filter
                        ' syntax reads as Boolean literals.
                        aList.Add(sqlParam.ParameterName.Substring(1) & " = " & CBool(sqlParam.Value))
                    ElseIf TypeOf (sqlParam.Value) Is DateTime Then
                        ' Dates use the #...# literal with an invariant month/day/year pattern and
                        ' seven fractional-second digits, so the filter does not depend on the
                        ' thread's culture.
                        aList.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sqlParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sqlParam.Value))
                    ElseIf IsNumeric(sqlParam.Value) Then
                        ' String values were already handled above, so this branch formats numbers
                        ' with the invariant culture; 12.5 is written as "POSMarkdownAmount =
                        ' 12.5" with a period whatever the current culture.
                        aList.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, sqlParam.ParameterName.Substring(1) & " = {0}", sqlParam.Value))
                    ElseIf TypeOf (sqlParam.Value) Is Guid Then
                        ' A Guid is written as its string form in single quotes.
                        aList.Add(sqlParam.ParameterName.Substring(1) & " = '" & sqlParam.Value.ToString() & "'")
                    Else
                        ' Any other type, including DBNull, is rejected, so a null value cannot be
                        ' searched for here.
                        Throw New ApplicationException("Cannot select by data type '" & sqlParam.Value.GetType().ToString() & "' on field [" & sqlParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters the joined filter is empty and Select returns all rows. The
                ' cast needs the returned array to hold clsDrPosMarkdowns rows; a mismatch raises
                ' InvalidCastException, which the general catch wraps.
                drFilteredRows = CType(dtTable.Select(String.Join(" AND ", aList.ToArray())), clsDrPosMarkdowns())
                If drFilteredRows Is Nothing OrElse drFilteredRows.Length = 0 Then
                    Return Nothing
                End If
                ' When several rows match, only the first in the order Select returns is given
                ' back.
                Return drFilteredRows(0)
            Catch ex As System.Threading.ThreadAbortException
                ' Unlike in the database methods, a thread abort here is rethrown without being
                ' traced.
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.LookupDataRowFromTable: Error filtering data in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtPosMarkdowns, ParamArray aspParams() As SqlParameter) As clsDtPosMarkdowns
        ' Uses the same filter building as LookupDataRowFromTable, but copies every matching row
        ' into a new clsDtPosMarkdowns and leaves the source table unchanged.
        Using oTrace As New modPerformance.TraceObject
            Dim aList As New List(Of String)
            Dim p As SqlParameter
            Dim rFilteredRows() As clsDrPosMarkdowns
            Dim r As clsDrPosMarkdowns
            Dim tNewDataTable As clsDtPosMarkdowns

            Try
                ' The table is created before filtering, so when no rows match the caller gets an
                ' empty table rather than Nothing.
                tNewDataTable = New clsDtPosMarkdowns

                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    If TypeOf (p.Value) Is String Then
                        aList.Add(p.ParameterName.Substring(1) & " = '" & CType(p.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf (p.Value) Is Boolean Then
                        aList.Add(p.ParameterName.Substring(1) & " = " & CBool(p.Value))
                    ElseIf TypeOf (p.Value) Is DateTime Then
                        aList.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, p.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", p.Value))
                    ElseIf IsNumeric(p.Value) Then
                        aList.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, p.ParameterName.Substring(1) & " = {0}", p.Value))
                    ElseIf TypeOf (p.Value) Is Guid Then
                        aList.Add(p.ParameterName.Substring(1) & " = '" & p.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & p.Value.GetType().ToString() & "' on field [" & p.ParameterName.Substring(1) & "]")
                    End If
                Next

                rFilteredRows = CType(dtTable.Select(String.Join(" AND ", aList.ToArray())), clsDrPosMarkdowns())
                If rFilteredRows IsNot Nothing Then
                    For Each r In rFilteredRows
                        ' ImportRow copies each row's current and original values together with
                        ' its RowState, so a modified row stays modified in the copy.
                        tNewDataTable.ImportRow(r)
                    Next
                End If
            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.LookupDataTableFromTable: Error filtering data in table ""PosMarkdowns"": " & ex.Message, ex)
            End Try

            ' This return is reached only when the Try finished without an exception.
            Return tNewDataTable
        End Using
    End Function

    ' ===========================================================================
    '   SQL PARAMETERS
    ' ===========================================================================
    Friend Shared Function ParamPOSMarkdownID(intPOSMarkdownID As Integer) As SqlParameter
        ' Each factory names its parameter after the matching column, which the condition builders
        ' above rely on. Setting SqlDbType explicitly avoids relying on type inference.
        Return New SqlParameter With {.ParameterName = "@POSMarkdownID", .SqlDbType = SqlDbType.Int, .Value = intPOSMarkdownID}
    End Function
    Friend Shared Function ParamPOSMarkdownName(strPOSMarkdownName As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@POSMarkdownName", .SqlDbType = SqlDbType.NVarChar, .Value = strPOSMarkdownName}
    End Function
    Friend Shared Function LikeParamPOSMarkdownName(strPOSMarkdownName As String) As SqlParameter
        ' Builds a contains-pattern for FillLike. The "[" is escaped first, so the brackets added
        ' for % and _ are not escaped again; "10%_off" becomes "%10[%][_]off%". Passing Nothing
        ' fails at Replace with a NullReferenceException.
        Return New SqlParameter With {.ParameterName = "@POSMarkdownName", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strPOSMarkdownName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function
    Friend Shared Function ParamPOSMarkdownType(intPOSMarkdownType As Integer) As SqlParameter
        ' Integer values bind as SqlDbType.Int, and FillLike compares them with =.
        Return New SqlParameter With {.ParameterName = "@POSMarkdownType", .SqlDbType = SqlDbType.Int, .Value = intPOSMarkdownType}
    End Function
    Friend Shared Function ParamPOSMarkdownAmount(decPOSMarkdownAmount As Decimal) As SqlParameter
        ' The value is sent as SqlDbType.Decimal and compared with = in every builder.
        Return New SqlParameter With {.ParameterName = "@POSMarkdownAmount", .SqlDbType = SqlDbType.Decimal, .Value = decPOSMarkdownAmount}
    End Function
    Friend Shared Function ParamPOSMarkdownEnabled(blnPOSMarkdownEnabled As Boolean) As SqlParameter
        ' SqlDbType.Bit sends True as 1 and False as 0.
        Return New SqlParameter With {.ParameterName = "@POSMarkdownEnabled", .SqlDbType = SqlDbType.Bit, .Value = blnPOSMarkdownEnabled}
    End Function

End Class
