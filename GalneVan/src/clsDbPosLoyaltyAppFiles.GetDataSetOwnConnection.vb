' Reads the PosLoyaltyAppFiles table, always selecting PosLoyaltyAppFileID, FileName and FileData,
' and returns the rows either as a typed clsDsPosLoyaltyAppFiles dataset or, from GetDataRow, as
' one typed row. Filters come either as a Guid matched against PosLoyaltyAppFileID or as
' SqlParameters whose names double as column names, joined with AND into a WHERE clause; the Like
' variants compare string values with LIKE instead of =. Sort variants check the ORDER BY text
' against a pattern of column names and ASC/DESC before appending it after any WHERE. Dataset
' methods open and close their own connection from the shared g_strConnectionString, while
' GetDataRow runs on a connection the caller passes in and keeps. Every failure is handed to a
' per-call trace object, and all but ThreadAbortException are rethrown as an ApplicationException
' wrapping the original.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles

    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' #####
    ' Public Shared GetDataSets:
    ' #####

    Friend Shared Function GetDataSet() As clsDsPosLoyaltyAppFiles

        ' The trace object spans the whole call, including the Return, and each Catch below
        ' reports the exception to it before rethrowing.
        Using ptoThis As New modPerformance.TraceObject

            ' Assigned only inside the Try; since both Catch blocks always throw, the Return below
            ' is reached only after Fill has succeeded.
            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                ' No WHERE and no ORDER BY, so every row comes back in whatever order the server
                ' returns, each with its FileData.
                Dim strSql As String = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"

                ' No sort, no filters.

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened here and owned by this method alone; nothing of it
                    ' leaves the Using block.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' Sixty seconds for the SELECT; a read that takes longer raises a
                        ' SqlException, which the generic Catch wraps.
                        scCommand.CommandTimeout = 60
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            ' Fills the dataset's table named PosLoyaltyAppFiles, creating it if
                            ' the dataset has none; when no rows exist the table is simply empty
                            ' and the dataset is still returned, not Nothing.
                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    ' Closed explicitly before End Using; Dispose would also close it, so this
                    ' only releases it slightly earlier.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ' Everything else, including SqlException and the ApplicationExceptions thrown
                ' inside the Try for bad input, ends up here and is wrapped, with the original
                ' kept as InnerException.
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' Same query as the parameterless GetDataSet, with strOrderBy checked and appended as the
    ''' ORDER BY clause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                ' Accepts one or more comma-separated sort items, each a bare word or a bracketed
                ' name of word characters and spaces, optionally dot-qualified, optionally
                ' followed by ASC or DESC in any case. For example "[FileName] desc, dbo.X"
                ' passes, while an empty string, a trailing comma or any other punctuation such as
                ' a semicolon or parenthesis fails. A Nothing argument makes Regex.IsMatch throw
                ' ArgumentNullException, which the generic Catch wraps.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    ' Thrown inside the Try, so the caller receives the outer ApplicationException
                    ' and finds this message in its InnerException.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                ' The sort text is concatenated because SQL Server parameters can carry values but
                ' not column names; only the regex check above limits what reaches the statement.
                Dim strSql As String = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles] ORDER BY " & strOrderBy

                ' No filters.

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' Filters by equality on one column per parameter, joined with AND; with no parameters it
    ''' returns every row just as the parameterless overload does.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                Dim strSql As String
                Dim spCurrent As SqlParameter
                ' Collects one "[column] = @name" condition per parameter, in argument order.
                Dim lst_strFilters As New List(Of String)

                strSql = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"
                ' No sort.

                For Each spCurrent In aspParams
                    ' The name must carry the leading @ because the same name is used both as the
                    ' SQL placeholder and, with @ removed, as the column name.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If

                    ' For a parameter named "@FileName" this adds "[FileName] = @FileName". Trim
                    ' strips every @ from both ends, so "@@FileName" also maps to [FileName] while
                    ' the placeholder stays "@@FileName". A Nothing element in aspParams fails on
                    ' ParameterName and is wrapped by the Catch.
                    lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                ' With an empty ParamArray no WHERE is written. With "@FileName" and
                ' "@PosLoyaltyAppFileID" the clause becomes "WHERE [FileName] = @FileName AND
                ' [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID".
                If lst_strFilters.Count > 0 Then
                    strSql &= " WHERE " & Join(lst_strFilters.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Attaches the caller's SqlParameter objects to this command; their values
                        ' bind to the placeholders written above. SqlClient refuses a parameter
                        ' that already belongs to another command's collection, so the same
                        ' instances may not be accepted by a later call.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            ' Every row meeting all conditions is loaded; a condition matching
                            ' nothing leaves the table empty.
                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' Combines the equality filter of the ParamArray overload with a checked ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                ' The sort text is checked before any SQL or filter is built, so an invalid sort
                ' fails even when the parameters are fine.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                Dim strSql As String
                Dim spCurrent As SqlParameter
                Dim lst_strFilters As New List(Of String)

                strSql = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"

                For Each spCurrent In aspParams
                    ' Same rule as in the unsorted overload: the name serves as both placeholder
                    ' and column name.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If

                    ' "@FileName" becomes "[FileName] = @FileName"; the column is bracketed, the
                    ' placeholder is not.
                    lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                If lst_strFilters.Count > 0 Then
                    ' With no parameters the statement goes straight from the FROM clause to the
                    ' ORDER BY.
                    strSql &= " WHERE " & Join(lst_strFilters.ToArray, " AND ")
                End If
                ' Appended after the WHERE clause, since SQL requires ORDER BY to follow it.
                strSql &= " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Parameters are added after the text is final; SqlClient binds them by
                        ' name, not by position.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' Like GetDataSet with parameters, but string values are compared with LIKE, so the caller
    ''' places any wildcards in the value itself.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                Dim strSql As String
                Dim spCurrent As SqlParameter
                Dim lst_strFilters As New List(Of String)

                strSql = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"
                ' No sort.

                For Each spCurrent In aspParams
                    ' Checked before the value type is looked at, so a bad name fails whichever
                    ' operator would have been chosen.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If

                    ' A String value such as "app%" for "@FileName" yields "[FileName] LIKE
                    ' @FileName" and matches names starting with "app". Any other value, including
                    ' a Guid, a number or DBNull, yields an "=" test. A DBNull value therefore
                    ' gives "= NULL", which matches no row under SQL Server's default ANSI_NULLS
                    ' setting.
                    If TypeOf spCurrent.Value Is String Then
                        lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If lst_strFilters.Count > 0 Then
                    ' String and non-string conditions are mixed freely in the one AND-joined
                    ' clause.
                    strSql &= " WHERE " & Join(lst_strFilters.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Values are passed as given; a string without % or _ makes LIKE behave
                        ' like an equality test.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' LIKE filtering as in GetDataSetLike, with the checked sort text appended last.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                ' Same sort pattern as the other sort overloads; the check runs before the
                ' parameters are examined.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                Dim strSql As String
                Dim spCurrent As SqlParameter
                Dim lst_strFilters As New List(Of String)

                strSql = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"

                For Each spCurrent In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If

                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType, so a parameter typed as text but holding DBNull is compared with
                    ' "=".
                    If TypeOf spCurrent.Value Is String Then
                        lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If lst_strFilters.Count > 0 Then
                    strSql &= " WHERE " & Join(lst_strFilters.ToArray, " AND ")
                End If
                ' ORDER BY is added after the optional WHERE, as in GetDataSetSort.
                strSql &= " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The command's parameter names must equal the placeholders written above;
                        ' that holds because both come from the same ParameterName.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ' #####
    ' Public Shared GetDataSets:
    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' ##############################################################################################################################



    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' #####
    ' Public Shared GetRecord:
    ' #####

    Friend Shared Function GetDataSet(ByVal guidPosLoyaltyAppFileID As Guid) As clsDsPosLoyaltyAppFiles

        ' Fetches the rows whose PosLoyaltyAppFileID equals the given Guid, on a connection of its
        ' own.
        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                ' The Guid is matched through the @PosLoyaltyAppFileID placeholder rather than
                ' written into the text.
                Dim strSql As String = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
                ' No sort.

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET Guid, which SqlClient
                        ' sends as uniqueidentifier.
                        scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            ' Nothing limits the result to one row; it holds however many rows the
                            ' table has for that ID, possibly none.
                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' The Guid filter of GetDataSet(Guid) with a checked sort; ordering changes the result only
    ''' when more than one row shares the ID.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPosLoyaltyAppFileID As Guid) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                ' Validation runs before the statement is built; a failure is rethrown wrapped
                ' like any other error.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                ' The sort text follows the fixed WHERE clause, giving "... WHERE
                ' [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID ORDER BY [FileName]" for a sort of
                ' "[FileName]".
                Dim strSql As String = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Unlike the ParamArray overloads, the placeholder name is fixed here, so
                        ' the caller supplies only the value.
                        scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' Runs the same query as GetDataSet(Guid); only the prefix of the wrapped error message
    ''' differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal guidPosLoyaltyAppFileID As Guid) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                Dim strSql As String = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
                ' No sort.

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The Guid is bound with AddWithValue exactly as in GetDataSet(Guid).
                        scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                ' The wrapped message names GetRecord, so a failure here can be told apart from
                ' the GetDataSet overloads.
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' Builds the same AND-joined equality filter as GetDataSet with parameters; all matching rows
    ''' are returned, not only the first.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                Dim strSql As String
                Dim spCurrent As SqlParameter
                Dim lst_strFilters As New List(Of String)

                strSql = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"
                ' No sort.

                For Each spCurrent In aspParams
                    ' Same leading-@ rule; a name without it is rejected before any SQL runs.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If

                    ' One condition per parameter, so passing the same name twice writes the same
                    ' condition twice.
                    lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                If lst_strFilters.Count > 0 Then
                    strSql &= " WHERE " & Join(lst_strFilters.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The values bound here are the ones compared in the WHERE clause built
                        ' above.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function


    ''' <summary>
    ''' The LIKE-for-strings filter of GetDataSetLike, under the GetRecord error prefix.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim dsDataSet As clsDsPosLoyaltyAppFiles

            Try
                Dim strSql As String
                Dim spCurrent As SqlParameter
                Dim lst_strFilters As New List(Of String)

                strSql = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"
                ' No sort.

                For Each spCurrent In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If

                    ' A String value selects LIKE, anything else "=", exactly as in
                    ' GetDataSetLike.
                    If TypeOf spCurrent.Value Is String Then
                        lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If lst_strFilters.Count > 0 Then
                    strSql &= " WHERE " & Join(lst_strFilters.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Wildcards, if any, are already inside the string values; nothing is
                        ' added to them here.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapt As New SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPosLoyaltyAppFiles

                            sdaAdapt.Fill(dsDataSet, "PosLoyaltyAppFiles")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ' #####
    ' Public Shared GetRecord:
    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' ##############################################################################################################################


    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' #####
    ' Public Shared GetDataRow:
    ' #####

    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPosLoyaltyAppFiles.clsDrPosLoyaltyAppFiles

        ' Returns the first row of an unfiltered read, or Nothing when the table is empty.
        Using ptoThis As New modPerformance.TraceObject

            ' Starts as Nothing so an empty result returns Nothing rather than failing.
            Dim drDataRow As clsDbPosLoyaltyAppFiles.clsDrPosLoyaltyAppFiles = Nothing

            Try
                Dim strSql As String = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"
                ' No sort.

                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' Runs on the caller's connection, which this method never closes or disposes.
                    ' Fill opens a closed connection and closes it again afterwards, and leaves an
                    ' already open one open. No Transaction is set on the command, so SqlClient
                    ' refuses to run it on a connection that has a pending local transaction.
                    scCommand.CommandTimeout = 60
                    Using sdaAdapt As New SqlDataAdapter(scCommand)
                        ' A standalone typed table used only to receive the rows; the returned row
                        ' still refers to it after End Using.
                        Using dtDataTable As New clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFiles

                            ' Every row of the table is read here even though only the first one
                            ' is kept.
                            sdaAdapt.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                ' With no ORDER BY, which row counts as first is whatever the
                                ' server returns first, so repeated calls may pick different rows
                                ' once the table holds more than one.
                                drDataRow = CType(dtDataTable.Rows(0), clsDbPosLoyaltyAppFiles.clsDrPosLoyaltyAppFiles)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            ' Callers must test for Nothing, which stands for an empty result.
            Return drDataRow
        End Using
    End Function


    ''' <summary>
    ''' Applies the equality filter of GetDataSet with parameters on the caller's connection and
    ''' returns the first matching row, or Nothing when nothing matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosLoyaltyAppFiles.clsDrPosLoyaltyAppFiles

        Using ptoThis As New modPerformance.TraceObject

            Dim drDataRow As clsDbPosLoyaltyAppFiles.clsDrPosLoyaltyAppFiles = Nothing

            Try
                Dim strSql As String
                Dim spCurrent As SqlParameter
                Dim lst_strFilters As New List(Of String)

                strSql = _
                "SELECT " & _
                "[PosLoyaltyAppFileID], " & _
                "[FileName], " & _
                "[FileData] " & _
                "FROM [PosLoyaltyAppFiles]"
                ' No sort.

                For Each spCurrent In aspParams
                    ' Same rule as in the dataset overloads; the name becomes both placeholder
                    ' and, without @, the column name.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If

                    ' With "@PosLoyaltyAppFileID" the statement ends "WHERE [PosLoyaltyAppFileID]
                    ' = @PosLoyaltyAppFileID", which picks one specific file row when IDs are
                    ' unique.
                    lst_strFilters.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                If lst_strFilters.Count > 0 Then
                    strSql &= " WHERE " & Join(lst_strFilters.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached to this short-lived command; the
                    ' connection itself stays with the caller.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapt As New SqlDataAdapter(scCommand)
                        Using dtDataTable As New clsDbPosLoyaltyAppFiles.clsDtPosLoyaltyAppFiles

                            sdaAdapt.Fill(dtDataTable)
                            ' A filter matching several rows still yields only the first, in
                            ' unspecified order; zero matches leave drDataRow as Nothing.
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = CType(dtDataTable.Rows(0), clsDbPosLoyaltyAppFiles.clsDrPosLoyaltyAppFiles)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ptoThis.Exception(ex)
                Throw
            Catch ex As Exception
                ptoThis.Exception(ex)
                Throw New _
                    ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            ' Either the first filtered row or Nothing; exceptions never reach this line because
            ' each Catch rethrows.
            Return drDataRow
        End Using
    End Function

    ' #####
    ' Public Shared GetDataRow:
    ' ##############################################################################################################################
    ' ##############################################################################################################################
    ' ##############################################################################################################################

End Class
