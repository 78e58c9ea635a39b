' Reads rows of the OPERATOR table into DataSets through SqlClient, as shared members of
' clsDbOPERATOR. The GetDataSet and GetRecord functions run on a connection and transaction the
' caller supplies and return a new clsDsOPERATOR, while the Fill subs open their own connection
' from g_strConnectionString and load rows into a DataSet the caller passes in. Filters, where
' present, come from a Short operator code or from SqlParameters whose names, minus the '@',
' become column names; the Like variants turn string values into LIKE tests, and the Sort variants
' append an ORDER BY clause. Every method selects the same ten columns, uses a five-second command
' timeout, and wraps failures other than thread aborts in an ApplicationException after passing
' them to a TraceObject.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbOPERATOR
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                ' Collects one condition per parameter; they are joined with AND once the loop
                ' ends.
                Dim astrWhere As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                ' A ParamArray called with no arguments gives an empty array, so the loop simply
                ' does not run; passing Nothing explicitly makes For Each throw, and that error is
                ' wrapped by the general Catch below.
                For Each aspParam In aspParams
                    ' The ApplicationException thrown here is inside the Try, so the general Catch
                    ' wraps it again and the caller sees the retrieval message with this one as
                    ' its message suffix and as the inner exception.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The choice rests on the runtime type of Value, not on DbType: a String value
                    ' such as "Sm%" gives a LIKE test, while a Short, Boolean, DBNull.Value or
                    ' Nothing gives an equality test.
                    If TypeOf aspParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so "@fldOperatorName"
                        ' yields "[fldOperatorName] LIKE @fldOperatorName". Wildcards are not
                        ' added here; the caller puts '%' or '_' into the value, and a value
                        ' without them matches like an equality test.
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' With DBNull.Value this becomes "[col] = @col", which under SQL Server's
                        ' default ANSI_NULLS setting matches no rows rather than the NULL rows.
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next

                ' Two parameters, "@fldOperatorActive" set to True and "@fldOperatorName" set to
                ' "A%", give " WHERE [fldOperatorActive] = @fldOperatorActive AND
                ' [fldOperatorName] LIKE @fldOperatorName".
                If astrWhere.Count > 0 Then strSQL += " WHERE " & Join(astrWhere.ToArray, " AND ")


                ' If stTransaction is not Nothing it has to belong to scConnection, and if the
                ' connection has an open local transaction it has to be passed here; SqlCommand
                ' throws otherwise, and that error is wrapped below.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Five seconds; a query that runs longer fails with a SqlException, which
                    ' reaches the caller as the wrapped ApplicationException.
                    scmCommand.CommandTimeout = 5
                    ' The same SqlParameter objects that produced the WHERE text are attached, so
                    ' names in the SQL and in the collection match by construction. A SqlParameter
                    ' can belong to only one parameter collection, so passing objects already
                    ' added to another command makes AddRange throw.
                    scmCommand.Parameters.AddRange(aspParams)

                    ' If the connection is closed, the adapter opens it for the Fill and closes it
                    ' again; an open connection is left open.
                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOPERATOR()
                        ' Rows go into the table named "OPERATOR"; if the DataSet has no such
                        ' table, Fill creates one from the result's schema.
                        sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' command; the DataSet is disconnected and stays usable afterwards.
                        Return dsDataSet
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ' The abort is traced and rethrown unchanged, so it is not turned into an
                ' ApplicationException; this Catch has to come before the general one, which would
                ' otherwise take it first.
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                ' Every other failure, including SQL errors, timeouts and the '@' check above, is
                ' traced and rethrown with the table name in the message and the original
                ' exception kept as InnerException.
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same filtering as GetDataSetLike, with strOrderBy appended as SQL text after the WHERE
    ''' clause.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL += " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' strOrderBy is inserted as SQL text, not as a parameter, so it must be a valid
                ' ORDER BY list such as "[fldOperatorName] DESC"; an empty string leaves " ORDER
                ' BY " with nothing after it and the query fails with a syntax error.
                strSQL += " ORDER BY " & strOrderBy

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    ' Parameters are added only for the WHERE conditions; the ORDER BY text
                    ' carries no parameters.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOPERATOR()
                        sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        Return dsDataSet
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns the rows whose fldOperatorCode equals the given code in a new clsDsOPERATOR, on the
    ''' caller's connection and transaction; the table is empty when no row has that code.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Short) As clsDsOPERATOR
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] " & _
                         "FROM [OPERATOR] " & _
                         "WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Short argument, which maps to
                    ' smallint.
                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOPERATOR()
                        sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        Return dsDataSet
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet(Short) and differs only in the name used in its error
    ''' message.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Short) As clsDsOPERATOR
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                        "[OperatorPreviledge], [fldOperatorTimeoutMinutes] " & _
                        "FROM [OPERATOR] " & _
                        "WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOPERATOR()
                        sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        Return dsDataSet
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                        "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Example: "@fldOperatorCode" with value 7 gives "[fldOperatorCode] =
                    ' @fldOperatorCode".
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next

                If astrWhere.Count > 0 Then strSQL += " WHERE " & Join(astrWhere.ToArray, " AND ")


                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOPERATOR()
                        sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        Return dsDataSet
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equality rules as GetDataSetLike and returns the matching rows in a
    ''' new clsDsOPERATOR on the caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                        "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL += " WHERE " & Join(astrWhere.ToArray, " AND ")


                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOPERATOR()
                        sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        Return dsDataSet
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole OPERATOR table into the given DataSet using a connection of its own, so it
    ''' takes no part in any transaction the caller holds.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                ' The connection is opened and closed within this call; the Using block disposes
                ' it even when Fill throws before the explicit Close is reached.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            ' Fill adds to whatever the "OPERATOR" table already holds: if that
                            ' table has a primary key, rows with matching keys are refreshed,
                            ' otherwise each call appends the rows again.
                            sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        End Using
                    End Using
                    ' Closes the connection on the normal path before the Using block disposes it.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row into the given DataSet in the order named by strOrderBy, on its own
    ''' connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String

                ' The sort text is concatenated straight into the statement, so it follows the
                ' same rule as in GetDataSetLikeSort: a valid column list such as
                ' "[fldOperatorCode]", never empty.
                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads into the given DataSet the rows where every parameter's column equals its value, using
    ''' an equality test for all value types and a connection of its own. With no parameters this
    ''' behaves like Fill(DataSet).
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Trim strips '@' from both ends of the name to get the column, as in the Get
                    ' functions; the value's type does not change the comparison here.
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next

                If astrWhere.Count > 0 Then strSQL += " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        ' The parameters become owned by this command, so the same SqlParameter
                        ' objects can't be handed to another command's collection afterwards.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filtering as in Fill(DataSet, params), followed by the caller's ORDER BY text, on a
    ''' connection of its own.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next

                If astrWhere.Count > 0 Then strSQL += " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' The ORDER BY goes after the WHERE clause, so the result is for example "...
                ' WHERE [fldOperatorActive] = @fldOperatorActive ORDER BY [fldOperatorName]".
                strSQL += " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads into the given DataSet the rows matching the parameters, with string values tested by
    ''' LIKE and others by equality, on a connection of its own.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' As in GetDataSetLike, a String value gives LIKE, so "@fldOperatorName" set
                    ' to "%son" gives "[fldOperatorName] LIKE @fldOperatorName" and matches names
                    ' ending in "son".
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL += " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the LIKE-or-equality filter of FillLike with the caller's ORDER BY text, filling
    ''' the given DataSet over a connection of its own.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL += " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' Appended after the WHERE clause, or directly after FROM [OPERATOR] when no
                ' parameters were given.
                strSQL += " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads into the given DataSet the rows whose fldOperatorCode equals the given code, using a
    ''' connection of its own; nothing is added to the DataSet when no row has that code.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal shtfldOperatorCode As Short)
        Using TraceClass As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                         "[OperatorPreviledge], [fldOperatorTimeoutMinutes] " & _
                         "FROM [OPERATOR] " & _
                         "WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        ' The code goes in as a parameter whose SQL type is inferred as smallint
                        ' from the Short argument.
                        scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                TraceClass.Exception(ex)
                Throw

            Catch ex As Exception
                TraceClass.Exception(ex)
                ' Wraps failures in the same way as the other Fill methods, keeping the original
                ' exception as InnerException.
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)

            End Try
        End Using
    End Sub
End Class
