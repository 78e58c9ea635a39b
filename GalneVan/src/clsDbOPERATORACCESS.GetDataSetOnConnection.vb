' Reads rows from the OPERATORACCESS table, always selecting fldOperatorCode, fldAccessID and
' fldOperatorAccessGranted, and returns them as a new typed data set, a typed data table or a
' single typed row. Filters come either from a fixed operator-code and access-ID pair or from a
' ParamArray of SqlParameters: each name, with its leading '@' removed, becomes a column name, and
' the conditions are joined with AND. The Like variants switch String-valued parameters from = to
' LIKE. Every method works inside a modPerformance.TraceObject, runs its command with a
' five-second timeout, and reports any exception to that trace object before rethrowing it. Thread
' aborts are rethrown unchanged, and all other exceptions are wrapped in an ApplicationException;
' the overloads taking a SqlTransaction enlist their command in it.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOPERATORACCESS
#Region "OPERATORACCESS Data Controller Code"

    ''' <summary>
    ''' Builds a filtered, sorted query from any number of parameters and fills a new
    ''' clsDsOPERATORACCESS. Each parameter name must start with '@' and, once that is stripped,
    ''' name a column. strOrderBy is appended verbatim after ORDER BY, so it must be a valid sort
    ''' list such as "[fldAccessID] DESC"; an empty string makes the statement fail on the server.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATORACCESS
        ' The trace object lives for the whole call and is disposed on every exit path, including
        ' the rethrows below; both Catch blocks report the exception to it before rethrowing.
        Using tro As New modPerformance.TraceObject()
            Dim str As String
            Dim sp As SqlParameter
            ' Collects one predicate per parameter; they are later joined with AND, so a row is
            ' returned only when all conditions hold.
            Dim arAsWhere As New List(Of String)

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]"

                ' With an empty ParamArray the loop never runs, no WHERE is added, and the whole
                ' table is returned in the requested order.
                For Each sp In aspParams
                    ' Without '@', the text appended after = or LIKE would not be a parameter
                    ' placeholder, so the name is refused up front. This exception is raised
                    ' inside the Try, so the generic Catch below wraps it again; in a release
                    ' build callers see only the generic message, with this one as the inner
                    ' exception.
                    If Not sp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Only a value whose runtime type is String gets LIKE, and the caller supplies
                    ' any wildcards. For example, the String "A%" under the name
                    ' "@fldOperatorCode" yields "[fldOperatorCode] LIKE @fldOperatorCode", while
                    ' the Short 3 under the same name yields "[fldOperatorCode] =
                    ' @fldOperatorCode". A value of Nothing or DBNull is not a String and takes
                    ' the = branch.
                    If TypeOf sp.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so "@fldAccessID" becomes
                        ' the bracketed column "[fldAccessID]". The untrimmed name stays as the
                        ' placeholder that AddRange binds below.
                        arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                            "] LIKE " & sp.ParameterName)
                    Else
                        arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & sp.ParameterName)
                    End If
                Next

                ' Two parameters give, for example, " WHERE [fldOperatorCode] = @fldOperatorCode
                ' AND [fldAccessID] = @fldAccessID". The leading space keeps the clause separate
                ' from the table name.
                If arAsWhere.Count > 0 Then _
                    str &= " WHERE " & Join(arAsWhere.ToArray(), " AND ")

                ' ORDER BY has to follow the WHERE clause, so the sort text is concatenated only
                ' after the filter is complete.
                str &= " ORDER BY " & strOrderBy

                Using scmd As New SqlCommand(str, scConnection)
                    ' CommandTimeout is in seconds, so a query running longer than five seconds
                    ' fails with a SqlException, which reaches the caller through the generic
                    ' Catch as an ApplicationException.
                    scmd.CommandTimeout = 5
                    ' The caller's own SqlParameter objects are attached to this command, so their
                    ' names must match the placeholders written into the WHERE clause. A
                    ' SqlParameter can belong to only one parameter collection at a time.
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' Assigning to the function name sets the return value; if Fill throws,
                        ' the exception is rethrown and no data set reaches the caller.
                        GetDataSetLikeSort = New clsDsOPERATORACCESS
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, but leaves an already open connection open. The rows land in
                        ' the data set's table named OPERATORACCESS.
                        sda.Fill(GetDataSetLikeSort, "OPERATORACCESS")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are rethrown with a bare Throw, so the original exception and its
                ' stack reach the caller instead of being wrapped by the next Catch. This Catch
                ' must stay before the general one, which would otherwise take the exception
                ' first.
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                ' Any other failure, including the '@' check above, is reported to the trace
                ' object and replaced by an ApplicationException that keeps the original as its
                ' InnerException.
                tro.Exception(ex)
#If DEBUG Then
                ' Debug builds name the method and include the underlying message. Release builds
                ' use the fixed text below, so diagnosis there depends on the inner exception.
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows matching one operator-code and access-ID pair into a new typed data set.
    ''' There is no ORDER BY, so the order of any returned rows is up to the server.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long) _
            As clsDsOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]" & _
                    " WHERE [fldOperatorCode] = @fldOperatorCode" & _
                    " AND [fldAccessID] = @fldAccessID"

                Using scmd As New SqlCommand(str, scConnection)
                    scmd.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the .NET type, SmallInt for the Short
                    ' and BigInt for the Long. Both arguments are therefore compared as exact
                    ' values, and there is no LIKE path here.
                    scmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sda As New SqlDataAdapter(scmd)
                        GetDataSet = New clsDsOPERATORACCESS
                        sda.Fill(GetDataSet, "OPERATORACCESS")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same fixed two-column filter as GetDataSet, with strOrderBy appended verbatim after
    ''' ORDER BY. The caller must pass a valid sort expression such as "[fldAccessID]"; an empty or
    ''' malformed one makes the command fail and surfaces as an ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long) _
            As clsDsOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]" & _
                    " WHERE [fldOperatorCode] = @fldOperatorCode" & _
                    " AND [fldAccessID] = @fldAccessID" & _
                    " ORDER BY " & strOrderBy

                Using scmd As New SqlCommand(str, scConnection)
                    scmd.CommandTimeout = 5
                    scmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sda As New SqlDataAdapter(scmd)
                        GetDataSetSort = New clsDsOPERATORACCESS
                        sda.Fill(GetDataSetSort, "OPERATORACCESS")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same parameterised query as GetDataSet and returns the filled data set. A caller
    ''' expecting a single record reads it from the result's OPERATORACCESS table, which is empty
    ''' when no row matches.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long) _
            As clsDsOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]" & _
                    " WHERE [fldOperatorCode] = @fldOperatorCode" & _
                    " AND [fldAccessID] = @fldAccessID"

                Using scmd As New SqlCommand(str, scConnection)
                    scmd.CommandTimeout = 5
                    scmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sda As New SqlDataAdapter(scmd)
                        GetRecord = New clsDsOPERATORACCESS
                        sda.Fill(GetRecord, "OPERATORACCESS")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetRecord: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds an equality-only WHERE clause from the supplied parameters, unlike GetRecordLike.
    ''' String values are matched exactly, so any '%' in them is compared literally rather than
    ''' treated as a wildcard.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String
            Dim sp As SqlParameter
            Dim arAsWhere As New List(Of String)

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]"

                ' No parameters means no WHERE clause, so the whole table is loaded into the
                ' returned data set.
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Every parameter becomes "[name] = @name" whatever its value type; for
                    ' instance, "@fldAccessID" with value 42 gives "[fldAccessID] = @fldAccessID".
                    arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                        "] = " & sp.ParameterName)
                Next

                If arAsWhere.Count > 0 Then _
                    str &= " WHERE " & Join(arAsWhere.ToArray(), " AND ")

                Using scmd As New SqlCommand(str, scConnection)
                    scmd.CommandTimeout = 5
                    ' Binds the caller's parameters, so each placeholder written above resolves to
                    ' its value when the adapter runs the command.
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        GetRecord = New clsDsOPERATORACCESS
                        sda.Fill(GetRecord, "OPERATORACCESS")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetRecord: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as the ParamArray GetRecord, except that String-valued parameters are matched with
    ''' LIKE. A value such as "A%" matches any text starting with A, while non-string values stay
    ''' exact.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String
            Dim sp As SqlParameter
            Dim arAsWhere As New List(Of String)

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]"

                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' The choice depends on the parameter's Value at call time, not on its
                    ' SqlDbType, so a parameter holding a non-string value still uses = even for a
                    ' text column.
                    If TypeOf sp.Value Is String Then
                        arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                            "] LIKE " & sp.ParameterName)
                    Else
                        arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & sp.ParameterName)
                    End If
                Next

                If arAsWhere.Count > 0 Then _
                    str &= " WHERE " & Join(arAsWhere.ToArray(), " AND ")

                Using scmd As New SqlCommand(str, scConnection)
                    scmd.CommandTimeout = 5
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        GetRecordLike = New clsDsOPERATORACCESS
                        sda.Fill(GetRecordLike, "OPERATORACCESS")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetRecord: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table within the given transaction and returns only its first row, or
    ''' Nothing when the table is empty. With no ORDER BY, which row comes first is up to the
    ''' server.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String

            ' Makes the empty-result outcome explicit: when no row is loaded, the assignment below
            ' is skipped and Nothing is returned.
            GetDataRow = Nothing
            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]"

                ' Passing the transaction enlists the command in it. SqlClient requires this when
                ' the connection has a pending local transaction, and accepts Nothing when there
                ' is none.
                Using scmd As New SqlCommand(str, scConnection, stTransaction)
                    scmd.CommandTimeout = 5
                    Using sda As New SqlDataAdapter(scmd)
                        Using dt As New clsDtOPERATORACCESS
                            ' Fill without a table name loads straight into the typed
                            ' clsDtOPERATORACCESS table.
                            sda.Fill(dt)
                            ' Only row zero is returned, even when more rows were loaded.
                            If dt.Rows.Count > 0 Then GetDataRow = DirectCast(dt.Rows(0), clsDrOPERATORACCESS)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String
            Dim sp As SqlParameter
            Dim arAsWhere As New List(Of String)

            GetDataRow = Nothing
            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]"

                ' An empty ParamArray leaves the query unfiltered, so this overload then behaves
                ' like the parameterless one.
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                        "] = " & sp.ParameterName)
                Next

                If arAsWhere.Count > 0 Then _
                    str &= " WHERE " & Join(arAsWhere.ToArray(), " AND ")

                Using scmd As New SqlCommand(str, scConnection, stTransaction)
                    scmd.CommandTimeout = 5
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        Using dt As New clsDtOPERATORACCESS
                            sda.Fill(dt)
                            ' When several rows satisfy the filter, only the first one the server
                            ' returns is kept.
                            If dt.Rows.Count > 0 Then GetDataRow = DirectCast(dt.Rows(0), clsDrOPERATORACCESS)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Single-row lookup within a transaction, in which String-valued parameters use LIKE and all
    ''' others use =. It returns the first matching row, or Nothing when none matches.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String
            Dim sp As SqlParameter
            Dim arAsWhere As New List(Of String)

            GetDataRowLike = Nothing
            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]"

                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' As in the other Like methods, the same parameter name yields LIKE for a
                    ' String value and = for any other value, including Nothing.
                    If TypeOf sp.Value Is String Then
                        arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                            "] LIKE " & sp.ParameterName)
                    Else
                        arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & sp.ParameterName)
                    End If
                Next

                If arAsWhere.Count > 0 Then _
                    str &= " WHERE " & Join(arAsWhere.ToArray(), " AND ")

                Using scmd As New SqlCommand(str, scConnection, stTransaction)
                    scmd.CommandTimeout = 5
                    ' Placeholders were written from the same ParameterName values being bound
                    ' here, so every condition has a matching parameter.
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        Using dt As New clsDtOPERATORACCESS
                            sda.Fill(dt)
                            If dt.Rows.Count > 0 Then GetDataRowLike = DirectCast(dt.Rows(0), clsDrOPERATORACCESS)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows by the operator-code and access-ID pair within the transaction, returning the
    ''' first matching row, or Nothing when no row has both values.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long) _
            As clsDrOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String

            GetDataRow = Nothing
            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]" & _
                    " WHERE [fldOperatorCode] = @fldOperatorCode" & _
                    " AND [fldAccessID] = @fldAccessID"

                Using scmd As New SqlCommand(str, scConnection, stTransaction)
                    scmd.CommandTimeout = 5
                    ' The Short and Long arguments map to SmallInt and BigInt, so no string
                    ' matching or wildcard handling applies in this overload.
                    scmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sda As New SqlDataAdapter(scmd)
                        Using dt As New clsDtOPERATORACCESS
                            sda.Fill(dt)
                            If dt.Rows.Count > 0 Then GetDataRow = DirectCast(dt.Rows(0), clsDrOPERATORACCESS)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of the table, inside the given transaction, into a new typed data table. An
    ''' empty table yields an empty data table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]"

                Using scmd As New SqlCommand(str, scConnection, stTransaction)
                    scmd.CommandTimeout = 5
                    Using sda As New SqlDataAdapter(scmd)
                        GetDataTable = New clsDtOPERATORACCESS
                        sda.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Unfiltered load within the transaction, sorted by strOrderBy, which is appended verbatim and
    ''' must be a valid ORDER BY list.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]" & _
                    " ORDER BY " & strOrderBy

                Using scmd As New SqlCommand(str, scConnection, stTransaction)
                    scmd.CommandTimeout = 5
                    Using sda As New SqlDataAdapter(scmd)
                        GetDataTableSort = New clsDtOPERATORACCESS
                        sda.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality-filtered load into a typed data table within a transaction. Unlike GetDataRow, it
    ''' returns every matching row, and an empty ParamArray returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtOPERATORACCESS
        Using tro As New modPerformance.TraceObject()
            Dim str As String
            Dim sp As SqlParameter
            Dim arAsWhere As New List(Of String)

            Try
                str = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]" & _
                    " FROM [OPERATORACCESS]"

                For Each sp In aspParams
                    ' As elsewhere, this check runs before the command is built, so a badly named
                    ' parameter aborts the call without touching the database.
                    If Not sp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    arAsWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & _
                        "] = " & sp.ParameterName)
                Next

                If arAsWhere.Count > 0 Then _
                    str &= " WHERE " & Join(arAsWhere.ToArray(), " AND ")

                Using scmd As New SqlCommand(str, scConnection, stTransaction)
                    scmd.CommandTimeout = 5
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' If no row matches, the returned table is empty rather than Nothing.
                        GetDataTable = New clsDtOPERATORACCESS
                        sda.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tro.Exception(ex)

                Throw

            Catch ex As Exception
                tro.Exception(ex)
#If DEBUG Then
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: " & _
                    "Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)
#Else
                Throw New ApplicationException("Error retrieving data from database.", ex)
#End If
            End Try
        End Using
    End Function

#End Region

End Class
