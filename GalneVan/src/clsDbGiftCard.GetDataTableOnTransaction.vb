' Reads rows of the GiftCard SQL Server table into the typed classes clsDsGiftCard, clsDtGiftCard
' and clsDrGiftCard through Shared functions that keep no state between calls. Each one builds a
' SELECT over a fixed column list, then may add a WHERE clause and an ORDER BY. The WHERE terms
' come from fixed id filters or from caller SqlParameters whose names double as column names. In
' the "Like" variants, string values are compared with LIKE instead of "=". The query runs through
' a SqlDataAdapter with a 60-second timeout, inside the caller's transaction for every overload
' that takes one. Failures are reported to a modPerformance.TraceObject and rethrown as an
' ApplicationException carrying the method name, except thread aborts, which pass through
' unchanged.
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbGiftCard
#Region "Select methods"

    ''' <summary>
    ''' Runs an exact-match query with no transaction and returns a new clsDsGiftCard whose
    ''' "GiftCard" table holds every matching row. Because the command gets no SqlTransaction, it
    ''' cannot run on a connection that has a pending local transaction; SqlClient refuses to
    ''' execute a command whose Transaction is unset on such a connection.
    ''' </summary>
    Friend Shared Function GetRecord(
        ByVal scConnection As SqlConnection,
        ByVal ParamArray aspParams() As SqlParameter) _
            As clsDsGiftCard

        ' The Using block disposes moTrace on every exit path, whether by Return or by Throw, and
        ' both Catch blocks report to it before rethrowing.
        Using moTrace As New modPerformance.TraceObject()
            Try
                Dim strSQLSelect As String
                Dim aspParam As SqlParameter
                Dim alsFields As New List(Of String)

                ' The column list is repeated literally in every method of this file, so a column
                ' added to the table must be added to each copy to reach the typed results.
                strSQLSelect =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                ' Each parameter name doubles as a column name: "@Code" becomes the term "[Code] =
                ' @Code". Trim removes '@' from both ends of the name, not only the front.
                For Each aspParam In aspParams
                    ' This check runs before any SQL is sent. Its ApplicationException is caught
                    ' by the general handler below and wrapped, so the caller sees
                    ' "clsDbGiftCard.GetRecord: Error retrieving data from table "GiftCard":
                    ' Parameter name missing leading '@'. Parameter: Code".
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        alsFields.Add(
                            "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                            " = " & aspParam.ParameterName)
                    End If
                Next

                ' A call with no parameters passes an empty ParamArray, so the list stays empty,
                ' no WHERE is added and every row comes back. Two parameters @Code and @Active
                ' give " WHERE [Code] = @Code AND [Active] = @Active".
                If alsFields.Count > 0 Then
                    strSQLSelect = strSQLSelect & " WHERE " & Join(alsFields.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection)
                    ' CommandTimeout is in seconds; 60 is twice the SqlClient default of 30.
                    scmSelect.CommandTimeout = 60
                    ' The same SqlParameter objects that named the WHERE terms are attached here,
                    ' so every placeholder has a value, and the values never enter the SQL text.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dsGiftCard As New clsDsGiftCard
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, and leaves an already open connection open. It writes into
                        ' the dataset table named "GiftCard", creating that table if the dataset
                        ' has none by that name.
                        sdaSelect.Fill(dsGiftCard, "GiftCard")
                        Return dsGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is, not wrapped. This Catch must stay
                ' ahead of the general one, because VB uses the first Catch whose type matches.
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                ' Every other failure, including the '@' check above, is logged and replaced by an
                ' ApplicationException that prefixes the method name and keeps the original as
                ' InnerException.
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetRecord:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like GetRecord, except that parameters holding strings are matched with LIKE. The
    ''' caller puts any wildcards into the value itself.
    ''' </summary>
    Friend Shared Function GetRecordLike(
        ByVal scConnection As SqlConnection,
        ByVal ParamArray aspParams() As SqlParameter) _
            As clsDsGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                Dim strSQLSelect As String
                Dim aspParam As SqlParameter
                Dim alsFields As New List(Of String)

                strSQLSelect =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        ' The operator follows the runtime type of Value. @Code = "GC-1%" gives
                        ' "[Code] LIKE @Code", while @Active = True gives "[Active] = @Active". A
                        ' Value of Nothing or DBNull is not a String, so it gets "=".
                        If TypeOf aspParam.Value Is String Then
                            alsFields.Add(
                                "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                                " LIKE " & aspParam.ParameterName)
                        Else
                            alsFields.Add(
                                "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                                " = " & aspParam.ParameterName)
                        End If
                    End If
                Next

                ' With the two parameters above, the clause becomes " WHERE [Code] LIKE @Code AND
                ' [Active] = @Active". With none, every row is returned.
                If alsFields.Count > 0 Then
                    strSQLSelect = strSQLSelect & " WHERE " & Join(alsFields.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection)
                    scmSelect.CommandTimeout = 60
                    ' Parameters are attached only after the SQL text is final; their order does
                    ' not matter because SqlClient binds them by name.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dsGiftCard As New clsDsGiftCard
                        ' Rows go into the dataset's "GiftCard" table, as in GetRecord.
                        sdaSelect.Fill(dsGiftCard, "GiftCard")
                        Return dsGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                ' Same pass-through for thread aborts as in GetRecord.
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                ' Errors here are wrapped with the same message text as GetRecord's, with the
                ' original kept as InnerException.
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetRecord:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table inside the caller's transaction and returns only its first row, or
    ''' Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction) _
            As clsDbGiftCard.clsDrGiftCard

        Using moTrace As New modPerformance.TraceObject()
            ' Declared outside Try so that the single Return after the handlers can hand back
            ' Nothing when no row was read.
            Dim drGiftCard As clsDrGiftCard = Nothing
            Try
                Dim strSQLSelect As String =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                ' Passing stTransaction puts the read into the caller's transaction. It then sees
                ' that transaction's uncommitted changes and is allowed on a connection with a
                ' pending local transaction.
                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Using dtGiftCard As New clsDtGiftCard
                            ' Fill maps the result columns onto the typed table's columns by name.
                            sdaSelect.Fill(dtGiftCard)
                            ' No ORDER BY is sent, so when several rows exist, the server decides
                            ' which one is Rows(0), and the choice may differ between calls.
                            If dtGiftCard.Rows.Count > 0 Then
                                ' DirectCast succeeds only if clsDtGiftCard creates clsDrGiftCard
                                ' rows. An InvalidCastException would be wrapped by the general
                                ' handler.
                                drGiftCard = DirectCast(dtGiftCard.Rows(0), clsDrGiftCard)
                            End If
                        End Using
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                ' Errors are wrapped under the GetDataRow name.
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataRow:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
            ' Reached only when no exception escaped; Nothing here means no row was read.
            Return drGiftCard
        End Using
    End Function

    Friend Shared Function GetDataRow(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter) _
            As clsDbGiftCard.clsDrGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Dim drGiftCard As clsDrGiftCard = Nothing
            Try
                Dim strSQLSelect As String
                Dim aspParam As SqlParameter
                Dim alsFields As New List(Of String)

                strSQLSelect =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                ' Builds the same "[column] = @name" terms as GetRecord; a name without '@' aborts
                ' the call before the query runs.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        alsFields.Add(
                            "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                            " = " & aspParam.ParameterName)
                    End If
                Next

                ' With no parameters this reads the whole table and, like the parameterless
                ' overload, keeps its first row.
                If alsFields.Count > 0 Then
                    strSQLSelect = strSQLSelect & " WHERE " & Join(alsFields.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    ' Attaches the parameters so that each named placeholder in the WHERE text
                    ' gets its value.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Using dtGiftCard As New clsDtGiftCard
                            sdaSelect.Fill(dtGiftCard)
                            ' Matches beyond the first are read by Fill but not returned.
                            If dtGiftCard.Rows.Count > 0 Then
                                drGiftCard = DirectCast(dtGiftCard.Rows(0), clsDrGiftCard)
                            End If
                        End Using
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataRow:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
            ' Nothing when nothing matched.
            Return drGiftCard
        End Using
    End Function

    ''' <summary>
    ''' Single-row lookup in the caller's transaction: string parameters act as LIKE patterns and
    ''' all other parameters as equality tests, and only the first matching row is returned.
    ''' </summary>
    Friend Shared Function GetDataRowLike(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter) _
            As clsDbGiftCard.clsDrGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Dim drGiftCard As clsDrGiftCard = Nothing
            Try
                Dim strSQLSelect As String
                Dim aspParam As SqlParameter
                Dim alsFields As New List(Of String)

                strSQLSelect =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        ' For example, @Code = "AB%" matches every code starting with AB and
                        ' returns whichever of those rows comes first, while an Integer
                        ' @GiftCardID still uses "=".
                        If TypeOf aspParam.Value Is String Then
                            alsFields.Add(
                                "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                                " LIKE " & aspParam.ParameterName)
                        Else
                            alsFields.Add(
                                "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                                " = " & aspParam.ParameterName)
                        End If
                    End If
                Next

                ' The terms are joined with AND, so a row must satisfy every pattern and every
                ' equality.
                If alsFields.Count > 0 Then
                    strSQLSelect = strSQLSelect & " WHERE " & Join(alsFields.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Using dtGiftCard As New clsDtGiftCard
                            sdaSelect.Fill(dtGiftCard)
                            If dtGiftCard.Rows.Count > 0 Then
                                ' Without an ORDER BY, the first of several pattern matches is not
                                ' fixed.
                                drGiftCard = DirectCast(dtGiftCard.Rows(0), clsDrGiftCard)
                            End If
                        End Using
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataRow:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
            ' Nothing when no row fits every condition.
            Return drGiftCard
        End Using
    End Function

    ''' <summary>
    ''' Fetches the row whose GiftCardID equals intGiftCardID inside the caller's transaction, or
    ''' returns Nothing when no such row exists.
    ''' </summary>
    Friend Shared Function GetDataRow(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal intGiftCardID As Integer) _
            As clsDbGiftCard.clsDrGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Dim drGiftCard As clsDrGiftCard = Nothing
            Try
                ' The filter is fixed in the text, so no parameter-name check is needed.
                Dim strSQLSelect As String =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]" &
                    " WHERE [GiftCardID] = @GiftCardID"

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    ' AddWithValue infers the SQL int type from the Integer argument. An id of 42
                    ' runs the query with @GiftCardID = 42.
                    scmSelect.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Using dtGiftCard As New clsDtGiftCard
                            sdaSelect.Fill(dtGiftCard)
                            ' If more than one row carried the id, only the first would be
                            ' returned.
                            If dtGiftCard.Rows.Count > 0 Then
                                drGiftCard = DirectCast(dtGiftCard.Rows(0), clsDrGiftCard)
                            End If
                        End Using
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataRow:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
            ' Nothing means the id was not found within the transaction's view of the table.
            Return drGiftCard
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table, read inside the caller's transaction, as a new typed table.
    ''' </summary>
    Friend Shared Function GetDataTable(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction) _
            As clsDbGiftCard.clsDtGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                Dim strSQLSelect As String =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        ' Not wrapped in Using because the table is the return value and passes to
                        ' the caller.
                        Dim dtGiftCard As New clsDtGiftCard
                        sdaSelect.Fill(dtGiftCard)
                        Return dtGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                ' Errors are wrapped under the GetDataTable name.
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataTable:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row, sorted by the caller's ORDER BY list. When strOrderBy is Nothing or
    ''' empty, "(SELECT NULL)" still gives valid T-SQL by ordering on a constant, so no particular
    ''' order is imposed.
    ''' </summary>
    Friend Shared Function GetDataTableSort(
        ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction) _
            As clsDbGiftCard.clsDtGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                ' strOrderBy is appended verbatim, so it must be a valid ORDER BY list such as
                ' "[Created] DESC, [Code]".
                Dim strSQLSelect As String =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]" &
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The finished text is, for instance, "... FROM [GiftCard] ORDER BY [Created]
                ' DESC, [Code]".
                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dtGiftCard As New clsDtGiftCard
                        ' The rows keep the server's sort order in the returned table.
                        sdaSelect.Fill(dtGiftCard)
                        Return dtGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataTable:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows that equal every parameter, read inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter) _
            As clsDbGiftCard.clsDtGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                Dim strSQLSelect As String
                Dim aspParam As SqlParameter
                Dim alsFields As New List(Of String)

                strSQLSelect =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                ' Same name-to-column rule as GetRecord: "@Active" filters on [Active].
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        alsFields.Add(
                            "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                            " = " & aspParam.ParameterName)
                    End If
                Next

                ' Empty parameters return the full table, as GetDataTable with no filter does.
                If alsFields.Count > 0 Then
                    strSQLSelect = strSQLSelect & " WHERE " & Join(alsFields.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dtGiftCard As New clsDtGiftCard
                        ' No matches give an empty table, never Nothing.
                        sdaSelect.Fill(dtGiftCard)
                        Return dtGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataTable:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableSort(
        ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter) _
            As clsDbGiftCard.clsDtGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                Dim strSQLSelect As String
                Dim aspParam As SqlParameter
                Dim alsFields As New List(Of String)

                strSQLSelect =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                ' Each parameter must start with '@' and names a column of the GiftCard table.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        alsFields.Add(
                            "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                            " = " & aspParam.ParameterName)
                    End If
                Next

                ' With no parameters the query becomes "... FROM [GiftCard] ORDER BY ...", a
                ' sorted full read.
                If alsFields.Count > 0 Then
                    strSQLSelect = strSQLSelect & " WHERE " & Join(alsFields.ToArray, " AND ")
                End If

                ' ORDER BY must follow the WHERE clause, so it is appended only after the filter
                ' is built. strOrderBy is taken verbatim.
                strSQLSelect = strSQLSelect &
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    ' Only the WHERE placeholders use these parameters; the ORDER BY text takes no
                    ' parameters.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dtGiftCard As New clsDtGiftCard
                        sdaSelect.Fill(dtGiftCard)
                        Return dtGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataTable:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row that fits the LIKE patterns given for string parameters and the equalities
    ''' for the rest, inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableLike(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter) _
            As clsDbGiftCard.clsDtGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                Dim strSQLSelect As String
                Dim aspParam As SqlParameter
                Dim alsFields As New List(Of String)

                strSQLSelect =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        ' For example, @Code = "%7" matches codes ending in 7, while a Decimal
                        ' @CurrentValue compares with "=".
                        If TypeOf aspParam.Value Is String Then
                            alsFields.Add(
                                "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                                " LIKE " & aspParam.ParameterName)
                        Else
                            alsFields.Add(
                                "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                                " = " & aspParam.ParameterName)
                        End If
                    End If
                Next

                ' The AND join means that adding a parameter can only narrow the result.
                If alsFields.Count > 0 Then
                    strSQLSelect = strSQLSelect & " WHERE " & Join(alsFields.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dtGiftCard As New clsDtGiftCard
                        ' An empty table means no row met all the conditions.
                        sdaSelect.Fill(dtGiftCard)
                        Return dtGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataTable:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableLikeSort(
        ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter) _
            As clsDbGiftCard.clsDtGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                Dim strSQLSelect As String
                Dim aspParam As SqlParameter
                Dim alsFields As New List(Of String)

                strSQLSelect =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        ' Same choice of operator as GetDataTableLike, made from Value's runtime
                        ' type.
                        If TypeOf aspParam.Value Is String Then
                            alsFields.Add(
                                "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                                " LIKE " & aspParam.ParameterName)
                        Else
                            alsFields.Add(
                                "[" & aspParam.ParameterName.Trim("@"c) & "]" &
                                " = " & aspParam.ParameterName)
                        End If
                    End If
                Next

                ' If no terms were built, the ORDER BY below follows FROM directly.
                If alsFields.Count > 0 Then
                    strSQLSelect = strSQLSelect & " WHERE " & Join(alsFields.ToArray, " AND ")
                End If

                ' This is appended after the WHERE clause for the same ordering reason as in
                ' GetDataTableSort.
                strSQLSelect = strSQLSelect &
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dtGiftCard As New clsDtGiftCard
                        sdaSelect.Fill(dtGiftCard)
                        Return dtGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataTable:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same id filter as the GetDataRow overload, but it returns a table of all matches, which is
    ''' empty rather than Nothing when the id is absent.
    ''' </summary>
    Friend Shared Function GetDataTable(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal intGiftCardID As Integer) _
            As clsDbGiftCard.clsDtGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                Dim strSQLSelect As String =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]" &
                    " WHERE [GiftCardID] = @GiftCardID"

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    ' The id travels as a typed parameter, so it never appears in the SQL text.
                    scmSelect.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dtGiftCard As New clsDtGiftCard
                        sdaSelect.Fill(dtGiftCard)
                        Return dtGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataTable:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableSort(
        ByVal strOrderBy As String,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal intGiftCardID As Integer) _
            As clsDbGiftCard.clsDtGiftCard

        Using moTrace As New modPerformance.TraceObject()
            Try
                ' strOrderBy goes in verbatim after the id filter and must be a valid
                ' ORDER BY list.
                Dim strSQLSelect As String =
                    "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" &
                    " FROM [GiftCard]" &
                    " WHERE [GiftCardID] = @GiftCardID" &
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    ' Binds intGiftCardID to the single placeholder in the fixed WHERE clause.
                    scmSelect.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                    Using sdaSelect As New SqlDataAdapter(scmSelect)
                        Dim dtGiftCard As New clsDtGiftCard
                        sdaSelect.Fill(dtGiftCard)
                        ' The returned table holds the rows for this id only, in the requested
                        ' order.
                        Return dtGiftCard
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                moTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                moTrace.Exception(xcp)
                Throw New ApplicationException(
                    "clsDbGiftCard.GetDataTable:" &
                    " Error retrieving data from table ""GiftCard"":" &
                    " " & xcp.Message, xcp)
            End Try
        End Using
    End Function

#End Region ' Select methods

End Class
