Option Explicit On
Option Strict On
Partial Public NotInheritable Class clsDbProductType

#Region "Methods - Public Shared"

#Region "Methods - Public Shared - Get Datatable Overloads"

  ''' <summary>
  '''   Retrieve records from the data source that are like the supplied parameters, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <param name="aspParams">
  '''   Optional array of zero or more Parameters used to limit the records returned, using LIKE where the specified value is a string.  Each "%" pattern
  '''   wildcard should be embedded in each string parameter's value where required.
  ''' </param>
  ''' <returns>
  '''   Datatable containing matching records or an empty Datatable if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Datatable should should not be modified and then submitted back to the database.
  ''' </remarks>
  Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
                                          ByVal stTransaction As SqlClient.SqlTransaction, _
                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductType

    ' mtoTrace is disposed on every exit from the method, after the catch blocks have traced any
    ' exception.
    Using mtoTrace As New TraceObject

      Try

        Dim strSql As String
        Dim aslWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        '  Create base sql
        strSql = "SELECT " & _
                   "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                 "FROM [ProductType]"

        '  Check for where clause
        For Each spParam In aspParams
          ' The same name supplies both the bracketed column and the SQL placeholder, so a missing
          ' '@' is refused before any SQL is built. This exception is raised inside the Try, so
          ' the caller receives it as the InnerException of the ApplicationException below.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf spParam.Value Is String Then
            ' Trim strips every leading and trailing '@', so the parameter name must equal a
            ' column of ProductType. For example, "@fldProductTypeDescription" with value "Sa%"
            ' gives "[fldProductTypeDescription] LIKE @fldProductTypeDescription". Without a '%'
            ' in the value, LIKE acts as an exact match, except that '_' and '[' still act as
            ' pattern characters.
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            ' Any value that is not a String is compared with "=", DBNull.Value included. For
            ' example, "@fldProductTypeActive" with True gives "[fldProductTypeActive] =
            ' @fldProductTypeActive".
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        ' When called with no parameters the ParamArray is an empty array, not Nothing, so no
        ' WHERE is added and every row is returned. Two parameters give "WHERE [a] LIKE @a AND [b]
        ' = @b", where all conditions must hold.
        If aslWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aslWhere.ToArray, " AND ")

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          ' The timeout is in seconds, twice the SqlCommand default of 30. A query still running
          ' after 60 seconds fails, and the failure is wrapped below.
          scmCommand.CommandTimeout = 60
          ' An SqlParameter can belong to only one SqlParameterCollection, so adding one already
          ' held by another command throws. Pass parameter objects that belong to no other
          ' command.
          scmCommand.Parameters.AddRange(aspParams)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dtDataTable As New clsDtProductType
            ' Fill opens the connection if it is closed and closes it afterwards; a connection
            ' that is already open stays open. When stTransaction is given, it must belong to
            ' scConnection or execution throws. If no row matches, the typed table comes back
            ' empty rather than Nothing.
            sdaAdapter.Fill(dtDataTable)
            ' The Using blocks dispose the adapter and command as the method returns. The filled
            ' table is handed to the caller, who owns it from then on.
            Return dtDataTable

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        ' This catch must stay ahead of the general one; placed after it, it could never be
        ' reached. A thread abort is traced and rethrown unchanged rather than wrapped.
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        ' Every other failure (SQL errors, timeouts, the '@' check and bad column names) is traced
        ' and rethrown as ApplicationException. The original exception is kept as InnerException,
        ' so a caller that needs the SqlException number must look there.
        Throw New ApplicationException( _
                "clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve records from the data source that are like the supplied parameters, uses supplied connection and transaction, ordered by supplied order by SQL clause
  ''' </summary>
  ''' <param name="strOrderBy">
  '''   SQL field names and options to order the recordset by.  This just forms the SQL ORDER BY clause without the leading keywords "ORDER BY", eg. "Field1 ASC, 
  '''   Field2 DESC".  Brackets around field names are required if field names contain spaces.
  ''' </param>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <param name="aspParams">
  '''   Optional array of zero or more Parameters used to limit the records returned, using LIKE where the specified value is a string.  Each "%" pattern
  '''   wildcard should be embedded in each string parameter's value where required.
  ''' </param>
  ''' <returns>
  '''   Datatable containing matching records or an empty Datatable if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Datatable should should not be modified and then submitted back to the database.
  ''' </remarks>
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                              ByVal scConnection As SqlClient.SqlConnection, _
                                              ByVal stTransaction As SqlClient.SqlTransaction, _
                                              ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductType

    Using mtoTrace As New TraceObject

      Try

        Dim strSql As String
        Dim aslWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        '  Create base sql
        strSql = "SELECT " & _
                   "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                 "FROM [ProductType]"

        '  Check for where clause
        For Each spParam In aspParams
          ' A name without the leading '@' is refused because it also forms the column name; the
          ' exception is wrapped by the general catch.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf spParam.Value Is String Then
            ' A String value filters with LIKE, so any '%' must already be in the value. The
            ' parameter name, minus its '@', must match a ProductType column.
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            ' A non-string value, DBNull.Value included, is compared with "=".
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        ' The ORDER BY is appended after the WHERE, and strOrderBy is copied in verbatim. It must
        ' be a valid T-SQL sort list such as "[fldProductTypeOrder] ASC".
        If aslWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aslWhere.ToArray, " AND ")

        '  Check for order by
        strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          ' A parameter already held by another command's collection makes AddRange throw, so pass
          ' parameter objects that belong to no other command.
          scmCommand.Parameters.AddRange(aspParams)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dtDataTable As New clsDtProductType
            ' If no row matches, the typed table comes back empty; the connection is opened and
            ' closed by Fill only if it was closed.
            sdaAdapter.Fill(dtDataTable)
            Return dtDataTable

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        ' Kept ahead of the general catch so a thread abort is rethrown unwrapped.
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve a single record from the data source that matches the supplied parameters, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Datatable containing matching records or an empty Datatable if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Datatable should should not be modified and then submitted back to the database.
  ''' </remarks>
  Friend Shared Function GetDataTable( _
                ByVal scConnection As SqlClient.SqlConnection, _
                ByVal stTransaction As SqlClient.SqlTransaction, _
                ByVal intfldProductTypeID As Integer) As clsDtProductType

    Using mtoTrace As New TraceObject

      Try

        '  Create base sql
        Dim strSql As String = "SELECT " & _
                                 "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                               "FROM [ProductType] " & _
                               "WHERE [fldProductTypeID] = @fldProductTypeID"

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          ' AddWithValue infers SqlDbType.Int from the Integer. An ID with no row leaves the
          ' returned table empty.
          scmCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dtDataTable As New clsDtProductType
            ' Fill opens the connection only if it is closed. stTransaction, when given, must
            ' belong to scConnection.
            sdaAdapter.Fill(dtDataTable)
            Return dtDataTable

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve a single record from the data source that matches the supplied parameters, ordered by supplied order by SQL clause
  ''' </summary>
  ''' <param name="strOrderBy">
  '''   SQL field names and options to order the recordset by.  This just forms the SQL ORDER BY clause without the leading keywords "ORDER BY", eg. "Field1 ASC, 
  '''   Field2 DESC".  Brackets around field names are required if field names contain spaces.
  ''' </param>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Datatable containing matching records or an empty Datatable if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Datatable should should not be modified and then submitted back to the database.
  ''' </remarks>
  Friend Shared Function GetDataTableSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlClient.SqlConnection, _
                ByVal stTransaction As SqlClient.SqlTransaction, _
                ByVal intfldProductTypeID As Integer) As clsDtProductType

    Using mtoTrace As New TraceObject

      Try

        '  Create base sql
        Dim strSql As String = "SELECT " & _
                                 "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                               "FROM [ProductType] " & _
                               "WHERE [fldProductTypeID] = @fldProductTypeID " & _
                               "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          ' strOrderBy is appended verbatim after the WHERE on the key, so it must be a valid sort
          ' list.
          scmCommand.CommandTimeout = 60
          ' AddWithValue infers SqlDbType.Int from the Integer.
          scmCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dtDataTable As New clsDtProductType
            sdaAdapter.Fill(dtDataTable)
            Return dtDataTable

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

