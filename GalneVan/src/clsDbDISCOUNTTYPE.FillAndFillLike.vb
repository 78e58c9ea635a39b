Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbDISCOUNTTYPE

#Region " Standard Fill Methods "

    ''' <summary>
    ''' Retireves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to put the retrieved rows into.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet)
        ' Opens and disposes of its own connection from g_strConnectionString. Returns every row
        ' of DISCOUNTTYPE, unfiltered and in no set order.
        Using objTracer As New TraceObject
            Try

                Const strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' The command fails after 5 seconds instead of the 30-second SqlClient
                        ' default. The timeout arrives as a SqlException and is wrapped below like
                        ' any other error.
                        scCommand.CommandTimeout = 5
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' The rows go into the DataSet table "DISCOUNTTYPE", which is created
                            ' if it does not exist. An existing table keeps its rows, so filling
                            ' the same DataSet twice adds the rows again. If the table has a
                            ' primary key, matching rows are updated instead.
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        End Using
                    End Using
                    ' If anything above throws, this line is skipped, but End Using still disposes
                    ' of the connection, which closes it.
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                ' ThreadAbortException is rethrown unwrapped. Its catch must stay ahead of the
                ' general catch, which would otherwise wrap it. The runtime raises it again at the
                ' end of the catch block in any case.
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                ' Every failure reaches the caller as an ApplicationException with the original
                ' exception as InnerException. This includes the ApplicationException thrown by
                ' the parameter-name check and by ValidatedOrderBy. Every method in this class
                ' uses the "clsDbDISCOUNTTYPE.Fill" prefix, whichever one actually ran.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retireves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to put the retrieved rows into.</param>
    ''' <param name="strOrderBy">A string containing the names of the columns to sort the rows by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' Same as the unfiltered Fill, but sorted by strOrderBy once it passes ValidatedOrderBy.
        Using objTracer As New TraceObject
            Try

                ' The sort text is joined into the statement because ORDER BY cannot take a
                ' parameter, so it must pass through ValidatedOrderBy first.
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

#End Region

#Region " Fill with parameters "

    ''' <summary>
    ''' Retireves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to put the retrieved rows into.</param>
    ''' <param name="aspParams">An array of column names/values to filter the results by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' Filters by exact equality on every parameter, joined with AND, on a connection of its
        ' own.
        Using objTracer As New TraceObject
            Try

                Dim alColumnList As List(Of String) = New List(Of String)
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Dim spParam As SqlParameter

                ' When no filter values are given, aspParams is an empty array and the loop does
                ' nothing. An explicit Nothing makes the loop throw, and the error is wrapped
                ' below.
                For Each spParam In aspParams
                    ' The same name is used both as the placeholder in the SQL text and, with '@'
                    ' trimmed, as the column name, so it must carry the leading '@'.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A parameter named "@fldDiscountTypeActive" adds "[fldDiscountTypeActive] =
                    ' @fldDiscountTypeActive". The parameter name therefore has to be a
                    ' DISCOUNTTYPE column name with '@' in front. Trim also removes any '@' at the
                    ' end of the name.
                    alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters there is no WHERE clause, and every row is returned.
                If alColumnList.Count > 0 Then
                    strSql &= " WHERE " & Join(alColumnList.ToArray, " AND ")
                End If


                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The caller's SqlParameter objects are attached to this command.
                        ' SqlClient refuses to add a parameter that is already held by another
                        ' command's collection, so each call needs fresh SqlParameter instances.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retireves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to put the retrieved rows into.</param>
    ''' <param name="strOrderBy">A string containing the names of the columns to sort the rows by.</param>
    ''' <param name="aspParams">An array of column names/values to filter the results by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' Same filtering as Fill with parameters, followed by the validated sort.
        Using objTracer As New TraceObject
            Try

                Dim alColumnList As List(Of String) = New List(Of String)
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                If alColumnList.Count > 0 Then
                    strSql &= " WHERE " & Join(alColumnList.ToArray, " AND ")
                End If

                ' ORDER BY must follow the WHERE clause, so it is appended only after the filters
                ' have been joined.
                strSql &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The dataset to put the retrieved rows into</param>
    ''' <param name="aspParams">An array of column names/values to filter the results by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' Same as Fill with parameters, except that string values are matched with LIKE, so the
        ' caller supplies any wildcards.
        Using objTracer As New TraceObject
            Try

                Dim alColumnList As List(Of String) = New List(Of String)
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only values of type String use LIKE. Numbers, Booleans and DBNull.Value are
                    ' compared with "=".
                    If TypeOf (spParam.Value) Is String Then
                        ' With a value such as "Staff%", every description starting with "Staff"
                        ' matches. Without % or _ the value must match as a whole, and a % or _
                        ' inside the value still acts as a wildcard.
                        alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alColumnList.Count > 0 Then
                    strSql &= " WHERE " & Join(alColumnList.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The dataset to put the retrieved rows into</param>
    ''' <param name="strOrderBy">A string containing the names of the columns to sort the rows by.</param>
    ''' <param name="aspParams">An array of column names/values to filter the results by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' FillLike followed by the validated sort.
        Using objTracer As New TraceObject
            Try

                Dim alColumnList As List(Of String) = New List(Of String)
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf (spParam.Value) Is String Then
                        alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alColumnList.Count > 0 Then
                    strSql &= " WHERE " & Join(alColumnList.ToArray, " AND ")
                End If

                strSql &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

#End Region

#Region " Column specific Fill methods with connections"

    ''' <summary>
    ''' Retrieves the discount type row with the given ID.
    ''' </summary>
    ''' <param name="dsDataSet">The dataset to put the retrieved rows into.</param>
    ''' <param name="lngfldDiscountTypeID">The discount type ID that identifies the row to retrieve.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldDiscountTypeID As Long)
        ' Returns the rows whose fldDiscountTypeID equals the argument. When no row has that ID,
        ' the DataSet is left as it was.
        Using objTracer As New TraceObject
            Try

                Const strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue takes its SQL type from the Long argument, which maps to
                        ' bigint.
                        scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves the discount type row with the given ID.
    ''' </summary>
    ''' <param name="dsDataSet">The dataset to put the retrieved rows into.</param>
    ''' <param name="strOrderBy">A string containing the names of the columns to sort the rows by.</param>
    ''' <param name="lngfldDiscountTypeID">The discount type ID that identifies the row to retrieve.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldDiscountTypeID As Long)
        ' Same lookup by ID, with the validated sort applied.
        Using objTracer As New TraceObject
            Try

                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

