' Reads and writes rows of the PosKit table through ADO.NET SqlClient. Updates run on a connection
' and transaction that the caller supplies. They take every column either from separate arguments
' or from a clsDrPosKit row, or they write only the columns named by SqlParameter objects. Reads
' open and close their own connection from g_strConnectionString, fill a new clsDtPosKit, and
' return either that table or its first row. The parameter-driven methods build their SET or WHERE
' text from parameter names, so each name must be "@" followed by an exact column name. Every
' method runs inside a modPerformance.TraceObject and hands any exception to it. A
' ThreadAbortException is rethrown unchanged, and any other exception is wrapped in an
' ApplicationException whose message starts with a label and the table name.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKit


#Region "Field Names"

#End Region

#Region "Update"

    ''' <summary>
    ''' Overwrites every data column of the PosKit row whose PosKitID equals guidPosKitID, including
    ''' PosKitCreated, so callers must pass the row's existing created date to keep it. The command
    ''' joins the caller's connection and transaction, and opening the connection and committing or
    ''' rolling back stay with the caller. The count from ExecuteNonQuery is discarded, so an ID
    ''' that matches no row changes nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosKitID As Guid, ByVal strProductCode As String, ByVal strPosKitDescription As String, ByVal strPosKitAltDescription As String, ByVal dtPosKitStartDate As Date?, ByVal dtPosKitEndDate As Date?, ByVal blnPosKitDateDependent As Boolean, ByVal decPosKitCost As Decimal, ByVal blnPosKitAllowInterchange As Boolean, ByVal blnPosKitIsActive As Boolean, ByVal dtPosKitCreated As Date, ByVal dtPosKitModified As Date, ByVal strPosKitForeColor As String, ByVal strPosKitBackColor As String, ByVal intPosKitSortOrder As Integer?)

        ' The trace object lives for the whole call, and both Catch blocks report to it before
        ' rethrowing.
        Using stmMethod As New modPerformance.TraceObject()

            Try

                ' The SET list names fourteen columns, and each placeholder needs exactly one
                ' matching Parameters.Add below. Adding a column means editing both the SQL text
                ' and the parameter list.
                Const strSql As String = "UPDATE [PosKit] SET [ProductCode] = @ProductCode, [PosKitDescription] = @PosKitDescription, [PosKitAltDescription] = @PosKitAltDescription, [PosKitStartDate] = @PosKitStartDate, [PosKitEndDate] = @PosKitEndDate, [PosKitDateDependent] = @PosKitDateDependent, [PosKitCost] = @PosKitCost, [PosKitAllowInterchange] = @PosKitAllowInterchange, [PosKitIsActive] = @PosKitIsActive, [PosKitCreated] = @PosKitCreated, [PosKitModified] = @PosKitModified, [PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, [PosKitSortOrder] = @PosKitSortOrder WHERE [PosKitID] = @PosKitID"

                Using cmdCmd As New SqlCommand(strSql, scConnection, stTransaction)

                    ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                    cmdCmd.CommandTimeout = 60 '60 seconds.

                    ' PosKitID appears only in the WHERE clause, so the key itself is never
                    ' changed by this statement.
                    cmdCmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID

                    ' A Nothing product code is sent as DBNull.Value so the column is set to SQL
                    ' NULL. The two colour strings below follow the same rule.
                    If strProductCode Is Nothing Then
                        cmdCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                    End If

                    cmdCmd.Parameters.Add("@PosKitDescription", SqlDbType.NVarChar).Value = strPosKitDescription

                    cmdCmd.Parameters.Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = strPosKitAltDescription

                    ' For a Date? the Is Nothing test and the HasValue = False test are the same
                    ' condition. An empty start date clears the column to NULL, while a set value
                    ' is sent as a DateTime.
                    If dtPosKitStartDate Is Nothing OrElse dtPosKitStartDate.HasValue = False Then
                        cmdCmd.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdCmd.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = dtPosKitStartDate
                    End If

                    ' The end date follows the same empty-to-NULL rule independently of the start
                    ' date, so a kit may have one bound stored and not the other.
                    If dtPosKitEndDate Is Nothing OrElse dtPosKitEndDate.HasValue = False Then
                        cmdCmd.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdCmd.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = dtPosKitEndDate
                    End If

                    cmdCmd.Parameters.Add("@PosKitDateDependent", SqlDbType.Bit).Value = blnPosKitDateDependent

                    cmdCmd.Parameters.Add("@PosKitCost", SqlDbType.Decimal).Value = decPosKitCost

                    cmdCmd.Parameters.Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = blnPosKitAllowInterchange

                    cmdCmd.Parameters.Add("@PosKitIsActive", SqlDbType.Bit).Value = blnPosKitIsActive

                    ' Created and modified are plain Date arguments, so these two columns always
                    ' receive a value and are never set to NULL here.
                    cmdCmd.Parameters.Add("@PosKitCreated", SqlDbType.DateTime).Value = dtPosKitCreated

                    cmdCmd.Parameters.Add("@PosKitModified", SqlDbType.DateTime).Value = dtPosKitModified

                    If strPosKitForeColor Is Nothing Then
                        cmdCmd.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        cmdCmd.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = strPosKitForeColor
                    End If

                    If strPosKitBackColor Is Nothing Then
                        cmdCmd.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        cmdCmd.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = strPosKitBackColor
                    End If

                    ' An empty sort order is stored as NULL rather than zero.
                    If intPosKitSortOrder Is Nothing OrElse intPosKitSortOrder.HasValue = False Then
                        cmdCmd.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdCmd.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = intPosKitSortOrder
                    End If

                    ' Any failure here, including the 60-second timeout raised as a SqlException,
                    ' lands in the general Catch below.
                    cmdCmd.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' ThreadAbortException is caught ahead of the general handler, so it is reported
                ' and rethrown with Throw, keeping its type and stack instead of being wrapped.
                ' Swapping the two Catch blocks would let the Exception handler take it first.
                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                stmMethod.Exception(ex)
                ' Every other failure is reported and rewrapped with the original as
                ' InnerException. For example, a timeout surfaces as an ApplicationException whose
                ' message begins "clsDbPosKit.Update: Error updating record in table "PosKit": "
                ' followed by the SqlException message.
                Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Runs the same statement as the argument overload, but the values come from a clsDrPosKit
    ''' indexed by the FieldName constants. Whatever the row holds is sent unchanged, so a DBNull in
    ''' a nullable column becomes SQL NULL without the Nothing checks above. The row's own PosKitID
    ''' picks which record is overwritten.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosKit)

        Using stmMethod As New modPerformance.TraceObject()

            Try

                Const strSql As String = "UPDATE [PosKit] SET [ProductCode] = @ProductCode, [PosKitDescription] = @PosKitDescription, [PosKitAltDescription] = @PosKitAltDescription, [PosKitStartDate] = @PosKitStartDate, [PosKitEndDate] = @PosKitEndDate, [PosKitDateDependent] = @PosKitDateDependent, [PosKitCost] = @PosKitCost, [PosKitAllowInterchange] = @PosKitAllowInterchange, [PosKitIsActive] = @PosKitIsActive, [PosKitCreated] = @PosKitCreated, [PosKitModified] = @PosKitModified, [PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, [PosKitSortOrder] = @PosKitSortOrder WHERE [PosKitID] = @PosKitID"

                Using cmdCmd As New SqlCommand(strSql, scConnection, stTransaction)

                    ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                    cmdCmd.CommandTimeout = 60 '60 seconds.

                    cmdCmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)

                    cmdCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)

                    cmdCmd.Parameters.Add("@PosKitDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitDescription)

                    cmdCmd.Parameters.Add("@PosKitAltDescription", SqlDbType.NVarChar).Value = drRow(FieldNamePosKitAltDescription)

                    cmdCmd.Parameters.Add("@PosKitStartDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitStartDate)

                    cmdCmd.Parameters.Add("@PosKitEndDate", SqlDbType.DateTime).Value = drRow(FieldNamePosKitEndDate)

                    cmdCmd.Parameters.Add("@PosKitDateDependent", SqlDbType.Bit).Value = drRow(FieldNamePosKitDateDependent)

                    cmdCmd.Parameters.Add("@PosKitCost", SqlDbType.Decimal).Value = drRow(FieldNamePosKitCost)

                    cmdCmd.Parameters.Add("@PosKitAllowInterchange", SqlDbType.Bit).Value = drRow(FieldNamePosKitAllowInterchange)

                    cmdCmd.Parameters.Add("@PosKitIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitIsActive)

                    cmdCmd.Parameters.Add("@PosKitCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitCreated)

                    cmdCmd.Parameters.Add("@PosKitModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitModified)

                    cmdCmd.Parameters.Add("@PosKitForeColor", SqlDbType.Char).Value = drRow(FieldNamePosKitForeColor)

                    cmdCmd.Parameters.Add("@PosKitBackColor", SqlDbType.Char).Value = drRow(FieldNamePosKitBackColor)

                    cmdCmd.Parameters.Add("@PosKitSortOrder", SqlDbType.Int).Value = drRow(FieldNamePosKitSortOrder)

                    cmdCmd.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosKitID As Guid, ParamArray aspParams() As SqlParameter)

        Using stmMethod As New modPerformance.TraceObject()

            Dim strSql As String
            ' Collects one "[Column] = @Column" piece per parameter, in the order the parameters
            ' were passed.
            Dim lstFields As New List(Of String)

            Try

                ' Names are checked before any command is built. A name without "@" throws here,
                ' and the general Catch below rewraps it, so the caller sees the table-name prefix
                ' followed by "Parameter name missing leading '@'. Parameter: PosKitCost".
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart removes every leading "@" to form the bracketed column name. The
                    ' placeholder keeps the full parameter name so it binds to that same
                    ' SqlParameter.
                    lstFields.Add("[" & spParam.ParameterName.TrimStart({"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' With an empty aspParams the SET list is empty, the server rejects the text, and
                ' the error comes back wrapped like any other failure.
                strSql = "UPDATE [PosKit] SET " & String.Join(", ", lstFields.ToArray) & " WHERE [PosKitID] = @PosKitID"

                Using cmdCmd As New SqlCommand(strSql, scConnection, stTransaction)

                    ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                    cmdCmd.CommandTimeout = 60 '60 seconds.

                    ' The key parameter is added here, so aspParams must not also carry an
                    ' @PosKitID, or the command would hold two parameters with that name.
                    cmdCmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                    ' AddRange attaches the caller's SqlParameter objects to this command's
                    ' collection. A SqlParameter can belong to only one collection at a time, so
                    ' build fresh objects for each call rather than reusing ones already passed
                    ' in.
                    cmdCmd.Parameters.AddRange(aspParams)

                    cmdCmd.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Update: Error updating record in table ""PosKit"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

#Region "GetDataRow"

    ''' <summary>
    ''' Returns the first row of an unfiltered SELECT of the whole table, or Nothing when the table
    ''' is empty. With no ORDER BY, the server decides which row comes first. Unlike Update, it
    ''' opens its own connection and runs outside any caller transaction.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosKit

        Using stmMethod As New modPerformance.TraceObject()

            ' Stays Nothing unless a row is read, which is how an empty table reaches the caller.
            Dim drRow As clsDrPosKit = Nothing

            Try

                Const strSql As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                ' Each call uses its own connection, and the Using block disposes it on both
                ' success and failure, so a throwing Fill does not leave it open.
                Using scmConnection As New SqlConnection(g_strConnectionString)
                    scmConnection.Open()
                    Using cmdCmd As New SqlCommand(strSql, scmConnection)

                        ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                        cmdCmd.CommandTimeout = 60 '60 seconds.

                        ' The whole result is loaded into the typed table even though only row 0
                        ' is kept.
                        Using sdpAdapter As New SqlDataAdapter(cmdCmd)
                            Using dtData As New clsDtPosKit
                                sdpAdapter.Fill(dtData)
                                If dtData.Rows.Count > 0 Then
                                    drRow = dtData.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scmConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

            ' Return sits after the Try, so it is reached only when no exception was thrown,
            ' because both Catch blocks always rethrow.
            Return drRow

        End Using

    End Function

    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrPosKit

        Using stmMethod As New modPerformance.TraceObject()

            Dim drRow As clsDrPosKit = Nothing

            Try

                Dim strSql As String
                Dim lstFields As New List(Of String)

                strSql = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes "@" from both ends of the name, so "@ProductCode" gives
                    ' "[ProductCode]". A parameter whose Value is DBNull.Value produces "= NULL",
                    ' which under default ANSI NULL handling matches no row, even one holding
                    ' NULL.
                    lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If lstFields.Count > 0 Then
                    ' The clause is appended only when at least one filter exists, because an
                    ' empty WHERE would be invalid SQL.
                    strSql = strSql & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using scmConnection As New SqlConnection(g_strConnectionString)
                    scmConnection.Open()
                    Using cmdCmd As New SqlCommand(strSql, scmConnection)

                        ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                        cmdCmd.CommandTimeout = 60 '60 seconds.

                        ' The parameters bound here are the same objects whose names were written
                        ' into the WHERE text, so text and collection stay in step.
                        cmdCmd.Parameters.AddRange(aspParams)

                        Using sdpAdapter As New SqlDataAdapter(cmdCmd)

                            Using dtData As New clsDtPosKit

                                sdpAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    ' Several matches still return only the first one, in whatever
                                    ' order the server delivers.
                                    drRow = dtData.Rows(0)
                                End If

                            End Using

                        End Using

                    End Using
                    scmConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

            Return drRow

        End Using

    End Function

    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosKit

        Using stmMethod As New modPerformance.TraceObject()

            Dim drRow As clsDrPosKit = Nothing

            Try

                Dim strSql As String
                Dim lstFields As New List(Of String)

                strSql = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice follows the runtime type of Value, not the SqlDbType. A VarChar
                    ' parameter holding an Integer is compared with "=", and a string with no
                    ' wildcard characters matches much as equality would.
                    If TypeOf spParam.Value Is String Then
                        lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstFields.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using scmConnection As New SqlConnection(g_strConnectionString)
                    scmConnection.Open()
                    Using cmdCmd As New SqlCommand(strSql, scmConnection)

                        ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                        cmdCmd.CommandTimeout = 60 '60 seconds.

                        cmdCmd.Parameters.AddRange(aspParams)

                        Using sdpAdapter As New SqlDataAdapter(cmdCmd)

                            Using dtData As New clsDtPosKit

                                sdpAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    drRow = dtData.Rows(0)
                                End If

                            End Using

                        End Using

                    End Using
                    scmConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

            Return drRow

        End Using

    End Function

    ''' <summary>
    ''' Looks up a row by key: it returns the row whose PosKitID equals guidPosKitID, or Nothing if
    ''' there is none. It uses its own connection, outside any transaction passed to Update.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidPosKitID As Guid) As clsDrPosKit

        Using stmMethod As New modPerformance.TraceObject()

            Dim drRow As clsDrPosKit = Nothing

            Try

                Const strSql As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] WHERE [PosKitID] = @PosKitID"

                Using scmConnection As New SqlConnection(g_strConnectionString)
                    scmConnection.Open()

                    Using cmdCmd As New SqlCommand(strSql, scmConnection)

                        ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                        cmdCmd.CommandTimeout = 60 '60 seconds.

                        ' AddWithValue infers the SQL type from the Guid, giving a
                        ' UniqueIdentifier parameter like the typed Add used by Update.
                        cmdCmd.Parameters.AddWithValue("@PosKitID", guidPosKitID)

                        Using sdpAdapter As New SqlDataAdapter(cmdCmd)

                            Using dtData As New clsDtPosKit
                                sdpAdapter.Fill(dtData)
                                If dtData.Rows.Count > 0 Then
                                    drRow = dtData.Rows(0)
                                End If
                            End Using

                        End Using
                    End Using
                    scmConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataRow: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

            Return drRow

        End Using

    End Function

