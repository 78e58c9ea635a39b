Imports System.Data.SqlClient

   ''' <summary>
   ''' Object for updating and querying data in the POSKitItem table.
   ''' </summary>
Partial Public NotInheritable Class clsDbPOSKitItem

       ''' <summary>
       ''' Return a table (datatable) with all records from the POSKitItem table.
       ''' </summary>
       Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPOSKitItem

           ' Every method here runs one SELECT of the same thirteen columns on the caller's
           ' connection and transaction, then fills a new typed table or dataset. The caller
           ' keeps ownership of the connection and transaction. Nothing here commits, rolls back
           ' or disposes them. The returned table belongs to the caller and outlives the command
           ' and adapter disposed below.
           Using otiMethod As New TraceObject()

               Try

                   Const strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   ' Pass the transaction that is active on the connection, or Nothing when there
                   ' is none. SqlCommand refuses to run on a connection that has a pending local
                   ' transaction the command is not enlisted in.
                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       ' The query gets five seconds in all. A slower read fails with a
                       ' SqlException, which is wrapped below, so a slow or locked table shows up
                       ' as an error rather than a delay.
                       sqcSQLCommand.CommandTimeout = 5

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dtPOSKitItem As New clsDtPOSKitItem

                           ' Fill opens the connection if it is closed and closes it again
                           ' afterwards; an open connection is left open. Result columns are
                           ' matched to the typed table's columns by name.
                           sdaSQLDataAdapter.Fill(dtPOSKitItem)

                           Return dtPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   ' This catch must stay ahead of the general one. That way a thread abort is
                   ' traced and rethrown as it is, instead of being wrapped in an
                   ' ApplicationException.
                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   ' Any other failure is traced and rethrown as an ApplicationException. This
                   ' covers a timeout, a SQL error and the parameter-name check. The message
                   ' carries the method prefix plus the inner message, and the original exception
                   ' stays as InnerException.
                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a table (datatable) with all records from the POSKitItem table.
       ''' </summary>
       Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPOSKitItem

           ' strOrderBy is added to the SQL text exactly as given, so it must be a valid ORDER BY
           ' list of POSKitItem columns, for example "[ProductCode], [POSKitItemQty] DESC". An
           ' empty or Nothing value leaves the statement ending in ORDER BY. The query then fails
           ' and reaches the caller as the wrapped ApplicationException.
           Using otiMethod As New TraceObject()

               Try

                   Const strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect & " ORDER BY " & strOrderBy, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dtPOSKitItem As New clsDtPOSKitItem

                           sdaSQLDataAdapter.Fill(dtPOSKitItem)

                           Return dtPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a table (datatable) with selected records from the POSKitItem table.
       ''' </summary>
       ''' <param name="aspParams">
       ''' SqlParameters used for the Where clause.
       ''' </param>
       Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPOSKitItem

           ' Each parameter names the column and also carries the value. For example, "@POSKitID"
           ' with a Guid value becomes "[POSKitID] = @POSKitID". The conditions are joined with
           ' AND, so a row must match every parameter.
           Using otiMethod As New TraceObject()

               Try

                   ' The name check below throws inside the Try, so a name without '@' reaches
                   ' the caller as the wrapped ApplicationException before any SQL is sent. Trim
                   ' removes every '@' at either end of the name. What is left must be a real
                   ' column name of POSKitItem, or the server rejects the query.
                   Dim lstSqlWhere As New List(Of String)()

                   Dim strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   ' Build the Where clause.
                   For Each sqpParameter As SqlParameter In aspParams

                       ' Make sure the parameter name begins with '@'.
                       If Not sqpParameter.ParameterName.StartsWith("@") Then
                           ' Throw a new error.
                           Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                   "Parameter: " & sqpParameter.ParameterName)
                       End If

                       ' Add this Where clause statement to the list.
                       lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                               "] = " & sqpParameter.ParameterName)

                   Next

                   ' With no parameters there is no WHERE clause, and every row is returned, the
                   ' same as the parameterless overload.
                   If lstSqlWhere.Count > 0 Then

                       ' Only add the where statement if there is at least one
                       ' element in the list of where clauses.
                       strSQLSelect &= " WHERE " & String.Join(" AND ", lstSqlWhere.ToArray())

                   End If

                   ' A DBNull value produces "= NULL", which matches no row under the default
                   ' ANSI_NULLS setting, so rows with a null column cannot be selected this way.
                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add the Where clause parameters to the command.
                       sqcSQLCommand.Parameters.AddRange(aspParams)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dtPOSKitItem As New clsDtPOSKitItem

                           sdaSQLDataAdapter.Fill(dtPOSKitItem)

                           Return dtPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a table (datatable) with selected records from the POSKitItem table.
       ''' </summary>
       ''' <param name="aspParams">
       ''' SqlParameters used for the Where clause.
       ''' </param>
       Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPOSKitItem

           ' Same filtering as the unsorted overload, with the same name rules, followed by the
           ' caller's sort order.
           Using otiMethod As New TraceObject()

               Try

                   Dim lstSqlWhere As New List(Of String)()

                   Dim strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   ' Build the Where clause.
                   For Each sqpParameter As SqlParameter In aspParams

                       ' Make sure the parameter name begins with '@'.
                       If Not sqpParameter.ParameterName.StartsWith("@") Then
                           ' Throw a new error.
                           Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                   "Parameter: " & sqpParameter.ParameterName)
                       End If

                       ' Add this Where clause statement to the list.
                       lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                               "] = " & sqpParameter.ParameterName)

                   Next

                   If lstSqlWhere.Count > 0 Then

                       ' Only add the where statement if there is at least one
                       ' element in the list of where clauses.
                       strSQLSelect &= " WHERE " & String.Join(" AND ", lstSqlWhere.ToArray())

                   End If

                   ' ORDER BY must follow WHERE, so it is appended only after the WHERE clause is
                   ' complete. An empty strOrderBy leaves a bare ORDER BY and the query fails.
                   strSQLSelect &= " ORDER BY " & strOrderBy

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add the Where clause parameters to the command.
                       sqcSQLCommand.Parameters.AddRange(aspParams)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dtPOSKitItem As New clsDtPOSKitItem

                           sdaSQLDataAdapter.Fill(dtPOSKitItem)

                           Return dtPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a table (datatable) with selected records from the POSKitItem table.
       ''' NOTE: 'Like' statements are used for string values. Beginning and trailing wildcards should be included in the string value.
       ''' </summary>
       ''' <param name="aspParams">
       ''' SqlParameters used for the Where clause.
       ''' </param>
       Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPOSKitItem

           ' String values are compared with LIKE and all other values with "=". All conditions
           ' are joined with AND. With no parameters every row is returned.
           Using otiMethod As New TraceObject()

               Try

                   Dim lstSqlWhere As New List(Of String)()

                   Dim strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   ' Build the Where clause.
                   For Each sqpParameter As SqlParameter In aspParams

                       ' Make sure the parameter name begins with '@'.
                       If Not sqpParameter.ParameterName.StartsWith("@") Then
                           ' Throw a new error.
                           Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                   "Parameter: " & sqpParameter.ParameterName)
                       End If

                       ' Only values whose runtime type is String use LIKE. Guid, numeric,
                       ' Boolean and date values, as well as Nothing and DBNull, take the "="
                       ' branch. No wildcards are added here: "%ABC%" matches any value
                       ' containing ABC, while "ABC" with no wildcards acts as an exact match. A
                       ' % or _ inside a value still acts as a wildcard.
                       If TypeOf sqpParameter.Value Is String Then
                           ' Add this Where clause statement to the list.
                           lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                                   "] LIKE " & sqpParameter.ParameterName)
                       Else
                           ' Add this Where clause statement to the list.
                           lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                                   "] = " & sqpParameter.ParameterName)
                       End If

                   Next

                   ' Without this check an empty parameter list would leave a bare WHERE and the
                   ' query would fail.
                   If lstSqlWhere.Count > 0 Then

                       ' Only add the where statement if there is at least one
                       ' element in the list of where clauses.
                       strSQLSelect &= " WHERE " & String.Join(" AND ", lstSqlWhere.ToArray())

                   End If

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add the Where clause parameters to the command.
                       sqcSQLCommand.Parameters.AddRange(aspParams)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dtPOSKitItem As New clsDtPOSKitItem

                           sdaSQLDataAdapter.Fill(dtPOSKitItem)

                           Return dtPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a table (datatable) with selected records from the POSKitItem table.
       ''' NOTE: 'Like' statements are used for string values. Beginning and trailing wildcards should be included in the string value.
       ''' </summary>
       ''' <param name="aspParams">
       ''' SqlParameters used for the Where clause.
       ''' </param>
       Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPOSKitItem

           ' LIKE filtering as in GetDataTableLike, followed by the caller's sort order.
           Using otiMethod As New TraceObject()

               Try

                   Dim lstSqlWhere As New List(Of String)()

                   Dim strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   ' Build the Where clause.
                   For Each sqpParameter As SqlParameter In aspParams

                       ' Make sure the parameter name begins with '@'.
                       If Not sqpParameter.ParameterName.StartsWith("@") Then
                           ' Throw a new error.
                           Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                   "Parameter: " & sqpParameter.ParameterName)
                       End If

                       ' The choice between LIKE and "=" depends on the value's runtime type, not
                       ' on the column's type. A number passed as a string is therefore compared
                       ' with LIKE.
                       If TypeOf sqpParameter.Value Is String Then
                           ' Add this Where clause statement to the list.
                           lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                                   "] LIKE " & sqpParameter.ParameterName)
                       Else
                           ' Add this Where clause statement to the list.
                           lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                                   "] = " & sqpParameter.ParameterName)
                       End If

                   Next

                   If lstSqlWhere.Count > 0 Then

                       ' Only add the where statement if there is at least one
                       ' element in the list of where clauses.
                       strSQLSelect &= " WHERE " & String.Join(" AND ", lstSqlWhere.ToArray())

                   End If

                   ' Appended after the WHERE clause because SQL requires ORDER BY to come last.
                   ' strOrderBy is inserted as given.
                   strSQLSelect &= " ORDER BY " & strOrderBy

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add the Where clause parameters to the command.
                       sqcSQLCommand.Parameters.AddRange(aspParams)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dtPOSKitItem As New clsDtPOSKitItem

                           sdaSQLDataAdapter.Fill(dtPOSKitItem)

                           Return dtPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function


       ' Get methods by primary and unique keys.

       ''' <summary>
       ''' Return the requested record from the POSKitItem table.
       ''' </summary>
       ''' <param name="guidPOSKitItemID">
       ''' Key value
       ''' </param>
       Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitItemID As System.Guid) As clsDtPOSKitItem

           ' Returns a table with no rows when no record has this key. Callers must check the row
           ' count rather than assume a row exists.
           Using otiMethod As New TraceObject()

               Try

                   Const strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

                   ' AddWithValue infers the SQL type from the Guid, so the key is sent as
                   ' uniqueidentifier and compared exactly.
                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add parameters.
                       sqcSQLCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dtPOSKitItem As New clsDtPOSKitItem

                           sdaSQLDataAdapter.Fill(dtPOSKitItem)

                           Return dtPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return the requested record from the POSKitItem table.
       ''' </summary>
       ''' <param name="guidPOSKitItemID">
       ''' Key value
       ''' </param>
       Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitItemID As System.Guid) As clsDtPOSKitItem

           ' The constant already ends with "ORDER BY " including its trailing space. strOrderBy
           ' is appended with no separator, so it must begin directly with a column name.
           Using otiMethod As New TraceObject()

               Try

                   Const strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID ORDER BY "

                   ' The key parameter is added after the command is built. The text only needs
                   ' to contain @POSKitItemID, which the constant does.
                   Using sqcSQLCommand As New SqlCommand(strSQLSelect & strOrderBy, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add parameters.
                       sqcSQLCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dtPOSKitItem As New clsDtPOSKitItem

                           sdaSQLDataAdapter.Fill(dtPOSKitItem)

                           Return dtPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataTable: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ' Get DataSet methods.

       ''' <summary>
       ''' Return a dataset with all records from the POSKitItem table.
       ''' </summary>
       Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPOSKitItem

           ' The DataSet variants fill the typed dataset's POSKitItem table instead of returning
           ' a bare table. Errors are traced and wrapped in the same way, with a GetDataSet
           ' prefix.
           Using otiMethod As New TraceObject()

               Try

                   Const strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dsPOSKitItem As New clsDsPOSKitItem

                           ' This name must match the typed dataset's table name. Under another
                           ' name, Fill would add a separate untyped table and leave the typed
                           ' one empty.
                           sdaSQLDataAdapter.Fill(dsPOSKitItem, "POSKitItem")

                           Return dsPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a dataset with all records from the POSKitItem table.
       ''' </summary>
       Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPOSKitItem

           ' As in the other sorted methods, strOrderBy follows "ORDER BY " directly. An empty
           ' value makes the query fail, and the failure is wrapped below.
           Using otiMethod As New TraceObject()

               Try

                   Const strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] ORDER BY "

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect & strOrderBy, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dsPOSKitItem As New clsDsPOSKitItem

                           sdaSQLDataAdapter.Fill(dsPOSKitItem, "POSKitItem")

                           Return dsPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a dataset with selected records from the POSKitItem table.
       ''' </summary>
       ''' <param name="aspParams">
       ''' SqlParameters used for the Where clause.
       ''' </param>
       Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItem

           ' Same WHERE building as the filtered GetDataTable. Each parameter name without its
           ' '@' is the column, and all conditions must match. An empty list returns every row.
           Using otiMethod As New TraceObject()

               Try

                   Dim lstSqlWhere As New List(Of String)()

                   Dim strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   ' Build the Where clause.
                   For Each sqpParameter As SqlParameter In aspParams

                       ' Make sure the parameter name begins with '@'.
                       If Not sqpParameter.ParameterName.StartsWith("@") Then
                           ' Throw a new error.
                           Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                   "Parameter: " & sqpParameter.ParameterName)
                       End If

                       ' Add this Where clause statement to the list.
                       lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                               "] = " & sqpParameter.ParameterName)

                   Next

                   ' The WHERE clause is only added when there is at least one condition.
                   ' Otherwise the text would end in a bare WHERE.
                   If lstSqlWhere.Count > 0 Then

                       ' Only add the where statement if there is at least one
                       ' element in the list of where clauses.
                       strSQLSelect &= " WHERE " & String.Join(" AND ", lstSqlWhere.ToArray())

                   End If

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add the Where clause parameters to the command.
                       sqcSQLCommand.Parameters.AddRange(aspParams)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dsPOSKitItem As New clsDsPOSKitItem

                           ' Rows go into the typed POSKitItem table, for the same naming reason
                           ' as in GetDataSet.
                           sdaSQLDataAdapter.Fill(dsPOSKitItem, "POSKitItem")

                           Return dsPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a dataset with selected records from the POSKitItem table.
       ''' </summary>
       ''' <param name="aspParams">
       ''' SqlParameters used for the Where clause.
       ''' </param>
       Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItem

           ' Filtered dataset with a caller-given sort. The name rules and the AND of all
           ' conditions are the same as in GetDataSet.
           Using otiMethod As New TraceObject()

               Try

                   Dim lstSqlWhere As New List(Of String)()

                   Dim strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   ' Build the Where clause.
                   For Each sqpParameter As SqlParameter In aspParams

                       ' Make sure the parameter name begins with '@'.
                       If Not sqpParameter.ParameterName.StartsWith("@") Then
                           ' Throw a new error.
                           Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                   "Parameter: " & sqpParameter.ParameterName)
                       End If

                       ' Add this Where clause statement to the list.
                       lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                               "] = " & sqpParameter.ParameterName)

                   Next

                   If lstSqlWhere.Count > 0 Then

                       ' Only add the where statement if there is at least one
                       ' element in the list of where clauses.
                       strSQLSelect &= " WHERE " & String.Join(" AND ", lstSqlWhere.ToArray())

                   End If

                   ' Sort comes last, after any WHERE clause. strOrderBy must be a non-empty,
                   ' valid column list.
                   strSQLSelect &= " ORDER BY " & strOrderBy

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add the Where clause parameters to the command.
                       sqcSQLCommand.Parameters.AddRange(aspParams)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dsPOSKitItem As New clsDsPOSKitItem

                           sdaSQLDataAdapter.Fill(dsPOSKitItem, "POSKitItem")

                           Return dsPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

       ''' <summary>
       ''' Return a dataset with selected records from the POSKitItem table.
       ''' NOTE: 'Like' statements are used for string values. Beginning and trailing wildcards should be included in the string value.
       ''' </summary>
       ''' <param name="aspParams">
       ''' SqlParameters used for the Where clause.
       ''' </param>
       Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction, _
                                     ByVal ParamArray aspParams As SqlParameter()) As clsDsPOSKitItem

           ' String values use LIKE with caller-supplied wildcards, and every other value uses
           ' "=". The result goes into the dataset's POSKitItem table.
           Using otiMethod As New TraceObject()

               Try

                   Dim lstSqlWhere As New List(Of String)()

                   Dim strSQLSelect As String = _
                       "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

                   ' Build the Where clause.
                   For Each sqpParameter As SqlParameter In aspParams

                       ' Make sure the parameter name begins with '@'.
                       If Not sqpParameter.ParameterName.StartsWith("@") Then
                           ' Throw a new error.
                           Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                   "Parameter: " & sqpParameter.ParameterName)
                       End If

                       ' As in GetDataTableLike, only a value whose runtime type is String uses
                       ' LIKE. Nothing and DBNull fall to "=", and "= NULL" matches no row.
                       If TypeOf sqpParameter.Value Is String Then
                           ' Add this Where clause statement to the list.
                           lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                                   "] LIKE " & sqpParameter.ParameterName)
                       Else
                           ' Add this Where clause statement to the list.
                           lstSqlWhere.Add("[" & sqpParameter.ParameterName.Trim(New Char() {"@"c}) & _
                                   "] = " & sqpParameter.ParameterName)
                       End If

                   Next

                   If lstSqlWhere.Count > 0 Then

                       ' Only add the where statement if there is at least one
                       ' element in the list of where clauses.
                       strSQLSelect &= " WHERE " & String.Join(" AND ", lstSqlWhere.ToArray())

                   End If

                   Using sqcSQLCommand As New SqlCommand(strSQLSelect, scConnection, stTransaction)

                       sqcSQLCommand.CommandTimeout = 5

                       ' Add the Where clause parameters to the command.
                       sqcSQLCommand.Parameters.AddRange(aspParams)

                       Using sdaSQLDataAdapter As New SqlDataAdapter(sqcSQLCommand)

                           Dim dsPOSKitItem As New clsDsPOSKitItem

                           ' The table name must match the typed dataset's table for the rows to
                           ' land in it.
                           sdaSQLDataAdapter.Fill(dsPOSKitItem, "POSKitItem")

                           Return dsPOSKitItem

                       End Using

                   End Using

               Catch qexException As Threading.ThreadAbortException

                   otiMethod.Exception(qexException)

                   ' Rethrow the previous exception.
                   Throw

               Catch exException As Exception

                   otiMethod.Exception(exException)

                   Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: " & _
                           "Error retrieving data from table ""POSKitItem"": " & exException.Message, exException)

               End Try

           End Using

       End Function

   End Class
