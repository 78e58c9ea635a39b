Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbPosAdvert

#Region " Table Interface "

    ''' <summary>
    ''' Reads and changes rows of the PosAdvert table in SQL Server, and filters rows already loaded
    ''' into a clsDtPosAdvert table. The Param factories build named SqlParameter objects whose
    ''' names, without the leading '@', equal column names. Delete turns each such parameter into an
    ''' equality term of a SQL WHERE clause, while the two lookup methods turn them into a
    ''' DataTable.Select filter expression over in-memory rows. Delete runs on a connection and
    ''' transaction owned by the caller; IncrementDisplayCount, RemoveAdvert and the two GetAdverts
    ''' queries each open and close their own connection from g_strConnectionString. The database
    ''' and lookup methods report failures to a TraceObject and rethrow them wrapped in an
    ''' ApplicationException naming the method, except ThreadAbortException, which is rethrown
    ''' unchanged.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
        Using tmTraceObject As New TraceObject

#If TRACE_DATABASE = 1 Then
            tmTraceObject.EnterMethod("clsDbPosAdvert.Delete")
#End If

            Try
                Dim strSqlStatement As String
                Dim lstWhereTerms As New List(Of String)

                ' With no parameters the WHERE clause is never appended, so the statement removes
                ' every row of the table.
                strSqlStatement = "DELETE FROM [PosAdvert]"
                For Each spmParam As SqlClient.SqlParameter In aspParams
                    ' The column name is derived by stripping the '@', so a name without it could
                    ' not map to a column.
                    If Not spmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    End If
                    ' For example, ParamAdvertGuid yields "[AdvertGuid] = @AdvertGuid"; the same
                    ' parameter objects are then bound to the command, so each value is sent as a
                    ' parameter, not as SQL text.
                    lstWhereTerms.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
                Next
                If lstWhereTerms.Count > 0 Then
                    strSqlStatement &= " WHERE " & Join(lstWhereTerms.ToArray, " AND ")
                End If

                ' The connection and transaction come from the caller and are neither opened,
                ' committed nor closed here, so the connection must already be open and the caller
                ' decides whether the delete is kept.
                Using scmSqlCommand As New SqlClient.SqlCommand(strSqlStatement, scConnection, stTransaction)
                    scmSqlCommand.CommandTimeout = 60
                    scmSqlCommand.Parameters.AddRange(aspParams)
                    scmSqlCommand.ExecuteNonQuery()
                End Using

            Catch objException As Threading.ThreadAbortException

                tmTraceObject.Exception(objException)
                Throw

            Catch objException As Exception

                tmTraceObject.Exception(objException)
                ' The original exception stays as InnerException, and its message is appended, so
                ' callers see both the table and the cause.
                Throw New ApplicationException("clsDbPosAdvert.Delete: Error deleting data from table ""PosAdvert"": " & objException.Message, objException)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first row of an already loaded table that matches every parameter, or Nothing
    ''' when none match; the database is not queried.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosAdvert, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosAdvert
        Using tmTraceObject As New TraceObject

#If TRACE_DATABASE = 1 Then
            tmTraceObject.EnterMethod("clsDbPosAdvert.LookupDataRowFromTable")
