' Reads rows of the Supplier table into a DataSet and deletes rows from it, through overloads that
' differ in how the connection, transaction, filter and sort order are supplied. Every Fill
' variant selects the same sixteen columns and loads them with a SqlDataAdapter into the DataSet
' table named Supplier, while every Delete variant runs a DELETE through ExecuteNonQuery. Filters
' come either from a single supplier code bound to @fldSupplierCode, or from caller-built
' SqlParameters whose names double as column names, joined with AND. Sort text is spliced into SQL
' only after SupplierOrderByIsSafe accepts it. Each method wraps failures in an
' ApplicationException that keeps the original as InnerException, except ThreadAbortException,
' which is rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSupplier
    ''' <summary>
    ''' Loads the supplier rows whose code equals strfldSupplierCode, or no rows if none matches.
    ''' The command carries no transaction, so if scConnection has a pending local transaction
    ''' ADO.NET refuses to run it; the transaction overload of this Fill is needed in that case.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, _
                          scConnection As SqlConnection, _
                          strfldSupplierCode As String)
        ' A TraceObject is created for each call and disposed by the Using when the method exits,
        ' whether it returns normally or throws.
        Using p = New TraceObject
            Try
                ' Const works here because the filter value is bound as a parameter rather than
                ' spliced into the text; the variants that append WHERE or ORDER BY text at run
                ' time use Dim instead.
                Const strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]" & _
                " WHERE [fldSupplierCode] = @fldSupplierCode"

                ' AddWithValue below infers NVarChar from the String value. If strfldSupplierCode
                ' is Nothing the parameter is sent without a value, the server rejects the query
                ' as missing a parameter, and the caller gets the wrapped ApplicationException.
                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection)
                    ' Sixty seconds, double the SqlCommand default of 30; every command in this
                    ' file uses the same limit.
                    cmdSourceCommand.CommandTimeout = 60

                    'Add parameters for Primary Key(s)
                    cmdSourceCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        ' Fill opens scConnection itself if it is closed and closes it again
                        ' afterwards, while an already open connection is left open. Rows are
                        ' added to the DataSet table named Supplier, which Fill creates on first
                        ' use; if that table has no primary key, filling the same DataSet twice
                        ' leaves duplicate rows.
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is rethrown with a bare Throw so its type and stack trace
                ' survive; the runtime raises it again at the end of the Catch anyway, so wrapping
                ' it would change nothing for the caller.
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                ' Any other failure, such as a SQL error or a closed or broken connection, reaches
                ' the caller as an ApplicationException naming the table and carrying the original
                ' message.
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same single-code query as the code-based Fill, followed by an ORDER BY built from
    ''' strOrderBy. The sort text is checked before any SQL is built; a rejected value throws inside
    ''' the Try, so the caller receives it wrapped a second time, as "clsDbSupplier.Fill: Error
    ''' retrieving data from table "Supplier": Invalid sort order: ...".
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, _
                              strOrderBy As String, _
                              scConnection As SqlConnection, _
                              strfldSupplierCode As String)
        Using p = New TraceObject
            Try
                If Not SupplierOrderByIsSafe(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' When strOrderBy is Nothing or empty, ORDER BY (SELECT NULL) is emitted, which is
                ' valid T-SQL and leaves row order to the server. Otherwise the accepted text
                ' follows ORDER BY verbatim: "fldSupplierName DESC" gives "... WHERE
                ' [fldSupplierCode] = @fldSupplierCode ORDER BY fldSupplierName DESC".
                Dim strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]" & _
                " WHERE [fldSupplierCode] = @fldSupplierCode" & _
                " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection)
                    cmdSourceCommand.CommandTimeout = 60

                    'Add parameters for Primary Key(s)
                    cmdSourceCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row of Supplier with no filter, enlisted in stTransaction so it may run while
    ''' that transaction is pending on scConnection and sees its uncommitted changes. stTransaction
    ''' must belong to scConnection or ADO.NET rejects the command; Nothing is accepted only when
    ''' the connection has no pending transaction.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using p = New TraceObject
            Try
                Const strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]"

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Whole-table read sorted by strOrderBy, inside stTransaction, with the same sort check and
    ''' the same (SELECT NULL) fallback as the code-based FillSort.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using p = New TraceObject
            Try
                ' SupplierOrderByIsSafe returns True for Nothing, so a missing sort order passes
                ' this check and becomes ORDER BY (SELECT NULL) in the text below.
                If Not SupplierOrderByIsSafe(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                Dim strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]" & _
                " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using p = New TraceObject
            Try
                Dim lstParamList As New List(Of String)

                Dim strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]"

                For Each sp As SqlParameter In aspParams
                    ' The @ check runs before anything is sent to the server; a name such as
                    ' fldSupplierCode without @ throws here and is wrapped again by the Catch
                    ' below.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Trim("@"c) strips @ from both ends of the name, so @fldSupplierCode becomes
                    ' [fldSupplierCode]. A name that matches no Supplier column makes the server
                    ' reject the query.
                    lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                ' With zero parameters lstParamList stays empty, no WHERE is added, and the query
                ' returns every row of the table.
                If lstParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamList.ToArray, " AND ")
                End If

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    ' AddRange binds the same objects the conditions were built from, so each
                    ' @name in the text has a value; a SqlParameter already held by another
                    ' command's collection is rejected here.
                    cmdSourceCommand.Parameters.AddRange(aspParams)

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the same WHERE clause as the parameter-based Fill, then appends ORDER BY. The sort
    ''' text is checked after the WHERE clause is built but before the command is created, so a
    ''' rejected sort order never reaches the server.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using p = New TraceObject
            Try
                Dim lstParamList As New List(Of String)

                Dim strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                If lstParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamList.ToArray, " AND ")
                End If
                If Not SupplierOrderByIsSafe(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' The final text reads SELECT ... FROM [Supplier], then WHERE ... only when
                ' parameters were passed, then ORDER BY with either the checked text or (SELECT
                ' NULL).
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    cmdSourceCommand.Parameters.AddRange(aspParams)

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using p = New TraceObject
            Try
                Dim lstParamList As New List(Of String)

                Dim strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' The test uses the runtime type of Value, not the parameter's SqlDbType, so
                    ' Nothing, DBNull.Value, numbers and booleans all take the = branch; under
                    ' default ANSI NULL handling, = with a NULL value matches no rows.
                    If TypeOf sp.Value Is String Then
                        lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                If lstParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamList.ToArray, " AND ")
                End If

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    cmdSourceCommand.Parameters.AddRange(aspParams)

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the LIKE-or-equals rule of FillLike with the sort handling of the parameter-based
    ''' FillSort. The sort check again sits after the WHERE clause is built and before the command
    ''' exists.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using p = New TraceObject
            Try
                Dim lstParamList As New List(Of String)

                Dim strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    If TypeOf sp.Value Is String Then
                        lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                If lstParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamList.ToArray, " AND ")
                End If
                If Not SupplierOrderByIsSafe(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    cmdSourceCommand.Parameters.AddRange(aspParams)

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same single-code query as the first Fill, but enlisted in stTransaction, so it can run while
    ''' the connection has a pending transaction and sees rows that transaction has changed but not
    ''' yet committed.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, strfldSupplierCode As String)
        Using p = New TraceObject
            Try
                Const strSQL As String = "SELECT" & _
                " [fldSupplierCode]" & _
                ", [fldSupplierName]" & _
                ", [fldSupplierAddress]" & _
                ", [fldSupplierCity]" & _
                ", [fldSupplierPostCode]" & _
                ", [fldSupplierTel]" & _
                ", [fldSupplierFax]" & _
                ", [fldSupplierEmail]" & _
                ", [fldSupplierWeb]" & _
                ", [fldSupplierABN]" & _
                ", [fldSupplierContact1]" & _
                ", [fldSupplierContact2]" & _
                ", [fldSupplierActive]" & _
                ", [fldSupplierState]" & _
                ", [fldSupplierTerms]" & _
                ", [fldSupplierExcludeExport]" & _
                " FROM [Supplier]" & _
                " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    'Add parameters for Primary Key(s)
                    cmdSourceCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                    Using adpSourceAdapter As New SqlDataAdapter(cmdSourceCommand)
                        adpSourceAdapter.Fill(dsDataSet, "Supplier")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Opens its own connection from g_strConnectionString, so the delete runs and commits by
    ''' itself, outside any transaction the caller may hold, and cannot be rolled back with other
    ''' work. The affected-row count from ExecuteNonQuery is discarded, so deleting a code that does
    ''' not exist completes without error.
    ''' </summary>
    Friend Shared Sub Delete(strfldSupplierCode As String)
        Using p = New TraceObject
            Try
                Const strSQL As String = "DELETE" & _
                " FROM [Supplier]" & _
                " WHERE [fldSupplierCode] = @fldSupplierCode"

                ' The Using disposes the connection on every path, including when ExecuteNonQuery
                ' throws, so the explicit Close below matters only on success.
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdSourceCommand As New SqlCommand(strSQL, cnConnection)
                        cmdSourceCommand.CommandTimeout = 60

                        cmdSourceCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                        Call cmdSourceCommand.ExecuteNonQuery()
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the rows matching all the given name = value pairs on a fresh connection, committing
    ''' on its own as the code-based Delete does. With no parameters no WHERE is added and every row
    ''' in Supplier is deleted.
    ''' </summary>
    Friend Shared Sub Delete(ParamArray aspParams() As SqlParameter)
        Using p = New TraceObject
            Try
                Dim lstParamList As New List(Of String)

                Dim strSQL As String = "DELETE" & _
                " FROM [Supplier]"

                ' The connection is opened before the names are checked; a name without @ throws
                ' inside this Using, which disposes the connection on the way out.
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    For Each sp As SqlParameter In aspParams
                        If Not sp.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                        End If
                        ' Example: @fldSupplierActive with Value False gives "DELETE FROM
                        ' [Supplier] WHERE [fldSupplierActive] = @fldSupplierActive".
                        lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    Next

                    If lstParamList.Count > 0 Then
                        ' The conditions are joined with AND, so a row is deleted only when it
                        ' matches every parameter.
                        strSQL &= " WHERE " & Join(lstParamList.ToArray, " AND ")
                    End If

                    Using cmdSourceCommand As New SqlCommand(strSQL, cnConnection)
                        cmdSourceCommand.CommandTimeout = 60

                        cmdSourceCommand.Parameters.AddRange(aspParams)

                        Call cmdSourceCommand.ExecuteNonQuery()
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the caller's connection, which must already be open, since ExecuteNonQuery does not
    ''' open a closed connection the way SqlDataAdapter.Fill does. No transaction is set, so the
    ''' call fails if that connection has a pending local transaction.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, strfldSupplierCode As String)
        Using p = New TraceObject
            Try
                Const strSQL As String = "DELETE" & _
                " FROM [Supplier]" & _
                " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection)
                    cmdSourceCommand.CommandTimeout = 60

                    cmdSourceCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                    Call cmdSourceCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Caller-connection form of the parameter-based Delete: the same WHERE building, the same
    ''' every-row result when no parameters are passed, and the connection must already be open.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using p = New TraceObject
            Try
                Dim lstParamList As New List(Of String)

                Dim strSQL As String = "DELETE" & _
                " FROM [Supplier]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                If lstParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamList.ToArray, " AND ")
                End If

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection)
                    cmdSourceCommand.CommandTimeout = 60

                    cmdSourceCommand.Parameters.AddRange(aspParams)

                    Call cmdSourceCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlists the delete in stTransaction, so it becomes permanent only when the caller commits
    ''' and is undone by a rollback; stTransaction must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, strfldSupplierCode As String)
        Using p = New TraceObject
            Try
                Const strSQL As String = "DELETE" & _
                " FROM [Supplier]" & _
                " WHERE [fldSupplierCode] = @fldSupplierCode"

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    cmdSourceCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                    Call cmdSourceCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional form of the parameter-based Delete; an empty parameter list deletes every row
    ''' within the transaction, which a rollback can still undo.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using p = New TraceObject
            Try
                Dim lstParamList As New List(Of String)

                Dim strSQL As String = "DELETE" & _
                " FROM [Supplier]"

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lstParamList.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                If lstParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamList.ToArray, " AND ")
                End If

                Using cmdSourceCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSourceCommand.CommandTimeout = 60

                    cmdSourceCommand.Parameters.AddRange(aspParams)

                    Call cmdSourceCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                p.Exception(ex)
                Throw
            Catch ex As Exception
                p.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Delete: Error deleting data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    'Sort clauses may only hold column names, brackets, commas, dots and ASC/DESC
    Private Shared Function SupplierOrderByIsSafe(strOrderBy As String) As Boolean
        ' Nothing is accepted because every caller turns it into ORDER BY (SELECT NULL), and
        ' Regex.IsMatch would throw ArgumentNullException on a null input.
        If strOrderBy Is Nothing Then Return True
        ' The pattern admits only a comma-separated list of column names, each plain or in
        ' square brackets, optionally dotted, and each optionally followed by ASC or DESC.
        ' An empty string also matches. Anything else, such as a quote, semicolon, dash or
        ' extra words, makes the caller throw before any SQL is built or run.
        Dim strName As String = "(?:\[[\w\s]+\]|\w+)"
        ' Each item is a name, then any number of .name parts, then an optional direction.
        ' "dbo.[fldSupplierName] desc" matches, because IgnoreCase also covers the direction
        ' words. A bracketed name may hold only letters, digits, underscores and spaces, so "[fld
        ' Supplier]" passes and "[fld-Supplier]" does not.
        Dim strItem As String = strName & "(?:\." & strName & ")*(?:\s+(?:ASC|DESC))?"
        ' The ^ and $ anchors force the whole string to match. "fldSupplierName, fldSupplierCity
        ' DESC" matches as two items separated by a comma, while "fldSupplierName DESC DESC"
        ' fails, because after one item only a comma or the end of the string may follow.
        Return Regex.IsMatch(strOrderBy, "^\s*(?:" & strItem & "\s*(?:,\s*" & strItem & "\s*)*)?$", RegexOptions.IgnoreCase)
    End Function

End Class
