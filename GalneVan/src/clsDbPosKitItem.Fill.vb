Option Strict On
Option Explicit On


Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbPosKitItem

#Region "Methods - Shared FillLikeSort"

    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="strOrderBy">This string is to be used as the "order by columns".</param>
    ''' <param name="aspParams">This array contains a list of parameters to be used as part of a "where" clause.</param>
    ''' <remarks>
    ''' <para>If a string parameter is given, a LIKE comparison will be made, otherwise an equals comparison will be made.</para>
    ''' <para>If a SqlDecimal is given for any decimal parameter, make sure to specify the decimal places of the parameter to its maximum value, otherwise a search for "199.00" will not return "199.0000", for example.</para>
    ''' </remarks>
    ''' <exception cref="System.ApplicationException">Thrown if any of the given parameters are missing the leading "@" symbol.</exception>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Loads rows by pattern and sorts them, using a connection opened here. Any failure
        ' reaches the caller as an ApplicationException wrapping the original error.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Dim strSQL As String
                Dim arrParams As New List(Of String)

                strSQL = strSelectSQL

                'build up the where clause, if there is one
                For Each spParam As SqlParameter In aspParams
                    ' The column name is taken from the parameter name, so each parameter must be
                    ' named after a column with a leading "@". This check is inside the Try, so
                    ' the ApplicationException it raises is caught below and wrapped again.
                    ' Callers see the generic prefix and find this text in the inner exception.
                    ' The check runs before any connection is opened.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The test is on the runtime type of Value. A String gets LIKE, while
                    ' SqlString, DBNull, numbers, Guids and dates all get "=". A DBNull value
                    ' compared with "=" matches no rows, because a comparison with NULL is never
                    ' true in SQL.
                    If (TypeOf spParam.Value Is String) Then
                        ' Trim removes every "@" from both ends, so "@ProductCode" yields
                        ' "[ProductCode] LIKE @ProductCode". Under LIKE, "%", "_" and "[" in the
                        ' value act as wildcards: "AB%" matches "ABC" and "AB1", and "A_C" matches
                        ' "ABC".
                        arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] LIKE " & spParam.ParameterName)))
                    Else
                        arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] = " & spParam.ParameterName)))
                    End If
                Next

                ' With no parameters the WHERE clause is left off and every row of the table is
                ' returned. Conditions are joined with AND: @PosKitID and @ProductGrade give "
                ' WHERE [PosKitID] = @PosKitID AND [ProductGrade] LIKE @ProductGrade".
                If (arrParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrParams.ToArray, " AND ")
                End If

                ' The sort text is appended as given, after the WHERE clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                ' This overload opens its own connection from g_strConnectionString. So it runs
                ' outside any transaction the caller holds on another connection.
                Using myConnection As New SqlConnection(g_strConnectionString)
                    myConnection.Open()

                    Using myCommand As New SqlCommand(strSQL, myConnection)
                        ' Sixty seconds, double the 30-second default of SqlCommand.
                        myCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects are added as they are and stay
                        ' attached to this command's collection. Passing the same objects to
                        ' another call raises an ArgumentException, so build new parameters for
                        ' each call.
                        myCommand.Parameters.AddRange(aspParams)

                        'fill the DataSet
                        Using myDataAdapter As New SqlDataAdapter(myCommand)
                            ' Fill adds rows to an existing "PosKitItem" table rather than
                            ' replacing its contents. If that table has no primary key, filling
                            ' the same dataset twice leaves duplicate rows. If it has one, rows
                            ' with a matching key are refreshed instead.
                            myDataAdapter.Fill(dsDataSet, "PosKitItem")
                        End Using
                    End Using

                    myConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler so it is traced and
                ' rethrown unchanged. Otherwise it would be wrapped in an ApplicationException and
                ' lose its type.
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                ' Every overload reports "clsDbPosKitItem.Fill" here, so the message alone does
                ' not say which overload failed. The inner exception keeps the original error.
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

#End Region