#End Region

#Region "Methods - Public Shared - Get Dataset Overloads"

  ''' <summary>
  '''   Retrieve all records from the data source, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing matching records or an empty Dataset if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].
  ''' </remarks>
  Friend Shared Function GetDataSet( _
                ByVal scConnection As SqlClient.SqlConnection, _
                ByVal stTransaction As SqlClient.SqlTransaction) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        '  Create base sql
        Dim strSql As String = "SELECT " & _
                                 "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                               "FROM [ProductType]"

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          ' With no WHERE clause, this returns every row in ProductType.
          scmCommand.CommandTimeout = 60

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            ' Fill maps the results into the DataSet table named "ProductType". If the typed
            ' dataset's table had a different name, Fill would add a new untyped table and leave
            ' the typed one empty.
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve all records from the data source, ordered by supplied order by SQL clause
  ''' </summary>
  ''' <param name="strOrderBy">
  '''   SQL field names and options to order the recordset by.  This just forms the SQL ORDER BY clause without the leading keywords "ORDER BY", eg. "Field1 ASC, 
  '''   Field2 DESC".  Brackets around field names are required if field names contain spaces.
  ''' </param>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing matching records or an empty Dataset if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].
  ''' </remarks>
  Friend Shared Function GetDataSetSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlClient.SqlConnection, _
                ByVal stTransaction As SqlClient.SqlTransaction) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        '  Create base sql
        Dim strSql As String = "SELECT " & _
                                 "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                               "FROM [ProductType] " & _
                               "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          ' strOrderBy was appended verbatim, so it must be a valid sort list such as
          ' "[fldProductTypeOrder] ASC".
          scmCommand.CommandTimeout = 60

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            ' The table name "ProductType" must match the typed dataset's table, or Fill adds a
            ' separate untyped table.
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve records from the data source based on the supplied parameters, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing matching records or an empty Dataset if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].
  ''' </remarks>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal stTransaction As SqlClient.SqlTransaction, _
                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        Dim strSql As String
        Dim aslWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        '  Create base sql
        strSql = "SELECT " & _
                   "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                 "FROM [ProductType]"

        '  Check for where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Every value, strings included, is compared with "=", so a '%' in a value is matched
          ' literally here. GetDataSetLike is the variant that switches strings to LIKE.
          aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If aslWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aslWhere.ToArray, " AND ")

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          ' A parameter already held by another command's collection makes AddRange throw.
          scmCommand.Parameters.AddRange(aspParams)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            ' If no row matches, the "ProductType" table is left with no rows rather than the
            ' dataset being Nothing.
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve records from the data source based on the supplied parameters, ordered by supplied order by SQL clause
  ''' </summary>
  ''' <param name="strOrderBy">
  '''   SQL field names and options to order the recordset by.  This just forms the SQL ORDER BY clause without the leading keywords "ORDER BY", eg. "Field1 ASC, 
  '''   Field2 DESC".  Brackets around field names are required if field names contain spaces.
  ''' </param>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing matching records or an empty Dataset if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].
  ''' </remarks>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                        ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal stTransaction As SqlClient.SqlTransaction, _
                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        Dim strSql As String
        Dim aslWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        '  Create base sql
        strSql = "SELECT " & _
                   "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                 "FROM [ProductType]"

        '  Check for where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Strings are compared with "=" here as well, so a '%' in a value is matched literally.
          aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        ' With an empty ParamArray no WHERE is added, and the ORDER BY then applies to every row.
        If aslWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aslWhere.ToArray, " AND ")

        '  Check for order by
        strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          ' A parameter already held by another command's collection makes AddRange throw.
          scmCommand.Parameters.AddRange(aspParams)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve records from the data source that are like the supplied parameters, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing matching records or an empty Dataset if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].
  ''' </remarks>
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal stTransaction As SqlClient.SqlTransaction, _
                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        Dim strSql As String
        Dim aslWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        '  Create base sql
        strSql = "SELECT " & _
                   "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                 "FROM [ProductType]"

        '  Check for where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf spParam.Value Is String Then
            ' A String value filters with LIKE; any '%' must already be in the value. The
            ' parameter name, minus its '@', must match a ProductType column.
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            ' A non-string value, DBNull.Value included, is compared with "=".
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        ' Conditions are joined with AND, so every supplied parameter must match. With none, all
        ' rows are returned.
        If aslWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aslWhere.ToArray, " AND ")

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddRange(aspParams)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve records from the data source that are like the supplied parameters, ordered by supplied order by SQL clause, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="strOrderBy">
  '''   SQL field names and options to order the recordset by.  This just forms the SQL ORDER BY clause without the leading keywords "ORDER BY", eg. "Field1 ASC, 
  '''   Field2 DESC".  Brackets around field names are required if field names contain spaces.
  ''' </param>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing matching records or an empty Dataset if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].
  ''' </remarks>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        Dim strSql As String
        Dim aslWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        '  Create base sql
        strSql = "SELECT " & _
                   "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                 "FROM [ProductType]"

        '  Check for where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf spParam.Value Is String Then
            ' The same LIKE rule applies as in GetDataSetLike: '%' must be embedded in the value
            ' by the caller.
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        ' The ORDER BY that follows is appended after this WHERE, with strOrderBy copied in
        ' verbatim.
        If aslWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aslWhere.ToArray, " AND ")

        '  Check for order by
        strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddRange(aspParams)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve a single record from the data source that matches the supplied parameters, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing matching record or an empty Dataset if no records match
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].
  ''' </remarks>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal stTransaction As SqlClient.SqlTransaction, _
                                    ByVal intfldProductTypeID As Integer) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        '  Create base sql
        Dim strSql As String = "SELECT " & _
                                 "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                               "FROM [ProductType] " & _
                               "WHERE [fldProductTypeID] = @fldProductTypeID"

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          ' AddWithValue infers SqlDbType.Int from the Integer. An ID with no row leaves the
          ' "ProductType" table empty.
          scmCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

