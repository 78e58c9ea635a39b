' Reads and writes rows of the PosKitItem table on SQL Server. The two Update overloads run on a
' connection and transaction the caller supplies. Every query method opens its own connection from
' g_strConnectionString and fills a clsDtPosKitItem, returning either that table or its first row.
' The parameter-array overloads build their SET or WHERE clauses from parameter names:
' "@ProductCode" addresses column [ProductCode], so each name must start with "@". Sort
' expressions pass through CheckOrderBy before they are concatenated into SQL. Errors are traced
' and rethrown as ApplicationException with the original kept as InnerException, except
' ThreadAbortException, which is rethrown unchanged.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosKitItem

    ''' <summary>
    ''' Writes every non-key column of drRow to the row whose PosKitItemID matches. It runs inside
    ''' the caller's transaction, so the caller must open the connection and decide on commit or
    ''' rollback. The affected-row count is not checked, so a missing key changes nothing and raises
    ''' no error.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrPosKitItem)
        Using TraceObject As New TraceObject '<Ignore>
            Try
                ' The key appears only in the WHERE clause, so this statement cannot change a
                ' row's PosKitItemID.
                Dim strSql = "UPDATE [PosKitItem]" &
                            " SET [PosKitID] = @PosKitID, [ProductCode] = @ProductCode, [ProductCategoryID] = @ProductCategoryID, [ProductTypeID] = @ProductTypeID, [ProductLocationID] = @ProductLocationID, [ProductGrade] = @ProductGrade, [PosKitItemQty] = @PosKitItemQty, [PosKitItemTolerance] = @PosKitItemTolerance, [PosKitItmeAllowInterchange] = @PosKitItmeAllowInterchange, [PosKitItemIsActive] = @PosKitItemIsActive, [PosKitItemCreated] = @PosKitItemCreated, [PosKitItemModified] = @PosKitItemModified" &
                            " WHERE [PosKitItemID] = @PosKitItemID"

                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Allows 60 seconds instead of the SqlCommand default of 30. The query methods
                    ' below use the same value.
                    scmCommand.CommandTimeout = 60

                    ' Values are read from drRow through the FieldName constants, so a null cell
                    ' arrives as DBNull.Value and is sent as SQL NULL.
                    scmCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                    scmCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                    scmCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    scmCommand.Parameters.Add("@ProductCategoryID", SqlDbType.Int).Value = drRow(FieldNameProductCategoryID)
                    scmCommand.Parameters.Add("@ProductTypeID", SqlDbType.Int).Value = drRow(FieldNameProductTypeID)
                    scmCommand.Parameters.Add("@ProductLocationID", SqlDbType.Int).Value = drRow(FieldNameProductLocationID)
                    scmCommand.Parameters.Add("@ProductGrade", SqlDbType.NVarChar).Value = drRow(FieldNameProductGrade)
                    scmCommand.Parameters.Add("@PosKitItemQty", SqlDbType.Decimal).Value = drRow(FieldNamePosKitItemQty)
                    scmCommand.Parameters.Add("@PosKitItemTolerance", SqlDbType.Decimal).Value = drRow(FieldNamePosKitItemTolerance)
                    scmCommand.Parameters.Add("@PosKitItmeAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitItmeAllowInterchange)
                    scmCommand.Parameters.Add("@PosKitItemIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemIsActive)
                    scmCommand.Parameters.Add("@PosKitItemCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemCreated)
                    scmCommand.Parameters.Add("@PosKitItemModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemModified)

                    ' The returned row count is discarded, as noted on the method.
                    scmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                ' Nothing is rolled back here. The transaction stays open, and the caller's
                ' handler must end it.
                Throw New System.ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosKitItemID As Guid, ParamArray aspParams As SqlParameter())
        Using TraceObject As New TraceObject '<Ignore>
            Dim strSql As String
            Dim lstSets As New List(Of String)
            Try
                For Each spParam In aspParams
                    ' This check is inside Try, so the failure is rewrapped by the catch below
                    ' with the "clsDbPosKitItem.Update" prefix added.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TrimStart strips every leading "@", and the remainder is used as a bracketed
                    ' column name. The parameter itself is then referenced by its full name.
                    lstSets.Add("[" & spParam.ParameterName.TrimStart({"@"c}) & "] = " & spParam.ParameterName)
                Next
                strSql = "UPDATE [PosKitItem] SET " & String.Join(", ", lstSets.ToArray) & " WHERE [PosKitItemID] = @PosKitItemID"

                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The key parameter is added first. The caller's parameters are appended after
                    ' it and bind by name, not by position.
                    scmCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                    ' The caller's SqlParameter objects are added directly to this command's
                    ' collection, not copied.
                    scmCommand.Parameters.AddRange(aspParams)
                    scmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.Update: Error updating record in table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Unfiltered read with no ORDER BY. It fills a table with every row but returns only whichever
    ''' row the server sends first. It returns Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            Dim drResult As clsDrPosKitItem = Nothing
            Try
                Dim strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' The row returned at the next step is an object inside this typed
                            ' table. Assigning it to clsDrPosKitItem depends on the table
                            ' producing rows of that type; if it does not, the cast fails and is
                            ' wrapped like any other error.
                            Using dtTable As New clsDtPosKitItem
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drResult = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    ' The Using block would also close the connection. The explicit Close just
                    ' ends it before disposal.
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception was thrown; drResult is still Nothing when no row
            ' came back.
            Return drResult
        End Using
    End Function

    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            Dim drResult As clsDrPosKitItem = Nothing
            Try
                Dim strSql As String
                Dim lstWheres As New List(Of String)

                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips "@" from both ends of the name, where Update uses TrimStart.
                    lstWheres.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Join here is the Visual Basic Strings.Join. The WHERE clause is added only when
                ' at least one condition exists.
                If lstWheres.Count > 0 Then strSql += " WHERE " & Join(lstWheres.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        ' Parameters are attached after the SQL is built. They bind because each
                        ' clause reuses the parameter's own name.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            Using dtTable As New clsDtPosKitItem
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drResult = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            Return drResult
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            Dim drResult As clsDrPosKitItem = Nothing
            Try
                Dim strSql As String
                Dim lstWheres As New List(Of String)

                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The test is on the runtime type of Value, not on SqlDbType. A parameter
                    ' declared NVarChar whose value is DBNull takes the "=" branch.
                    If TypeOf (spParam.Value) Is String Then
                        lstWheres.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWheres.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWheres.Count > 0 Then strSql += " WHERE " & Join(lstWheres.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        ' As with the other filtered queries, the passed parameter instances
                        ' become part of this command's collection.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            Using dtTable As New clsDtPosKitItem
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' Only the first match is returned. The order among several
                                    ' matches is whatever the server produces, because there is no
                                    ' ORDER BY.
                                    drResult = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Looks up one row by key and returns Nothing when no row matches. AddWithValue infers a
    ''' UniqueIdentifier parameter from the Guid argument.
    ''' </summary>
    Friend Shared Function GetDataRow(guidPosKitItemID As Guid) As clsDrPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            Dim drResult As clsDrPosKitItem = Nothing
            Try
                Dim strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            Using dtTable As New clsDtPosKitItem
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' If more than one row shared the ID, only the first one
                                    ' returned would be kept.
                                    drResult = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Returns every row in server order. The table is created outside any Using block, so the
    ''' caller receives it undisposed and owns it.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            ' Has no initializer. It is always assigned before Return, because every failure path
            ' leaves the method by throwing.
            Dim dtResult As clsDtPosKitItem
            Try
                Dim strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' The table is created only once the adapter exists, so a failed open
                            ' or a failed command construction leaves nothing to dispose.
                            dtResult = New clsDtPosKitItem
                            sdaAdapter.Fill(dtResult)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Returns every row, ordered by strOrderBy. The expression is concatenated into the SQL, so
    ''' CheckOrderBy runs first and admits only known column names with an optional ASC or DESC.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            Dim dtResult As clsDtPosKitItem
            Try
                ' Validation is inside Try, so an invalid sort expression comes back wrapped with
                ' the "GetDataTable" prefix used by this method's catch.
                CheckOrderBy(strOrderBy)
                Dim strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            dtResult = New clsDtPosKitItem
                            sdaAdapter.Fill(dtResult)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Same equality filter as GetDataRow(ParamArray), but it returns every matching row. The table
    ''' is empty rather than Nothing when nothing matches.
    ''' </summary>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            Dim dtResult As clsDtPosKitItem
            Try
                Dim strSql As String
                Dim lstWheres As New List(Of String)

                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWheres.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstWheres.Count > 0 Then strSql += " WHERE " & Join(lstWheres.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' The table is filled only after the parameters have been attached to
                            ' the command.
                            dtResult = New clsDtPosKitItem
                            sdaAdapter.Fill(dtResult)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter with a validated ORDER BY. The WHERE clause has to come before
    ''' ORDER BY in the SQL text, which is why it is appended first.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            Dim dtResult As clsDtPosKitItem
            Try
                Dim strSql As String
                Dim lstWheres As New List(Of String)

                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWheres.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstWheres.Count > 0 Then strSql += " WHERE " & Join(lstWheres.ToArray, " AND ")
                ' Runs after the WHERE clause is built but before any connection is opened, so a
                ' bad sort expression never reaches the server.
                CheckOrderBy(strOrderBy)
                ' The caller's original text is used as is, including any brackets and letter
                ' case; CheckOrderBy only inspects it.
                strSql += " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            dtResult = New clsDtPosKitItem
                            sdaAdapter.Fill(dtResult)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' LIKE variant of GetDataTable(ParamArray). String values match patterns, other values match
    ''' with "=", and every matching row is returned.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosKitItem
        Using TraceObject As New TraceObject '<Ignore>
            Dim dtResult As clsDtPosKitItem
            Try
                Dim strSql As String
                Dim lstWheres As New List(Of String)

                strSql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' As in GetDataRowLike, a DBNull or Nothing value is not a String and takes
                    ' the equality branch.
                    If TypeOf (spParam.Value) Is String Then
                        lstWheres.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWheres.Add("[" & spParam.ParameterName.Trim({"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWheres.Count > 0 Then strSql += " WHERE " & Join(lstWheres.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' The caller owns the returned table, as with the other GetDataTable
                            ' overloads.
                            dtResult = New clsDtPosKitItem
                            sdaAdapter.Fill(dtResult)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                TraceObject.Exception(exThreadAbort) '<Ignore>
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex) '<Ignore>
                Throw New System.ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Throws unless every comma-separated term is one allowed column name, optionally followed by
    ''' ASC or DESC. The allowed names are the same FieldName constants that Update reads from
    ''' drRow.
    ''' </summary>
    Private Shared Sub CheckOrderBy(strOrderBy As String)
        ' Lists the thirteen columns the SELECT statements return. A column added to the table
        ' must also be added here before it can be sorted on.
        Dim astrColumns = {FieldNamePosKitItemID, FieldNamePosKitID, FieldNameProductCode, FieldNameProductCategoryID, FieldNameProductTypeID, FieldNameProductLocationID, FieldNameProductGrade, FieldNamePosKitItemQty, FieldNamePosKitItemTolerance, FieldNamePosKitItmeAllowInterchange, FieldNamePosKitItemIsActive, FieldNamePosKitItemCreated, FieldNamePosKitItemModified}
        ' Splits on commas only. An empty string or a trailing comma produces an empty term, and
        ' an empty term fails the check below.
        For Each strTerm In strOrderBy.Split(","c)
            ' Separates words on spaces and tabs only. A newline between a column and ASC keeps
            ' them as one word, so the term is rejected.
            Dim astrWords = strTerm.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' Brackets are trimmed from the column word and both comparisons ignore case. For
            ' example, "[ProductCode] desc, PosKitItemQty" passes. "ProductCode DESC, X" fails on
            ' the unknown column. "ProductCode DESC NULLS" fails because it has three words.
            ' "ProductCode+1" fails because it is not a known name.
            If astrWords.Length = 0 OrElse astrWords.Length > 2 OrElse Not astrColumns.Contains(astrWords(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase) OrElse (astrWords.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrWords(1), StringComparer.OrdinalIgnoreCase)) Then
                ' The message quotes the whole expression, not just the term that failed.
                Throw New System.ApplicationException("Invalid sort expression: " & strOrderBy)
            End If
        Next
    End Sub

End Class
