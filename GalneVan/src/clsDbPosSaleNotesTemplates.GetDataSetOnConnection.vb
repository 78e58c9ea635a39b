Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports GalneVan.clsDbPosSaleNotesTemplates

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

#Region " Select "

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing all records in the PosSaleNotesTemplates table.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataSet(scConnection As SqlConnection) As clsDsPosSaleNotesTemplates
        ' Being in Using, the trace object is disposed on every exit path: normal return, the
        ' rethrow, or the wrapped exception.
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds, rather than the ADO.NET default of 30, before the command
                    ' gives up and Fill throws.
                    SqlCommand.CommandTimeout = 60

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        ' Rows go into the dataset table named "PosSaleNotesTemplates". Renaming
                        ' this source table would fill a different table in the dataset.
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                ' A bare Throw keeps the original stack trace of the abort.
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                ' The original exception is kept as InnerException, and its message is repeated
                ' after the method and table names.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing all records in the PosSaleNotesTemplates table ordered as specified.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing all records in the PosSaleNotesTemplates table which match the parameters.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="aspParams">One or more SqlParameter objects used to filter records. The parameter names must correlate to the column names in order to construct the query.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                ' A Char constant, because Trim below takes a Char array.
                Const ParamNamePrefix = "@"c

                Dim lstWhere As New List(Of String)
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    ' The check runs before any SQL is built, so a bad name never reaches the
                    ' server. The outer Catch wraps this exception too, so callers see it inside
                    ' the generic retrieval error.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips every leading and trailing '@', so the column name is the
                    ' parameter name without its prefix. For example, "@SaleNotesTemplateText"
                    ' becomes "[SaleNotesTemplateText] = @SaleNotesTemplateText".
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] = " & spParam.ParameterName)
                Next

                ' Conditions are joined with AND, so every parameter must match. Calling with no
                ' parameters gives an empty array, adds no WHERE, and returns every row.
                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    ' Parameters are added after the SQL text is built. Each name in the text must
                    ' find its object here. A SqlParameter already held by another command's
                    ' collection cannot be added again.
                    SqlCommand.Parameters.AddRange(aspParams)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing all records in the PosSaleNotesTemplates table which match the parameters and are ordered as specified.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="aspParams">One or more SqlParameter objects used to filter records. The parameter names must correlate to the column names in order to construct the query.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Const ParamNamePrefix = "@"c

                ' Holds one condition per parameter, in the order the parameters were passed.
                Dim lstWhere As New List(Of String)
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' ORDER BY has to come after WHERE. strOrderBy is copied into the text as given,
                ' so it must be a valid ORDER BY list such as "[SaleNotesTemplateText] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    SqlCommand.Parameters.AddRange(aspParams)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing all records in the PosSaleNotesTemplates table which partially match the parameters.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="aspParams">One or more SqlParameter objects used to filter records. The parameter names must correlate to the column names in order to construct the query.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Const ParamNamePrefix = "@"c

                Dim lstWhere As New List(Of String)
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only String values become LIKE tests, and the value is the pattern itself.
                    ' The caller must put in any % or _ wildcards; without them the test matches
                    ' the whole value. Numbers and other types use exact equality.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    SqlCommand.Parameters.AddRange(aspParams)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing all records in the PosSaleNotesTemplates table which partially match the parameters and are ordered as specified.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="aspParams">One or more SqlParameter objects used to filter records. The parameter names must correlate to the column names in order to construct the query.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Const ParamNamePrefix = "@"c

                Dim lstWhere As New List(Of String)
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values use LIKE with the caller's own wildcards. Every other type
                    ' uses equality, as in the exact-match overloads.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' The sort clause goes last, after any WHERE. strOrderBy must be a valid column
                ' list, because it is not passed as a parameter.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    SqlCommand.Parameters.AddRange(aspParams)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing one or more records from the PosSaleNotesTemplates table.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="intSaleNotesTemplateID">Identifes the PosSaleNotesTemplates record(s) to return.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, intSaleNotesTemplateID As Int32) As clsDsPosSaleNotesTemplates
        ' Filters on the id only. If nothing matches, the returned dataset has an empty table
        ' rather than Nothing.
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]" & _
                    " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    ' AddWithValue with an Int32 gives the parameter the SQL int type, matching
                    ' the integer id.
                    SqlCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing one or more records from the PosSaleNotesTemplates table and is ordered as specified.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order.</param>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="intSaleNotesTemplateID">Identifes the PosSaleNotesTemplates record(s) to return.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, intSaleNotesTemplateID As Int32) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]" & _
                    " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    SqlCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing the specified record from the PosSaleNotesTemplates table.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="intSaleNotesTemplateID">Identifes the PosSaleNotesTemplates record to return.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetRecord(scConnection As SqlConnection, intSaleNotesTemplateID As Int32) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                ' Despite the name, this returns a whole dataset. Every row with this id is
                ' included, and none gives an empty table.
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]" & _
                    " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    SqlCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing the records from the PosSaleNotesTemplates table which match the parameters.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="aspParams">One or more SqlParameter objects used to filter records. The parameter names must correlate to the column names in order to construct the query.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Const ParamNamePrefix = "@"c

                Dim lstWhere As New List(Of String)
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Builds the same exact-match filter as GetDataSet. The result is still a dataset,
                ' not a single row.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    SqlCommand.Parameters.AddRange(aspParams)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets an instance of the clsDsPosSaleNotesTemplates class containing the records from the PosSaleNotesTemplates table which partially match the parameters.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="aspParams">One or more SqlParameter objects used to filter records. The parameter names must correlate to the column names in order to construct the query.</param>
    ''' <returns>An instance of the clsDsPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Const ParamNamePrefix = "@"c

                Dim lstWhere As New List(Of String)
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' As in GetDataSetLike, only String values get LIKE. Here too the caller
                    ' supplies any wildcards in the value.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using SqlCommand As New SqlCommand(strSql, scConnection)
                    SqlCommand.CommandTimeout = 60
                    SqlCommand.Parameters.AddRange(aspParams)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Dim Ds As New clsDsPosSaleNotesTemplates
                        SqlDataAdapter.Fill(Ds, "PosSaleNotesTemplates")

                        Return Ds
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

#End Region

#Region " GetDataRow "

    ''' <summary>
    ''' Executes a query and assigns the first record returned to a new instance of the clsDrPosSaleNotesTemplates class.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="stTransaction">An optional transaction in scope.</param>
    ''' <returns>An instance of the clsDrPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDrPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                ' Stays Nothing when the query returns no rows. Callers must check the result
                ' before use.
                Dim drPosSaleNotesTemplates As clsDrPosSaleNotesTemplates = Nothing

                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' If the connection has a pending transaction, the command must be enlisted in it
                ' or execution fails. Nothing is allowed when no transaction is open.
                Using SqlCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    SqlCommand.CommandTimeout = 60

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        ' A bare typed table is filled, not a dataset, because only one row is
                        ' wanted from it.
                        Using dtPosSaleNotesTemplates As New clsDtPosSaleNotesTemplates
                            SqlDataAdapter.Fill(dtPosSaleNotesTemplates)
                            ' SQL Server does not promise any row order without ORDER BY, so with
                            ' several rows in the table, which row lands first can change between
                            ' calls.
                            If dtPosSaleNotesTemplates.Rows.Count > 0 Then drPosSaleNotesTemplates = DirectCast(dtPosSaleNotesTemplates.Rows(0), clsDrPosSaleNotesTemplates)
                        End Using
                    End Using
                End Using

                ' Nothing means the table had no rows. Otherwise this is the first row of a
                ' possibly larger result.
                Return drPosSaleNotesTemplates

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Executes a query which matches the parameters and assigns the first record returned to a new instance of the clsDrPosSaleNotesTemplates class.
    ''' </summary>
    ''' <param name="scConnection">A connection which has already been opened.</param>
    ''' <param name="stTransaction">An optional transaction in scope.</param>
    ''' <param name="aspParams">One or more SqlParameter objects used to filter records.</param>
    ''' <returns>An instance of the clsDrPosSaleNotesTemplates class.</returns>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrPosSaleNotesTemplates
        Using TraceObject As New modPerformance.TraceObject()
            Try
                Const ParamNamePrefix = "@"c

                Dim drPosSaleNotesTemplates As clsDrPosSaleNotesTemplates = Nothing
                Dim lstWhere As New List(Of String)
                Dim strSql = _
                    "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Each parameter adds an exact-match condition. Unlike the Like methods, strings
                ' are compared with equality here.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {ParamNamePrefix}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                ' Enlisting in stTransaction lets this read see changes made earlier in the same
                ' transaction. Pass Nothing when the connection has no pending transaction.
                Using SqlCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    SqlCommand.CommandTimeout = 60
                    SqlCommand.Parameters.AddRange(aspParams)

                    Using SqlDataAdapter As New SqlDataAdapter(SqlCommand)
                        Using dtPosSaleNotesTemplates As New clsDtPosSaleNotesTemplates
                            SqlDataAdapter.Fill(dtPosSaleNotesTemplates)
                            ' With several matching rows, the first one is whichever the server
                            ' returns first, since this query has no ORDER BY.
                            If dtPosSaleNotesTemplates.Rows.Count > 0 Then drPosSaleNotesTemplates = DirectCast(dtPosSaleNotesTemplates.Rows(0), clsDrPosSaleNotesTemplates)
                        End Using
                    End Using
                End Using

                ' Nothing when no row matched every condition.
                Return drPosSaleNotesTemplates

            Catch Ex As Threading.ThreadAbortException
                TraceObject.Exception(Ex)
                Throw

            Catch Ex As Exception
                TraceObject.Exception(Ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

#End Region

End Class