#End Region

#Region "Methods - Public Shared - Get Record Overloads"

  ''' <summary>
  '''   Retrieve a single record from the data source that matches the supplied parameters, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing record or an empty Dataset if no record is returned.
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].  Note: this differs from [GetDataSet] because it returns 
  '''   only a single record, whereas GetDataSet may return 0 or more records.
  ''' </remarks>
  Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal stTransaction As SqlClient.SqlTransaction, _
                                    ByVal intfldProductTypeID As Integer) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        '  Create base sql
        Dim strSql As String = "SELECT " & _
                                 "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                               "FROM [ProductType] " & _
                               "WHERE [fldProductTypeID] = @fldProductTypeID"

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          ' The filter is on fldProductTypeID only; an ID with no row leaves the "ProductType"
          ' table empty.
          scmCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve a single record from the data source based on the supplied parameters, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <returns>
  '''   Dataset containing record or an empty Dataset if no record is returned.
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].  Note: this differs from [GetDataSet] because it returns 
  '''   only a single record, whereas GetDataSet may return 0 or more records.
  ''' </remarks>
  Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal stTransaction As SqlClient.SqlTransaction, _
                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        Dim strSql As String
        Dim aslWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        '  Create base sql
        strSql = "SELECT " & _
                   "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                 "FROM [ProductType]"

        '  Check for where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Every value, strings included, is compared with "=". GetRecordLike is the variant that
          ' uses LIKE for strings.
          aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If aslWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aslWhere.ToArray, " AND ")

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          ' A parameter already held by another command's collection makes AddRange throw.
          scmCommand.Parameters.AddRange(aspParams)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        Throw New ApplicationException( _
                "clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

  ''' <summary>
  '''   Retrieve a single record from the data source that matches the supplied parameters, uses supplied connection and transaction
  ''' </summary>
  ''' <param name="scConnection">
  '''   Database connection to be used
  ''' </param>
  ''' <param name="stTransaction">
  '''   Database transaction to be used, or Nothing for no transaction
  ''' </param>
  ''' <param name="aspParams">
  '''   Array of zero or more Parameters used to limit the found record, using LIKE where specified value is a string.  Each "%" pattern
  '''   wildcard should be embedded in each string parameter's value where required.
  ''' </param>
  ''' <returns>
  '''   Dataset containing record or an empty Dataset if no record is returned.
  ''' </returns>
  ''' <remarks>
  '''   Values in the returned Dataset can be modified and submitted back to the data
  '''   source via the [UpdateDataset] method.  Note however that the Dataset returned by
  '''   this method will not contain any schema and so cannot be used with
  '''   [UpdateDataset].  Note: this differs from [GetDataSet] because it returns 
  '''   only a single record, whereas GetDataSet may return 0 or more records.
  ''' </remarks>
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, _
                                       ByVal stTransaction As SqlClient.SqlTransaction, _
                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType

    Using mtoTrace As New TraceObject

      Try

        Dim strSql As String
        Dim aslWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        '  Create base sql
        strSql = "SELECT " & _
                   "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] " & _
                 "FROM [ProductType]"

        '  Check for where clause
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf spParam.Value Is String Then
            ' A String value filters with LIKE, so a pattern such as "Sa%" can match several rows.
            ' Any '%' must already be in the value.
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            aslWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        ' With an empty ParamArray no WHERE is added, and every row in ProductType is returned.
        If aslWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aslWhere.ToArray, " AND ")

        '  Create command and add parameters
        Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
          scmCommand.CommandTimeout = 60
          ' A parameter already held by another command's collection makes AddRange throw.
          scmCommand.Parameters.AddRange(aspParams)

          '  Open data adapter
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)

            '  Fill dataset
            Dim dsDataSet As New clsDsProductType
            sdaAdapter.Fill(dsDataSet, "ProductType")
            Return dsDataSet

          End Using

        End Using

      Catch eThread As Threading.ThreadAbortException
        ' Kept ahead of the general catch so a thread abort is rethrown unwrapped.
        mtoTrace.Exception(eThread)
        Throw

      Catch eError As Exception

        '  If error occurs, throw error to caller
        mtoTrace.Exception(eError)
        ' The original exception is kept as InnerException, including the one raised by the '@'
        ' check above.
        Throw New ApplicationException( _
                "clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & eError.Message, eError)

      End Try

    End Using

  End Function

#End Region

#End Region

End Class
