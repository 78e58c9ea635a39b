Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShift

    ''' <summary>
    ''' Reads SalesShift rows on the caller's connection and transaction. String values are matched
    ''' with LIKE and all other values with "=", and the rows are sorted by strOrderBy. With no
    ''' parameters, every row is returned in that order.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShift
        Using ptoTrace As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsSalesShift   'Typed dataset we want to fill and return
            Dim liParamPos As List(Of String)   'Array of column/parameter comparisons for a where-clause
            Dim spParamCrnt As SqlParameter    'Parameter we are currently processing
            Dim strSqlString As String  'Sql string to execute

            Try
                liParamPos = New List(Of String)

                'Start the Select statement
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"

                'Go through the parameters
                For Each spParamCrnt In aspParams
                    'Ensure that the parameter name leads with '@' so we know that we are looking at the correct parameter Name
                    If Not spParamCrnt.ParameterName.StartsWith("@") Then
                        ' The column name is taken from the parameter name, so a name without '@'
                        ' is refused before any SQL runs. The exception is raised inside the Try,
                        ' so callers receive it wrapped in the ApplicationException below.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamCrnt.ParameterName)
                    End If

                    'Strip the '@' from the parameter name and add this to the where-clause array
                    If TypeOf spParamCrnt.Value Is String Then
                        ' Only String values get LIKE, so the caller puts any % or _ wildcards in
                        ' the value itself. For example, "@fldSalesShiftComputerName" with the
                        ' value "TILL%" gives "[fldSalesShiftComputerName] LIKE
                        ' @fldSalesShiftComputerName".
                        liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParamCrnt.ParameterName)
                    Else
                        ' Values that are not String, including Nothing and DBNull, get an exact
                        ' "=" comparison. Trim removes '@' from both ends, so the name without it
                        ' must equal a column name, as in "@fldSalesShiftClosed" to
                        ' "[fldSalesShiftClosed]".
                        liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] = " & spParamCrnt.ParameterName)
                    End If
                Next

                'Was a where-clause specified?
                If liParamPos.Count > 0 Then
                    ' The conditions are joined with AND. For two parameters this gives "WHERE
                    ' [fldSalesShiftClosed] = @fldSalesShiftClosed AND [fldSalesShiftNote] LIKE
                    ' @fldSalesShiftNote". With no parameters there is no WHERE and every row is
                    ' read.
                    strSqlString &= " WHERE " & Join(liParamPos.ToArray, " AND ")
                End If
                ' strOrderBy is appended as SQL text, not as a parameter, so it must be a
                ' column list such as "[fldSalesShiftOpenDate] DESC".
                strSqlString &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Fill the dataset
                Using scmdData As New SqlClient.SqlCommand(strSqlString, scConnection, stTransaction)
                    ' Sixty seconds, twice the SqlCommand default of thirty.
                    scmdData.CommandTimeout = 60
                    ' A SqlParameter can belong to only one collection at a time, and disposing
                    ' the command does not release it. The same parameter objects therefore cannot
                    ' be passed to a second call; build new ones each time.
                    scmdData.Parameters.AddRange(aspParams)
                    Using sdatData As New SqlClient.SqlDataAdapter(scmdData)
                        ' A new dataset is made on each call, so it holds only this query's rows.
                        ' No match gives an empty table, not Nothing.
                        dsDataSet = New clsDsSalesShift
                        ' "SalesShift" must match the typed dataset's table name so the rows go
                        ' into its typed table. A closed connection is opened by Fill and closed
                        ' again afterwards.
                        sdatData.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                ' ThreadAbortException is rethrown unchanged rather than wrapped, so the abort
                ' reaches callers as itself.
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                ' All other failures, including the '@' check above, are wrapped, and the original
                ' is kept as InnerException.
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try

            ' This is reached only after a successful fill. Every catch throws, so Nothing is
            ' never returned.
            Return dsDataSet
        End Using

    End Function

    ''' <summary>
    ''' Gets a typed dataset containing the record corresponding to the primary key of the 'SalesShift' table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object</param>
    ''' <param name="stTransaction">SqlTransaction object</param>
    ''' <param name="lngfldSalesShiftID">Id</param>
    Friend Shared Function GetDataSet(
                ByVal scConnection As SqlClient.SqlConnection,
                ByVal stTransaction As SqlClient.SqlTransaction,
                ByVal lngfldSalesShiftID As Long
            ) As clsDsSalesShift

        Using ptoTrace As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsSalesShift   'Typed dataset we want to fill and return
            Dim strSqlString As String  'Sql string to execute

            Try
                'Fill the dataset
                strSqlString = "SELECT " &
                    "[fldSalesShiftID], " &
                    "[fldSalesShiftOpenDate], " &
                    "[fldSalesShiftCloseDate], " &
                    "[fldSalesShiftClosed], " &
                    "[fldSalesShiftComputerName], " &
                    "[fldSalesShiftNote], " &
                    "[fldSalesShiftExported] " &
                    "FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"
                ' As in GetDataSetLikeSort, stTransaction must be the one pending on scConnection,
                ' or Nothing.
                Using sccmData As New SqlClient.SqlCommand(strSqlString, scConnection, stTransaction)
                    sccmData.CommandTimeout = 60

                    'Add parameters
                    sccmData.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

                    Using sdatData As New SqlClient.SqlDataAdapter(sccmData)
                        ' An unknown ID gives an empty table in a new dataset, not Nothing.
                        dsDataSet = New clsDsSalesShift
                        sdatData.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ' The abort is rethrown unchanged; other failures are wrapped with the original as
                ' InnerException.
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: " &
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try

            ' Reached only when the fill succeeded.
            Return dsDataSet
        End Using

    End Function

    ''' <summary>
    ''' Gets a typed dataset containing the record of the 'SalesShift' table corresponding to the primary key
    ''' </summary>
    ''' <param name="scConnection">A SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="lngfldSalesShiftID">Id</param>
    Friend Shared Function GetRecord(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal lngfldSalesShiftID As Long
        ) As clsDsSalesShift
        Using trnTrace As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsSalesShift   'Typed dataset we want to fill and return
            Dim strSqlString As String  'Sql string to execute

            Try
                'Fill the dataset
                strSqlString = "SELECT " &
                    "[fldSalesShiftID], " &
                    "[fldSalesShiftOpenDate], " &
                    "[fldSalesShiftCloseDate], " &
                    "[fldSalesShiftClosed], " &
                    "[fldSalesShiftComputerName], " &
                    "[fldSalesShiftNote], " &
                    "[fldSalesShiftExported] " &
                    "FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"
                ' stTransaction must be the transaction pending on scConnection, or Nothing.
                Using sccmData As New SqlClient.SqlCommand(strSqlString, scConnection, stTransaction)
                    sccmData.CommandTimeout = 60

                    'Add parameters
                    sccmData.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

                    Using sdatData As New SqlClient.SqlDataAdapter(sccmData)
                        ' A new dataset is made per call. An ID with no row yields an empty table.
                        dsDataSet = New clsDsSalesShift
                        sdatData.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ' Aborts pass through unwrapped; every other error is wrapped, so Nothing is never
                ' returned.
                trnTrace.Exception(exError)
                Throw

            Catch exError As Exception
                trnTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.GetRecord: " &
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try

            Return dsDataSet
        End Using

    End Function
    ''' <summary>
    ''' Every parameter is compared with "=", strings included, so wildcards in a value are matched
    ''' literally. GetRecordLike uses LIKE for strings instead.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesShift

        Using ptoTrace As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsSalesShift   'Typed dataset we want to fill and return
            Dim liParamPos As List(Of String)   'Array of column/parameter comparisons for a where-clause
            Dim spParamCrnt As SqlClient.SqlParameter    'Parameter we are currently processing
            Dim strSqlString As String  'Sql string to execute

            Try
                liParamPos = New List(Of String)

                'Start the Select statement
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"

                'Go through the parameters
                For Each spParamCrnt In aspParams
                    'Ensure that the parameter name leads with '@' so we know that we are looking at the correct parameter Name
                    If Not spParamCrnt.ParameterName.StartsWith("@") Then
                        ' The column name comes from the parameter name, so '@' is required. This
                        ' throw is wrapped by the catch below.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamCrnt.ParameterName)
                    End If

                    'Strip the '@' from the parameter name and add this to the where-clause array
                    liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] = " & spParamCrnt.ParameterName)
                Next

                'Was a where-clause specified?
                If liParamPos.Count > 0 Then
                    ' The conditions are joined with AND. With no parameters there is no WHERE and
                    ' the whole table is read.
                    strSqlString &= " WHERE " & Join(liParamPos.ToArray, " AND ")
                End If

                'Fill the dataset
                Using scmdData As New SqlClient.SqlCommand(strSqlString, scConnection, stTransaction)
                    scmdData.CommandTimeout = 60
                    ' These parameter objects now belong to this command's collection and cannot
                    ' be added to another command afterwards.
                    scmdData.Parameters.AddRange(aspParams)
                    Using sdatData As New SqlClient.SqlDataAdapter(scmdData)
                        dsDataSet = New clsDsSalesShift
                        sdatData.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.GetRecord: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try

            Return dsDataSet
        End Using

    End Function

    ''' <summary>
    ''' Same filter rules as GetDataSetLikeSort without the sort: String values use LIKE, and all
    ''' others use "=".
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShift

        Using ptoTrace As New modPerformance.TraceObject()
            Dim dsDataSet As clsDsSalesShift   'Typed dataset we want to fill and return
            Dim liParamPos As List(Of String)   'Array of column/parameter comparisons for a where-clause
            Dim spParamCrnt As SqlParameter    'Parameter we are currently processing
            Dim strSqlString As String  'Sql string to execute

            Try
                liParamPos = New List(Of String)

                'Start the Select statement
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"

                'Go through the parameters
                For Each spParamCrnt In aspParams
                    'Ensure that the parameter name leads with '@' so we know that we are looking at the correct parameter Name
                    If Not spParamCrnt.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamCrnt.ParameterName)
                    End If

                    'Strip the '@' from the parameter name and add this to the where-clause array
                    If TypeOf spParamCrnt.Value Is String Then
                        ' The caller supplies any % or _ wildcards in the string value.
                        liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParamCrnt.ParameterName)
                    Else
                        ' Nothing and DBNull are not String, so they get "=".
                        liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] = " & spParamCrnt.ParameterName)
                    End If
                Next

                'Was a where-clause specified?
                If liParamPos.Count > 0 Then
                    strSqlString &= " WHERE " & Join(liParamPos.ToArray, " AND ")
                End If

                'Fill the dataset
                Using scmdData As New SqlClient.SqlCommand(strSqlString, scConnection, stTransaction)
                    scmdData.CommandTimeout = 60
                    ' Parameter names must match the placeholders built above, and these objects
                    ' cannot be reused in another call.
                    scmdData.Parameters.AddRange(aspParams)
                    Using sdatData As New SqlClient.SqlDataAdapter(scmdData)
                        dsDataSet = New clsDsSalesShift
                        sdatData.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.GetRecord: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try

            ' Reached only after a successful fill; every catch throws.
            Return dsDataSet
        End Using

    End Function

    ''' <summary>
    ''' Fills a typed dataset with the content of the 'SalesShift' table in the database
    ''' </summary>
    ''' <param name="dsDataSet">A typed dataset that extends 'DataSet'</param>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet)
        ' Reads the whole table on a connection of its own. It cannot take part in a caller's
        ' transaction.
        Using ptoTrace As New modPerformance.TraceObject()
            Dim strSqlString As String  'Sql string to execute

            Try
                'Open the connection and fill the dataset
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"
                ' The connection is built from modGlobals.g_strConnectionString and disposed when
                ' the block ends, even on failure.
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()

                    'Fill the data set including key field values
                    Using scmd As New SqlCommand(strSqlString, scnConnection)
                        scmd.CommandTimeout = 60
                        Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                            ' Fill adds to whatever the dataset already holds, because it is not
                            ' cleared first. If the table has a primary key, rows with a matching
                            ' key are refreshed rather than duplicated.
                            sdatData.Fill(dsDataSet, "SalesShift")
                        End Using
                    End Using

                    ' Closing here releases the connection as soon as the read is done. The Using
                    ' block still closes it if Fill throws.
                    scnConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub
    ''' <summary>
    ''' strOrderBy is inserted as SQL text and must be a column list, for example
    ''' "[fldSalesShiftOpenDate]".
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String)
        Using ptoTrace As New modPerformance.TraceObject()
            Dim strSqlString As String  'Sql string to execute

            Try
                'Open the connection and fill the dataset
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()

                    'Fill the data set including key field values
                    Using scmd As New SqlCommand(strSqlString, scnConnection)
                        scmd.CommandTimeout = 60
                        Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                            ' The rows are appended to the existing contents of dsDataSet.
                            sdatData.Fill(dsDataSet, "SalesShift")
                        End Using
                    End Using

                    scnConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Fills a typed dataset with the content of the 'SalesShift' table in the database comparing according to any number of parameters provided
    ''' </summary>
    ''' <param name="dsDataSet">A typed dataset that extends 'DataSet'</param>
    ''' <param name="aspParams">Any number of System.Data.SqlClient.SqlParameter parameter defining the column name to compare and the value to compare with. The parameter name follows the column name</param>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' Every parameter is compared with "=". The parameter name without '@' must equal a column
        ' name.
        Using ptoTrace As New modPerformance.TraceObject()
            Dim liParamPos As List(Of String)   'Array of column/parameter comparisons for a where-clause
            Dim spParamCrnt As SqlClient.SqlParameter    'Parameter we are currently processing
            Dim strSqlString As String  'Sql string to execute

            Try
                liParamPos = New List(Of String)

                'Start the Select statement
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"

                'Go through the parameters
                For Each spParamCrnt In aspParams
                    'Ensure that the parameter name leads with '@' so we know that we are looking at the correct parameter Name
                    If Not spParamCrnt.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamCrnt.ParameterName)
                    End If

                    'Strip the '@' from the parameter name and add this to the where-clause array
                    liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] = " & spParamCrnt.ParameterName)
                Next

                'Was a where-clause specified?
                If liParamPos.Count > 0 Then
                    ' With no parameters there is no WHERE and every row is added.
                    strSqlString &= " WHERE " & Join(liParamPos.ToArray, " AND ")
                End If

                'Open the connection and fill the dataset
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()

                    'Fill the data set including key field values
                    Using scmd As New SqlCommand(strSqlString, scnConnection)
                        scmd.CommandTimeout = 60
                        ' These parameter objects become owned by this command and cannot be
                        ' passed to a later call.
                        scmd.Parameters.AddRange(aspParams)
                        Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                            ' The rows are added to what dsDataSet already holds.
                            sdatData.Fill(dsDataSet, "SalesShift")
                        End Using
                    End Using

                    scnConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' This is the "=" filter with an ORDER BY appended after the WHERE. strOrderBy must be
    ''' SQL column text.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using ptoTrace As New modPerformance.TraceObject()
            Dim liParamPos As List(Of String)   'Array of column/parameter comparisons for a where-clause
            Dim spParamCrnt As SqlClient.SqlParameter    'Parameter we are currently processing
            Dim strSqlString As String  'Sql string to execute

            Try
                liParamPos = New List(Of String)

                'Start the Select statement
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"

                'Go through the parameters
                For Each spParamCrnt In aspParams
                    'Ensure that the parameter name leads with '@' so we know that we are looking at the correct parameter Name
                    If Not spParamCrnt.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamCrnt.ParameterName)
                    End If

                    'Strip the '@' from the parameter name and add this to the where-clause array
                    liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] = " & spParamCrnt.ParameterName)
                Next

                'Was a where-clause specified?
                If liParamPos.Count > 0 Then
                    strSqlString &= " WHERE " & Join(liParamPos.ToArray, " AND ")
                End If

                ' ORDER BY must come after the WHERE clause, so it is appended last.
                strSqlString &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Open the connection and fill the dataset
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()

                    'Fill the data set including key field values
                    Using scmd As New SqlCommand(strSqlString, scnConnection)
                        scmd.CommandTimeout = 60
                        ' These parameter objects cannot be reused in another call after this.
                        scmd.Parameters.AddRange(aspParams)
                        Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                            sdatData.Fill(dsDataSet, "SalesShift")
                        End Using
                    End Using

                    scnConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' String values use LIKE, with caller-supplied wildcards, and all other values use "=". The
    ''' rows are added to dsDataSet without clearing it.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using ptoTrace As New modPerformance.TraceObject()
            Dim liParamPos As List(Of String)   'Array of column/parameter comparisons for a where-clause
            Dim spParamCrnt As SqlClient.SqlParameter    'Parameter we are currently processing
            Dim strSqlString As String  'Sql string to execute

            Try
                liParamPos = New List(Of String)

                'Start the Select statement
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"

                'Go through the parameters
                For Each spParamCrnt In aspParams
                    'Ensure that the parameter name leads with '@' so we know that we are looking at the correct parameter Name
                    If Not spParamCrnt.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamCrnt.ParameterName)
                    End If

                    'Strip the '@' from the parameter name and add this to the where-clause array
                    If TypeOf spParamCrnt.Value Is String Then
                        liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParamCrnt.ParameterName)
                    Else
                        liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] = " & spParamCrnt.ParameterName)
                    End If
                Next

                'Was a where-clause specified?
                If liParamPos.Count > 0 Then
                    strSqlString &= " WHERE " & Join(liParamPos.ToArray, " AND ")
                End If

                'Open the connection and fill the dataset
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()

                    'Fill the data set including key field values
                    Using scmd As New SqlCommand(strSqlString, scnConnection)
                        scmd.CommandTimeout = 60
                        ' Parameter names must match the placeholders built above, and the same
                        ' objects cannot be passed again.
                        scmd.Parameters.AddRange(aspParams)
                        Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                            sdatData.Fill(dsDataSet, "SalesShift")
                        End Using
                    End Using

                    scnConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' This is the LIKE filter with an ORDER BY appended after the WHERE.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using ptoTrace As New modPerformance.TraceObject()
            Dim liParamPos As List(Of String)   'Array of column/parameter comparisons for a where-clause
            Dim spParamCrnt As SqlClient.SqlParameter    'Parameter we are currently processing
            Dim strSqlString As String  'Sql string to execute

            Try
                liParamPos = New List(Of String)

                'Start the Select statement
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"

                'Go through the parameters
                For Each spParamCrnt In aspParams
                    'Ensure that the parameter name leads with '@' so we know that we are looking at the correct parameter Name
                    If Not spParamCrnt.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamCrnt.ParameterName)
                    End If

                    'Strip the '@' from the parameter name and add this to the where-clause array
                    If TypeOf spParamCrnt.Value Is String Then
                        liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParamCrnt.ParameterName)
                    Else
                        liParamPos.Add("[" & spParamCrnt.ParameterName.Trim(New Char() {"@"}) & "] = " & spParamCrnt.ParameterName)
                    End If
                Next

                'Was a where-clause specified?
                If liParamPos.Count > 0 Then
                    strSqlString &= " WHERE " & Join(liParamPos.ToArray, " AND ")
                End If

                ' Appended after the WHERE clause, as SQL requires.
                strSqlString &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Open the connection and fill the dataset
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()

                    'Fill the data set including key field values
                    Using scmd As New SqlCommand(strSqlString, scnConnection)
                        scmd.CommandTimeout = 60
                        ' These parameter objects are owned by this command from here on.
                        scmd.Parameters.AddRange(aspParams)
                        Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                            sdatData.Fill(dsDataSet, "SalesShift")
                        End Using
                    End Using

                    scnConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub


    ''' <summary>
    ''' Fills a typed dataset with a record of the 'SalesShift' table in the database where primary key matches
    ''' </summary>
    ''' <param name="dsDataSet">A typed dataset that extends 'DataSet'</param>
    ''' <param name="lngfldSalesShiftID">Id</param>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal lngfldSalesShiftID As Long)
        ' Reads at most the row with this ID on a connection of its own. An unknown ID adds
        ' nothing to dsDataSet.
        Using ptoTrace As New modPerformance.TraceObject()
            Dim strSqlString As String  'Sql string to execute


            Try
                'Open the connection and fill the dataset
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()

                    'Fill the data set including key field values
                    Using scmd As New SqlClient.SqlCommand(strSqlString, scnConnection)
                        scmd.CommandTimeout = 60

                        'Add parameters
                        scmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

                        'Fill the dataset
                        Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                            ' The row is merged into existing contents. It is a refresh only if
                            ' the table has a primary key; otherwise a duplicate row is added.
                            sdatData.Fill(dsDataSet, "SalesShift")
                        End Using
                    End Using

                    scnConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " &
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub
    ''' <summary>
    ''' strOrderBy is inserted as SQL text after the key filter, so it must be a column
    ''' list.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal lngfldSalesShiftID As Long)
        Using ptoTrace As New modPerformance.TraceObject()
            Dim strSqlString As String  'Sql string to execute


            Try
                'Open the connection and fill the dataset
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scnConnection.Open()

                    'Fill the data set including key field values
                    Using scmd As New SqlClient.SqlCommand(strSqlString, scnConnection)
                        scmd.CommandTimeout = 60

                        'Add parameters
                        scmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

                        'Fill the dataset
                        Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                            sdatData.Fill(dsDataSet, "SalesShift")
                        End Using
                    End Using

                    scnConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Fills a typed dataset with the content of the 'SalesShift' table in the database
    ''' </summary>
    ''' <param name="dsDataSet">A typed dataset that extends 'DataSet'</param>
    ''' <param name="scConnection">A SqlConnection object associated and open</param>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As SqlClient.SqlConnection)
        ' The command carries no transaction, so scConnection must not have one pending or
        ' SqlClient refuses to run it. A closed connection is opened by Fill and closed again.
        Using ptoTrace As New modPerformance.TraceObject()
            Dim strSqlString As String  'Sql string to execute

            Try
                'Fill the dataset
                strSqlString = "SELECT " & _
                    "[fldSalesShiftID], " & _
                    "[fldSalesShiftOpenDate], " & _
                    "[fldSalesShiftCloseDate], " & _
                    "[fldSalesShiftClosed], " & _
                    "[fldSalesShiftComputerName], " & _
                    "[fldSalesShiftNote], " & _
                    "[fldSalesShiftExported] " & _
                    "FROM [SalesShift]"
                ' The caller keeps ownership of scConnection, which is neither disposed nor closed
                ' here.
                Using scmd As New SqlCommand(strSqlString, scConnection)
                    scmd.CommandTimeout = 60
                    Using sdatData As New SqlClient.SqlDataAdapter(scmd)
                        ' The rows are appended to what dsDataSet already holds.
                        sdatData.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ' The abort is rethrown unchanged; other failures are wrapped with the original as
                ' InnerException.
                ptoTrace.Exception(exError)
                Throw

            Catch exError As Exception
                ptoTrace.Exception(exError)
                Throw New ApplicationException("clsDbSalesShift.Fill: " & _
                    "Error retrieving data from table ""SalesShift"": " & exError.Message, exError)

            End Try
        End Using

    End Sub
End Class
