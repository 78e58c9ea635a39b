Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles

#Region "Fill Methods"

#Region "Fill Data Set Sort Only"
    ''' <summary>
    ''' Fills the sort.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="strOrderBy">The str order by.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="aspParams">The asp parameters.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub FillSort( _
      ByVal dsDataSet As DataSet, _
       ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection, _
      ByVal ParamArray aspParams() As SqlParameter _
    )

        ' Builds a SELECT of all three columns, filtered by equality on each parameter and ordered
        ' by strOrderBy, and adds the rows to the "PosLoyaltyAppFiles" table of dsDataSet. ORDER
        ' BY is always appended and strOrderBy goes into the SQL as written, so it must be a
        ' column list.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                '/// Add Optional WHERE Clauses
                Dim strWhere As New List(Of String)
                ' Each parameter name doubles as the column name, so "@FileName" becomes
                ' "[FileName] = @FileName". Several parameters are joined with AND, and an empty
                ' list leaves the query unfiltered.
                For Each p As SqlParameter In aspParams
                    ' This check sits inside the Try, so a bad name reaches the caller wrapped
                    ' again by the general catch below, its message prefixed with the Fill error
                    ' text.
                    If Not p.ParameterName.StartsWith("@") Then _
                       Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    ' Trim removes '@' from both ends of the name, not only the front.
                    strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] = " + p.ParameterName)
                Next
                If strWhere.Count > 0 Then _
                   strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                '/// Add Optional ORDER BY
                strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The timeout is in seconds, double the 30-second default for a command.
                    scCommand.CommandTimeout = 60

                    '/// Add Parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards; an already open connection is left open. Rows are added to
                        ' any existing table of that name rather than replacing it, so repeated
                        ' calls on the same DataSet give duplicate rows unless that table has a
                        ' primary key.
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using

                End Using
            Catch tae As ThreadAbortException
                ' This catch must stay ahead of the general one, which would otherwise take the
                ' abort and wrap it. Rethrowing keeps the abort's own type for the caller.
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                ' The original error is kept as InnerException, so every other failure reaches the
                ' caller as ApplicationException.
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Fill Data Set Like"
    ''' <summary>
    ''' Fills the like.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="aspParams">The asp parameters.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub FillLike( _
       ByVal dsDataSet As DataSet, _
       ByVal scConnection As SqlConnection, _
       ByVal ParamArray aspParams() As SqlParameter _
    )

        ' Same as the equality filter, except that parameters holding a string are matched with
        ' LIKE. No ORDER BY is added, so row order is up to the server.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                '/// Add Optional WHERE Clauses
                Dim strWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then _
                       Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)

                    ' String values act as LIKE patterns, so the caller supplies any % or _
                    ' wildcards; a string with neither works much like an exact match. Any other
                    ' value, including Nothing or DBNull, uses "=", which under the default
                    ' ANSI_NULLS setting never matches a null column.
                    If TypeOf p.Value Is String Then
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + p.ParameterName)
                    Else 'We know I need LIKE Support
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] = " + p.ParameterName)
                    End If

                Next
                If strWhere.Count > 0 Then _
                   strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")
                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    '/// Add Parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using

                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Fill Data Set Like Sort"
    ''' <summary>
    ''' Fills the like sort.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="strOrderBy">The str order by.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="aspParams">The asp parameters.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub FillLikeSort( _
       ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
       ByVal scConnection As SqlConnection, _
       ByVal ParamArray aspParams() As SqlParameter _
    )

        ' Combines the LIKE rules of FillLike with the ORDER BY of FillSort. strOrderBy must be a
        ' column list because ORDER BY is always appended.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                '/// Add Optional WHERE Clauses
                Dim strWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then _
                       Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)

                    If TypeOf p.Value Is String Then
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + p.ParameterName)
                    Else 'We know I need LIKE Support
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] = " + p.ParameterName)
                    End If

                Next
                If strWhere.Count > 0 Then _
                   strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                '/// Add Optional ORDER BY
                strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    '/// Add Parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using

                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Fill Data Set by PK"
    ''' <summary>
    ''' Fills the specified ds data set.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="guidPosLoyaltyAppFileID">The unique identifier.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub Fill( _
       ByVal dsDataSet As DataSet, _
       ByVal scConnection As SqlConnection, _
       ByVal guidPosLoyaltyAppFileID As Guid _
    )

        ' Loads the rows whose key equals guidPosLoyaltyAppFileID. No match adds no rows and
        ' raises no error, so callers must check the row count. AddWithValue infers
        ' uniqueidentifier from the Guid type.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    '/// Add Params
                    scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill By PK Sort"
    ''' <summary>
    ''' Fills the sort by PK.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="strOrderBy">The str order by.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="guidPosLoyaltyAppFileID">The unique identifier.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub FillSort( _
       ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
       ByVal scConnection As SqlConnection, _
       ByVal guidPosLoyaltyAppFileID As Guid _
    )

        ' Key lookup with an ORDER BY appended from strOrderBy, which must therefore be a
        ' column list.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    '/// Add Params
                    scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)

                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Fill"

    ''' <summary>
    ''' Fills the specified ds data set.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="stTransaction">The st transaction.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub Fill( _
      ByVal dsDataSet As DataSet, _
      ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction _
    )

        ' Loads every row of the table, unfiltered and unsorted, with the command enlisted in
        ' stTransaction.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' When the connection has a pending local transaction, SqlCommand refuses to
                    ' run unless that transaction is set on it. stTransaction may be Nothing when
                    ' the connection has none.
                    scCommand.CommandTimeout = 60
                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "FillSort"
    ''' <summary>
    ''' Fills the sort.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="strOrderBy">The str order by.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="stTransaction">The st transaction.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub FillSort( _
       ByVal dsDataSet As DataSet, _
       ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction _
    )

        ' Loads every row under stTransaction, ordered by strOrderBy, which must be a
        ' column list.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill With List"
    ''' <summary>
    ''' Fills the specified ds data set.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="stTransaction">The st transaction.</param>
    ''' <param name="aspParams">The asp parameters.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub Fill( _
      ByVal dsDataSet As DataSet, _
      ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction, _
      ByVal ParamArray aspParams() As SqlParameter _
    )

        ' Equality filter built from the parameters as in FillSort above, run under stTransaction.
        ' With no parameters it loads every row.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                '/// Add Optional WHERE Clauses
                Dim strWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then _
                       Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] = " + p.ParameterName)
                Next
                If strWhere.Count > 0 Then _
                   strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    '/// Add Parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "FillSort With List"
    ''' <summary>
    ''' Fills the sort.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="strOrderBy">The str order by.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="stTransaction">The st transaction.</param>
    ''' <param name="aspParams">The asp parameters.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub FillSort( _
       ByVal dsDataSet As DataSet, _
       ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction, _
      ByVal ParamArray aspParams() As SqlParameter _
    )

        ' Equality filter plus ORDER BY, run under stTransaction. strOrderBy must be a
        ' column list.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                '/// Add Optional WHERE Clauses
                Dim strWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then _
                       Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] = " + p.ParameterName)
                Next
                If strWhere.Count > 0 Then _
                   strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                '/// Add Optional ORDER BY
                strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    '/// Add Parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Fill Like"

    ''' <summary>
    ''' Fills the like.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="stTransaction">The st transaction.</param>
    ''' <param name="aspParams">The asp parameters.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub FillLike( _
       ByVal dsDataSet As DataSet, _
       ByVal scConnection As SqlConnection, _
       ByVal stTransaction As SqlTransaction, _
       ByVal ParamArray aspParams() As SqlParameter _
    )

        ' LIKE for string values and "=" for everything else, run under stTransaction, with no
        ' ORDER BY.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                '/// Add Optional WHERE Clauses
                Dim strWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then _
                       Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)

                    If TypeOf p.Value Is String Then
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + p.ParameterName)
                    Else 'We know I need LIKE Support
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] = " + p.ParameterName)
                    End If

                Next
                If strWhere.Count > 0 Then _
                   strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")
                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    '/// Add Parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "FillLikeSort"

    ''' <summary>
    ''' Fills the like sort.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="strOrderBy">The str order by.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="stTransaction">The st transaction.</param>
    ''' <param name="aspParams">The asp parameters.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub FillLikeSort( _
       ByVal dsDataSet As DataSet, _
       ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction, _
      ByVal ParamArray aspParams() As SqlParameter _
    )

        ' LIKE filter plus ORDER BY, run under stTransaction. strOrderBy must be a
        ' column list.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                '/// Add Optional WHERE Clauses
                Dim strWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then _
                       Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)

                    If TypeOf p.Value Is String Then
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + p.ParameterName)
                    Else 'We know I need LIKE Support
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] = " + p.ParameterName)
                    End If

                Next
                If strWhere.Count > 0 Then _
                   strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")
                '/// Add Optional ORDER BY
                strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    '/// Add Parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill by PK"

    ''' <summary>
    ''' Fills the specified ds data set.
    ''' </summary>
    ''' <param name="dsDataSet">The ds data set.</param>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="stTransaction">The st transaction.</param>
    ''' <param name="guidPosLoyaltyAppFileID">The unique identifier.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub Fill( _
       ByVal dsDataSet As DataSet, _
       ByVal scConnection As SqlConnection, _
       ByVal stTransaction As SqlTransaction, _
       ByVal guidPosLoyaltyAppFileID As Guid _
    )

        ' Key lookup run under stTransaction. No match adds no rows and raises no error.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add SELECT Statement
                Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    '/// Add Params
                    scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                    '/// Fill Data Set
                    Using daDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                    End Using
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#End Region

#Region "Delete Methods"

#Region "Delete by PK (Default Connection)"
    ''' <summary>
    ''' Deletes by key on its own connection from g_strConnectionString, so it runs outside any
    ''' transaction the caller holds and commits on its own. A key with no row affects nothing and
    ''' raises no error, since the affected-row count is discarded.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidPosLoyaltyAppFileID As Guid)


        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add DELETE Statement
                Dim strSQL As String = "DELETE FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

                '/// Create Connection (Default Connection)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    '/// Create Command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        '/// Add Params
                        scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                        '/// Execute Command
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Delete: Error deleting data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete (Params Arg)"
    ''' <summary>
    ''' Deletes the specified asp parameters.
    ''' </summary>
    ''' <param name="aspParams">The asp parameters.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub Delete( _
       ByVal ParamArray aspParams() As SqlParameter _
    )

        ' Deletes the rows matching every parameter by equality. An empty parameter list builds no
        ' WHERE clause, so every row in the table is removed. It runs on its own connection,
        ' outside any caller transaction.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add DELETE Statement
                Dim strSQL As String = "DELETE FROM [PosLoyaltyAppFiles]"

                '/// Add Optional WHERE Clauses
                Dim strWhere As New List(Of String)

                '/// Create Connection (Default Connection)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the names are checked. A bad name throws
                    ' inside the Using, which still closes the connection.
                    scConnection.Open()
                    For Each p As SqlParameter In aspParams
                        If Not p.ParameterName.StartsWith("@") Then _
                           Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                        ' As in the fill methods, "@FileName" becomes "[FileName] = @FileName" and
                        ' the names are joined with AND.
                        strWhere.Add("[" + p.ParameterName.Trim(New Char() {"@"c}) + "] = " + p.ParameterName)
                    Next
                    If strWhere.Count > 0 Then _
                       strSQL += " WHERE " + Join(strWhere.ToArray, " AND ")

                    '/// Create Command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        '/// Add Params
                        scCommand.Parameters.AddRange(aspParams)
                        '/// Execute Command
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch tae As ThreadAbortException
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Delete: Error deleting data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub


#End Region

#Region "Delete by PK"

    ''' <summary>
    ''' Deletes the specified SC connection.
    ''' </summary>
    ''' <param name="scConnection">The SC connection.</param>
    ''' <param name="guidPosLoyaltyAppFileID">The unique identifier.</param>
    ''' <exception cref="ApplicationException"></exception>
    Friend Shared Sub Delete( _
       ByVal scConnection As SqlConnection, _
       ByVal guidPosLoyaltyAppFileID As Guid _
    )

        ' Deletes by key on the caller's connection, which must already be open, since
        ' ExecuteNonQuery does not open it. No transaction is set on the command, so on a
        ' connection with a pending local transaction the command throws.
        Using mLog As New modPerformance.TraceObject
            Try
                '/// Add DELETE Statement
                Dim strSQL As String = "DELETE FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

                '/// Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    '/// Add Params
                    scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                    '/// Execute Command
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As ThreadAbortException
                ' This catch must stay ahead of the general one so the abort is rethrown with its
                ' own type rather than wrapped.
                mLog.Exception(tae)
                Throw
            Catch ex As Exception
                mLog.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Delete: Error deleting data from table ""PosLoyaltyAppFiles"": " + ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#End Region

End Class
