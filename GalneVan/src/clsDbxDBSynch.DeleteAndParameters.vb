' Reads, deletes and filters rows of the xDBSynch table, builds a typed SqlParameter for each of
' its columns, and defines the typed DataTable those rows are loaded into. Fill and the Delete
' overloads differ mainly in who owns the connection. Delete with only an ID, or only parameters,
' opens its own connection from modGlobals.g_strConnectionString. The others run on a connection,
' and optionally a transaction, that the caller supplies and keeps open. The Param builders name
' each parameter after its column with a leading @, and the ParamArray Delete and the Lookup
' functions rely on that name to derive the column they compare. Other than a
' ThreadAbortException, any failure in these methods is handed to a TraceObject and rethrown
' inside an ApplicationException that names the method and table.
Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbxDBSynch

    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDBSynchID As Guid)
        ' The TraceObject spans the whole call so that each Catch block can hand the exception to
        ' it before rethrowing.
        Using objTrace As New modPerformance.TraceObject
            Try
                ' Selects the six columns that clsDtxDBSynch declares, for the one DBSynchID
                ' passed in.
                Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                ' Runs on the caller's connection and transaction and closes neither. SqlClient
                ' refuses to execute a command on a connection with a pending local transaction
                ' unless the command is given that transaction, which is why it is passed here.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Adds the fetched rows to the DataTable named xDBSynch in dsDataSet and
                        ' creates that table if the set has none. An ID with no match adds nothing
                        ' and raises no error.
                        sdaAdapter.Fill(dsDataSet, "xDBSynch")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as is, so the general Catch below does not
                ' turn it into an ApplicationException.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Keeps the original exception as InnerException, so callers can still reach the
                ' SqlException detail behind the message.
                Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the row on a fresh connection as its own autocommit statement. It cannot join a
    ''' caller's transaction, so the delete stands even if the caller later rolls back other work.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidDBSynchID As Guid)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Closes explicitly on success. If ExecuteNonQuery throws, the enclosing Using
                    ' still closes the connection when it disposes it.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Delete: Error deleting data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "DELETE FROM [xDBSynch]"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    For Each spParam In aspParams
                        ' A name without a leading @ cannot be mapped to a column, so it is
                        ' rejected before any SQL runs. The throw lands in the Catch below and is
                        ' wrapped again there.
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' Trim strips @ from both ends of the name. Only the placeholder enters
                        ' the SQL text, so the value itself travels as a bound parameter.
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    ' With no parameters the WHERE clause is left off, and the statement removes
                    ' every row in xDBSynch.
                    If lstWhere.Count > 0 Then
                        strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                    End If
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' These are the same SqlParameter objects the WHERE text was built from,
                        ' so placeholder and parameter names always agree. A DBNull value, which
                        ' the Param builders produce for Nothing, compares as NULL and matches no
                        ' row under SQL Server's default ANSI_NULLS setting.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' As in the other overloads, a parameter-name rejection thrown above also ends up
                ' wrapped here.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Delete: Error deleting data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Nothing here opens scConnection, so the caller must pass an open connection, and it is left
    ''' open afterwards. With no transaction argument, this overload only runs on a connection that
    ''' has no pending local transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidDBSynchID As Guid)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Delete: Error deleting data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the same parameter-derived WHERE clause as the connection-owning overload above, but
    ''' executes on the caller's open connection and leaves it open.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "DELETE FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Delete: Error deleting data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlists the delete in the caller's transaction, so it commits or rolls back together with
    ''' the caller's other work on that connection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDBSynchID As Guid)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Delete: Error deleting data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the caller's connection and transaction with the parameter-built WHERE clause. An
    ''' empty parameter list still deletes every row, here inside the transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "DELETE FROM [xDBSynch]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Delete: Error deleting data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Searches an already-loaded table rather than the database by turning each parameter into a
    ''' DataTable.Select filter term. Returns the first matching row, or Nothing when none match.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtxDBSynch, ByVal ParamArray aspParams As SqlParameter()) As clsDrxDBSynch
        Using objTrace As New modPerformance.TraceObject
            Dim lstFilter As New List(Of String)
            Try
                Dim spParam As SqlParameter
                Dim adrRows As clsDrxDBSynch()
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Values are tested in the order String, Boolean, DateTime, numeric, Guid. A
                    ' string is quoted with embedded quotes doubled, so O'Neil becomes
                    ' DBSynchSiteName = 'O''Neil', and Substring(1) drops the @.
                    If TypeOf spParam.Value Is String Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr of a Boolean yields True or False, which the filter parser reads as
                        ' Boolean literals.
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        ' The invariant culture writes month/day/year
                        ' hours:minutes:seconds with fractional seconds. The expression parser reads that between
                        ' # marks whatever the current culture is.
                        lstFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' The invariant culture keeps the decimal point as a period, so 1.5 stays
                        ' 1.5 whatever the thread culture is. Strings and Booleans never reach
                        ' this test because the branches above catch them first.
                        lstFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is written in its quoted string form for comparison against the
                        ' column.
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' Any other type ends here, including the DBNull that a Param builder
                        ' stores for Nothing. A value of Nothing fails on GetType instead, and
                        ' both cases surface as the wrapped ApplicationException.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' The terms are joined with AND. With no parameters the filter is empty, Select
                ' returns every row, and the first row of the table comes back.
                adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray())), clsDrxDBSynch())
                If adrRows Is Nothing OrElse adrRows.Length = 0 Then
                    Return Nothing
                End If
                ' When several rows match, only the first element of Select's result is returned.
                Return adrRows(0)
            Catch ex As System.Threading.ThreadAbortException
                ' Unlike the database methods, this function rethrows a thread abort without
                ' handing it to the TraceObject.
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.LookupDataRowFromTable: Error filtering data in table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same filter building as LookupDataRowFromTable but copies every matching row into a
    ''' new clsDtxDBSynch. dtTable itself is not changed, and an empty table is returned when
    ''' nothing matches.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtxDBSynch, ByVal ParamArray aspParams As SqlParameter()) As clsDtxDBSynch
        Using objTrace As New modPerformance.TraceObject
            Dim lstFilter As New List(Of String)
            Dim spParam As SqlParameter
            Dim adrRows As clsDrxDBSynch()
            Dim drRow As clsDrxDBSynch
            Dim dtResult As clsDtxDBSynch
            Try
                ' Created through the public constructor, so the result table is named xDBSynch,
                ' like the table that Fill loads.
                dtResult = New clsDtxDBSynch()
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        lstFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray())), clsDrxDBSynch())
                If adrRows IsNot Nothing Then
                    For Each drRow In adrRows
                        ' ImportRow copies each row's values and RowState into dtResult while the
                        ' original row stays in dtTable.
                        dtResult.ImportRow(drRow)
                    Next
                End If
            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.LookupDataTableFromTable: Error filtering data in table ""xDBSynch"": " & ex.Message, ex)
            End Try
            ' Returned after the Try, which is reached only when the loop has run to completion
            ' without throwing.
            Return dtResult
        End Using
    End Function

    Friend Shared Function ParamDBSynchID(ByVal guidDBSynchID As Guid) As SqlParameter
        ' The SqlDbType is set to UniqueIdentifier explicitly instead of being inferred. The name
        ' matches the column, so the ParamArray Delete and the Lookup functions can derive
        ' DBSynchID from it.
        Return New SqlParameter With {.ParameterName = "@DBSynchID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidDBSynchID}
    End Function

    Friend Shared Function ParamDBSynchSiteName(ByVal strDBSynchSiteName As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@DBSynchSiteName"
        spParam.SqlDbType = SqlDbType.NVarChar
        ' Nothing becomes DBNull.Value, which SqlClient sends as SQL NULL.
        If strDBSynchSiteName Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strDBSynchSiteName
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Builds a contains-match for LIKE: "50%" becomes "%50[%]%", so a literal % is matched, and
    ''' likewise _ and [. A Nothing argument throws on Replace.
    ''' </summary>
    Friend Shared Function LikeParamDBSynchSiteName(ByVal strDBSynchSiteName As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@DBSynchSiteName", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strDBSynchSiteName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamDBSynchURL(ByVal strDBSynchURL As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@DBSynchURL"
        spParam.SqlDbType = SqlDbType.NVarChar
        ' Follows the same Nothing-to-DBNull rule as the site-name builder.
        If strDBSynchURL Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strDBSynchURL
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamDBSynchURL(ByVal strDBSynchURL As String) As SqlParameter
        ' [ is escaped first because the later replacements insert [ characters that must not be
        ' escaped again. For example, a_b becomes %a[_]b%, and a Nothing argument throws just as
        ' it does in the site-name variant.
        Return New SqlParameter With {.ParameterName = "@DBSynchURL", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strDBSynchURL.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamDBSynchIsClient(ByVal blnDBSynchIsClient As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@DBSynchIsClient"
        spParam.SqlDbType = SqlDbType.Bit
        ' Using Boolean? lets a caller pass no value. HasValue False becomes DBNull.Value;
        ' otherwise the True or False is stored with type Bit.
        If Not blnDBSynchIsClient.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnDBSynchIsClient
        End If
        Return spParam
    End Function

    Friend Shared Function ParamDBSynchIsActive(ByVal blnDBSynchIsActive As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@DBSynchIsActive"
        spParam.SqlDbType = SqlDbType.Bit
        ' Follows the same rule as ParamDBSynchIsClient: no value becomes NULL, otherwise a Bit.
        If Not blnDBSynchIsActive.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnDBSynchIsActive
        End If
        Return spParam
    End Function

    Friend Shared Function ParamDBSynchPassword(ByVal strDBSynchPassword As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@DBSynchPassword"
        spParam.SqlDbType = SqlDbType.NVarChar
        ' Follows the same Nothing-to-DBNull rule as the other string builders.
        If strDBSynchPassword Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strDBSynchPassword
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamDBSynchPassword(ByVal strDBSynchPassword As String) As SqlParameter
        ' These patterns act as wildcards only inside a LIKE clause. The ParamArray Delete and the
        ' Lookup functions build = comparisons, where %, _ and the brackets would be matched
        ' literally.
        Return New SqlParameter With {.ParameterName = "@DBSynchPassword", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strDBSynchPassword.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Partial Public Class clsDtxDBSynch
        Inherits System.Data.TypedTableBase(Of clsDrxDBSynch)
        ''' <summary>
        ''' These fields back the read-only Column properties below, one field per column of
        ''' xDBSynch.
        ''' </summary>
        Private m_dcDBSynchID As DataColumn
        Private m_dcDBSynchSiteName As DataColumn
        Private m_dcDBSynchURL As DataColumn
        Private m_dcDBSynchIsClient As DataColumn
        Private m_dcDBSynchIsActive As DataColumn
        Private m_dcDBSynchPassword As DataColumn

        Public Sub New()
            ' The name is set first so the new table is called xDBSynch, the name Fill loads into.
            ' BeginInit and EndInit bracket InitClass so its setup runs as a single
            ' initialization.
            Me.TableName = "xDBSynch"
            Me.BeginInit()
            InitClass()
            Me.EndInit()
        End Sub

        Friend Sub New(ByVal table As System.Data.DataTable)
            Me.TableName = table.TableName
            ' CaseSensitive, Locale and Namespace are copied only where they differ from the
            ' owning DataSet, so otherwise they keep following the set. Each comparison reads
            ' table.DataSet, so the source table must belong to a DataSet.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix and MinimumCapacity are copied whatever their values.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The base restores the table from the serialized info, and InitVars runs only after
            ' that restore has finished.
            MyBase.New(info, context)
            InitVars()
        End Sub

        ''' <summary>
        ''' Gets the DBSynchID column.
        ''' </summary>
        Public ReadOnly Property DBSynchIDColumn As System.Data.DataColumn
            Get
                Return Me.m_dcDBSynchID
            End Get
        End Property

        ''' <summary>
        ''' Gets the DBSynchSiteName column.
        ''' </summary>
        Public ReadOnly Property DBSynchSiteNameColumn As System.Data.DataColumn
            Get
                Return Me.m_dcDBSynchSiteName
            End Get
        End Property

        ''' <summary>
        ''' Gets the DBSynchURL column.
        ''' </summary>
        Public ReadOnly Property DBSynchURLColumn As System.Data.DataColumn
            Get
                Return Me.m_dcDBSynchURL
            End Get
        End Property

        ''' <summary>
        ''' Gets the DBSynchIsClient column.
        ''' </summary>
        Public ReadOnly Property DBSynchIsClientColumn As System.Data.DataColumn
            Get
                Return Me.m_dcDBSynchIsClient
            End Get
        End Property

        ''' <summary>
        ''' Gets the DBSynchIsActive column.
        ''' </summary>
        Public ReadOnly Property DBSynchIsActiveColumn As System.Data.DataColumn
            Get
                Return Me.m_dcDBSynchIsActive
            End Get
        End Property

        ''' <summary>
        ''' Gets the DBSynchPassword column.
        ''' </summary>
        Public ReadOnly Property DBSynchPasswordColumn As System.Data.DataColumn
            Get
                Return Me.m_dcDBSynchPassword
            End Get
        End Property


        ''' <summary>
        ''' The number of rows in the typed table.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                ' Rows.Count also includes rows marked Deleted but not yet accepted, so this can
                ' be larger than the number of live rows.
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Gets a typed row in the table at the specified index.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrxDBSynch
            Get
                ' An index outside 0 to Count - 1 throws from Rows, and a row in range is cast to
                ' the typed row class.
                Return CType(Me.Rows(index), clsDrxDBSynch)
            End Get
        End Property

        ''' <summary>
        ''' Occurs when a row in the xDBSynch table is about to be changed.
        ''' </summary>
        Public Event xDBSynchRowChanging As xDBSynchRowChangeEventHandler

        ''' <summary>
        ''' Occurs when a row in the xDBSynch table has been changed.
        ''' </summary>
        Public Event xDBSynchRowChanged As xDBSynchRowChangeEventHandler

        ''' <summary>
        ''' Occurs when a row in the xDBSynch table is about to be deleted.
        ''' </summary>
        Public Event xDBSynchRowDeleting As xDBSynchRowChangeEventHandler

    End Class

End Class
