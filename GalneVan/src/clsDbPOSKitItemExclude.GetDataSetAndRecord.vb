Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItemExclude

#Region " Public Shared Methods "

    ''' <summary>
    ''' Returns data from table "POSKitItemExclude" as a typed table.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="guidPOSKitItemExcludeID">
    ''' Guid: The value to match for column "POSKitItemExcludeID".
    ''' </param>
    ''' <returns>
    ''' clsDtPOSKitItemExclude: Typed datatable.
    ''' </returns>
    Friend Shared Function GetDataTable( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal guidPOSKitItemExcludeID As Guid _
            ) As clsDtPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' No transaction is set on the command. If the connection has a pending
                ' transaction, ADO.NET refuses to run the command, so callers in a transaction
                ' need GetDataRow's form.
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Five seconds, not the ADO.NET default of 30. A slower query ends in a
                    ' SqlException, which the handler below wraps.
                    scCommand.CommandTimeout = 5
                    ' AddWithValue takes the SQL type from the Guid, giving uniqueidentifier.
                    scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                    Using daTable As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPOSKitItemExclude
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards. A connection that is already open is left open.
                        daTable.Fill(dtTable)
                        ' An ID with no match returns an empty table, not Nothing and not an
                        ' exception.
                        Return dtTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' The abort is caught ahead of the general handler, so it is rethrown as is
                ' instead of being wrapped in ApplicationException.
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                ' Callers always receive ApplicationException here, with the original exception
                ' kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data sorted from table "POSKitItemExclude" as a typed table.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="guidPOSKitItemExcludeID">
    ''' Guid: The value to match for column "POSKitItemExcludeID".
    ''' </param>
    ''' <returns>
    ''' clsDtPOSKitItemExclude: Typed datatable.
    ''' </returns>
    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal guidPOSKitItemExcludeID As Guid _
            ) As clsDtPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' The sort text is joined into the SQL, so it goes through CheckOrderBy first.
                ' Only this table's columns, each with an optional ASC or DESC, are accepted.
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                    Using daTable As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPOSKitItemExclude
                        daTable.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data from table "POSKitItemExclude" as a typed dataset.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset.
    ''' </returns>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlClient.SqlConnection _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        ' The table name makes Fill load the dataset's typed table of that name.
                        ' Without it the adapter would fill a new table named "Table".
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data from table "POSKitItemExclude" as a typed dataset.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset.
    ''' </returns>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' With no WHERE clause, every row of the table is loaded in the checked order.
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data from table "POSKitItemExclude" as a typed dataset.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="aspParams">
    ''' Array of SqlParameter.
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset.
    ''' </returns>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' Dim they arrays needed for us to build up the SQL.
                Dim astrWhereToAdd As New Generic.List(Of String)
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                ' Run through the parameters and add to the WHERE clause and
                ' add the parameters to the SqlCommand itself.
                For Each spParam As SqlParameter In aspParams
                    ' The name check runs before any SQL is built or sent. Its exception is caught
                    ' by the handler below and wrapped again with the method prefix.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The column name is the parameter name with '@' removed from both ends.
                        ' For example, "@ProductCode" gives "[ProductCode] = @ProductCode", so
                        ' every parameter must be named after a column of the table.
                        astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' If we have to add a where clause.
                If (astrWhereToAdd.Count > 0) Then
                    ' Conditions are joined with AND, so each added parameter narrows the result.
                    ' With no parameters there is no WHERE and the whole table is returned.
                    strSQL &= " WHERE " & Join(astrWhereToAdd.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The same array supplies both the WHERE clause and the values, so every name
                    ' in the SQL has a matching parameter. A SqlParameter can belong to only one
                    ' command's collection, so pass new parameter objects on each call.
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data sorted from table "POSKitItemExclude" as a typed dataset.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="aspParams">
    ''' Array of SqlParameter.
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset.
    ''' </returns>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' Dim they arrays needed for us to build up the SQL.
                Dim astrWhereToAdd As New Generic.List(Of String)
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                ' Run through the parameters and add to the WHERE clause and
                ' add the parameters to the SqlCommand itself.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Same naming rule as the unsorted overload: each parameter name must be
                        ' '@' followed by a column name.
                        astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' If we have to add a where clause.
                If (astrWhereToAdd.Count > 0) Then
                    strSQL &= " WHERE " & Join(astrWhereToAdd.ToArray, " AND ")
                End If
                ' The ORDER BY is appended after the optional WHERE clause, as SQL requires.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The parameters are attached only after the SQL text is complete; the text
                    ' never holds their values.
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data from table "POSKitItemExclude" as a typed dataset.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="aspParams">
    ''' Array of SqlParameters.
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset.
    ''' </returns>
    Friend Shared Function GetDataSetLike( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' Dim they arrays needed for us to build up the SQL.
                Dim astrWhereToAdd As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                ' Run through the parameters and add to the WHERE clause and
                ' add the parameters to the SqlCommand itself.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Only a String value switches to LIKE, so wildcards in it take effect.
                        ' For example, "AB%" gives "[ProductCode] LIKE @ProductCode". A Nothing,
                        ' DBNull, Guid or Boolean value falls through to an equality test.
                        If (TypeOf (spParam.Value) Is String) Then
                            astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                ' If we have to add a where clause.
                If (astrWhereToAdd.Count > 0) Then
                    ' Equality and LIKE conditions can be mixed, and all of them must hold for a
                    ' row to be returned.
                    strSQL &= " WHERE " & Join(astrWhereToAdd.ToArray, " AND ")
                End If
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data sorted from table "POSKitItemExclude" as a typed dataset.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="aspParams">
    ''' Array of SqlParameters.
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset.
    ''' </returns>
    Friend Shared Function GetDataSetLikeSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' Dim they arrays needed for us to build up the SQL.
                Dim astrWhereToAdd As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                ' Run through the parameters and add to the WHERE clause and
                ' add the parameters to the SqlCommand itself.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Same rule as GetDataSetLike: String values use LIKE, and all other
                        ' values use equality.
                        If (TypeOf (spParam.Value) Is String) Then
                            astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                ' If we have to add a where clause.
                If (astrWhereToAdd.Count > 0) Then
                    strSQL &= " WHERE " & Join(astrWhereToAdd.ToArray, " AND ")
                End If
                ' The sort is checked only after the WHERE clause is built, so a name error in the
                ' parameters is reported first.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data from table "POSKitItemExclude" as a typed dataset.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="guidPOSKitItemExcludeID">
    ''' Guid: The value to match for column "POSKitItemExcludeID".
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset.
    ''' </returns>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal guidPOSKitItemExcludeID As Guid _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The ID is always sent as a parameter, never joined into the SQL text.
                    scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns data sorted from table "POSKitItemExclude" as a typed dataset.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="guidPOSKitItemExcludeID">
    ''' Guid: The value to match for column "POSKitItemExcludeID".
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset.
    ''' </returns>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal guidPOSKitItemExcludeID As Guid _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a single row as a typed dataset from table "POSKitItemExclude".
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="guidPOSKitItemExcludeID">
    ''' Guid: The value to match for column "POSKitItemExcludeID".
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset containing a row.
    ''' </returns>
    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal guidPOSKitItemExcludeID As Guid _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' Nothing in the query limits the result to one row. Every row with this ID is
                ' filled, and none leaves the table empty.
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a row from table "POSKitItemExclude", with the row if applicable
    ''' matching the given parameters.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="aspParams">
    ''' Array of SqlParameter.
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset containing a row.
    ''' </returns>
    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' Dim they arrays needed for us to build up the SQL.
                Dim astrWhereToAdd As New List(Of String)
                ' Every row matching all the parameters is filled. Calling with no parameters
                ' loads the whole table.
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                ' Run through the parameters and add to the WHERE clause and
                ' add the parameters to the SqlCommand itself.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' If we have to add a where clause.
                If (astrWhereToAdd.Count > 0) Then
                    strSQL &= " WHERE " & Join(astrWhereToAdd.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a row from table "POSKitItemExclude", with the row if applicable
    ''' matching the given parameters.
    ''' </summary>
    ''' <param name="scConnection">
    ''' SqlConnection: The connection to the database.
    ''' </param>
    ''' <param name="aspParams">
    ''' Array of SqlParameters.
    ''' </param>
    ''' <returns>
    ''' clsDsPOSKitItemExclude: Typed dataset containing a row.
    ''' </returns>
    Friend Shared Function GetRecordLike( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            Try
                ' Dim they arrays needed for us to build up the SQL.
                Dim astrWhereToAdd As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                ' Run through the parameters and add to the WHERE clause and
                ' add the parameters to the SqlCommand itself.
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' String values are matched with LIKE, so a value without wildcards still
                        ' matches only equal text. Under the database collation, case may not
                        ' matter.
                        If (TypeOf spParam.Value Is String) Then
                            astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            astrWhereToAdd.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                ' If we have to add a where clause.
                If (astrWhereToAdd.Count > 0) Then
                    strSQL &= " WHERE " & Join(astrWhereToAdd.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPOSKitItemExclude
                        daAdapter.Fill(dsDataSet, "POSKitItemExclude")
                        Return dsDataSet
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlTransaction _
            ) As clsDrPOSKitItemExclude
        Using mptTrace As New modPerformance.TraceObject
            ' Stays Nothing when the query returns no rows; callers must check for Nothing.
            Dim drRow As clsDrPOSKitItemExclude = Nothing
            Try
                ' There is no WHERE or ORDER BY, so all rows are read and the one returned is
                ' whichever the server sends first.
                Dim strSQL As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                ' The transaction is passed to the command, because ADO.NET requires this when the
                ' connection has one open. Nothing is accepted when the connection has none.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    Using daTable As New SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtPOSKitItemExclude
                            daTable.Fill(dtTable)
                            ' Only the first row is kept; any further rows are read and then
                            ' ignored.
                            If dtTable.Rows.Count > 0 Then
                                drRow = CType(dtTable.Rows(0), clsDrPOSKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                mptTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                mptTrace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
            ' Reached only on success, since each handler above rethrows.
            Return drRow
        End Using
    End Function

#End Region

#Region " Private Shared Methods "

    ''' <summary>
    ''' Checks that a sort order only names columns of table "POSKitItemExclude",
    ''' each optionally followed by ASC or DESC.
    ''' </summary>
    ''' <param name="strOrderBy">
    ''' String: The sort order to check.
    ''' </param>
    ''' <returns>
    ''' String: The unchanged sort order.
    ''' </returns>
    Private Shared Function CheckOrderBy( _
            ByVal strOrderBy As String _
            ) As String
        ' An empty, blank or Nothing sort order gives the key column, so the ORDER BY is never bare.
        If strOrderBy Is Nothing OrElse strOrderBy.Trim.Length = 0 Then
            Return "[POSKitItemExcludeID]"
        End If
        Dim astrColumns() As String = New String() {"POSKitItemExcludeID", "POSKitItemID", "ProductCode", "POSKitItemExcludeIsActive", "POSKitItemExcludeCreated", "POSKitItemExcludeModified"}
        ' Each comma-separated term must be one column name, optionally in square brackets,
        ' followed by at most ASC or DESC. For example, "ProductCode DESC, [POSKitItemID]" passes.
        ' "ProductCode DESC NULLS" (three words) and "ProductCode,,POSKitItemID" (an empty middle
        ' term) are both rejected.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Spaces and tabs both separate words, and runs of them count as one, so
            ' "ProductCode<tab>  ASC" is still two words.
            Dim astrWords() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Dim blnValid As Boolean = (astrWords.Length = 1 OrElse astrWords.Length = 2)
            If blnValid Then
                Dim strColumn As String = astrWords(0)
                ' The Length > 2 test leaves "[]" as it is, so it fails the column lookup instead
                ' of becoming an empty name.
                If strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") AndAlso strColumn.Length > 2 Then
                    strColumn = strColumn.Substring(1, strColumn.Length - 2)
                End If
                ' Column names match without regard to case, against the same six columns the
                ' SELECT lists.
                blnValid = Array.Exists(astrColumns, Function(strName As String) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase))
            End If
            If blnValid AndAlso astrWords.Length = 2 Then
                blnValid = String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)
            End If
            If Not blnValid Then
                ' One bad term rejects the whole order; the message shows the full text passed in.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' The caller gets the original text, not a rebuilt one, so its spacing, casing and
        ' brackets go into the SQL unchanged.
        Return strOrderBy
    End Function

#End Region

End Class
