Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

#Region " Generated Code "

    ''' <summary>
    ''' Rejects sort expressions that contain anything other than column names,
    ''' brackets, commas, dots and spaces.
    ''' </summary>
    ''' <param name="strOrderBy">Sort order.</param>
    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
        ' The sort text is joined straight into the SQL, so this pattern is the only filter on it.
        ' Only word characters, whitespace, square brackets, commas and dots may appear.
        ' "[SaleNotesTemplateText] DESC, SaleNotesTemplateID" passes, while text holding a quote,
        ' semicolon, hyphen or parenthesis throws. A value of Nothing is not tested.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' This is thrown inside the caller's Try before any SQL is built, so callers receive
            ' it wrapped in that method's ApplicationException, with "Invalid sort order" inside
            ' the message.
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
    End Sub

    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataRow entitled
    ''' SaleNotesTemplate for editing.
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <param name="aspParams">Optional array of SqlParameter objects used for filtering</param>
    ''' <returns>A clsDrPosSaleNotesTemplates object.</returns>
    ''' <remarks>Used primarily for recordset updates. Not populated with LookUp table info.</remarks>
    Friend Shared Function GetDataRowLike(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) _
    As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates

        ' Because the trace object sits in a Using, it is disposed on every way out, including the
        ' rethrows in the handlers below.
        Using tpTrace As New TraceObject

            Dim datNewDataRow As clsDrPosSaleNotesTemplates = Nothing

            'Fill the data table structure.
            Try

                Dim strSQL As String
                Dim aryWhereClause As New List(Of String)
                Dim spParam As SqlParameter

                'Set up the base SQL statement
                strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM " & _
                            "[PosSaleNotesTemplates]"

                'Add the where clause data, if available
                For Each spParam In aspParams

                    ' The parameter name does two jobs. Without its '@' it becomes the column
                    ' name, and in full it is the placeholder, so "@SaleNotesTemplateText" gives
                    ' "[SaleNotesTemplateText] LIKE @SaleNotesTemplateText". Without the leading
                    ' '@' the placeholder would be read as a column, so the name is rejected
                    ' before any SQL is built.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'Add whereclause info
                    If TypeOf spParam.Value Is String Then
                        ' Only a String value gets LIKE. The caller puts any wildcards such as %
                        ' or _ into the value itself. Trim removes '@' from both ends of the name.
                        aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Any non-string value, DBNull included, is compared with "=". For
                        ' example, an integer "@SaleNotesTemplateID" gives "[SaleNotesTemplateID]
                        ' = @SaleNotesTemplateID".
                        aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If

                Next

                'Add the where clause to the SQL statement
                If aryWhereClause.Count > 0 Then
                    ' The conditions are joined with AND, so each extra parameter narrows the
                    ' result. Called with no parameters, the ParamArray is empty, no WHERE is
                    ' added and every template is read.
                    strSQL = strSQL & " WHERE " & Join(aryWhereClause.ToArray, " AND ")
                End If

                'Set up the command object
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The caller's SqlParameter objects are added to this command as they are. A
                    ' SqlParameter can belong to only one parameter collection at a time, so
                    ' passing the same objects to a second query raises an ArgumentException.
                    ' Every query here gets 60 seconds before the command times out.
                    cmCommand.CommandTimeout = 60

                    'Set up the parameters 
                    cmCommand.Parameters.AddRange(aspParams)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Using dtTable As New clsDtPosSaleNotesTemplates
                            'Fill a data table.
                            daAdapter.Fill(dtTable)

                            ' Only the first row is kept. If the filters match several rows the
                            ' rest are dropped, and with no ORDER BY the database does not promise
                            ' which row comes first.
                            If dtTable.Rows.Count > 0 Then
                                ' The cast relies on the typed table building its rows as
                                ' clsDrPosSaleNotesTemplates. A failed cast is caught below and
                                ' reported as a retrieval error.
                                datNewDataRow = CType(dtTable.Rows(0), clsDrPosSaleNotesTemplates)
                            End If

                        End Using

                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is traced and then rethrown unchanged with a bare Throw,
                ' keeping its stack, instead of being wrapped like other errors. The runtime
                ' raises it again at the end of the handler in any case.
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                ' Every other failure, including the '@' check and a rejected sort order, is
                ' traced and then wrapped in an ApplicationException. Its message adds the
                ' original message to a fixed prefix, and the original stays as InnerException.
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

            ' Nothing comes back when no row matched, so callers must test for it before use.
            Return datNewDataRow
        End Using
    End Function

    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataRow entitled
    ''' SaleNotesTemplate for editing.
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">>A valid SqlTransaction object. Set to Nothing if unused.</param>
    ''' <param name="intSaleNotesTemplateID">intSaleNotesTemplateID key of the clsDrPosSaleNotesTemplates requested.</param>
    ''' <returns>A clsDrPosSaleNotesTemplates object.</returns>
    ''' <remarks>Used primarily for recordset updates. Not populated with LookUp table info.</remarks>
    Friend Shared Function GetDataRow(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction, ByVal intSaleNotesTemplateID As Integer) _
    As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            Dim datNewDataRow As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates = Nothing

            'Fill the data table structure.
            Try

                ' Only the key value goes in as a parameter, so the statement text is the same for
                ' every ID.
                Dim strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                'Set up command
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'Set parameters
                    cmCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        Using dtTable As New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates()
                            'Fill a data table.
                            daAdapter.Fill(dtTable)

                            ' An ID with no row yields Nothing rather than an exception.
                            If dtTable.Rows.Count > 0 Then
                                datNewDataRow = CType(dtTable.Rows(0), clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates)
                            Else
                                'Return a blank datarow (already set to nothing)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                'Unable to get a row, throw an exception.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

            Return datNewDataRow
        End Using
    End Function

    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataTable entitled
    ''' SaleNotesTemplate (Strongly Typed).
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <returns>A clsDtPosSaleNotesTemplates object.</returns>
    ''' <remarks>Not used for updating.</remarks>

    Friend Shared Function GetDataTable(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) _
    As clsDtPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                'Set up command
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'execute the query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a data table.
                        Dim dtTable As New clsDtPosSaleNotesTemplates()
                        daAdapter.Fill(dtTable)

                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command. The filled table is not disposed and belongs to the caller.
                        Return dtTable
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                'Unable to get a row, throw an exception.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataTable entitled
    ''' SaleNotesTemplate (Strongly Typed).
    ''' </summary>
    ''' <param name="strOrderBy">Sort order.</param>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <returns>A clsDtPosSaleNotesTemplates object.</returns>
    ''' <remarks>Allows sorting order. Not used for updating.</remarks>

    Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) _
    As clsDtPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                ' The check runs inside the Try, so a rejected sort order never reaches the
                ' database and comes out as the wrapped ApplicationException below.
                CheckOrderBy(strOrderBy)

                Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Set up command
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'execute the query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a data table.
                        Dim dtTable As New clsDtPosSaleNotesTemplates()
                        daAdapter.Fill(dtTable)

                        Return dtTable
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                'Unable to get a row, throw an exception.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataTable entitled
    ''' SaleNotesTemplate (Strongly Typed).
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <param name="aspParams">Optional array of SqlParameter objects used for filtering.</param>
    ''' <returns>A clsDtPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow sorting or updating.</remarks>
    Friend Shared Function GetDataTable(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) _
    As clsDtPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                Dim strSQL As String
                Dim aryWhereClause As New List(Of String)
                Dim spParam As SqlParameter

                'Set up the base SQL statement
                strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM " & _
                            "[PosSaleNotesTemplates]"

                'Add the where clause data, if available
                For Each spParam In aspParams

                    ' The same '@' rule as in GetDataRowLike applies. The bare name becomes the
                    ' column and the full name the placeholder.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'Add whereclause info
                    aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)

                Next

                'Add the where clause to the SQL statement
                If aryWhereClause.Count > 0 Then
                    ' Unlike the Like variants, every value here is compared with "=", so a string
                    ' holding % is matched as literal text.
                    strSQL = strSQL & " WHERE " & Join(aryWhereClause.ToArray, " AND ")
                End If

                'Set up the command object
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'Set up the parameters 
                    cmCommand.Parameters.AddRange(aspParams)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a data table.
                        Dim dtTable As New clsDtPosSaleNotesTemplates()
                        daAdapter.Fill(dtTable)

                        Return dtTable

                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataTable entitled
    ''' SaleNotesTemplate (Strongly Typed).
    ''' </summary>
    ''' <param name="strOrderBy">Sort order.</param>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <param name="aspParams">Optional array of SqlParameter objects used for filtering.</param>
    ''' <returns>A clsDtPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow updating.</remarks>
    Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) _
    As clsDtPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                Dim strSQL As String
                Dim aryWhereClause As New List(Of String)
                Dim spParam As SqlParameter

                'Set up the base SQL statement
                strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM " & _
                            "[PosSaleNotesTemplates]"

                'Add the where clause data, if available
                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'Add whereclause info
                    aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)

                Next

                'Add the where clause to the SQL statement
                If aryWhereClause.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(aryWhereClause.ToArray, " AND ")
                End If

                ' The sort is checked and then appended after the WHERE clause, because ORDER BY
                ' must come last in the statement.
                CheckOrderBy(strOrderBy)

                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Set up the command object
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'Set up the parameters 
                    cmCommand.Parameters.AddRange(aspParams)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a data table.
                        Dim dtTable As New clsDtPosSaleNotesTemplates()
                        daAdapter.Fill(dtTable)

                        Return dtTable

                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataTable entitled
    ''' SaleNotesTemplate (Strongly Typed).
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <param name="aspParams">Optional array of SqlParameter objects used for filtering.</param>
    ''' <returns>A clsDtPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow sorting or updating. Allows wildcard matching.</remarks>
    Friend Shared Function GetDataTableLike(
                                ByVal scConnection As SqlConnection,
                                ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) _
                                 As clsDtPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                Dim strSQL As String
                Dim aryWhereClause As New List(Of String)
                Dim spParam As SqlParameter

                'Set up the base SQL statement
                strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM " &
                             "[PosSaleNotesTemplates]"

                'Add the where clause data, if available
                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'Add whereclause info
                    If TypeOf spParam.Value Is String Then
                        ' A string filter here matches by pattern. A second parameter of another
                        ' type still narrows the result through "=".
                        aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If

                Next

                'Add the where clause to the SQL statement
                If aryWhereClause.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(aryWhereClause.ToArray, " AND ")
                End If

                'Set up the command object
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'Set up the parameters 
                    cmCommand.Parameters.AddRange(aspParams)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a data table.
                        Dim dtTable As New clsDtPosSaleNotesTemplates()
                        daAdapter.Fill(dtTable)

                        Return dtTable

                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataTable entitled
    ''' SaleNotesTemplate (Strongly Typed).
    ''' </summary>
    ''' <param name="strOrderBy">Sort order.</param>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <param name="aspParams">Optional array of SqlParameter objects used for filtering.</param>
    ''' <returns>A clsDtPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow updating. Allows wildcard matching.</remarks>
    Friend Shared Function GetDataTableLikeSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) _
    As clsDtPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                Dim strSQL As String
                Dim aryWhereClause As New List(Of String)
                Dim spParam As SqlParameter

                'Set up the base SQL statement
                strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM " & _
                            "[PosSaleNotesTemplates]"

                'Add the where clause data, if available
                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'Add whereclause info
                    If TypeOf spParam.Value Is String Then
                        ' Strings use LIKE and other values use "=", the same rule as in
                        ' GetDataRowLike and GetDataTableLike.
                        aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If

                Next

                'Add the where clause to the SQL statement
                If aryWhereClause.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(aryWhereClause.ToArray, " AND ")
                End If

                CheckOrderBy(strOrderBy)

                ' ORDER BY follows any WHERE clause. With no filter parameters the whole table is
                ' sorted.
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Set up the command object
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'Set up the parameters 
                    cmCommand.Parameters.AddRange(aspParams)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a data table.
                        Dim dtTable As New clsDtPosSaleNotesTemplates()
                        daAdapter.Fill(dtTable)

                        Return dtTable

                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataTable entitled
    ''' SaleNotesTemplate (Strongly Typed).
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <param name="intSaleNotesTemplateID">intSaleNotesTemplateID key of the PosSaleNotesTemplates requested.</param>
    ''' <returns>A clsDtPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow sorting or updating.</remarks>
    Friend Shared Function GetDataTable(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction, ByVal intSaleNotesTemplateID As Integer) _
    As clsDtPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                ' An unknown ID gives an empty table here, not Nothing as in GetDataRow.
                Dim strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                'Set up command
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'Set parameters
                    cmCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a data table.
                        Dim dtTable As New clsDtPosSaleNotesTemplates()
                        daAdapter.Fill(dtTable)

                        Return dtTable

                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Overloads auxiliary method. Gets a DataTable entitled
    ''' SaleNotesTemplate (Strongly Typed).
    ''' </summary>
    ''' <param name="strOrderBy">Sort order.</param>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <param name="intSaleNotesTemplateID">intSaleNotesTemplateID key of the PosSaleNotesTemplates requested.</param>
    ''' <returns>A clsDtPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow updating.</remarks>
    Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction, ByVal intSaleNotesTemplateID As Integer) _
    As clsDtPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                CheckOrderBy(strOrderBy)

                ' The sort applies only to the rows sharing the one requested ID.
                Dim strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Set up command
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'Set parameters
                    cmCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a data table.
                        Dim dtTable As New clsDtPosSaleNotesTemplates()
                        daAdapter.Fill(dtTable)

                        Return dtTable

                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Gets a DataSet entitled
    ''' PosSaleNotesTemplates (Strongly Typed).
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <returns>A clsDsPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow sorting or updating.</remarks>
    Friend Shared Function GetDataSet(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) _
    As clsDsPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                'Set up command
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'execute the query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        'Fill a dataset.
                        Dim dsSet As New clsDsPosSaleNotesTemplates()
                        ' Fill puts the rows into the DataSet table named "PosSaleNotesTemplates".
                        ' If the typed DataSet's table had another name, Fill would add a new
                        ' untyped table of this name, and the typed table would stay empty.
                        daAdapter.Fill(dsSet, "PosSaleNotesTemplates")

                        Return dsSet
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet entitled
    ''' PosSaleNotesTemplates (Strongly Typed).
    ''' </summary>
    ''' <param name="strOrderBy">Sort order.</param>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <returns>A clsDsPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow updating.</remarks>
    Friend Shared Function GetDataSetSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) _
    As clsDsPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                CheckOrderBy(strOrderBy)

                Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Set up command
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'execute the query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        'Fill a dataset.
                        Dim dsSet As New clsDsPosSaleNotesTemplates()
                        daAdapter.Fill(dsSet, "PosSaleNotesTemplates")

                        Return dsSet
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet entitled
    ''' PosSaleNotesTemplates (Strongly Typed).
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection object.</param>
    ''' <param name="stTransaction">A valid SqlTransaction object. Set to Nothing if not using Transactions.</param>
    ''' <param name="aspParams">Optional array of SqlParameter objects used for filtering</param>
    ''' <returns>A clsDsPosSaleNotesTemplates object.</returns>
    ''' <remarks>Does not allow sorting or updating.</remarks>
    Friend Shared Function GetDataSet(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsPosSaleNotesTemplates

        Using tpTrace As New TraceObject

            'Fill the data table structure.
            Try
                Dim strSQL As String
                Dim aryWhereClause As New List(Of String)
                Dim spParam As SqlParameter

                'Set up the base SQL statement
                strSQL = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM " & _
                            "[PosSaleNotesTemplates]"

                'Add the where clause data, if available
                For Each spParam In aspParams

                    ' A name without '@' is rejected here too, and that error is wrapped by the
                    ' handler below.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    'Add whereclause info
                    aryWhereClause.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)

                Next

                'Add the where clause to the SQL statement
                If aryWhereClause.Count > 0 Then
                    ' Filters for the DataSet result are equality only. No LIKE form is offered
                    ' for DataSets.
                    strSQL = strSQL & " WHERE " & Join(aryWhereClause.ToArray, " AND ")
                End If

                'Set up the command object
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    'Set up the parameters 
                    cmCommand.Parameters.AddRange(aspParams)

                    'Execute this query.
                    Using daAdapter As New SqlDataAdapter(cmCommand)

                        'Fill a dataset.
                        Dim dsSet As New clsDsPosSaleNotesTemplates()
                        ' The same table name rule applies here. The rows land in the typed table
                        ' only while its name matches this string.
                        daAdapter.Fill(dsSet, "PosSaleNotesTemplates")

                        Return dsSet

                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                tpTrace.Exception(ex)

                Throw
            Catch ex As System.Exception
                tpTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