#End Region

#Region " Standard Fill methods using an existing connection "

    ''' <summary>
    ''' Retireves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to put the retrieved rows into.</param>
    ''' <param name="scConnection">The database connection to use.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        ' Uses the caller's connection and never opens or closes it itself.
        Using objTracer As New TraceObject
            Try

                Const strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                ' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards,
                ' but leaves an already open connection open. The caller owns the connection and
                ' must dispose of it.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retireves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to put the retrieved rows into.</param>
    ''' <param name="strOrderBy">A string containing the names of the columns to sort the rows by.</param>
    ''' <param name="scConnection">The database connection to use.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        ' FillSort on the caller's connection. The same sort validation applies.
        Using objTracer As New TraceObject
            Try

                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub


#End Region

#Region " Fill with Parameters methods using an existing connection "

    ''' <summary>
    ''' Retireves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to put the retrieved rows into.</param>
    ''' <param name="scConnection">The database connection to use.</param>
    ''' <param name="aspParams">An array of column names/values to filter the results by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' Parameter-filtered Fill on the caller's connection. The same parameter-name rules apply.
        Using objTracer As New TraceObject
            Try

                Dim alColumnList As List(Of String) = New List(Of String)
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                If alColumnList.Count > 0 Then
                    strSql &= " WHERE " & Join(alColumnList.ToArray, " AND ")
                End If

                ' No transaction is set on the command. If the caller has begun a SqlTransaction
                ' on this connection, SqlClient rejects the command.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retireves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to put the retrieved rows into.</param>
    ''' <param name="strOrderBy">A string containing the names of the columns to sort the rows by.</param>
    ''' <param name="scConnection">The database connection to use.</param>
    ''' <param name="aspParams">An array of column names/values to filter the results by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' Parameter-filtered and sorted, on the caller's connection.
        Using objTracer As New TraceObject
            Try

                Dim alColumnList As List(Of String) = New List(Of String)
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                If alColumnList.Count > 0 Then
                    strSql &= " WHERE " & Join(alColumnList.ToArray, " AND ")
                End If

                strSql &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The dataset to put the retrieved rows into.</param>
    ''' <param name="scConnection">The database connection to use.</param>
    ''' <param name="aspParams">An array of column names/values to filter the results by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Shared Overloads Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' FillLike on the caller's connection. Only String values use LIKE.
        Using objTracer As New TraceObject
            Try

                Dim alColumnList As List(Of String) = New List(Of String)
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf (spParam.Value) Is String Then
                        alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alColumnList.Count > 0 Then
                    strSql &= " WHERE " & Join(alColumnList.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Retrieves the matching rows from the table.
    ''' </summary>
    ''' <param name="dsDataSet">The dataset to put the retrieved rows into.</param>
    ''' <param name="strOrderBy">A string containing the names of the columns to sort the rows by.</param>
    ''' <param name="scConnection">The database connection to use.</param>
    ''' <param name="aspParams">An array of column names/values to filter the results by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Overloads Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' FillLike with the validated sort, on the caller's connection.
        Using objTracer As New TraceObject
            Try

                Dim alColumnList As List(Of String) = New List(Of String)
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf (spParam.Value) Is String Then
                        alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alColumnList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alColumnList.Count > 0 Then
                    strSql &= " WHERE " & Join(alColumnList.ToArray, " AND ")
                End If

                strSql &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

#End Region

#Region " Column specific Fill methods using an existing connection"

    ''' <summary>
    ''' Retrieves the discount type row with the given ID.
    ''' </summary>
    ''' <param name="dsDataSet">The dataset to put the retrieved rows into.</param>
    ''' <param name="scConnection">The database connection to use.</param>
    ''' <param name="lngfldDiscountTypeID">The DiscountTypeID value to search by.</param>
    ''' <remarks>May throw database connection and SQL statement exceptions.</remarks>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long)
        ' Lookup by ID on the caller's connection. No row is added when the ID is absent.
        Using objTracer As New TraceObject
            Try

                Const strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch Ex As Threading.ThreadAbortException
                objTracer.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTracer.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.Fill: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' Checks that a sort clause holds only column names, brackets, commas, periods and sort keywords.
    ''' </summary>
    Private Shared Function ValidatedOrderBy(ByVal strOrderBy As String) As String
        ' Nothing or an empty string is returned as it is, without the pattern check. A string of
        ' only spaces matches the pattern and is also returned unchanged.
        If String.IsNullOrEmpty(strOrderBy) Then Return strOrderBy
        ' Only a comma-separated list of column names, each plain or bracketed, optionally dotted
        ' and followed by ASC or DESC, passes. So "[fldDiscountTypeDescription] DESC,
        ' fldDiscountTypeID" is accepted, while quotes, semicolons, dashes, parentheses and
        ' further words cause a throw. Column names are not checked against
        ' the table, so an unknown name is reported by SQL Server instead.
        If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
        Return strOrderBy
    End Function

End Class
