' Reads, deletes and filters rows of the PosLoyaltyCards table, working against both the database
' and an in-memory typed table. Callers build SqlParameter objects with the Param and LikeParam
' functions. A parameter's name, minus its '@', doubles as the column name, so FillLike,
' FillLikeSort and the ParamArray Delete overloads turn each parameter into one WHERE condition
' and join them with AND. The Lookup functions turn the same parameters into a DataTable.Select
' filter instead of SQL. Every Fill, Delete and Lookup method runs inside a
' modPerformance.TraceObject, reports other failures to it and rethrows them wrapped in
' ApplicationException, while thread aborts are rethrown unwrapped.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosLoyaltyCards

#Region " Fill Function Generators "


    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using pt As New modPerformance.TraceObject

            Try
                Dim sqlParameter As SqlParameter
                Dim astrFilters As New List(Of String)
                Dim strSql As String = "" _
            & "SELECT" _
            & " [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]" _
            & " FROM [PosLoyaltyCards]" _
            & ""

                ' Append the where clause to the sql command, and add the parameters.
                For Each sqlParameter In aspParams
                    ' The parameter name serves twice, as the SQL placeholder and, with '@'
                    ' trimmed, as the bracketed column name, so it must carry the '@' for both to
                    ' line up.
                    If Not sqlParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
                    If TypeOf sqlParameter.Value Is String Then
                        astrFilters.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] LIKE " & sqlParameter.ParameterName)
                    Else
                        ' Non-string values use '=', including DBNull from
                        ' ParamCustomerID(Nothing) or ParamCardIssuedDate(Nothing). With SQL
                        ' Server's default ANSI_NULLS setting, '= NULL' matches no row, so such a
                        ' filter returns nothing.
                        astrFilters.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
                    End If
                Next
                ' Two parameters give, for example, " WHERE [CardActive] = @CardActive AND
                ' [CustomerID] = @CustomerID". With none, no WHERE is appended.
                If astrFilters.Count > 0 Then strSql &= " WHERE " & Join(astrFilters.ToArray, " AND ")

                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' AddRange attaches the caller's own SqlParameter objects. A SqlParameter can
                    ' belong to only one command's collection, so each call needs freshly built
                    ' parameters, such as those the Param functions return.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        ' Fill adds rows to the DataSet table named PosLoyaltyCards and creates
                        ' that table if the set lacks it. It opens scConnection if it is closed
                        ' and closes it again afterwards.
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
                    End Using
                End Using
            Catch xx As Threading.ThreadAbortException
                ' Thread aborts are logged but rethrown as they are, so callers never see them as
                ' ApplicationException.
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' The original exception is kept as InnerException, and its message is also copied
                ' into the new one for callers that only show Message.
                Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Filters exactly as FillLike does, then adds an ORDER BY clause. For example, "CardBalance
    ''' DESC, CardNumber" passes ValidateOrderBy9 and is appended as written.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using pt As New modPerformance.TraceObject

            Try
                Dim sqlParameter As SqlParameter
                Dim astrFilters As New List(Of String)
                Dim strSql As String = "" _
            & "SELECT" _
            & " [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]" _
            & " FROM [PosLoyaltyCards]" _
            & ""

                ' Append the where clause to the sql command, and add the parameters.
                For Each sqlParameter In aspParams
                    If Not sqlParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
                    If TypeOf sqlParameter.Value Is String Then
                        astrFilters.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] LIKE " & sqlParameter.ParameterName)
                    Else
                        astrFilters.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
                    End If
                Next
                If astrFilters.Count > 0 Then strSql &= " WHERE " & Join(astrFilters.ToArray, " AND ")

                ' Append the order by clause
                ValidateOrderBy9(strOrderBy)
                ' strOrderBy enters the SQL text as is, which is why ValidateOrderBy9 must run
                ' first. A null or empty value fails validation, so this method always needs a
                ' sort order.
                strSql &= " ORDER BY " & strOrderBy

                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
                    End Using
                End Using
            Catch xx As Threading.ThreadAbortException
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Only allow known columns, optionally followed by ASC or DESC, in the order by clause.
    Private Shared Sub ValidateOrderBy9(ByVal strOrderBy As String)
        ' The list matches the columns of the SELECT. A column missing from it cannot be sorted
        ' on, even if the table has it.
        Dim astrColumns() As String = {"CardID", "CardNumber", "CardActive", "CardBalance", "CardCreatedDate", "CardIssuedDate", "CustomerID", "Notes"}
        ' Each comma-separated part is checked on its own. "CardID," yields an empty second part
        ' with no words and throws, while "[CardID] asc" passes because the brackets are trimmed
        ' and ASC/DESC match case-insensitively.
        For Each strPart As String In If(strOrderBy, "").Split(","c)
            Dim astrWords() As String = strPart.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' A part of three words, such as "CardID DESC NULLS", is rejected, as is a first word
            ' not in astrColumns.
            If astrWords.Length = 0 OrElse astrWords.Length > 2 _
                OrElse Not astrColumns.Contains(astrWords(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase) _
                OrElse (astrWords.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrWords(1), StringComparer.OrdinalIgnoreCase)) Then
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the rows whose CardID equals guidCardID into the PosLoyaltyCards table of dsDataSet.
    ''' An unknown CardID adds no rows and raises no error.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidCardID As Guid)
        Using pt As New modPerformance.TraceObject

            Try
                Dim strSql As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers UniqueIdentifier from the Guid argument, the same type
                    ' ParamCardID sets explicitly.
                    cmCommand.Parameters.AddWithValue("@CardID", guidCardID)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
                    End Using
                End Using
            Catch xx As Threading.ThreadAbortException
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region " Delete Function Generators "

    ''' <summary>
    ''' Deletes by key on a connection of its own, built from g_strConnectionString, so the delete
    ''' is not part of any transaction the caller holds. An unknown CardID affects no rows and
    ''' raises no error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidCardID As Guid)
        Using pt As New modPerformance.TraceObject
            Try
                Dim strSql As String = "DELETE FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60

                        cmCommand.Parameters.AddWithValue("@CardID", guidCardID)

                        ' The affected-row count returned by ExecuteNonQuery is discarded.
                        cmCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch xx As Threading.ThreadAbortException
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Delete: Error deleting data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Deletes every row matching all the parameters on a connection of its own. Each parameter is
    ''' compared with '=', even strings, so a LikeParamCardNumber value is matched literally, %
    ''' signs included. Called with no parameters, no WHERE clause is added and every row in the
    ''' table is deleted.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Using pt As New modPerformance.TraceObject
            Try
                Dim sqlParameter As SqlParameter
                Dim strSql As String
                Dim astrFilters As New List(Of String)

                strSql = "DELETE FROM [PosLoyaltyCards]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Append the where clause to the sql command, and add the parameters.
                    For Each sqlParameter In aspParams
                        If Not sqlParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
                        astrFilters.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
                    Next
                    If astrFilters.Count > 0 Then strSql &= " WHERE " & Join(astrFilters.ToArray, " AND ")

                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddRange(aspParams)
                        cmCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch xx As Threading.ThreadAbortException
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Delete: Error deleting data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the caller's connection, which must already be open because ExecuteNonQuery does not
    ''' open it. No transaction is set, so if the connection has a pending local transaction,
    ''' SqlClient rejects the command; the overload taking stTransaction is for that case.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidCardID As Guid)
        Using pt As New modPerformance.TraceObject

            Try
                Dim strSql As String = "DELETE FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@CardID", guidCardID)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch xx As Threading.ThreadAbortException
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Delete: Error deleting data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Parameter form of the delete on the caller's open connection. Every value is compared with
    ''' '=', and no parameters means every row is deleted.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using pt As New modPerformance.TraceObject

            Try
                Dim sqlParameter As SqlParameter
                Dim strSql As String
                Dim astrFilters As New List(Of String)

                strSql = "DELETE FROM [PosLoyaltyCards]"

                ' Append the where clause to the sql command, and add the parameters.
                For Each sqlParameter In aspParams
                    If Not sqlParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
                    astrFilters.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
                Next
                If astrFilters.Count > 0 Then strSql &= " WHERE " & Join(astrFilters.ToArray, " AND ")

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch xx As Threading.ThreadAbortException
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Delete: Error deleting data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs inside stTransaction, so a rollback by the caller undoes the delete. stTransaction must
    ''' belong to scConnection, or SqlClient refuses the command.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidCardID As Guid)
        Using pt As New modPerformance.TraceObject

            Try
                Dim strSql As String = "DELETE FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@CardID", guidCardID)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch xx As Threading.ThreadAbortException
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Delete: Error deleting data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional form of the parameter delete, with the same AND of equalities and the same
    ''' whole-table delete when no parameters are given.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using pt As New modPerformance.TraceObject

            Try
                Dim sqlParameter As SqlParameter
                Dim strSql As String
                Dim astrFilters As New List(Of String)

                strSql = "DELETE FROM [PosLoyaltyCards]"

                ' Append the where clause to the sql command, and add the parameters.
                For Each sqlParameter In aspParams
                    If Not sqlParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
                    astrFilters.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
                Next
                If astrFilters.Count > 0 Then strSql &= " WHERE " & Join(astrFilters.ToArray, " AND ")

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch xx As Threading.ThreadAbortException
                pt.Exception(xx)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Delete: Error deleting data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region " LookupDataRowFromTable and LookupDataTableFromTable Function Generators "

