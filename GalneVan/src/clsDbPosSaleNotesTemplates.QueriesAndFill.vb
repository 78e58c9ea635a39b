Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

#Region " Methods that return a clsDsPosSaleNotesTemplates object. "

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a clsDsPosSaleNotesTemplates object filled with the data retrieved from the table 
    ''' "PosSaleNotesTemplates" using multiple SqlParameters and sorted by the given string.
    ''' </summary>
    ''' <param name="strOrderBy">A string specifying how the data should be sorted.</param>
    ''' <param name="scConnection">SqlConnection object.</param>
    ''' <param name="stTransaction">SqlTransaction, can be null (Nothing in VB.NET)</param>
    ''' <param name="aspParams">Optional. An array of SqlParameters, each specifying what should be 
    ''' retrieved.</param>
    ''' <remarks>A clsDsPosSaleNotesTemplates object.</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        ' Exact-match query on the caller's connection. Every parameter becomes an "=" condition,
        ' and the rows are ordered by strOrderBy.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This throw happens inside the Try, so the caller receives it wrapped by
                        ' the general handler below. This message then follows the method prefix.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter name doubles as the column name. For example,
                    ' "@SaleNotesTemplateText" yields "[SaleNotesTemplateText] =
                    ' @SaleNotesTemplateText". Trim strips every '@' from both ends, so once the
                    ' '@' is gone the name must match a column of the table exactly.
                    lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstConditions.Count > 0 Then
                    ' Conditions are joined with AND, so a row must satisfy every parameter. With
                    ' no parameters the WHERE clause is left out and every row of the table is
                    ' returned.
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' strOrderBy is appended verbatim and has to come after the WHERE clause. It must
                ' be a valid ORDER BY list, such as "[SaleNotesTemplateText] DESC".
                strSqlCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' When scConnection has a pending local transaction, SqlCommand requires
                ' stTransaction to be that transaction. Nothing is accepted only when no
                ' transaction is open on the connection.
                Using cmdCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of 30.
                    cmdCommand.CommandTimeout = 60
                    ' AddRange attaches the caller's own SqlParameter objects to this command. A
                    ' SqlParameter can belong to only one parameter collection, so the same
                    ' instances cannot be passed to a later call; an ArgumentException follows.
                    ' Callers build new parameters for each call.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSaleNotesTemplates()
                        ' Fill opens scConnection if it is closed and closes it again afterwards.
                        ' An already open connection is left open for the caller. An empty result
                        ' still returns the data set, with no rows in "PosSaleNotesTemplates".
                        daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")

                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command. The data set is not disposed and belongs to the caller from
                        ' here on.
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, so it is not wrapped by the
                ' general handler below.
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                ' Every other error is logged, then rethrown as an ApplicationException. The
                ' original is kept as InnerException and its message is appended to the prefix.
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a clsDsPosSaleNotesTemplates object filled with the data retrieved from the table 
    ''' "PosSaleNotesTemplates" using multiple SqlParameters.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object.</param>
    ''' <param name="stTransaction">SqlTransaction, can be null (Nothing in VB.NET)</param>
    ''' <param name="aspParams">Optional. An array of SqlParameters, each specifying what should be 
    ''' retrieved.</param>
    ''' <remarks>A clsDsPosSaleNotesTemplates object.</remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        ' Pattern query on the caller's connection. String values are matched with LIKE and all
        ' others with "=". There is no ORDER BY, so the row order is whatever SQL Server returns.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' LIKE or "=" is chosen from the .NET type of Value at this point. Only a
                    ' System.String gets LIKE, so the caller writes any % or _ wildcards into the
                    ' value itself. Any other type, including SqlString and DBNull, takes the "="
                    ' branch. "= NULL" matches no row while ANSI_NULLS is on.
                    If TypeOf spParam.Value Is String Then
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSaleNotesTemplates()
                        daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")

                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a clsDsPosSaleNotesTemplates object filled with the data retrieved from the table 
    ''' "PosSaleNotesTemplates" using multiple SqlParameters and sorted by the given string.
    ''' </summary>
    ''' <param name="strOrderBy">A string specifying how the data should be sorted.</param>
    ''' <param name="scConnection">SqlConnection object.</param>
    ''' <param name="stTransaction">SqlTransaction, can be null (Nothing in VB.NET)</param>
    ''' <param name="aspParams">Optional. An array of SqlParameters, each specifying what should be 
    ''' retrieved.</param>
    ''' <remarks>A clsDsPosSaleNotesTemplates object.</remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        ' Pattern query on the caller's connection, ordered by strOrderBy. String values use LIKE
        ' and all others use "=".
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same LIKE-or-equals rule as GetDataSetLike: only a System.String value gets
                    ' LIKE. Wildcards come from the value itself.
                    If TypeOf spParam.Value Is String Then
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' strOrderBy is added after the WHERE clause, as SQL requires. An invalid
                ' list fails the whole query.
                strSqlCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSaleNotesTemplates()
                        daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")

                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a clsDsPosSaleNotesTemplates object filled with the data retrieved from the table 
    ''' "PosSaleNotesTemplates".
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object.</param>
    ''' <param name="stTransaction">SqlTransaction, can be null (Nothing in VB.NET)</param>
    ''' <returns>A clsDsPosSaleNotesTemplates object.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleNotesTemplateID As Integer) As clsDsPosSaleNotesTemplates
        ' Looks up one identifier on the caller's connection. It runs the same query as
        ' GetRecord(Integer).
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                Using cmdCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.Int from the Integer argument. An identifier
                    ' with no row gives a data set whose table has no rows.
                    cmdCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSaleNotesTemplates()
                        daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")

                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a clsDsPosSaleNotesTemplates object filled with the data retrieved from the table 
    ''' "PosSaleNotesTemplates".
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object.</param>
    ''' <param name="stTransaction">SqlTransaction, can be null (Nothing in VB.NET)</param>
    ''' <returns>A clsDsPosSaleNotesTemplates object.</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleNotesTemplateID As Integer) As clsDsPosSaleNotesTemplates
        ' Runs the same query as GetDataSet(Integer). Only the method name in the error message
        ' differs.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                Using cmdCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' An identifier with no matching row returns the data set with no rows, not
                    ' Nothing.
                    cmdCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSaleNotesTemplates()
                        daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")

                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a clsDsPosSaleNotesTemplates object filled with the data retrieved from the table 
    ''' "PosSaleNotesTemplates" using multiple SqlParameters.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object.</param>
    ''' <param name="stTransaction">SqlTransaction, can be null (Nothing in VB.NET)</param>
    ''' <param name="aspParams">Optional. An array of SqlParameters, each specifying what should be 
    ''' retrieved.</param>
    ''' <remarks>A clsDsPosSaleNotesTemplates object.</remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        ' Exact-match query on the caller's connection, without ORDER BY. Every parameter becomes
        ' an "=" condition.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstConditions.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached here, so they cannot be passed
                    ' to another call afterwards.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSaleNotesTemplates()
                        daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")

                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a clsDsPosSaleNotesTemplates object filled with the data retrieved from the table 
    ''' "PosSaleNotesTemplates" using multiple SqlParameters.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object.</param>
    ''' <param name="stTransaction">SqlTransaction, can be null (Nothing in VB.NET)</param>
    ''' <param name="aspParams">Optional. An array of SqlParameters, each specifying what should be 
    ''' retrieved.</param>
    ''' <remarks>A clsDsPosSaleNotesTemplates object.</remarks>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates
        ' Pattern query on the caller's connection, without ORDER BY. Only a System.String value
        ' gets LIKE.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached here, so they cannot be passed
                    ' to another call afterwards.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Dim dsDataSet As New clsDsPosSaleNotesTemplates()
                        daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")

                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region " Methods that fill a DataSet object. "

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fills the DataSet object with data from the table "PosSaleNotesTemplates".
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet object.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Loads every row of the table into the caller's data set. It uses its own connection
        ' built from g_strConnectionString.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                ' Each Fill opens its own connection from g_strConnectionString. The query
                ' therefore runs outside any transaction the caller holds on another connection.
                Using dbConn As New SqlConnection(g_strConnectionString)
                    dbConn.Open()

                    Using cmdCommand As New SqlCommand(strSqlCommand, dbConn)
                        cmdCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            ' Rows go into dsDataSet's "PosSaleNotesTemplates" table, which is
                            ' created if missing. Rows already in that table stay. New rows are
                            ' appended, or, when the table has a primary key, rows with a matching
                            ' key are overwritten.
                            daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                        End Using
                    End Using

                    dbConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fills the DataSet object with data from the table "PosSaleNotesTemplates", sorted by the 
    ''' given string.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet object.</param>
    ''' <param name="strOrderBy">A string specifying how the data should be sorted.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' Loads every row into the caller's data set, ordered by strOrderBy, on its own
        ' connection.
        Using clsPerformance As New TraceObject
            Try
                ' strOrderBy is concatenated verbatim and must be a valid ORDER BY list.
                Dim strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using dbConn As New SqlConnection(g_strConnectionString)
                    dbConn.Open()

                    Using cmdCommand As New SqlCommand(strSqlCommand, dbConn)
                        cmdCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                        End Using
                    End Using

                    dbConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fills the DataSet object with data from the table "PosSaleNotesTemplates" using SqlParameters.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet object.</param>
    ''' <param name="aspParams">An array of SqlParameters, each specifying what should be retrieved.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match load into the caller's data set on its own connection. With no parameters
        ' every row is loaded.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstConditions.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                Using dbConn As New SqlConnection(g_strConnectionString)
                    dbConn.Open()

                    Using cmdCommand As New SqlCommand(strSqlCommand, dbConn)
                        cmdCommand.CommandTimeout = 60
                        ' The caller's parameter objects are attached to this command, so a later
                        ' call needs new instances.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            ' Rows already in the table stay. Matching primary keys are
                            ' overwritten and other rows are appended.
                            daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                        End Using
                    End Using

                    dbConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fills the DataSet object with data from the table "PosSaleNotesTemplates" using SqlParameters and 
    ''' sorted by the given string.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet object.</param>
    ''' <param name="strOrderBy">A string specifying how the data should be sorted.</param>
    ''' <param name="aspParams">An array of SqlParameters, each specifying what should be retrieved.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match load into the caller's data set, ordered by strOrderBy, on its own
        ' connection.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstConditions.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' ORDER BY must follow the WHERE clause, so this append comes after the conditions
                ' are joined.
                strSqlCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using dbConn As New SqlConnection(g_strConnectionString)
                    dbConn.Open()

                    Using cmdCommand As New SqlCommand(strSqlCommand, dbConn)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                        End Using
                    End Using

                    dbConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fills the DataSet object with data from the table "PosSaleNotesTemplates" using SqlParameters.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet object.</param>
    ''' <param name="aspParams">An array of SqlParameters, each specifying what should be retrieved.</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Pattern load into the caller's data set on its own connection. Only a System.String
        ' value gets LIKE; everything else uses "=".
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Wildcards come only from the value itself. A string without % or _ acts as
                    ' an exact match, apart from LIKE's own rules for trailing spaces.
                    If TypeOf spParam.Value Is String Then
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                Using dbConn As New SqlConnection(g_strConnectionString)
                    dbConn.Open()

                    Using cmdCommand As New SqlCommand(strSqlCommand, dbConn)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                        End Using
                    End Using

                    dbConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fills the DataSet object with data from the table "PosSaleNotesTemplates" using SqlParameters and 
    ''' sorted by the given string.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet object.</param>
    ''' <param name="strOrderBy">A string specifying how the data should be sorted.</param>
    ''' <param name="aspParams">An array of SqlParameters, each specifying what should be retrieved.</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Pattern load into the caller's data set, ordered by strOrderBy, on its own connection.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand As String                         ' Must be declared outside the Using block.
                Dim spParam As SqlParameter                         ' Must be declared outside the Using block.
                Dim lstConditions As New Generic.List(Of String)    ' Generic List of strings. 

                strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' Appended after the conditions because ORDER BY must follow WHERE.
                strSqlCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using dbConn As New SqlConnection(g_strConnectionString)
                    dbConn.Open()

                    Using cmdCommand As New SqlCommand(strSqlCommand, dbConn)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                        End Using
                    End Using

                    dbConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Fills the DataSet object with data from the table "PosSaleNotesTemplates" for the given 
    ''' primary key values.
    ''' </summary>
    ''' <param name="dsDataSet">A DataSet object.</param>
    ''' <param name="intSaleNotesTemplateID"></param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intSaleNotesTemplateID As Integer)
        ' Loads the row with the given identifier into the caller's data set on its own
        ' connection. An identifier with no row adds nothing and raises no error.
        Using clsPerformance As New TraceObject
            Try
                Dim strSqlCommand = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                Using dbConn As New SqlConnection(g_strConnectionString)
                    dbConn.Open()

                    Using cmdCommand As New SqlCommand(strSqlCommand, dbConn)
                        cmdCommand.CommandTimeout = 60
                        ' AddWithValue infers SqlDbType.Int from the Integer argument.
                        cmdCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            ' A row already in the table with the same primary key, if the table
                            ' defines one, is overwritten rather than duplicated.
                            daAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                        End Using
                    End Using

                    dbConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                clsPerformance.Exception(ex)
                Throw

            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
