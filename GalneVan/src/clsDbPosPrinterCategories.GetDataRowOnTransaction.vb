' Reads rows of the PosPrinterCategories table into the typed clsDsPosPrinterCategories DataSet, a
' clsDtPosPrinterCategories table or a single clsDrPosPrinterCategories row. Every method selects
' the same three columns and differs only in how it forms the WHERE and ORDER BY clauses: either a
' fixed match on PosPrinterCategoryID, or conditions built from the caller's SqlParameter array,
' whose names double as column names. The DataSet methods run their command without a transaction,
' while the DataTable and DataRow methods take an SqlTransaction so they can read inside a
' transaction the caller has open. Each call runs inside a TraceObject, logs failures through it
' and rethrows them as ApplicationException with the original as inner exception, except thread
' aborts, which are rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosPrinterCategories

    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim oParam As SqlParameter
                ' Collects one condition per parameter. They are joined with AND below, so a row
                ' must satisfy all of them.
                Dim alWhere As New Generic.List(Of String)


                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                For Each oParam In aspParams
                    ' The text after the '@' becomes the column name, and the full name is also
                    ' the placeholder in the SQL, so it must carry the T-SQL '@' prefix. This
                    ' exception is thrown inside the Try, so the general catch below logs it and
                    ' wraps it in a second ApplicationException.
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' A value of Nothing or DBNull is not a String, so it takes the equality
                    ' branch. Under SQL Server's default ANSI_NULLS setting, "= NULL" matches no
                    ' rows.
                    If TypeOf oParam.Value Is String Then
                        'just assume using a LIKE for all string searches
                        alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends of the name, so "@CategoryID" gives
                        ' "[CategoryID] = @CategoryID".
                        alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next
                If alWhere.Count > 0 Then
                    ' With two parameters this appends " WHERE [PosPrinterID] = @PosPrinterID AND
                    ' [CategoryID] = @CategoryID". Join keeps the parameters in the caller's
                    ' order.
                    strSql &= " WHERE " & Join(alWhere.ToArray(), " AND ")
                End If
                ' strOrderBy is inserted into the SQL text verbatim and must be a complete ORDER
                ' BY list such as "[CategoryID] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' When strOrderBy is Nothing or empty, "(SELECT NULL)" is used because " ORDER BY
                ' " is always appended and needs an expression. SQL Server accepts that constant
                ' subquery there, and it imposes no particular row order.
                Using cmd As New SqlCommand(strSql, scConnection)
                    ' The limit is 60 seconds. A slower query raises a SqlException, which the
                    ' general catch wraps.
                    cmd.CommandTimeout = 60
                    ' The caller's SqlParameter objects themselves are attached, not copies.
                    ' ADO.NET allows a parameter to belong to only one parameter collection at a
                    ' time, so each call needs its own parameter objects.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Dim ds As New clsDsPosPrinterCategories
                        ' Fill opens the connection if it is closed and returns it to its prior
                        ' state afterwards. It loads the rows into the DataSet table named
                        ' "PosPrinterCategories". No transaction is set on this command, so if the
                        ' connection has a pending local transaction, SqlClient refuses to run it
                        ' and the error is wrapped below.
                        da.Fill(ds, "PosPrinterCategories")
                        Return ds
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ' This clause must come before the general one, which would otherwise catch the
                ' abort. Here the abort is only logged and rethrown with Throw, keeping its type
                ' and stack instead of turning it into an ApplicationException.
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' Callers see an ApplicationException whose message prefixes the original text and
                ' whose InnerException holds the SqlException or other error.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose PosPrinterCategoryID equals the given Guid into a new DataSet. This
    ''' is the same query as GetRecord(scConnection, guid), and the same no-transaction rule
    ''' applies.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid) As clsDsPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strSql As String

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using cmd As New SqlCommand(strSql, scConnection)
                    cmd.CommandTimeout = 60
                    ' AddWithValue infers the uniqueidentifier SQL type from the Guid argument.
                    cmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)
                    Using da As New SqlDataAdapter(cmd)
                        Dim ds As New clsDsPosPrinterCategories
                        da.Fill(ds, "PosPrinterCategories")
                        Return ds
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same key filter as GetDataSet, then appends strOrderBy after the WHERE clause
    ''' exactly as given. When strOrderBy is Nothing or empty, the "(SELECT NULL)" expression is
    ''' used instead.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid) As clsDsPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strSql As String

                ' ORDER BY must follow WHERE in T-SQL, so the sort text is appended after the key
                ' condition in one string.
                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmd As New SqlCommand(strSql, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)
                    Using da As New SqlDataAdapter(cmd)
                        Dim ds As New clsDsPosPrinterCategories
                        da.Fill(ds, "PosPrinterCategories")
                        Return ds
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Produces the same SQL and the same DataSet as GetDataSet for a Guid. Only the method name in
    ''' the wrapped error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid) As clsDsPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strFields As String

                strFields = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using cmd As New SqlCommand(strFields, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    Using da As New SqlDataAdapter(cmd)
                        Dim ds As New clsDsPosPrinterCategories
                        da.Fill(ds, "PosPrinterCategories")
                        Return ds
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Every parameter becomes an equality test whatever its type, unlike GetRecordLike. A string
    ''' value such as "A%" is therefore compared literally, percent sign included. An empty
    ''' parameter array returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim oParam As SqlParameter
                Dim alWhere As New Generic.List(Of String)

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' Builds "[Column] = @Column" from the parameter name, as in the LIKE
                    ' variants' non-string branch.
                    alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next
                If alWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhere.ToArray(), " AND ")
                End If

                Using cmd As New SqlCommand(strSql, scConnection)
                    cmd.CommandTimeout = 60
                    ' The placeholders in the WHERE text and these attached parameters come from
                    ' the same names, so every condition has a matching value.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Dim ds As New clsDsPosPrinterCategories
                        da.Fill(ds, "PosPrinterCategories")
                        Return ds
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like GetDataSetLikeSort without the ORDER BY, so strings use LIKE and the row order is
    ''' whatever the server returns. The caller supplies any wildcards in the string values.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim oParam As SqlParameter
                Dim alWhere As New Generic.List(Of String)

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    If TypeOf oParam.Value Is String Then
                        'just assume using a LIKE for all string searches
                        alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next
                If alWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhere.ToArray(), " AND ")
                End If

                Using cmd As New SqlCommand(strSql, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Dim ds As New clsDsPosPrinterCategories
                        da.Fill(ds, "PosPrinterCategories")
                        Return ds
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the entire table inside the given transaction and returns only its first row, or
    ''' Nothing when the table is empty. With no ORDER BY, which row counts as first is up to the
    ''' server.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPosPrinterCategories
        Using oTrace As New TraceObject()
            Dim odrRecord As clsDrPosPrinterCategories = Nothing

            Try
                Dim strSQL As String

                strSQL = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                ' The three-argument constructor runs the command inside stTransaction. That
                ' transaction has to belong to scConnection, and Nothing is accepted when the
                ' connection has no open transaction.
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmd)
                        ' The typed table is disposed at the end of this block. The row reference
                        ' taken from it is what the method hands back.
                        Using dt As New clsDtPosPrinterCategories
                            da.Fill(dt)
                            ' The cast holds because the typed DataTable creates its rows as
                            ' clsDrPosPrinterCategories. Any further rows loaded are ignored.
                            If dt.Rows.Count > 0 Then odrRecord = CType(dt.Rows(0), clsDrPosPrinterCategories)
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            ' The return sits outside the Try so that the Nothing left by an empty result also
            ' reaches the caller.
            Return odrRecord
        End Using
    End Function

    ''' <summary>
    ''' Equality filter built from the parameters, as in GetRecord, run inside stTransaction. It
    ''' returns the first matching row or Nothing, and with an empty array it behaves like the
    ''' two-argument GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPrinterCategories
        Using oTrace As New TraceObject()
            Dim odrRecord As clsDrPosPrinterCategories = Nothing

            Try
                Dim strSql As String
                Dim oParam As SqlParameter
                Dim alWhere As New Generic.List(Of String)

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' Each condition compares the column named after the parameter with the
                    ' parameter itself.
                    alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next
                If alWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhere.ToArray(), " AND ")
                End If

                Using cmd As New SqlCommand(strSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' Parameters must be attached before Fill executes the command, or SQL Server
                    ' reports the placeholders as undeclared.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Using dt As New clsDtPosPrinterCategories
                            da.Fill(dt)
                            If dt.Rows.Count > 0 Then odrRecord = CType(dt.Rows(0), clsDrPosPrinterCategories)
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return odrRecord
        End Using
    End Function

    ''' <summary>
    ''' Same filter rules as GetRecordLike, with strings using LIKE and other values equality, but
    ''' run inside stTransaction and returning only the first matching row or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPrinterCategories
        Using oTrace As New TraceObject()
            Dim odrRecord As clsDrPosPrinterCategories = Nothing

            Try
                Dim strSql As String
                Dim oParam As SqlParameter
                Dim alWhere As New Generic.List(Of String)

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    If TypeOf oParam.Value Is String Then
                        'just assume using a LIKE for all string searches
                        alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        ' Nothing and DBNull values land here, and under default ANSI_NULLS they
                        ' match no rows, so the method then returns Nothing.
                        alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next
                If alWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhere.ToArray(), " AND ")
                End If

                Using cmd As New SqlCommand(strSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Using dt As New clsDtPosPrinterCategories
                            da.Fill(dt)
                            ' Only the first matching row is kept, and its choice is unordered
                            ' when several rows match.
                            If dt.Rows.Count > 0 Then odrRecord = CType(dt.Rows(0), clsDrPosPrinterCategories)
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return odrRecord
        End Using
    End Function

    ''' <summary>
    ''' Looks up a single key inside stTransaction and returns the row whose PosPrinterCategoryID
    ''' equals the Guid, or Nothing when none matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPrinterCategoryID As Guid) As clsDrPosPrinterCategories
        Using oTrace As New TraceObject()
            Dim odrRecord As clsDrPosPrinterCategories = Nothing

            Try
                Dim strFields As String

                strFields = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using cmd As New SqlCommand(strFields, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)
                    Using da As New SqlDataAdapter(cmd)
                        Using dt As New clsDtPosPrinterCategories
                            da.Fill(dt)
                            ' Returns Nothing rather than throwing when the key is absent, so
                            ' callers must check for Nothing before reading fields.
                            If dt.Rows.Count > 0 Then odrRecord = CType(dt.Rows(0), clsDrPosPrinterCategories)
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return odrRecord
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table, unsorted, as a new typed DataTable read within
    ''' stTransaction. An empty table gives a table with no rows, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strFields As String

                strFields = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Using cmd As New SqlCommand(strFields, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmd)
                        Dim dt As New clsDtPosPrinterCategories
                        ' Filling the DataTable directly, without a DataSet, lets the caller own
                        ' the returned table.
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Whole table read within stTransaction and sorted by strOrderBy, which follows the same
    ''' verbatim and "(SELECT NULL)" rules as the DataSet variant.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strFields As String

                strFields = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmd As New SqlCommand(strFields, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmd)
                        Dim dt As New clsDtPosPrinterCategories
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality-only filter read within stTransaction, returning all matching rows as a DataTable.
    ''' A string value is compared exactly, with no LIKE.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim oParam As SqlParameter
                Dim alWhere As New Generic.List(Of String)

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' The column name comes from the parameter name minus its '@', so
                    ' "@CategoryID" gives "[CategoryID] = @CategoryID".
                    alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next
                If alWhere.Count > 0 Then
                    ' Without parameters, no WHERE is added and the whole table is returned.
                    strSql &= " WHERE " & Join(alWhere.ToArray(), " AND ")
                End If

                Using cmd As New SqlCommand(strSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Dim dt As New clsDtPosPrinterCategories
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPrinterCategories
        Using oTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim oParam As SqlParameter
                Dim alWhere As New Generic.List(Of String)

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                For Each oParam In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    alWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next
                If alWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhere.ToArray(), " AND ")
                End If
                ' The sort text is added only after the WHERE is complete, keeping the clause
                ' order T-SQL requires.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmd As New SqlCommand(strSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' The same parameter objects referenced in the WHERE text are attached here,
                    ' tying each placeholder to its value.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cmd)
                        Dim dt As New clsDtPosPrinterCategories
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' Errors from the '@' name check and from execution alike end up wrapped here with
                ' the table name in the message.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