#Region "LookupRowFromTable"
    ''' <summary>
    ''' Searches rows already loaded in dtTable without querying the database, and returns the first
    ''' match or Nothing. Values are written into a DataTable.Select expression rather than sent as
    ''' placeholders. With no parameters the filter is empty, Select returns all rows, and the first
    ''' row of the table comes back.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosLoyaltyCards, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCards
        Using pt As New modPerformance.TraceObject
            Dim astrFilters As New List(Of String)

            Try
                Dim sqlParameter As SqlParameter
                Dim adrRows() As clsDrPosLoyaltyCards

                For Each sqlParameter In aspParams
                    If Not sqlParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)

                    If TypeOf sqlParameter.Value Is String Then
                        ' Embedded quotes are doubled, so O'Brien becomes "Notes = 'O''Brien'".
                        ' '=' here is exact comparison under the table's CaseSensitive setting, so
                        ' the % signs of a LikeParam value do not act as a pattern.
                        astrFilters.Add(sqlParameter.ParameterName.Substring(1) & " = '" & CStr(sqlParameter.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf sqlParameter.Value Is Boolean Then
                        ' Concatenating a Boolean writes True or False, which the Select syntax
                        ' reads as a boolean literal.
                        astrFilters.Add(sqlParameter.ParameterName.Substring(1) & " = " & CBool(sqlParameter.Value))
                    ElseIf TypeOf sqlParameter.Value Is DateTime Then
                        ' The invariant culture gives month/day/year with fractional seconds, so a
                        ' stored value with milliseconds equals this filter.
                        astrFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sqlParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sqlParameter.Value))
                    ElseIf IsNumeric(sqlParameter.Value) Then
                        ' This branch comes after the String check, so numeric strings are already
                        ' quoted above. The invariant culture keeps '.' as the decimal separator
                        ' whatever the thread culture; for example, 1234 gives "CardBalance =
                        ' 1234".
                        astrFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, sqlParameter.ParameterName.Substring(1) & " = {0}", sqlParameter.Value))
                    ElseIf TypeOf sqlParameter.Value Is Guid Then
                        ' A Guid is written as its hyphenated text inside quotes.
                        astrFilters.Add(sqlParameter.ParameterName.Substring(1) & " = '" & sqlParameter.Value.ToString & "'")
                    Else
                        ' Any other value type stops the lookup with an exception instead of
                        ' producing a partial filter.
                        Throw New ApplicationException("Cannot select by data type '" & sqlParameter.Value.GetType.ToString & "' on field [" & sqlParameter.ParameterName.Substring(1) & "]")
                    End If
                Next

                adrRows = DirectCast(dtTable.Select(String.Join(" AND ", astrFilters.ToArray)), clsDrPosLoyaltyCards())
                ' If several rows match, only the first one Select returns is given back.
                If adrRows Is Nothing OrElse adrRows.Length = 0 Then Return Nothing
                Return adrRows(0)

            Catch xx As Threading.ThreadAbortException
                ' Do not log thread aborts, which are generated by Response.Redirect
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.LookupDataRowFromTable: Error filtering data in table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region "LookupTableFromTable"
    ''' <summary>
    ''' Copies every row of dtTable that matches the filter into a new clsDtPosLoyaltyCards, using
    ''' the same filter building as LookupDataRowFromTable. No match gives an empty table, never
    ''' Nothing.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosLoyaltyCards, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards
        Using pt As New modPerformance.TraceObject
            Dim sqlParameter As SqlParameter
            Dim astrFilters As New List(Of String)
            Dim adrRows() As clsDrPosLoyaltyCards
            Dim drRow As clsDrPosLoyaltyCards
            Dim dtNewTable As clsDtPosLoyaltyCards

            Try
                dtNewTable = New clsDtPosLoyaltyCards
                For Each sqlParameter In aspParams
                    If Not sqlParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
                    If TypeOf sqlParameter.Value Is String Then
                        astrFilters.Add(sqlParameter.ParameterName.Substring(1) & " = '" & CStr(sqlParameter.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf sqlParameter.Value Is Boolean Then
                        astrFilters.Add(sqlParameter.ParameterName.Substring(1) & " = " & CBool(sqlParameter.Value))
                    ElseIf TypeOf sqlParameter.Value Is DateTime Then
                        astrFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sqlParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sqlParameter.Value))
                    ElseIf IsNumeric(sqlParameter.Value) Then
                        astrFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, sqlParameter.ParameterName.Substring(1) & " = {0}", sqlParameter.Value))
                    ElseIf TypeOf sqlParameter.Value Is Guid Then
                        astrFilters.Add(sqlParameter.ParameterName.Substring(1) & " = '" & sqlParameter.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & sqlParameter.Value.GetType.ToString & "' on field [" & sqlParameter.ParameterName.Substring(1) & "]")
                    End If
                Next

                adrRows = DirectCast(dtTable.Select(String.Join(" AND ", astrFilters.ToArray)), clsDrPosLoyaltyCards())
                If Not adrRows Is Nothing Then
                    For Each drRow In adrRows
                        ' ImportRow copies the row's values and row state, so edits to the
                        ' returned rows do not reach dtTable.
                        dtNewTable.ImportRow(drRow)
                    Next
                End If

            Catch xx As Threading.ThreadAbortException
                ' Do not log thread aborts, which are generated by Response.Redirect
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.LookupDataTableFromTable: Error filtering data in table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try

            Return dtNewTable

        End Using
    End Function
#End Region
#End Region

#Region " Parameter Function Generators "


    ''' <summary>
    ''' Each Param function sets the @-prefixed name that the Fill and Delete methods turn back into
    ''' a column name, together with an explicit SqlDbType, so the server type does not depend on
    ''' inference from the value.
    ''' </summary>
    Friend Shared Function ParamCardID(ByVal guidCardID As Guid) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@CardID"
        sqlParameter.SqlDbType = SqlDbType.UniqueIdentifier
        sqlParameter.Value = guidCardID
        Return sqlParameter
    End Function
    Friend Shared Function ParamCardNumber(ByVal strCardNumber As String) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@CardNumber"
        sqlParameter.SqlDbType = SqlDbType.VarChar
        sqlParameter.Value = strCardNumber
        Return sqlParameter
    End Function

    ''' <summary>
    ''' Wraps the value for a contains-match in FillLike. A literal '[', '%' or '_' is bracketed, so
    ''' "12%3" becomes "%12[%]3%". A Nothing argument throws on Replace.
    ''' </summary>
    Friend Shared Function LikeParamCardNumber(ByVal strCardNumber As String) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@CardNumber"
        sqlParameter.SqlDbType = SqlDbType.VarChar
        sqlParameter.Value = "%" & strCardNumber.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return sqlParameter
    End Function

    Friend Shared Function ParamCardActive(ByVal blnCardActive As Boolean) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@CardActive"
        sqlParameter.SqlDbType = SqlDbType.Bit
        sqlParameter.Value = blnCardActive
        Return sqlParameter
    End Function
    Friend Shared Function ParamCardBalance(ByVal lngCardBalance As Int64) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@CardBalance"
        sqlParameter.SqlDbType = SqlDbType.BigInt
        sqlParameter.Value = lngCardBalance
        Return sqlParameter
    End Function
    Friend Shared Function ParamCardCreatedDate(ByVal dtCardCreatedDate As DateTime) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@CardCreatedDate"
        sqlParameter.SqlDbType = SqlDbType.DateTime
        sqlParameter.Value = dtCardCreatedDate
        Return sqlParameter
    End Function
    ''' <summary>
    ''' A date without a value becomes DBNull.Value, which ADO.NET sends as SQL NULL.
    ''' </summary>
    Friend Shared Function ParamCardIssuedDate(ByVal dtCardIssuedDate As Nullable(Of DateTime)) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@CardIssuedDate"
        sqlParameter.SqlDbType = SqlDbType.DateTime
        If dtCardIssuedDate Is Nothing Then
            sqlParameter.Value = DBNull.Value
        Else
            sqlParameter.Value = dtCardIssuedDate
        End If
        Return sqlParameter
    End Function
    ''' <summary>
    ''' Same NULL handling as ParamCardIssuedDate: an empty Integer becomes DBNull.Value.
    ''' </summary>
    Friend Shared Function ParamCustomerID(ByVal intCustomerID As Nullable(Of Integer)) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@CustomerID"
        sqlParameter.SqlDbType = SqlDbType.Int
        If intCustomerID Is Nothing Then
            sqlParameter.Value = DBNull.Value
        Else
            sqlParameter.Value = intCustomerID
        End If
        Return sqlParameter
    End Function
    ''' <summary>
    ''' Notes is sent as NVarChar, whereas CardNumber is sent as VarChar.
    ''' </summary>
    Friend Shared Function ParamNotes(ByVal strNotes As String) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@Notes"
        sqlParameter.SqlDbType = SqlDbType.NVarChar
        sqlParameter.Value = strNotes
        Return sqlParameter
    End Function

    ''' <summary>
    ''' Contains-match counterpart of ParamNotes, with the same escaping as LikeParamCardNumber, so
    ''' "a_b" becomes "%a[_]b%". A Nothing argument throws on Replace.
    ''' </summary>
    Friend Shared Function LikeParamNotes(ByVal strNotes As String) As SqlParameter
        Dim sqlParameter As New SqlParameter
        sqlParameter.ParameterName = "@Notes"
        sqlParameter.SqlDbType = SqlDbType.NVarChar
        sqlParameter.Value = "%" & strNotes.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return sqlParameter
    End Function

#End Region

End Class