#End Region

#Region "GetDataTable"

    ''' <summary>
    ''' Returns every PosKit row in a new clsDtPosKit, and an empty table comes back as an empty
    ''' clsDtPosKit rather than Nothing. The table is created outside any Using block because it is
    ''' handed to the caller, who then owns it.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosKit

        Using stmMethod As New modPerformance.TraceObject()

            ' The variable is declared without a value. Every path that reaches Return has
            ' assigned it, since all failures leave by rethrowing.
            Dim dtData As clsDtPosKit

            Try

                Const strSql As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                Using scmConnection As New SqlConnection(g_strConnectionString)
                    scmConnection.Open()
                    Using cmdCmd As New SqlCommand(strSql, scmConnection)

                        ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                        cmdCmd.CommandTimeout = 60 '60 seconds.

                        Using sdpAdapter As New SqlDataAdapter(cmdCmd)
                            dtData = New clsDtPosKit
                            sdpAdapter.Fill(dtData)
                        End Using
                    End Using
                    scmConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' Returns all rows ordered by strOrderBy. The order text is pasted into the SQL rather than
    ''' bound, because column names cannot be supplied as SQL parameters, so it is checked against
    ''' g_strOrderByListPattern first.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosKit

        Using stmMethod As New modPerformance.TraceObject()

            Dim dtData As clsDtPosKit

            Try

                ' Only letters, digits, underscores, brackets, whitespace, commas and dots get
                ' through. For example "[PosKitSortOrder], PosKitDescription DESC" passes, while
                ' anything with quotes, parentheses, semicolons or dashes is rejected. Nothing and
                ' "" also pass.
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The order text is rejected before any SQL is built. The general Catch
                    ' rewraps this error with the table-name prefix like any other failure.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' ORDER BY needs at least one expression, so for Nothing or "" the constant
                ' subquery (SELECT NULL) satisfies the syntax without imposing an order. Thus ""
                ' yields "... FROM [PosKit] ORDER BY (SELECT NULL)", while "PosKitSortOrder,
                ' PosKitDescription DESC" yields "... ORDER BY PosKitSortOrder, PosKitDescription
                ' DESC".
                Dim strSql As String = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmConnection As New SqlConnection(g_strConnectionString)
                    scmConnection.Open()
                    Using cmdCmd As New SqlCommand(strSql, scmConnection)

                        ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                        cmdCmd.CommandTimeout = 60 '60 seconds.

                        Using sdpAdapter As New SqlDataAdapter(cmdCmd)
                            dtData = New clsDtPosKit
                            sdpAdapter.Fill(dtData)
                        End Using
                    End Using
                    scmConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

            Return dtData

        End Using

    End Function

    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPosKit

        Using stmMethod As New modPerformance.TraceObject()

            Dim dtData As clsDtPosKit

            Try

                Dim strSql As String
                Dim lstFields As New List(Of String)

                strSql = "SELECT [PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [PosKit]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If lstFields.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using scmConnection As New SqlConnection(g_strConnectionString)
                    scmConnection.Open()
                    Using cmdCmd As New SqlCommand(strSql, scmConnection)

                        ' IMPORTANT: 0 (zero) means forever. Spent far too long on this line of code!!!!!!!!
                        cmdCmd.CommandTimeout = 60 '60 seconds.

                        cmdCmd.Parameters.AddRange(aspParams)

                        Using sdpAdapter As New SqlDataAdapter(cmdCmd)
                            dtData = New clsDtPosKit
                            ' The table is new on each call, so Fill starts from zero rows and the
                            ' result holds only this query's matches.
                            sdpAdapter.Fill(dtData)
                        End Using
                    End Using
                    scmConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                stmMethod.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                stmMethod.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)

            End Try

            Return dtData

        End Using

    End Function

#End Region

End Class
