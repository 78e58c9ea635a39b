' Reads rows of the PosLoyaltyCardLogs table through a new SqlConnection that each call opens and
' closes itself, and returns either one row, a typed table or a typed data set. Every method
' builds the same eight-column SELECT. Some add a WHERE clause built from the caller's
' SqlParameter names or from a CardLogID guid, and the Sort variants append an ORDER BY that must
' first pass CheckOrderByClause. Each call runs inside a modPerformance.TraceObject. A failure is
' passed to that object's Exception method and then rethrown: a ThreadAbortException unchanged,
' anything else as an ApplicationException that keeps the original as its inner exception. Calls
' share no state beyond the global connection string, so they can be made in any order.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

    ''' <summary>
    ''' Checks only the shape of an ORDER BY list and returns it unchanged, so callers can
    ''' concatenate the result straight into the SQL. It accepts one or more comma-separated items,
    ''' each a run of word characters, dots and square brackets, optionally followed by ASC or DESC
    ''' in any case. For example, "CardLogTimestamp desc, [CardID]" passes, while "CardID; x" fails
    ''' on the semicolon. An empty or all-blank string fails because at least one name character is
    ''' required. A name that is well formed but is not a real column passes here and fails later at
    ''' the server.
    ''' </summary>
    Private Shared Function CheckOrderByClause(strOrderBy As String) As String
        'Only column names, optionally bracketed or qualified, each with ASC/DESC, are allowed
        If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
            ' Every caller runs this check inside its own Try block. The ArgumentException
            ' therefore reaches the caller's code wrapped in that method's ApplicationException,
            ' and this happens before any connection is opened.
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Returns the first row whose columns match every given parameter, or Nothing if no row
    ''' matches. String values are compared with LIKE and all other values with "=", and the
    ''' conditions are joined with AND. With no parameters there is no WHERE clause, and because
    ''' there is no ORDER BY, which row comes first is up to the server.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim drReturn As clsDrPosLoyaltyCardLogs = Nothing

            Try
                'Built command string
                Dim strSql As String
                Dim ioParam As SqlParameter
                Dim lststrWhere As New List(Of String)

                'buid SELECT over every column
                strSql = "SELECT [CardLogID]" &
                         ", [CardID]" &
                         ", [CardLogTimestamp]" &
                         ", [SaleID]" &
                         ", [CardLogDollarsEarned]" &
                         ", [CardLogPointsEarned]" &
                         ", [CardLogDollarsRedeemed]" &
                         ", [CardLogPointsRedeemed]" &
                         " FROM [PosLoyaltyCardLogs]"

                'Buid WHERE over each parameters
                For Each ioParam In aspParams
                    ' The column name is taken from the parameter name, so "@SaleID" filters
                    ' column [SaleID]. Trim removes every leading and trailing '@', so "@@SaleID"
                    ' gives the same column name.
                    If Not ioParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ioParam.ParameterName)
                    ' Only a value that is actually a String takes the LIKE branch. Nothing,
                    ' DBNull and every other type use "=". With ANSI_NULLS on, a DBNull value
                    ' compared with "=" matches no row.
                    If TypeOf ioParam.Value Is String Then
                        ' For example, @SaleID set to "12%" yields "[SaleID] LIKE @SaleID". The
                        ' wildcard comes from the caller's value, and the value itself is never
                        ' placed in the SQL text.
                        lststrWhere.Add("[" & ioParam.ParameterName.Trim("@"c) & "] LIKE " & ioParam.ParameterName)
                    Else
                        lststrWhere.Add("[" & ioParam.ParameterName.Trim("@"c) & "] = " & ioParam.ParameterName)
                    End If
                Next

                'Attach WHERE to SELECT
                If lststrWhere.Count > 0 Then strSql &= " WHERE " & Join(lststrWhere.ToArray, " AND ")

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        ' The timeout is in seconds, so a query that runs longer than a minute
                        ' fails. That failure reaches the caller as an ApplicationException.
                        cmd.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached to this command.
                        ' SqlClient allows a parameter to belong to only one parameter collection
                        ' at a time, so callers should build new parameter objects for each call.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosLoyaltyCardLogs
                                da.Fill(dt)
                                ' Only the first row is kept and any further matches are dropped.
                                ' When nothing matches, drReturn stays Nothing.
                                If dt.Rows.Count > 0 Then
                                    drReturn = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' The abort is logged and rethrown as it is, so it is not hidden inside an
                ' ApplicationException like other errors.
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                ' The message joins a fixed prefix with the original message, and ex is kept as
                ' the inner exception so its type and stack survive.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            ' This is Nothing when no row matched and the query itself succeeded.
            Return drReturn
        End Using
    End Function

    Friend Shared Function GetDataRow(guidCardLogID As Guid) As clsDrPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim drReturn As clsDrPosLoyaltyCardLogs = Nothing

            Try
                'Build command string
                Dim strSql As String = "SELECT [CardLogID]" &
                                       ", [CardID]" &
                                       ", [CardLogTimestamp]" &
                                       ", [SaleID]" &
                                       ", [CardLogDollarsEarned]" &
                                       ", [CardLogPointsEarned]" &
                                       ", [CardLogDollarsRedeemed]" &
                                       ", [CardLogPointsRedeemed]" &
                                       " FROM [PosLoyaltyCardLogs]" &
                                       " WHERE [CardLogID] = @CardLogID"

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Guid, and the value is always
                        ' sent as a parameter. Guid.Empty is therefore searched for like any other
                        ' key.
                        cmd.Parameters.AddWithValue("@CardLogID", guidCardLogID)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosLoyaltyCardLogs
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' If several rows share the id, only the first returned is
                                    ' used.
                                    drReturn = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table in whatever order the server gives. An empty table comes back
    ''' as an empty table object, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Build command string
                Dim strSql As String = "SELECT [CardLogID]" &
                                       ", [CardID]" &
                                       ", [CardLogTimestamp]" &
                                       ", [SaleID]" &
                                       ", [CardLogDollarsEarned]" &
                                       ", [CardLogPointsEarned]" &
                                       ", [CardLogDollarsRedeemed]" &
                                       ", [CardLogPointsRedeemed]" &
                                       " FROM [PosLoyaltyCardLogs]"

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ' The table is created only after the connection has opened. If
                            ' anything fails first, the method throws, so dtReturn is never
                            ' returned unassigned.
                            dtReturn = New clsDtPosLoyaltyCardLogs
                            da.Fill(dtReturn)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns every row, sorted by the caller's ORDER BY list. That list is checked by
    ''' CheckOrderByClause and then concatenated into the SQL text, not sent as a parameter, because
    ''' SQL Server cannot take column names as parameters.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Build command string
                Dim strSql As String = "SELECT [CardLogID]" &
                                       ", [CardID]" &
                                       ", [CardLogTimestamp]" &
                                       ", [SaleID]" &
                                       ", [CardLogDollarsEarned]" &
                                       ", [CardLogPointsEarned]" &
                                       ", [CardLogDollarsRedeemed]" &
                                       ", [CardLogPointsRedeemed]" &
                                       " FROM [PosLoyaltyCardLogs]" &
                                       " ORDER BY " & CheckOrderByClause(strOrderBy)

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dtReturn = New clsDtPosLoyaltyCardLogs
                            da.Fill(dtReturn)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows where every given parameter's column equals its value, joined with AND.
    ''' Passing no parameters returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Built command string
                Dim strSql As String
                Dim ioParam As SqlParameter
                Dim lststrWhere As New List(Of String)

                'buid SELECT over every column
                strSql = "SELECT [CardLogID]" &
                         ", [CardID]" &
                         ", [CardLogTimestamp]" &
                         ", [SaleID]" &
                         ", [CardLogDollarsEarned]" &
                         ", [CardLogPointsEarned]" &
                         ", [CardLogDollarsRedeemed]" &
                         ", [CardLogPointsRedeemed]" &
                         " FROM [PosLoyaltyCardLogs]"

                'Buid WHERE over each parameters
                For Each ioParam In aspParams
                    If Not ioParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ioParam.ParameterName)
                    ' This always uses "=", even for strings, so a value such as "12%" is matched
                    ' literally here. The Like variants would treat the % as a wildcard.
                    lststrWhere.Add("[" & ioParam.ParameterName.Trim("@"c) & "] = " & ioParam.ParameterName)
                Next

                'Attach WHERE to SELECT
                If lststrWhere.Count > 0 Then strSql &= " WHERE " & Join(lststrWhere.ToArray, " AND ")

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' These are the same caller-owned parameter objects named in the WHERE
                        ' clause. Each name must match a placeholder used there.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtReturn = New clsDtPosLoyaltyCardLogs
                            da.Fill(dtReturn)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Has the same filter as the parameter-based GetDataTable plus a checked ORDER BY. Because
    ''' strOrderBy comes first and the filters are a ParamArray, a call with only an order string
    ''' and no parameters returns the whole table sorted.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Built command string
                Dim strSql As String
                Dim ioParam As SqlParameter
                Dim lststrWhere As New List(Of String)

                'buid SELECT over every column
                strSql = "SELECT [CardLogID]" &
                         ", [CardID]" &
                         ", [CardLogTimestamp]" &
                         ", [SaleID]" &
                         ", [CardLogDollarsEarned]" &
                         ", [CardLogPointsEarned]" &
                         ", [CardLogDollarsRedeemed]" &
                         ", [CardLogPointsRedeemed]" &
                         " FROM [PosLoyaltyCardLogs]"

                'Buid WHERE over each parameters
                For Each ioParam In aspParams
                    If Not ioParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ioParam.ParameterName)
                    ' Each parameter's column is compared with "=", so a string value containing %
                    ' or _ matches only literally.
                    lststrWhere.Add("[" & ioParam.ParameterName.Trim("@"c) & "] = " & ioParam.ParameterName)
                Next

                'Attach WHERE to SELECT
                If lststrWhere.Count > 0 Then strSql &= " WHERE " & Join(lststrWhere.ToArray, " AND ")

                ' ORDER BY has to follow the WHERE clause for the SQL to be valid. A bad parameter
                ' name is reported before the order string is checked, because the loop above runs
                ' first.
                strSql &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtReturn = New clsDtPosLoyaltyCardLogs
                            da.Fill(dtReturn)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns every row matching all parameters, with the same per-type choice as GetDataRowLike:
    ''' LIKE for String values and "=" for everything else. It returns the full table instead of
    ''' just the first row.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Built command string
                Dim strSql As String
                Dim ioParam As SqlParameter
                Dim lststrWhere As New List(Of String)

                'buid SELECT over every column
                strSql = "SELECT [CardLogID]" &
                         ", [CardID]" &
                         ", [CardLogTimestamp]" &
                         ", [SaleID]" &
                         ", [CardLogDollarsEarned]" &
                         ", [CardLogPointsEarned]" &
                         ", [CardLogDollarsRedeemed]" &
                         ", [CardLogPointsRedeemed]" &
                         " FROM [PosLoyaltyCardLogs]"

                'Buid WHERE over each parameters
                For Each ioParam In aspParams
                    If Not ioParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ioParam.ParameterName)
                    ' A String value with no % or _ behaves as an equality test under LIKE. For
                    ' example, "12" matches only "12", while "12%" also matches "123".
                    If TypeOf ioParam.Value Is String Then
                        lststrWhere.Add("[" & ioParam.ParameterName.Trim("@"c) & "] LIKE " & ioParam.ParameterName)
                    Else
                        lststrWhere.Add("[" & ioParam.ParameterName.Trim("@"c) & "] = " & ioParam.ParameterName)
                    End If
                Next

                'Attach WHERE to SELECT
                If lststrWhere.Count > 0 Then strSql &= " WHERE " & Join(lststrWhere.ToArray, " AND ")

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' The parameter values bound here supply the patterns for the LIKE
                        ' conditions built above.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtReturn = New clsDtPosLoyaltyCardLogs
                            da.Fill(dtReturn)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE-or-equals filter of GetDataTableLike with an ORDER BY that is checked by
    ''' CheckOrderByClause and appended after the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Built command string
                Dim strSql As String
                Dim ioParam As SqlParameter
                Dim lststrWhere As New List(Of String)

                'buid SELECT over every column
                strSql = "SELECT [CardLogID]" &
                         ", [CardID]" &
                         ", [CardLogTimestamp]" &
                         ", [SaleID]" &
                         ", [CardLogDollarsEarned]" &
                         ", [CardLogPointsEarned]" &
                         ", [CardLogDollarsRedeemed]" &
                         ", [CardLogPointsRedeemed]" &
                         " FROM [PosLoyaltyCardLogs]"

                'Buid WHERE over each parameters
                For Each ioParam In aspParams
                    If Not ioParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ioParam.ParameterName)
                    If TypeOf ioParam.Value Is String Then
                        lststrWhere.Add("[" & ioParam.ParameterName.Trim("@"c) & "] LIKE " & ioParam.ParameterName)
                    Else
                        lststrWhere.Add("[" & ioParam.ParameterName.Trim("@"c) & "] = " & ioParam.ParameterName)
                    End If
                Next

                'Attach WHERE to SELECT
                If lststrWhere.Count > 0 Then strSql &= " WHERE " & Join(lststrWhere.ToArray, " AND ")

                ' The order string is validated only after the WHERE clause has been built. Its
                ' ArgumentException is wrapped like any query error.
                strSql &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtReturn = New clsDtPosLoyaltyCardLogs
                            da.Fill(dtReturn)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Has the same CardLogID lookup as GetDataRow but returns a table. The result holds zero or
    ''' more matching rows, never Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(guidCardLogID As Guid) As clsDtPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Build command string
                Dim strSql As String = "SELECT [CardLogID]" &
                                       ", [CardID]" &
                                       ", [CardLogTimestamp]" &
                                       ", [SaleID]" &
                                       ", [CardLogDollarsEarned]" &
                                       ", [CardLogPointsEarned]" &
                                       ", [CardLogDollarsRedeemed]" &
                                       ", [CardLogPointsRedeemed]" &
                                       " FROM [PosLoyaltyCardLogs]" &
                                       " WHERE [CardLogID] = @CardLogID"

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@CardLogID", guidCardLogID)
                        Using da As New SqlDataAdapter(cmd)
                            dtReturn = New clsDtPosLoyaltyCardLogs
                            da.Fill(dtReturn)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Filters by CardLogID and sorts by the checked ORDER BY list. Passing a Guid as the second
    ''' argument selects this overload over the ParamArray one.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, guidCardLogID As Guid) As clsDtPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Build command string
                Dim strSql As String = "SELECT [CardLogID]" &
                                       ", [CardID]" &
                                       ", [CardLogTimestamp]" &
                                       ", [SaleID]" &
                                       ", [CardLogDollarsEarned]" &
                                       ", [CardLogPointsEarned]" &
                                       ", [CardLogDollarsRedeemed]" &
                                       ", [CardLogPointsRedeemed]" &
                                       " FROM [PosLoyaltyCardLogs]" &
                                       " WHERE [CardLogID] = @CardLogID" &
                                       " ORDER BY " & CheckOrderByClause(strOrderBy)

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' Only the id is parameterized. The ORDER BY text has already been checked
                        ' and placed into the SQL string.
                        cmd.Parameters.AddWithValue("@CardLogID", guidCardLogID)
                        Using da As New SqlDataAdapter(cmd)
                            dtReturn = New clsDtPosLoyaltyCardLogs
                            da.Fill(dtReturn)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into a typed data set instead of a table. The rows go into the data
    ''' set's table named "PosLoyaltyCardLogs", which the adapter creates if the set lacks it.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                'Build command string
                Dim strSql As String = "SELECT [CardLogID]" &
                                       ", [CardID]" &
                                       ", [CardLogTimestamp]" &
                                       ", [SaleID]" &
                                       ", [CardLogDollarsEarned]" &
                                       ", [CardLogPointsEarned]" &
                                       ", [CardLogDollarsRedeemed]" &
                                       ", [CardLogPointsRedeemed]" &
                                       " FROM [PosLoyaltyCardLogs]"

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dsReturn = New clsDsPosLoyaltyCardLogs
                            ' The table name passed here decides which table in the data set
                            ' receives the rows. Callers must therefore read the data set by this
                            ' same name.
                            da.Fill(dsReturn, "PosLoyaltyCardLogs")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Has the same data set loading as GetDataSet, with rows sorted by the caller's ORDER BY list.
    ''' The list is checked by CheckOrderByClause before any connection is opened.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosLoyaltyCardLogs
        Using tc As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                'Build command string
                Dim strSql As String = "SELECT [CardLogID]" &
                                       ", [CardID]" &
                                       ", [CardLogTimestamp]" &
                                       ", [SaleID]" &
                                       ", [CardLogDollarsEarned]" &
                                       ", [CardLogPointsEarned]" &
                                       ", [CardLogDollarsRedeemed]" &
                                       ", [CardLogPointsRedeemed]" &
                                       " FROM [PosLoyaltyCardLogs]" &
                                       " ORDER BY " & CheckOrderByClause(strOrderBy)

                'Query database
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dsReturn = New clsDsPosLoyaltyCardLogs
                            ' Rows are added in the sorted order the server returns, so the data
                            ' set table keeps that order.
                            da.Fill(dsReturn, "PosLoyaltyCardLogs")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try

            Return dsReturn
        End Using
    End Function

End Class