#Region "Methods - Shared Fill"

    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="guidPosKitItemID">This value is used as the identification key to get a record or set or records.</param>
    ''' <remarks>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPosKitItemID As Guid)
        ' Reads by key on a connection opened here. An ID with no matching row adds nothing to the
        ' table and raises no error.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                Using myConnection As New SqlConnection(g_strConnectionString)
                    myConnection.Open()

                    Using myCommand As New SqlCommand(strSQL, myConnection)
                        myCommand.CommandTimeout = 60
                        ' AddWithValue infers the uniqueidentifier type from the Guid.
                        myCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                        'fill the DataSet
                        Using myDataAdapter As New SqlDataAdapter(myCommand)
                            myDataAdapter.Fill(dsDataSet, "PosKitItem")
                        End Using
                    End Using

                    myConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="strOrderBy">This string is to be used as the "order by columns".</param>
    ''' <param name="guidPosKitItemID">This value is used as the identification key to get a record or set or records.</param>
    ''' <remarks>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal guidPosKitItemID As Guid)
        ' Key lookup on its own connection, with the caller's sort text appended after the fixed
        ' WHERE clause.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"
                Dim strSQL As String

                strSQL = strSelectSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using myConnection As New SqlConnection(g_strConnectionString)
                    myConnection.Open()

                    Using myCommand As New SqlCommand(strSQL, myConnection)
                        myCommand.CommandTimeout = 60
                        myCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                        'fill the DataSet
                        Using myDataAdapter As New SqlDataAdapter(myCommand)
                            myDataAdapter.Fill(dsDataSet, "PosKitItem")
                        End Using
                    End Using

                    myConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <remarks>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        ' Uses the caller's connection and never disposes it. SqlDataAdapter.Fill opens a closed
        ' connection and closes it again afterwards, and leaves an already open connection open.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' This command carries no transaction. If the connection has a pending local
                ' transaction, SqlCommand raises InvalidOperationException; the overloads taking a
                ' SqlTransaction exist for that case.
                Using myCommand As New SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="strOrderBy">This string is to be used as the "order by columns".</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <remarks>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal scConnection As SqlConnection)
        ' Reads every row on the caller's connection, sorted by the caller's text; the connection
        ' rules of Fill with a SqlConnection apply.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                Dim strSQL As String

                strSQL = strSelectSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using myCommand As New SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="aspParams">This array contains a list of parameters to be used as part of a "where" clause.</param>
    ''' <remarks>
    ''' <para>If a SqlDecimal is given for any decimal parameter, make sure to specify the decimal places of the parameter to its maximum value, otherwise a search for "199.00" will not return "199.0000", for example.</para>
    ''' <para>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</para>
    ''' </remarks>
    ''' <exception cref="System.ApplicationException">Thrown if any of the given parameters are missing the leading "@" symbol.</exception>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Equality filter on the caller's connection. Column names come from the parameter names,
        ' as in FillLikeSort.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Dim strSQL As String
                Dim arrParams As New List(Of String)

                strSQL = strSelectSQL

                'build up the where clause, if there is one
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Unlike the Like overloads, every value is compared with "=", strings
                    ' included. A "%" inside a string value is therefore matched literally, not as
                    ' a wildcard.
                    arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] = " & spParam.ParameterName)))
                Next

                If (arrParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrParams.ToArray, " AND ")
                End If

                Using myCommand As New SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="strOrderBy">This string is to be used as the "order by columns".</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="aspParams">This array contains a list of parameters to be used as part of a "where" clause.</param>
    ''' <remarks>
    ''' <para>If a SqlDecimal is given for any decimal parameter, make sure to specify the decimal places of the parameter to its maximum value, otherwise a search for "199.00" will not return "199.0000", for example.</para>
    ''' <para>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</para>
    ''' </remarks>
    ''' <exception cref="System.ApplicationException">Thrown if any of the given parameters are missing the leading "@" symbol.</exception>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Same WHERE rules as Fill with a connection and parameters, all by equality, followed by
        ' the caller's ORDER BY text.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Dim strSQL As String
                Dim arrParams As New List(Of String)

                strSQL = strSelectSQL

                'build up the where clause, if there is one
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] = " & spParam.ParameterName)))
                Next

                If (arrParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrParams.ToArray, " AND ")
                End If

                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                Using myCommand As New SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="aspParams">This array contains a list of parameters to be used as part of a "where" clause.</param>
    ''' <remarks>
    ''' <para>The "like" parameters should contain their own wildcard characters ("%" in sql).</para>
    ''' <para>If a string parameter is given, a LIKE comparison will be made, otherwise an equals comparison will be made.</para>
    ''' <para>If a SqlDecimal is given for any decimal parameter, make sure to specify the decimal places of the parameter to its maximum value, otherwise a search for "199.00" will not return "199.0000", for example.</para>
    ''' <para>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</para>
    ''' </remarks>
    ''' <exception cref="System.ApplicationException">Thrown if any of the given parameters are missing the leading "@" symbol.</exception>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Pattern filter on the caller's connection with no sorting. The connection is opened and
        ' closed by Fill only if it was closed.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Dim strSQL As String
                Dim arrParams As New List(Of String)

                strSQL = strSelectSQL

                'build up the where clause, if there is one
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only string values are matched by pattern. Wildcards must be part of the
                    ' value itself, and a value with none only matches the same text.
                    If (TypeOf spParam.Value Is String) Then
                        arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] LIKE " & spParam.ParameterName)))
                    Else
                        arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] = " & spParam.ParameterName)))
                    End If
                Next

                If (arrParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrParams.ToArray, " AND ")
                End If


                Using myCommand As New SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="strOrderBy">This string is to be used as the "order by columns".</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="aspParams">This array contains a list of parameters to be used as part of a "where" clause.</param>
    ''' <remarks>
    ''' <para>The "like" parameters should contain their own wildcard characters ("%" in sql).</para>
    ''' <para>If a string parameter is given, a LIKE comparison will be made, otherwise an equals comparison will be made.</para>
    ''' <para>If a SqlDecimal is given for any decimal parameter, make sure to specify the decimal places of the parameter to its maximum value, otherwise a search for "199.00" will not return "199.0000", for example.</para>
    ''' <para>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</para>
    ''' </remarks>
    ''' <exception cref="System.ApplicationException">Thrown if any of the given parameters are missing the leading "@" symbol.</exception>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Pattern filter on the caller's connection, then the caller's ORDER BY text, which must
        ' not be empty.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Dim strSQL As String
                Dim arrParams As New List(Of String)

                strSQL = strSelectSQL

                'build up the where clause, if there is one
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If (TypeOf spParam.Value Is String) Then
                        arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] LIKE " & spParam.ParameterName)))
                    Else
                        arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] = " & spParam.ParameterName)))
                    End If
                Next

                If (arrParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrParams.ToArray, " AND ")
                End If

                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                Using myCommand As New SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="guidPosKitItemID">This value is used as the identification key to get a record or set or records.</param>
    ''' <remarks>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidPosKitItemID As Guid)
        ' Key lookup on the caller's connection. It carries no transaction, so it fails if that
        ' connection has a pending one.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                Using myCommand As New SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="strOrderBy">This string is to be used as the "order by columns".</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="guidPosKitItemID">This value is used as the identification key to get a record or set or records.</param>
    ''' <remarks>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosKitItemID As Guid)
        ' Key lookup on the caller's connection, sorted by the caller's text.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"
                Dim strSQL As String

                strSQL = strSelectSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using myCommand As New SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="stTransaction">A SqlTransaction to be used in performing the given selection.</param>
    ''' <remarks>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' The command carries the caller's transaction, so the read runs inside it and sees rows
        ' that transaction has written but not committed. The transaction must belong to
        ' scConnection, or executing the command raises InvalidOperationException.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Using myCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    myCommand.CommandTimeout = 60

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="strOrderBy">This string is to be used as the "order by columns".</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="stTransaction">A SqlTransaction to be used in performing the given selection.</param>
    ''' <remarks>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Reads every row inside the caller's transaction, sorted by the caller's text.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                Dim strSQL As String

                strSQL = strSelectSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using myCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    myCommand.CommandTimeout = 60

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Fills in data from the "PosKitItem" table in the given dataset.
    ''' </summary>
    ''' <param name="dsDataSet">This dataset will be filled in with data.</param>
    ''' <param name="scConnection">A SqlConnection to be used in performing the given selection.</param>
    ''' <param name="stTransaction">A SqlTransaction to be used in performing the given selection.</param>
    ''' <param name="aspParams">This array contains a list of parameters to be used as part of a "where" clause.</param>
    ''' <remarks>
    ''' <para>If a SqlDecimal is given for any decimal parameter, make sure to specify the decimal places of the parameter to its maximum value, otherwise a search for "199.00" will not return "199.0000", for example.</para>
    ''' <para>In addition to filling in the given dataset, the resultant data will be placed into the "PosKitItem" table of the given dataset. If that table does not exist, it will be created.</para>
    ''' </remarks>
    ''' <exception cref="System.ApplicationException">Thrown if any of the given parameters are missing the leading "@" symbol.</exception>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Equality filter run inside the caller's transaction. An empty parameter list returns
        ' every row.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Const strSelectSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Dim strSQL As String
                Dim arrParams As New List(Of String)

                strSQL = strSelectSQL

                'build up the where clause, if there is one
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    arrParams.Add(("[" & spParam.ParameterName.Trim("@"c) & ("] = " & spParam.ParameterName)))
                Next

                If (arrParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(arrParams.ToArray, " AND ")
                End If

                ' Both the connection and the transaction are passed so the read sees the
                ' transaction's own uncommitted changes.
                Using myCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)

                    'fill the DataSet
                    Using myDataAdapter As New SqlDataAdapter(myCommand)
                        myDataAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)

            End Try

        End Using
    End Sub

#End Region


End Class
