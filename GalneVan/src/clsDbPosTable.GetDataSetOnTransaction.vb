Option Strict On
Option Explicit On

Imports Valtatia.Logging
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTable
    ''' <summary>
    ''' Get a populated data table of PosTable records
    ''' </summary>
    ''' <param name="scConnection">The SQL Server database connection object you wish to use</param>
    ''' <param name="stTransaction">The SQL Server database transaction object you wish to use</param>
    ''' <returns>A populated data table of PosTable records</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosTable.clsDtPosTable
        ' Filters on every supplied parameter, joined with AND, then sorts by strOrderBy. String
        ' values match with LIKE and all other values with equality. No parameters means every row
        ' is returned. strOrderBy is appended to the statement as raw SQL text, so it must be a
        ' column list such as "[SortOrder], [Name]".
        Using trceobj As New TraceObject
            Try
                Dim spParam As SqlParameter
                Dim lstFields As New List(Of String)

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
                For Each spParam In aspParams
                    ' Each parameter name doubles as the column name, so it must be "@" plus an
                    ' exact column name, e.g. "@Location" filters [Location]. The exception thrown
                    ' here is caught below and rewrapped with the method's message prefix.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' A String value gives a pattern match, so % and _ inside it act as
                        ' wildcards. For example, "@Name" = "T%" yields "[Name] LIKE @Name" and
                        ' matches every name starting with T. Guid, Integer, Boolean and DBNull
                        ' values take the equality branch.
                        If TypeOf spParam.Value Is String Then
                            ' Trim strips "@" from both ends of the name, not only the leading
                            ' one.
                            lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            ' A DBNull value gives "= @Col". That matches no row under SQL
                            ' Server's default ANSI_NULLS setting, because NULL never compares
                            ' equal.
                            lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstFields.Count > 0 Then
                    ' Two parameters give, for example, " WHERE [Location] LIKE @Location AND
                    ' [Active] = @Active".
                    strSqlStatement = strSqlStatement & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                ' Add the ORDER BY statement
                strSqlStatement = strSqlStatement & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Execute it
                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    ' The timeout is in seconds, double the SqlCommand default of 30.
                    cmdSelect.CommandTimeout = 60
                    ' A SqlParameter can belong to only one command's parameter collection. The
                    ' same parameter objects therefore cannot be passed to a second call; callers
                    ' must build new ones each time.
                    cmdSelect.Parameters.AddRange(aspParams)
                    ' Fill opens scConnection itself if it is closed and closes it again
                    ' afterwards. When stTransaction is set, the connection must already be open
                    ' and must be the one the transaction belongs to.
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        ' No matching rows leaves the table empty; the method does not return
                        ' Nothing.
                        Dim dtDataTable As New clsDbPosTable.clsDtPosTable
                        ' Populate the record
                        adpSelect.Fill(dtDataTable)

                        ' Returning inside the Using blocks still disposes the adapter and
                        ' command. The table itself is handed to the caller undisposed.
                        Return dtDataTable
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                ' The abort is logged and rethrown unchanged, so callers see ThreadAbortException
                ' rather than the wrapper. This catch must stay ahead of the general one, which
                ' would otherwise take it.
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                ' Every other failure, including the "@" check above, is logged and wrapped. The
                ' message prefix reads GetDataTable for all three data-table readers.
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Get a populated data table of PosTable records
    ''' </summary>
    ''' <param name="scConnection">The SQL Server database connection object you wish to use</param>
    ''' <param name="stTransaction">The SQL Server database transaction object you wish to use</param>
    ''' <returns>A populated data table of PosTable records</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosTableID As System.Guid) As clsDbPosTable.clsDtPosTable
        ' Returns the rows whose PosTableID equals the given Guid. An unmatched ID returns an
        ' empty table.
        Using trceobj As New TraceObject
            Try

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID"

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    ' AddWithValue infers the uniqueidentifier type from the Guid.
                    cmdSelect.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDbPosTable.clsDtPosTable

                        ' Populate the record
                        adpSelect.Fill(dtDataTable)

                        Return dtDataTable
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a populated data table of PosTable records
    ''' </summary>
    ''' <param name="scConnection">The SQL Server database connection object you wish to use</param>
    ''' <param name="stTransaction">The SQL Server database transaction object you wish to use</param>
    ''' <returns>A populated data table of PosTable records</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosTableID As System.Guid) As clsDbPosTable.clsDtPosTable
        ' Same single-ID lookup as GetDataTable, with strOrderBy appended verbatim as SQL text. It
        ' must be an ORDER BY list or the statement fails.
        Using trceobj As New TraceObject
            Try

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDbPosTable.clsDtPosTable

                        ' Populate the record
                        adpSelect.Fill(dtDataTable)

                        Return dtDataTable
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every PosTable row, unfiltered and in no guaranteed order, since there is no ORDER
    ''' BY.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosTable
        Using trceobj As New TraceObject
            Try
                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]"

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        ' Rows go into the data set's table named "PosTable". That name must match
                        ' the typed table, or Fill creates a separate table.
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Every row, sorted by strOrderBy taken as raw SQL text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosTable
        Using trceobj As New TraceObject
            Try
                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]" &
                            " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a populated data set for this PosTable record
    ''' </summary>
    ''' <param name="scConnection">The SQL Server database connection object you wish to use</param>
    ''' <param name="stTransaction">The SQL Server database transaction object you wish to use</param>
    ''' <returns>A populated data set</returns>
    ''' <remarks>This method allows you to specify WHERE clauses in the SQL statement</remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable
        ' Equality-only filter: every parameter, strings included, becomes "[Column] = @Column",
        ' joined with AND. No parameters returns all rows.
        Using trceobj As New TraceObject
            Try
                Dim spParam As SqlParameter
                Dim lstFields As New List(Of String)

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Here "@Name" = "T%" matches only a name that is literally "T%", since
                        ' LIKE is never used in this method.
                        lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstFields.Count > 0 Then
                    strSqlStatement = strSqlStatement & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    ' These parameter objects stay attached to this command and cannot be added to
                    ' another one.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same equality filter as GetDataSet, with strOrderBy appended after the WHERE clause as raw
    ''' SQL text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable
        Using trceobj As New TraceObject
            Try
                Dim spParam As SqlParameter
                Dim lstFields As New List(Of String)

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstFields.Count > 0 Then
                    strSqlStatement = strSqlStatement & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                ' Add the ORDER BY statement
                strSqlStatement = strSqlStatement & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a populated data set for this PosTable record
    ''' </summary>
    ''' <param name="scConnection">The SQL Server database connection object you wish to use</param>
    ''' <param name="stTransaction">The SQL Server database transaction object you wish to use</param>
    ''' <returns>A populated data set</returns>
    ''' <remarks>This method allows you to specify WHERE clauses in the SQL statement</remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable
        ' Pattern-matching variant of GetDataSet: String values use LIKE, all other values use
        ' equality, and the conditions are joined with AND.
        Using trceobj As New TraceObject
            Try
                Dim spParam As SqlParameter
                Dim lstFields As New List(Of String)

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Only the runtime type of Value decides between LIKE and "="; the
                        ' parameter's SqlDbType is not consulted.
                        If TypeOf spParam.Value Is String Then
                            lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstFields.Count > 0 Then
                    strSqlStatement = strSqlStatement & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Pattern-matching filter as in GetDataSetLike, followed by ORDER BY strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable
        Using trceobj As New TraceObject
            Try
                Dim spParam As SqlParameter
                Dim lstFields As New List(Of String)

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        If TypeOf spParam.Value Is String Then
                            lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstFields.Count > 0 Then
                    strSqlStatement = strSqlStatement & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                ' Add the ORDER BY statement
                strSqlStatement = strSqlStatement & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Gets a populated data set for this PosTable record
    ''' </summary>
    ''' <param name="scConnection">The SQL Server database connection object you wish to use</param>
    ''' <param name="stTransaction">The SQL Server database transaction object you wish to use</param>
    ''' <returns>A populated data set</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosTableID As System.Guid) As clsDsPosTable
        ' Runs the same query as GetRecord by ID. Both return an empty PosTable table when no row
        ' matches.
        Using trceobj As New TraceObject
            Try

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]" &
                            " WHERE [PosTableID] = @PosTableID"

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable

                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Single-ID lookup returned as a data set; the "PosTable" table holds only rows with this
    ''' PosTableID.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosTableID As System.Guid) As clsDsPosTable
        Using trceobj As New TraceObject
            Try
                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]" &
                            " WHERE [PosTableID] = @PosTableID"

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetRecord: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a populated data set for this PosTable record
    ''' </summary>
    ''' <param name="scConnection">The SQL Server database connection object you wish to use</param>
    ''' <param name="stTransaction">The SQL Server database transaction object you wish to use</param>
    ''' <returns>A populated data set</returns>
    ''' <remarks>This method allows you to specify WHERE clauses in the SQL statement</remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable
        ' Equality filter built from the parameters. The result may hold any number of rows, and
        ' holds all rows when no parameters are given.
        Using trceobj As New TraceObject
            Try
                Dim spParam As SqlParameter
                Dim lstFields As New List(Of String)

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstFields.Count > 0 Then
                    strSqlStatement = strSqlStatement & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetRecord: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a populated data set for this PosTable record
    ''' </summary>
    ''' <param name="scConnection">The SQL Server database connection object you wish to use</param>
    ''' <param name="stTransaction">The SQL Server database transaction object you wish to use</param>
    ''' <returns>A populated data set</returns>
    ''' <remarks>This method allows you to specify WHERE clauses in the SQL statement</remarks>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable
        ' LIKE variant of GetRecord, with String values matched as patterns and everything else by
        ' equality.
        Using trceobj As New TraceObject
            Try
                Dim spParam As SqlParameter
                Dim lstFields As New List(Of String)

                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], " &
                            "[Name], [Capacity], [Active], [SortOrder] " &
                            "FROM [PosTable]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        If TypeOf spParam.Value Is String Then
                            lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstFields.Count > 0 Then
                    strSqlStatement = strSqlStatement & " WHERE " & Join(lstFields.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSqlStatement, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpSelect As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosTable
                        ' Populate the data set
                        adpSelect.Fill(dsDataSet, "PosTable")

                        Return dsDataSet
                    End Using
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.GetRecord: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Fill a dataset with the table "PosTable"
    ''' </summary>
    ''' <param name="dsDataSet">The dataset you wish to fill</param>
    ''' <remarks>This method reads a list of all PosTable records</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Opens its own connection from g_strConnectionString, so it does not join any transaction
        ' the caller holds.
        Using trceobj As New TraceObject
            Try
                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using cmdSelect As New SqlCommand(strSqlStatement, sqlConnection)
                        cmdSelect.CommandTimeout = 60
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            ' Rows are added to whatever PosTable already holds. Where that table
                            ' has a primary key, matching rows are refreshed rather than
                            ' duplicated.
                            adpSelect.Fill(dsDataSet, "PosTable")
                        End Using
                    End Using
                    ' The Using block also closes the connection when Fill throws.
                    sqlConnection.Close()
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a dataset with the table "PosTable"
    ''' </summary>
    ''' <param name="dsDataSet">The dataset you wish to fill</param>
    ''' <remarks>This method reads a list of all PosTable records</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' Same as Fill, but sorted by strOrderBy. strOrderBy is inserted verbatim and must be an
        ' ORDER BY list.
        Using trceobj As New TraceObject
            Try
                ' Build the SQL statement
                Dim strSqlStatement As String
                strSqlStatement = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using cmdSelect As New SqlCommand(strSqlStatement, sqlConnection)
                        cmdSelect.CommandTimeout = 60
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            adpSelect.Fill(dsDataSet, "PosTable")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch exThis As Threading.ThreadAbortException
                trceobj.Exception(exThis)
                Throw
            Catch exThis As Exception
                trceobj.Exception(exThis)
                ' The wrapped message uses the Fill prefix for FillSort as well.
                Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & exThis.Message, exThis)
            End Try
        End Using
    End Sub


End Class