#End If

            ' These terms form a DataTable expression, not SQL, so column names are written bare
            ' and values are embedded as literals.
            Dim alstConditions As New List(Of String)
            Try
                For Each spmParam As SqlParameter In aspParams
                    If Not spmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    End If

                    ' String is tested before IsNumeric because IsNumeric also accepts numeric
                    ' text, which would otherwise be written unquoted; doubling single quotes
                    ' keeps a value such as O'Neil inside one literal.
                    If TypeOf spmParam.Value Is String Then
                        alstConditions.Add(spmParam.ParameterName.Substring(1) & " = '" & CStr(spmParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spmParam.Value Is Boolean Then
                        ' CStr of a Boolean gives True or False, which the expression syntax reads
                        ' as Boolean literals.
                        alstConditions.Add(spmParam.ParameterName.Substring(1) & " = " & CStr(CBool(spmParam.Value)))
                    ElseIf TypeOf spmParam.Value Is Date Then
                        ' Dates use the #...# literal form in a fixed invariant layout, so 5 March
                        ' 2024 14:30 becomes #03/05/2024 14:30:00.0000000# whatever the current
                        ' culture.
                        alstConditions.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spmParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spmParam.Value))
                    ElseIf IsNumeric(spmParam.Value) Then
                        ' Invariant number formatting keeps '.' as the decimal separator, so
                        ' ParamAdvertFrequency(2.5) becomes "AdvertFrequency = 2.5" even under a
                        ' culture that writes 2,5.
                        alstConditions.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spmParam.ParameterName.Substring(1) & " = {0}", spmParam.Value))
                    ElseIf TypeOf spmParam.Value Is System.Guid Then
                        alstConditions.Add(spmParam.ParameterName.Substring(1) & " = '" & spmParam.Value.ToString & "'")
                    Else
                        ' Any other type, for example DBNull, ends here; the message names the
                        ' type and the column.
                        Throw New ApplicationException("Cannot select by data type '" & spmParam.Value.GetType.ToString & "' on field [" & spmParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' With no parameters the joined filter is empty, and Select then returns all rows,
                ' so the first row of the table is returned.
                Dim adrResults() As clsDrPosAdvert = CType(dtTable.Select(String.Join(" AND ", alstConditions.ToArray)), clsDrPosAdvert())
                If adrResults Is Nothing OrElse adrResults.Length = 0 Then
                    Return Nothing
                Else
                    ' When several rows match, only the first one is returned.
                    Return adrResults(0)
                End If

            Catch objException As Threading.ThreadAbortException

                ' Unlike the other methods, a thread abort here is rethrown without being traced.
                Throw

            Catch objException As Exception

                tmTraceObject.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.LookupDataRowFromTable: Error filtering data in table ""PosAdvert"": " & objException.Message, objException)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same filter as LookupDataRowFromTable, but returns all matching rows copied into
    ''' a new table; with no match it returns an empty table, never Nothing.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosAdvert, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosAdvert
        Using tmTraceObject As New TraceObject

#If TRACE_DATABASE = 1 Then
            tmTraceObject.EnterMethod("clsDbPosAdvert.LookupDataTableFromTable")
#End If

            Dim alstConditions As New List(Of String)
            Try
                ' The result table is created before filtering so that a table, possibly empty, is
                ' always returned on success.
                Dim dtReturn As New clsDtPosAdvert
                For Each spmParam As SqlParameter In aspParams
                    If Not spmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    End If

                    If TypeOf spmParam.Value Is String Then
                        alstConditions.Add(spmParam.ParameterName.Substring(1) & " = '" & CStr(spmParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spmParam.Value Is Boolean Then
                        alstConditions.Add(spmParam.ParameterName.Substring(1) & " = " & CStr(CBool(spmParam.Value)))
                    ElseIf TypeOf spmParam.Value Is Date Then
                        alstConditions.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spmParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spmParam.Value))
                    ElseIf IsNumeric(spmParam.Value) Then
                        alstConditions.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spmParam.ParameterName.Substring(1) & " = {0}", spmParam.Value))
                    ElseIf TypeOf spmParam.Value Is System.Guid Then
                        alstConditions.Add(spmParam.ParameterName.Substring(1) & " = '" & spmParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spmParam.Value.GetType.ToString & "' on field [" & spmParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                Dim adrResults() As clsDrPosAdvert = CType(dtTable.Select(String.Join(" AND ", alstConditions.ToArray)), clsDrPosAdvert())
                If adrResults IsNot Nothing Then
                    For Each drSource As clsDrPosAdvert In adrResults
                        ' ImportRow copies each row into dtReturn, leaving the source table
                        ' unchanged.
                        dtReturn.ImportRow(drSource)
                    Next
                End If
                Return dtReturn

            Catch objException As Threading.ThreadAbortException

                Throw

            Catch objException As Exception

                tmTraceObject.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.LookupDataTableFromTable: Error filtering data in table ""PosAdvert"": " & objException.Message, objException)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' The parameter names below double as column names for Delete and the lookups, so each must
    ''' match its column exactly.
    ''' </summary>
    Friend Shared Function ParamAdvertGuid(ByVal guidAdvertGuid As System.Guid) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@AdvertGuid", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidAdvertGuid}
    End Function

    ''' <summary>
    ''' AdvertLength is passed as a DateTime value, so the lookups filter on it through the date
    ''' branch.
    ''' </summary>
    Friend Shared Function ParamAdvertLength(ByVal dtAdvertLength As Date) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@AdvertLength", .SqlDbType = SqlDbType.DateTime, .Value = dtAdvertLength}
    End Function

    ''' <summary>
    ''' A Double value takes the IsNumeric branch in the lookups.
    ''' </summary>
    Friend Shared Function ParamAdvertFrequency(ByVal dblAdvertFrequency As Double) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@AdvertFrequency", .SqlDbType = SqlDbType.Float, .Value = dblAdvertFrequency}
    End Function

    Friend Shared Function ParamAdvertDisplayCount(ByVal intAdvertDisplayCount As Integer) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@AdvertDisplayCount", .SqlDbType = SqlDbType.Int, .Value = intAdvertDisplayCount}
    End Function

    Friend Shared Function ParamAdvertFileName(ByVal strAdvertFileName As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@AdvertFileName", .SqlDbType = SqlDbType.VarChar, .Value = strAdvertFileName}
    End Function

    ''' <summary>
    ''' Builds a contains pattern for a LIKE comparison: '[' is escaped first so the brackets added
    ''' for '%' and '_' are not escaped again, then the text is wrapped in '%', turning "a_b" into
    ''' "%a[_]b%" so the underscore matches only itself.
    ''' </summary>
    Friend Shared Function LikeParamAdvertFileName(ByVal strAdvertFileName As String) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@AdvertFileName", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strAdvertFileName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamAdvertEnabled(ByVal blnAdvertEnabled As Boolean) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter With {.ParameterName = "@AdvertEnabled", .SqlDbType = SqlDbType.Bit, .Value = blnAdvertEnabled}
    End Function

#End Region

    ''' <summary>
    ''' Adds one to the display count of one advert; the server computes the new value in a single
    ''' statement, so no count is read into the client first.
    ''' </summary>
    Friend Shared Sub IncrementDisplayCount(ByVal guidAdvertGuid As Guid)
        Using tmTraceObject As New TraceObject

#If TRACE_DATABASE = 1 Then
            tmTraceObject.EnterMethod("clsDbPosAdvert.IncrementDisplayCount")
#End If

            ' Update matching record.
            Try
                Dim strSqlStatement As String

                ' Create SQL statement.
                strSqlStatement = "UPDATE [PosAdvert] SET [AdvertDisplayCount] = [AdvertDisplayCount] + 1 WHERE [AdvertGuid] = @AdvertGuid"

                ' Execute SQL statement.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Each call opens its own connection and is not part of any caller's
                    ' transaction.
                    scConnection.Open()

                    Using scmSqlCommand As New SqlClient.SqlCommand(strSqlStatement, scConnection)
                        ' AddWithValue infers the SQL type from the Guid value; an unknown Guid
                        ' updates no rows and raises no error.
                        scmSqlCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        scmSqlCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch objException As Threading.ThreadAbortException

                tmTraceObject.Exception(objException)
                Throw

            Catch objException As Exception

                tmTraceObject.Exception(objException)
                ' As elsewhere, the original exception is kept as InnerException.
                Throw New ApplicationException("clsDbPosAdvert.IncrementDisplayCount: Error updating record in table ""PosAdvert"": " & objException.Message, objException)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the columns needed to pick an advert, for enabled rows only, as an untyped DataTable
    ''' named PosAdvert.
    ''' </summary>
    Friend Shared Function GetAdvertsForChoosing() As DataTable
        Using tmTraceObject As New TraceObject

#If TRACE_DATABASE = 1 Then
            tmTraceObject.EnterMethod("clsDbPosAdvert.GetAdvertsForChoosing")
#End If

            ' Create SQL statement.
            Dim strSqlStatement As String = "SELECT [AdvertGuid], [AdvertFrequency], [AdvertLength] FROM [PosAdvert] WHERE [AdvertEnabled] = 1"

            ' Execute SQL statement
            Try
                Dim dtResults As DataTable

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmSqlCommand As New SqlClient.SqlCommand(strSqlStatement, scConnection)
                        Using dapDataAdapter As New SqlClient.SqlDataAdapter(scmSqlCommand)
                            dtResults = New DataTable("PosAdvert")
                            ' Fill leaves an already open connection open; an empty result gives a
                            ' table with columns but no rows.
                            dapDataAdapter.Fill(dtResults)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                ' Return the DataTable containing the retrieved rows.
                Return dtResults

            Catch objException As Threading.ThreadAbortException

                tmTraceObject.Exception(objException)
                Throw

            Catch objException As Exception

                tmTraceObject.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.GetAdvertsForChoosing: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the enabled adverts with their display count and file name for editing; disabled
    ''' rows are left out here too.
    ''' </summary>
    Friend Shared Function GetAdvertsForEditing() As DataTable
        Using tmTraceObject As New TraceObject

#If TRACE_DATABASE = 1 Then
            tmTraceObject.EnterMethod("clsDbPosAdvert.GetAdvertsForEditing")
#End If

            ' Create SQL statement.
            Dim strSqlStatement As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName] FROM [PosAdvert] WHERE [AdvertEnabled] = 1"

            ' Execute SQL statement
            Try
                Dim dtResults As DataTable

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmSqlCommand As New SqlClient.SqlCommand(strSqlStatement, scConnection)
                        Using dapDataAdapter As New SqlClient.SqlDataAdapter(scmSqlCommand)
                            dtResults = New DataTable("PosAdvert")
                            ' Column order follows the SELECT list, so code reading the table by
                            ' index depends on it.
                            dapDataAdapter.Fill(dtResults)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                ' Return the DataTable containing the retrieved rows.
                Return dtResults

            Catch objException As Threading.ThreadAbortException

                tmTraceObject.Exception(objException)
                Throw

            Catch objException As Exception

                tmTraceObject.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.GetAdvertsForEditing: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Hides an advert rather than deleting it: the row stays, is disabled, and its AdvertData is
    ''' cleared, so the GetAdverts queries no longer return it.
    ''' </summary>
    Friend Shared Sub RemoveAdvert(ByVal guidAdvertGuid As Guid)
        Using tmTraceObject As New TraceObject

#If TRACE_DATABASE = 1 Then
            tmTraceObject.EnterMethod("clsDbPosAdvert.RemoveAdvert")
#End If

            ' Update matching record.
            Try
                Dim strSqlStatement As String

                ' Create SQL statement.
                strSqlStatement = "UPDATE [PosAdvert] SET [AdvertEnabled] = 0, [AdvertData] = NULL WHERE [AdvertGuid] = @AdvertGuid"

                ' Execute SQL statement.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmSqlCommand As New SqlClient.SqlCommand(strSqlStatement, scConnection)
                        ' The key is matched by parameter; an unknown Guid changes no row.
                        scmSqlCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        scmSqlCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch objException As Threading.ThreadAbortException

                tmTraceObject.Exception(objException)
                Throw

            Catch objException As Exception

                tmTraceObject.Exception(objException)
                ' The failure is rethrown with the original as InnerException.
                Throw New ApplicationException("clsDbPosAdvert.RemoveAdvert: Error updating data in table ""PosAdvert"": " & objException.Message, objException)

            End Try
        End Using
    End Sub

End Class
