Partial Public NotInheritable Class clsDbPOSKitItem

#Region "Fill"
    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Fills a DataSet with records from [POSKitItem]
    ''' </summary>
    ''' <param name="dsDataSet">DateSet to fill</param>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="stTransaction">Transaction to use</param>
    ''' <param name="guidPOSKitItemID">Value to filter by</param>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet _
     , ByVal scConnection As System.Data.SqlClient.SqlConnection _
     , ByVal stTransaction As System.Data.SqlClient.SqlTransaction _
     , ByVal guidPOSKitItemID As System.Guid _
     )
        Using oTrace As New modPerformance.TraceObject
            Try
                Const FILL_SQL = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

                Using scCmd As New System.Data.SqlClient.SqlCommand(FILL_SQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 5
                    scCmd.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "POSKitItem")
                    End Using
                End Using
            Catch exSQL As Threading.ThreadAbortException
                oTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                oTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbPOSKitItem.Fill: Error retrieving data from table ""POSKitItem"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete"
    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deletes records from the database based on the primary key
    ''' </summary>
    ''' <param name="guidPOSKitItemID">PK value</param>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal guidPOSKitItemID As System.Guid)
        Using oTrace As New modPerformance.TraceObject()
            Try
                Const DELETE_SQL As String = "DELETE FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCmd As New SqlClient.SqlCommand(DELETE_SQL, scConnection)
                        scCmd.CommandTimeout = 5
                        scCmd.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                        scCmd.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exSQL As Threading.ThreadAbortException
                oTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                oTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbPOSKitItem.Delete: Error deleting data from table ""POSKitItem"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deletes records from the database based on a list of Parameters
    ''' </summary>
    ''' <param name="aspParams">List of parameters to filter the DELETE by</param>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using oTrace As New modPerformance.TraceObject()
            Try
                Dim lstrWheres As New List(Of String)
                Dim strSQL As String
                strSQL = "DELETE FROM [POSKitItem]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        lstrWheres.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    Next
                    If lstrWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrWheres.ToArray, " AND ")

                    Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCmd.CommandTimeout = 5
                        scCmd.Parameters.AddRange(aspParams)
                        scCmd.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exSQL As Threading.ThreadAbortException
                oTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                oTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbPOSKitItem.Delete: Error deleting data from table ""POSKitItem"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deletes records from the database based on the primary key
    ''' </summary>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="guidPOSKitItemID">PK value</param>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPOSKitItemID As System.Guid)
        Using oTrace As New modPerformance.TraceObject()
            Try
                Const DELETE_SQL As String = "DELETE FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

                Using scCmd As New SqlClient.SqlCommand(DELETE_SQL, scConnection)
                    scCmd.CommandTimeout = 5
                    scCmd.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exSQL As Threading.ThreadAbortException
                oTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                oTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbPOSKitItem.Delete: Error deleting data from table ""POSKitItem"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deletes records from the database based on a list of Parameters
    ''' </summary>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="aspParams">List of parameters to filter the DELETE by</param>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using oTrace As New modPerformance.TraceObject()
            Try
                Dim lstrWheres As New List(Of String)
                Dim strSQL As String
                strSQL = "DELETE FROM [POSKitItem]"

                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstrWheres.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstrWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrWheres.ToArray, " AND ")

                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 5
                    scCmd.Parameters.AddRange(aspParams)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exSQL As Threading.ThreadAbortException
                oTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                oTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbPOSKitItem.Delete: Error deleting data from table ""POSKitItem"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deletes records from the database based on the primary key
    ''' </summary>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="stTransaction">Transaction to use</param>
    ''' <param name="guidPOSKitItemID">PK value</param>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal guidPOSKitItemID As System.Guid)
        Using oTrace As New modPerformance.TraceObject()
            Try
                Const DELETE_SQL As String = "DELETE FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

                Using scCmd As New SqlClient.SqlCommand(DELETE_SQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 5
                    scCmd.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exSQL As Threading.ThreadAbortException
                oTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                oTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbPOSKitItem.Delete: Error deleting data from table ""POSKitItem"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deletes records from the database based on a list of Parameters
    ''' </summary>
    ''' <param name="scConnection">Connection to use</param>
    ''' <param name="stTransaction">Transaction to use</param>
    ''' <param name="aspParams">List of parameters to filter the DELETE by</param>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using oTrace As New modPerformance.TraceObject()
            Try
                Dim lstrWheres As New List(Of String)
                Dim strSQL As String
                strSQL = "DELETE FROM [POSKitItem]"

                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstrWheres.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstrWheres.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrWheres.ToArray, " AND ")

                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 5
                    scCmd.Parameters.AddRange(aspParams)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exSQL As Threading.ThreadAbortException
                oTrace.Exception(exSQL)
                Throw
            Catch exSQL As Exception
                oTrace.Exception(exSQL)
                Throw New ApplicationException("clsDbPOSKitItem.Delete: Error deleting data from table ""POSKitItem"": " & exSQL.Message, exSQL)
            End Try
        End Using
    End Sub

#End Region

#Region "Load Direct"
#End Region

#Region "Select LookupTable"
#End Region

#Region "Selection"
    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Finds a single record in the specified table.
    ''' </summary>
    ''' <param name="dtTable">DataTable to look within</param>
    ''' <param name="aspParams">Filter parameters</param>
    ''' <returns>clsDrPOSKitItem from the specified table or nothing if not found</returns>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPOSKitItem, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrPOSKitItem
        Using oTrace As New modPerformance.TraceObject()
            Dim lstrFilters As New List(Of String)
            Dim alrdRows() As clsDrPOSKitItem
            Try
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstrFilters.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:yyyy-MM-dd HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is System.Guid Then
                        lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                alrdRows = dtTable.Select(String.Join(" AND ", lstrFilters.ToArray))
                If alrdRows Is Nothing OrElse alrdRows.Length = 0 Then
                    Return Nothing
                Else
                    Return alrdRows(0)
                End If
            Catch exThreadAbort As Threading.ThreadAbortException
                Throw
            Catch exAny As Exception
                oTrace.Exception(exAny)
                Throw New ApplicationException("clsDbPOSKitItem.LookupDataRowFromTable: Error filtering data in table ""POSKitItem"": " & exAny.Message, exAny)
            End Try
        End Using
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Selects a set of records return them as a DataTable
    ''' </summary>
    ''' <param name="dtTable">DataRows to search within</param>
    ''' <param name="aspParams">Filter parameters</param>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPOSKitItem, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPOSKitItem
        Using oTrace As New modPerformance.TraceObject()
            Dim lstrFilters As New List(Of String)
            Dim lspSearchParam As System.Data.SqlClient.SqlParameter
            Dim alrdSearchRows() As clsDrPOSKitItem
            Dim lrdSearchRow As clsDrPOSKitItem
            Dim ldtTarget As clsDtPOSKitItem

            Try
                ldtTarget = New clsDtPOSKitItem

                For Each lspSearchParam In aspParams
                    If Not lspSearchParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspSearchParam.ParameterName)
                    If TypeOf lspSearchParam.Value Is String Then
                        lstrFilters.Add(lspSearchParam.ParameterName.Substring(1) & " = '" & CStr(lspSearchParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf lspSearchParam.Value Is Boolean Then
                        lstrFilters.Add(lspSearchParam.ParameterName.Substring(1) & " = " & CStr(CBool(lspSearchParam.Value)))
                    ElseIf TypeOf lspSearchParam.Value Is Date Then
                        lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, lspSearchParam.ParameterName.Substring(1) & " = #{0:yyyy-MM-dd HH:mm:ss.fffffff}#", lspSearchParam.Value))
                    ElseIf IsNumeric(lspSearchParam.Value) Then
                        lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, lspSearchParam.ParameterName.Substring(1) & " = {0}", lspSearchParam.Value))
                    ElseIf TypeOf lspSearchParam.Value Is System.Guid Then
                        lstrFilters.Add(lspSearchParam.ParameterName.Substring(1) & " = '" & lspSearchParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & lspSearchParam.Value.GetType.ToString & "' on field [" & lspSearchParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                alrdSearchRows = dtTable.Select(String.Join(" AND ", lstrFilters.ToArray))
                If Not alrdSearchRows Is Nothing Then
                    For Each lrdSearchRow In alrdSearchRows
                        ldtTarget.ImportRow(lrdSearchRow)
                    Next
                End If

            Catch exThreadAbort As Threading.ThreadAbortException
                Throw
            Catch exAny As Exception
                oTrace.Exception(exAny)
                Throw New ApplicationException("clsDbPOSKitItem.LookupDataTableFromTable: Error filtering data in table ""POSKitItem"": " & exAny.Message, exAny)
            End Try
            Return ldtTarget
        End Using
    End Function

#End Region

#Region "Params"
    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [POSKitItemID]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamPOSKitItemID(ByVal guidPOSKitItemID As System.Guid) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter() With _
        {.ParameterName = "@POSKitItemID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPOSKitItemID}
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [POSKitID]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamPOSKitID(ByVal guidPOSKitID As System.Nullable(Of System.Guid)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@POSKitID"
        sp.SqlDbType = SqlDbType.UniqueIdentifier
        If guidPOSKitID Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = guidPOSKitID
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [ProductCode]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamProductCode(ByVal strProductCode As System.String) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@ProductCode"
        sp.SqlDbType = SqlDbType.NVarChar
        If strProductCode Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = strProductCode
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [ProductCode] with a wildcard
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function LikeParamProductCode(ByVal strProductCode As System.String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter() With _
        {.ParameterName = "@ProductCode", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strProductCode.Replace("%", "[%]") & "%"}
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [ProductCategoryID]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamProductCategoryID(ByVal intProductCategoryID As System.Nullable(Of System.Int32)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@ProductCategoryID"
        sp.SqlDbType = SqlDbType.Int
        If intProductCategoryID Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = intProductCategoryID
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [ProductTypeID]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamProductTypeID(ByVal intProductTypeID As System.Nullable(Of System.Int32)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@ProductTypeID"
        sp.SqlDbType = SqlDbType.Int
        If intProductTypeID Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = intProductTypeID
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [ProductLocationID]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamProductLocationID(ByVal intProductLocationID As System.Nullable(Of System.Int32)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@ProductLocationID"
        sp.SqlDbType = SqlDbType.Int
        If intProductLocationID Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = intProductLocationID
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [ProductGrade]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamProductGrade(ByVal strProductGrade As System.String) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@ProductGrade"
        sp.SqlDbType = SqlDbType.NVarChar
        If strProductGrade Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = strProductGrade
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [ProductGrade] with a wildcard
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function LikeParamProductGrade(ByVal strProductGrade As System.String) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter() With _
        {.ParameterName = "@ProductGrade", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strProductGrade.Replace("%", "[%]") & "%"}
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [POSKitItemQty]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamPOSKitItemQty(ByVal decPOSKitItemQty As System.Nullable(Of System.Decimal)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@POSKitItemQty"
        sp.SqlDbType = SqlDbType.Decimal
        If decPOSKitItemQty Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = decPOSKitItemQty
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [POSKitItemTolerance]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamPOSKitItemTolerance(ByVal decPOSKitItemTolerance As System.Nullable(Of System.Decimal)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@POSKitItemTolerance"
        sp.SqlDbType = SqlDbType.Decimal
        If decPOSKitItemTolerance Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = decPOSKitItemTolerance
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [POSKitItmeAllowInterchange]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamPOSKitItmeAllowInterchange(ByVal blnPOSKitItmeAllowInterchange As System.Nullable(Of System.Boolean)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@POSKitItmeAllowInterchange"
        sp.SqlDbType = SqlDbType.Bit
        If blnPOSKitItmeAllowInterchange Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = blnPOSKitItmeAllowInterchange
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [POSKitItemIsActive]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamPOSKitItemIsActive(ByVal blnPOSKitItemIsActive As System.Nullable(Of System.Boolean)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@POSKitItemIsActive"
        sp.SqlDbType = SqlDbType.Bit
        If blnPOSKitItemIsActive Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = blnPOSKitItemIsActive
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [POSKitItemCreated]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamPOSKitItemCreated(ByVal dtPOSKitItemCreated As System.Nullable(Of System.DateTime)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@POSKitItemCreated"
        sp.SqlDbType = SqlDbType.DateTime
        If dtPOSKitItemCreated Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = dtPOSKitItemCreated
        End If
        Return sp
    End Function

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create a parameter for querying [POSKitItemModified]
    ''' </summary>
    ''' <remarks>
    ''' <para>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</para>
    ''' </remarks>
    Friend Shared Function ParamPOSKitItemModified(ByVal dtPOSKitItemModified As System.Nullable(Of System.DateTime)) As System.Data.SqlClient.SqlParameter
        Dim sp As New SqlClient.SqlParameter
        sp.ParameterName = "@POSKitItemModified"
        sp.SqlDbType = SqlDbType.DateTime
        If dtPOSKitItemModified Is Nothing Then
            sp.Value = DBNull.Value
        Else
            sp.Value = dtPOSKitItemModified
        End If
        Return sp
    End Function

#End Region

End Class
