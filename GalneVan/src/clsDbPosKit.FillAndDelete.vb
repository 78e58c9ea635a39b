' Reads rows of the PosKit table into a DataSet and deletes rows from it, building each SQL
' statement from a fixed column list plus an optional WHERE and ORDER BY. Filtered overloads turn
' each SqlParameter's name, minus its leading "@", into a column name and bind the same parameter
' object, so parameter names must match column names. Fill overloads run on a caller-supplied
' connection and transaction. Delete overloads either open their own connection from
' g_strConnectionString or use the caller's connection, with or without a transaction.
' LookupDataRowFromTable searches an already-filled typed table in memory rather than the
' database.
Option Explicit On
Option Strict On
Imports Valtatia.PosSync
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKit

    ''' <summary>
    ''' Loads every PosKit row, unfiltered and unordered, into the DataSet table named "PosKit"
    ''' using the caller's connection and transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using oTrace As TraceObject = New TraceObject()

            Try

                ' All fifteen columns are listed by name, so a column added to the table is not
                ' loaded until it is added here and to every other SELECT in this class.
                Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"
                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Allows sixty seconds before the command times out, instead of the SqlCommand
                    ' default of thirty.
                    oSqlCommand.CommandTimeout = 60
                    Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
                        ' The adapter adds the rows to the table "PosKit" in the DataSet, creating
                        ' that table if it does not exist yet. The adapter opens a closed
                        ' connection and returns it to its earlier state, but a transaction needs
                        ' an already open connection that it belongs to.
                        oSqlDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                ' A thread abort is traced and then rethrown unchanged, so callers see the abort
                ' itself rather than the ApplicationException wrapper used below.
                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                ' Every other failure is traced and then rethrown as an ApplicationException that
                ' keeps the original exception as its inner exception, with the table name added
                ' to the message.
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Works the same way as the unfiltered Fill, but appends an ORDER BY clause built from
    ''' strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using oTrace As TraceObject = New TraceObject()

            Try

                ' strOrderBy is pasted in as raw SQL text, so it must be a valid T-SQL order list,
                ' for example "[PosKitSortOrder], [PosKitDescription] DESC". When it is Nothing or
                ' empty, ORDER BY (SELECT NULL) keeps the statement valid without imposing any
                ' order.
                Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    oSqlCommand.CommandTimeout = 60
                    Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
                        oSqlDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Loads only the rows whose columns equal all of the given parameter values, combined with
    ''' AND, using the caller's connection and transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String
                Dim oParam As SqlParameter
                Dim arrWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                For Each oParam In aspParams
                    ' Names are checked before any SQL is built, so one name without a leading "@"
                    ' aborts the whole call. That exception is then wrapped by the catch below.
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' A parameter named "@ProductCode" adds "[ProductCode] = @ProductCode". The
                    ' parameter's name is therefore the column it filters on.
                    arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next

                ' With no parameters, the list is empty and no WHERE is added, so this overload
                ' returns every row, just like the first Fill.
                If arrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arrWhere.ToArray(), " AND ")
                End If

                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    oSqlCommand.CommandTimeout = 60
                    ' The same parameter objects named in the WHERE clause are attached here,
                    ' which ties each placeholder to its value.
                    oSqlCommand.Parameters.AddRange(aspParams)
                    Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
                        oSqlDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Combines the equality filter of the parameter-array Fill with the ordering rules of
    ''' FillSort.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String
                Dim oParam As SqlParameter
                Dim arrWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next

                If arrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arrWhere.ToArray(), " AND ")
                End If

                ' ORDER BY is appended after the WHERE clause, as SQL syntax requires. An empty
                ' strOrderBy again falls back to (SELECT NULL).
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    oSqlCommand.CommandTimeout = 60
                    oSqlCommand.Parameters.AddRange(aspParams)
                    Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
                        oSqlDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Works like the parameter-array Fill, except that string-valued parameters are matched with
    ''' LIKE instead of =.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String
                Dim oParam As SqlParameter
                Dim arrWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' Only the value's runtime type decides the operator. "@PosKitDescription"
                    ' with the value "Combo%" gives "[PosKitDescription] LIKE @PosKitDescription",
                    ' and the caller must supply any % or _ wildcards. A string with no wildcards
                    ' matches exactly, apart from trailing spaces and collation rules.
                    If TypeOf (oParam.Value) Is String Then
                        arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        ' Values that are not strings, such as Guid, Boolean, Date or numbers, are
                        ' compared with =.
                        arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next

                If arrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arrWhere.ToArray(), " AND ")
                End If

                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    oSqlCommand.CommandTimeout = 60
                    oSqlCommand.Parameters.AddRange(aspParams)
                    Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
                        oSqlDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Combines the LIKE-or-equality filter of FillLike with the ORDER BY handling of FillSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String
                Dim oParam As SqlParameter
                Dim arrWhere As New List(Of String)

                strSQL = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    If TypeOf (oParam.Value) Is String Then
                        arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next

                If arrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arrWhere.ToArray(), " AND ")
                End If

                ' The order clause comes after the WHERE clause. An empty strOrderBy adds ORDER BY
                ' (SELECT NULL), which keeps the statement valid without setting an order.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    oSqlCommand.CommandTimeout = 60
                    oSqlCommand.Parameters.AddRange(aspParams)
                    Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
                        oSqlDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Loads the single row, if any, whose PosKitID equals the given Guid. No row is added when the
    ''' key is not found.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosKitID As Guid)
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] WHERE [PosKitID] = @PosKitID"
                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    oSqlCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, which is uniqueidentifier,
                    ' matching the key comparison.
                    oSqlCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                    Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
                        oSqlDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes one row by key on a connection opened and closed inside this call, so it never joins
    ''' a caller's transaction.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal guidPosKitID As Guid)
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String = "DELETE FROM [PosKit] WHERE [PosKitID] = @PosKitID"
                ' Uses the shared g_strConnectionString, so every call opens a separate
                ' connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using oSqlCommand As New SqlCommand(strSQL, scConnection)
                        oSqlCommand.CommandTimeout = 60
                        oSqlCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                        ' The number of affected rows is discarded, so deleting a key that does
                        ' not exist completes without error.
                        oSqlCommand.ExecuteNonQuery()
                    End Using
                    ' The explicit Close happens only on success. On an exception, End Using still
                    ' disposes, and so closes, the connection.
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Delete: Error deleting data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes the rows matching all given column values, combined with AND, on its own connection
    ''' outside any caller transaction.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String
                Dim oParam As SqlParameter
                Dim arrWhere As New List(Of String)

                strSQL = "DELETE FROM [PosKit]"

                ' The connection is opened before the parameter names are checked, so a bad name
                ' fails with the connection open. The Using block still closes it.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    For Each oParam In aspParams
                        If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                        arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    Next

                    ' With no parameters, no WHERE is added and the statement deletes every row in
                    ' PosKit.
                    If arrWhere.Count > 0 Then
                        strSQL &= " WHERE " & Join(arrWhere.ToArray(), " AND ")
                    End If

                    Using oSqlCommand As New SqlCommand(strSQL, scConnection)
                        oSqlCommand.CommandTimeout = 60
                        oSqlCommand.Parameters.AddRange(aspParams)
                        ' ExecuteNonQuery returns the number of affected rows, but this overload
                        ' ignores it and reports nothing back to the caller.
                        oSqlCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Delete: Error deleting data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes by key on the caller's connection, which must already be open. Because no
    ''' transaction is passed, SqlClient rejects the command if that connection has a pending local
    ''' transaction.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidPosKitID As Guid)
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String = "DELETE FROM [PosKit] WHERE [PosKitID] = @PosKitID"
                Using oSqlCommand As New SqlCommand(strSQL, scConnection)
                    oSqlCommand.CommandTimeout = 60
                    oSqlCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                    ' Runs at once on the caller's connection, and the connection is left open for
                    ' the caller to close.
                    oSqlCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Delete: Error deleting data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes by column equality on the caller's open connection, without a transaction, following
    ''' the same naming rule as the other parameter-array overloads.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String
                Dim oParam As SqlParameter
                Dim arrWhere As New List(Of String)

                strSQL = "DELETE FROM [PosKit]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next

                ' An empty parameter array leaves the statement as a bare DELETE, which removes
                ' every row.
                If arrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arrWhere.ToArray(), " AND ")
                End If

                Using oSqlCommand As New SqlCommand(strSQL, scConnection)
                    oSqlCommand.CommandTimeout = 60
                    oSqlCommand.Parameters.AddRange(aspParams)
                    oSqlCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Delete: Error deleting data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes by key inside the caller's transaction. The change is kept or undone with that
    ''' transaction, and the connection must be the one the transaction belongs to.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosKitID As Guid)
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String = "DELETE FROM [PosKit] WHERE [PosKitID] = @PosKitID"
                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    oSqlCommand.CommandTimeout = 60
                    oSqlCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                    oSqlCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Delete: Error deleting data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes by column equality inside the caller's transaction, building the WHERE clause the
    ''' same way as Fill.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using oTrace As TraceObject = New TraceObject()

            Try

                Dim strSQL As String
                Dim oParam As SqlParameter
                Dim arrWhere As New List(Of String)

                strSQL = "DELETE FROM [PosKit]"

                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    arrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next

                ' With no parameters, every row is deleted as part of the transaction.
                If arrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arrWhere.ToArray(), " AND ")
                End If

                Using oSqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    oSqlCommand.CommandTimeout = 60
                    oSqlCommand.Parameters.AddRange(aspParams)
                    oSqlCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException

                oTrace.Exception(ex)
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Delete: Error deleting data from table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Finds a row in an already-loaded typed PosKit table by turning the parameters into a
    ''' DataTable.Select filter expression. No database is involved, and the result is the first
    ''' matching row or Nothing.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbPosKit.clsDtPosKit, ByVal ParamArray aspParams As SqlParameter()) As clsDbPosKit.clsDrPosKit

        Using oTrace As TraceObject = New TraceObject()
            ' Holds one "Column = literal" term per parameter. The values are written into the
            ' expression as text because DataTable.Select takes no bound parameters.
            Dim arrWhere As New List(Of String)

            Try

                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' String is tested before IsNumeric, so a string such as "123", which
                    ' IsNumeric accepts, is still compared as quoted text.
                    If TypeOf (oParam.Value) Is String Then
                        ' Single quotes are doubled for the expression syntax, so the value Kid's
                        ' Meal becomes 'Kid''s Meal'. The name only has its first character
                        ' removed, and it is written without brackets.
                        arrWhere.Add(oParam.ParameterName.Substring(1) & " = '" & CType(oParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf (oParam.Value) Is Boolean Then
                        ' CStr gives "True" or "False", which the expression syntax reads as
                        ' Boolean literals.
                        arrWhere.Add(oParam.ParameterName.Substring(1) & " = " & CStr(CType(oParam.Value, Boolean)))
                    ElseIf TypeOf (oParam.Value) Is Date Then
                        ' Written in the invariant "MM/dd/yyyy HH:mm:ss.fffffff" pattern inside #...#, so
                        ' the filter reads the same whatever the current culture is.
                        arrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, oParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", oParam.Value))
                    ElseIf IsNumeric(oParam.Value) Then
                        ' The invariant number format keeps "." as the decimal separator, so a
                        ' PosKitCost of 12.5 becomes "PosKitCost = 12.5" whatever the current
                        ' culture is.
                        arrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, oParam.ParameterName.Substring(1) & " = {0}", oParam.Value))
                    ElseIf TypeOf (oParam.Value) Is Guid Then
                        ' The Guid is written as its standard hyphenated text inside single
                        ' quotes.
                        arrWhere.Add(oParam.ParameterName.Substring(1) & " = '" & oParam.Value.ToString() & "'")
                    Else
                        ' Any other value type, including DBNull, is rejected with its type name
                        ' in the message. The catch below then wraps that exception.
                        Throw New ApplicationException("Cannot select by data type '" & oParam.Value.GetType().ToString() & "' on field [" & oParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' The terms are combined with AND. With no parameters the filter is an empty
                ' string, and Select then returns every row, so the first row of the table is
                ' returned.
                Dim arrRows As clsDbPosKit.clsDrPosKit() = DirectCast(dtTable.Select(String.Join(" AND ", arrWhere.ToArray())), clsDbPosKit.clsDrPosKit())

                ' When several rows match, only the first one in Select's result order is
                ' returned. No match gives Nothing rather than an exception.
                If arrRows Is Nothing OrElse arrRows.Length = 0 Then
                    Return Nothing
                Else
                    Return arrRows(0)
                End If

            Catch ex As System.Threading.ThreadAbortException

                ' In this method a thread abort is rethrown without being traced, unlike in the
                ' methods above.
                Throw

            Catch ex As Exception

                oTrace.Exception(ex)
                ' Filter syntax errors and rejected types both reach the caller as an
                ' ApplicationException, with the original exception kept as its inner exception.
                Throw New ApplicationException("clsDbPosKit.LookupDataRowFromTable: Error filtering data in table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Function

End Class
