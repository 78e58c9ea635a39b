' Reads and writes rows of the PosAdvert table with parameterized SQL, returning results as the
' typed clsDtPosAdvert table or a clsDrPosAdvert row. The Update overloads run on a connection and
' transaction supplied by the caller, so they can join a larger unit of work. Every GetDataRow and
' GetDataTable variant opens its own connection from g_strConnectionString, fills a new
' clsDtPosAdvert and closes the connection again. The ParamArray variants turn each SqlParameter
' name into a bracketed column condition. Each method passes any failure to objTrace.Exception and
' rethrows it: a thread abort unchanged, anything else wrapped in an ApplicationException.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosAdvert

    ''' <summary>
    ''' Overwrites every non-key column of the row whose AdvertGuid matches. The caller must pass an
    ''' open connection, plus the transaction active on it or Nothing when there is none. When no
    ''' row matches, ExecuteNonQuery affects zero rows and the count is discarded, so this is not
    ''' reported as an error.
    ''' </summary>
    Friend Shared Sub Update(
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal guidAdvertGuid As System.Guid, _
            ByVal dtAdvertLength As System.DateTime, _
            ByVal dblAdvertFrequency As System.Double, _
            ByVal intAdvertDisplayCount As System.Int32, _
            ByVal strAdvertFileName As System.String, _
            ByVal blnAdvertEnabled As System.Boolean)

        Using objTrace As New TraceObject
            Try
                Dim strSql As String

                ' The SQL text is fixed and every value goes in through a parameter, so a file
                ' name containing quotes needs no escaping.
                strSql = "UPDATE [PosAdvert] SET [AdvertLength] = @AdvertLength, " & _
                          "[AdvertFrequency] = @AdvertFrequency, " & _
                          "[AdvertDisplayCount] = @AdvertDisplayCount, " & _
                          "[AdvertFileName] = @AdvertFileName, " & _
                          "[AdvertEnabled] = @AdvertEnabled " & _
                          "WHERE [AdvertGuid] = @AdvertGuid"

                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Sixty seconds instead of the ADO.NET default of thirty.
                    cmdToExecute.CommandTimeout = 60
                    ' SqlClient binds parameters by name, so the order they are added in need not
                    ' match their order in the statement.
                    cmdToExecute.Parameters.Add("@AdvertGuid", SqlDbType.UniqueIdentifier).Value = guidAdvertGuid
                    cmdToExecute.Parameters.Add("@AdvertLength", SqlDbType.DateTime).Value = dtAdvertLength
                    cmdToExecute.Parameters.Add("@AdvertFrequency", SqlDbType.Float).Value = dblAdvertFrequency
                    cmdToExecute.Parameters.Add("@AdvertDisplayCount", SqlDbType.Int).Value = intAdvertDisplayCount
                    ' A VarChar parameter without an explicit size takes its size from the length
                    ' of the string it is given.
                    cmdToExecute.Parameters.Add("@AdvertFileName", SqlDbType.VarChar).Value = strAdvertFileName
                    cmdToExecute.Parameters.Add("@AdvertEnabled", SqlDbType.Bit).Value = blnAdvertEnabled
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as it is, so it does not get wrapped in an
                ' ApplicationException like other errors.
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                ' The original exception is kept as InnerException, and its message is prefixed
                ' with the method and table names.
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Does the same update as the overload above, but takes each value from the matching column of
    ''' the typed row. A DBNull in a column is sent as SQL NULL. Nothing here calls AcceptChanges,
    ''' so the row's RowState is left as it was.
    ''' </summary>
    Friend Shared Sub Update(
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal drRow As clsDrPosAdvert)

        Using objTrace As New TraceObject
            Try
                Dim strSql As String

                strSql = "UPDATE [PosAdvert] SET [AdvertLength] = @AdvertLength, " & _
                          "[AdvertFrequency] = @AdvertFrequency, " & _
                          "[AdvertDisplayCount] = @AdvertDisplayCount, " & _
                          "[AdvertFileName] = @AdvertFileName, " & _
                          "[AdvertEnabled] = @AdvertEnabled " & _
                          "WHERE [AdvertGuid] = @AdvertGuid"

                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    ' The key also comes from the row, so the row must still hold the AdvertGuid
                    ' of the stored record. Changing that column beforehand would update a
                    ' different record, or none.
                    cmdToExecute.Parameters.Add("@AdvertGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameAdvertGuid)
                    cmdToExecute.Parameters.Add("@AdvertLength", SqlDbType.DateTime).Value = drRow(FieldNameAdvertLength)
                    cmdToExecute.Parameters.Add("@AdvertFrequency", SqlDbType.Float).Value = drRow(FieldNameAdvertFrequency)
                    cmdToExecute.Parameters.Add("@AdvertDisplayCount", SqlDbType.Int).Value = drRow(FieldNameAdvertDisplayCount)
                    cmdToExecute.Parameters.Add("@AdvertFileName", SqlDbType.VarChar).Value = drRow(FieldNameAdvertFileName)
                    cmdToExecute.Parameters.Add("@AdvertEnabled", SqlDbType.Bit).Value = drRow(FieldNameAdvertEnabled)
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
        End Using
    End Sub


    Friend Shared Sub Update(
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal guidAdvertGuid As System.Guid, _
            ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As New TraceObject
            Dim strSql As String
            Dim lstUpdateFields As New List(Of String)

            Try
                For Each spCurrent As SqlParameter In aspParams
                    ' This check is inside the Try, so its exception is caught below and wrapped
                    ' again. The final message reads "clsDbPosAdvert.Update: Error updating record
                    ' ...: Parameter name missing leading '@'...".
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' TrimStart strips only leading '@' characters to get the column name, while
                    ' the parameter name itself is used unchanged as the placeholder.
                    lstUpdateFields.Add(String.Concat("[", spCurrent.ParameterName.TrimStart("@"c), "] = ", spCurrent.ParameterName))
                Next

                strSql = "UPDATE [PosAdvert] SET " & String.Join(", ", lstUpdateFields.ToArray) & " WHERE [AdvertGuid] = @AdvertGuid"

                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    ' The key is added separately from aspParams. A caller parameter named
                    ' "@AdvertGuid" would also land in the SET list and appear twice in the
                    ' collection, so callers should not pass one.
                    cmdToExecute.Parameters.Add("@AdvertGuid", SqlDbType.UniqueIdentifier).Value = guidAdvertGuid
                    ' AddRange attaches the caller's SqlParameter objects themselves. SqlClient
                    ' refuses a parameter that already belongs to another collection, so each call
                    ' needs new parameter objects.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.Update: Error updating record in table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Returns the first row of an unfiltered query, or Nothing when the table is empty. The query
    ''' has no ORDER BY, so SQL Server does not define which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosAdvert

        Using objTrace As New TraceObject
            Dim drReturnRow As clsDrPosAdvert = Nothing

            Try
                Dim strSql As String

                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert]"

                ' This connection is opened here and is not enlisted in any SqlTransaction the
                ' caller may hold on another connection.
                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            Using dtReturnTable As New clsDtPosAdvert
                                ' Fill maps each result column onto the typed table's column of
                                ' the same name.
                                daAdapter.Fill(dtReturnTable)
                                If dtReturnTable.Rows.Count > 0 Then
                                    ' The cast needs the table's rows to be clsDrPosAdvert
                                    ' instances. Otherwise the InvalidCastException is wrapped by
                                    ' the handler below.
                                    drReturnRow = CType(dtReturnTable.Rows(0), clsDrPosAdvert)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            ' Reached only when no exception occurred, so Nothing here always means the query
            ' returned zero rows.
            Return drReturnRow
        End Using
    End Function


    Friend Shared Function GetDataRow( _
                      ByVal ParamArray aspParams() As SqlParameter) As clsDrPosAdvert

        Using objTrace As New TraceObject
            Dim drReturnRow As clsDrPosAdvert = Nothing

            Try
                Dim strSql As String
                Dim lstWhereFields As New List(Of String)


                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert]"


                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, unlike the TrimStart used in
                    ' Update, so "@AdvertEnabled@" would also name the column AdvertEnabled.
                    lstWhereFields.Add(String.Concat("[", spCurrent.ParameterName.Trim("@"c), "] = ", spCurrent.ParameterName))
                Next

                ' Skipping the WHERE keyword when there are no conditions keeps the statement
                ' valid.
                If lstWhereFields.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhereFields.ToArray, " AND ")
                End If


                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        ' The parameters are attached only after the SQL is built, and the same
                        ' rule holds: each call needs SqlParameter objects not used in another
                        ' command.
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            Using dtReturnTable As New clsDtPosAdvert
                                daAdapter.Fill(dtReturnTable)
                                If dtReturnTable.Rows.Count > 0 Then
                                    drReturnRow = CType(dtReturnTable.Rows(0), clsDrPosAdvert)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            Return drReturnRow
        End Using
    End Function


    Friend Shared Function GetDataRowLike( _
                      ByVal ParamArray aspParams() As SqlParameter) As clsDrPosAdvert

        Using objTrace As New TraceObject
            Dim drReturnRow As clsDrPosAdvert = Nothing

            Try
                Dim strSql As String
                Dim lstWhereFields As New List(Of String)


                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert]"


                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' The test is on the runtime Value. A Nothing or DBNull value is not a String,
                    ' so it falls to "=", and under default ANSI_NULLS "= NULL" matches no rows.
                    If TypeOf spCurrent.Value Is String Then
                        lstWhereFields.Add(String.Concat("[", spCurrent.ParameterName.Trim("@"c), "] LIKE ", spCurrent.ParameterName))
                    Else
                        lstWhereFields.Add(String.Concat("[", spCurrent.ParameterName.Trim("@"c), "] = ", spCurrent.ParameterName))
                    End If
                Next

                If lstWhereFields.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhereFields.ToArray, " AND ")
                End If


                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            Using dtReturnTable As New clsDtPosAdvert
                                daAdapter.Fill(dtReturnTable)
                                If dtReturnTable.Rows.Count > 0 Then
                                    drReturnRow = CType(dtReturnTable.Rows(0), clsDrPosAdvert)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            Return drReturnRow
        End Using
    End Function


    ''' <summary>
    ''' Looks up by AdvertGuid and returns the first matching row, or Nothing when none matches.
    ''' </summary>
    Friend Shared Function GetDataRow( _
                      ByVal guidAdvertGuid As System.Guid) As clsDrPosAdvert

        Using objTrace As New TraceObject
            Dim drReturnRow As clsDrPosAdvert = Nothing

            Try
                Dim strSql As String

                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert] " & _
                          "WHERE [AdvertGuid] = @AdvertGuid"

                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        ' AddWithValue infers UniqueIdentifier from the Guid type, giving the same
                        ' parameter type the Update overloads set explicitly.
                        cmdToExecute.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            Using dtReturnTable As New clsDtPosAdvert
                                daAdapter.Fill(dtReturnTable)
                                If dtReturnTable.Rows.Count > 0 Then
                                    drReturnRow = CType(dtReturnTable.Rows(0), clsDrPosAdvert)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            Return drReturnRow
        End Using
    End Function


    ''' <summary>
    ''' Returns all rows in no defined order. An empty table gives a table with zero rows, not
    ''' Nothing. The returned table is not disposed here, so the caller owns it.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosAdvert

        Using objTrace As New TraceObject
            ' Left without an initializer. Every path that reaches the Return has assigned it,
            ' because any failure before the assignment throws.
            Dim dtReturnTable As clsDtPosAdvert

            Try
                Dim strSql As String
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert]"

                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            dtReturnTable = New clsDtPosAdvert
                            daAdapter.Fill(dtReturnTable)
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            Return dtReturnTable
        End Using
    End Function


    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosAdvert

        Using objTrace As New TraceObject
            Dim dtReturnTable As clsDtPosAdvert

            Try
                Dim strSql As String

                ' The pattern allows only word characters, whitespace, brackets, commas and dots,
                ' so "[AdvertLength] DESC, AdvertFileName" passes. A quote, semicolon, hyphen or
                ' parenthesis throws.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Thrown inside the Try before any SQL is built or a connection opened, so a
                    ' rejected sort expression never reaches the server and comes back wrapped in
                    ' an ApplicationException.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                ' A Nothing value skips the pattern check above. A Nothing or empty value becomes
                ' "(SELECT NULL)", which keeps the ORDER BY clause valid without imposing an
                ' order. For example, "[AdvertLength] DESC" gives "... FROM [PosAdvert] ORDER BY
                ' [AdvertLength] DESC".
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert] " & _
                          "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            dtReturnTable = New clsDtPosAdvert
                            daAdapter.Fill(dtReturnTable)
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            Return dtReturnTable
        End Using
    End Function


    ''' <summary>
    ''' Returns every row matching all the parameters by equality, joined with AND. With no
    ''' parameters it returns the whole table, like the parameterless overload.
    ''' </summary>
    Friend Shared Function GetDataTable( _
                      ByVal ParamArray aspParams() As SqlParameter) As clsDtPosAdvert

        Using objTrace As New TraceObject
            Dim dtReturnTable As clsDtPosAdvert

            Try
                Dim strSql As String
                Dim lstWhereFields As New List(Of String)


                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert]"


                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' The column name is the parameter name with '@' trimmed from both ends, so
                    ' each parameter name must match a PosAdvert column exactly apart from the
                    ' '@'.
                    lstWhereFields.Add(String.Concat("[", spCurrent.ParameterName.Trim("@"c), "] = ", spCurrent.ParameterName))
                Next

                If lstWhereFields.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhereFields.ToArray, " AND ")
                End If


                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            ' Created inside the Using blocks but not disposed by them, so the
                            ' filled table outlives the connection and adapter and is handed to
                            ' the caller.
                            dtReturnTable = New clsDtPosAdvert
                            daAdapter.Fill(dtReturnTable)
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            Return dtReturnTable
        End Using
    End Function


    Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                        ByVal ParamArray aspParams() As SqlParameter) As clsDtPosAdvert

        Using objTrace As New TraceObject
            Dim dtReturnTable As clsDtPosAdvert

            Try
                Dim strSql As String
                Dim lstWhereFields As New List(Of String)


                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert]"


                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    lstWhereFields.Add(String.Concat("[", spCurrent.ParameterName.Trim("@"c), "] = ", spCurrent.ParameterName))
                Next

                If lstWhereFields.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhereFields.ToArray, " AND ")
                End If

                ' Validated after the WHERE clause is built but before any connection is opened. A
                ' rejected expression costs no round trip, and the throw is wrapped by the handler
                ' below.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                ' ORDER BY is appended last because it must follow the WHERE clause. A Nothing or
                ' empty sort becomes "(SELECT NULL)", as in the single-argument overload.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            dtReturnTable = New clsDtPosAdvert
                            daAdapter.Fill(dtReturnTable)
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            Return dtReturnTable
        End Using
    End Function


    Friend Shared Function GetDataTableLike( _
                      ByVal ParamArray aspParams() As SqlParameter) As clsDtPosAdvert

        Using objTrace As New TraceObject
            Dim dtReturnTable As clsDtPosAdvert

            Try
                Dim strSql As String
                Dim lstWhereFields As New List(Of String)
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], " & _
                          "[AdvertFileName], [AdvertEnabled] " & _
                          "FROM [PosAdvert]"
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Only a runtime String value gets LIKE. A Guid, number, Boolean or DBNull
                    ' value is compared with "=", and a DBNull value matches no rows.
                    If TypeOf spCurrent.Value Is String Then
                        lstWhereFields.Add(String.Concat("[", spCurrent.ParameterName.Trim("@"c), "] LIKE ", spCurrent.ParameterName))
                    Else
                        lstWhereFields.Add(String.Concat("[", spCurrent.ParameterName.Trim("@"c), "] = ", spCurrent.ParameterName))
                    End If
                Next

                If lstWhereFields.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhereFields.ToArray, " AND ")
                End If

                Using cnConn As New SqlConnection(g_strConnectionString)
                    cnConn.Open()
                    Using cmdToExecute As New SqlCommand(strSql, cnConn)
                        cmdToExecute.CommandTimeout = 60
                        ' Attaching the caller's parameters ties them to this command's
                        ' collection, so the same SqlParameter objects cannot be reused in a later
                        ' call.
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            dtReturnTable = New clsDtPosAdvert
                            daAdapter.Fill(dtReturnTable)
                        End Using
                    End Using
                    cnConn.Close()
                End Using
            Catch oExcept As Threading.ThreadAbortException
                objTrace.Exception(oExcept)
                Throw
            Catch oExcept As Exception
                objTrace.Exception(oExcept)
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & _
                                                oExcept.Message, oExcept)
            End Try
            Return dtReturnTable
        End Using
    End Function

End Class
