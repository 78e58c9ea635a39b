' Reads rows of the POSKit table and returns them as the typed classes clsDsPOSKit (data set),
' clsDtPOSKit (data table) or clsDrPOSKit (first row). Every method selects the same fixed column
' list. Some add a WHERE clause built from caller SqlParameters, whose names without the '@' are
' taken as column names and joined with AND. Some also append the caller's ORDER BY text. The Like
' variants use LIKE for parameters holding a String and equality for all others. All methods
' except GetRecord and GetRecordLike run on the caller's transaction. Each command times out after
' 5 seconds, and failures are logged through a trace object and rethrown wrapped in
' ApplicationException, except thread aborts, which pass through unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports DatabaseUpgrade

Partial Public NotInheritable Class clsDbPOSKit


#Region " Methods "

#Region " GetRecord "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves all records matching the parameters specified (using equality).
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <param name="aspParams">List of parameters to use for query</param>
    ''' <returns>DataSet containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        ' The trace object spans the whole call and is disposed on every exit, including the
        ' rethrows below; its Exception method records a failure before it leaves the method.
        Using LOG As New modPerformance.TraceObject

            Try
                Dim strQuery As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                ' The same column list is repeated in every query of this class, so a column
                ' change must be made in each copy to keep all methods returning the same shape.
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                ' Each parameter becomes one condition; the parameter name minus its '@' is used
                ' as the column name, so a caller filters on ProductCode by passing a parameter
                ' named "@ProductCode".
                For Each aspParam In aspParams
                    ' The check runs inside the Try, so this ApplicationException is caught by the
                    ' general handler below and thrown again wrapped, its text following the
                    ' "Error retrieving data" prefix.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Trim strips '@' from both ends of the name and the brackets quote it as an
                    ' identifier, while the placeholder keeps the '@' so it binds to the same
                    ' parameter; "@ProductCode" yields "[ProductCode] = @ProductCode".
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                ' With no parameters the list stays empty and no WHERE is added, so every row is
                ' returned; with "@ProductCode" and "@POSKitIsActive" the tail becomes " WHERE
                ' [ProductCode] = @ProductCode AND [POSKitIsActive] = @POSKitIsActive".
                If astrWhere.Count > 0 Then strQuery = strQuery & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' No transaction is given to this command; ADO.NET will not run a command lacking
                ' one on a connection with a pending local transaction, so such callers need the
                ' methods that take stTransaction.
                Using scCommand As New SqlCommand(strQuery, scConnection)
                    ' The timeout is in seconds; a query running longer raises a SqlException,
                    ' which the general handler wraps.
                    scCommand.CommandTimeout = 5
                    ' The caller's parameter objects are attached as given, so their values and
                    ' types go to the server unchanged; their names match the placeholders because
                    ' the placeholders were built from those names.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' The function's own name holds the result, so Fill writes straight into
                        ' the data set that is returned.
                        GetRecord = New clsDsPOSKit
                        ' Rows land in the table named "POSKit" of the new data set; if the
                        ' connection is closed, Fill opens it and closes it again when done.
                        daAdapter.Fill(GetRecord, "POSKit")
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged; this handler must stay ahead of
                ' the general one, which would otherwise wrap them.
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                ' Every other failure, including the '@' check, SQL errors and timeouts, is logged
                ' and rethrown as ApplicationException with the original kept as the inner
                ' exception.
                Throw New ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves all records matching the parameters specified (using "LIKE" for characters).
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <param name="aspParams">List of parameters to use for query</param>
    ''' <returns>DataSet containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKit
        Using LOG As New modPerformance.TraceObject

            Try
                Dim strQuery As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                ' Same filter loop as GetRecord, except that the operator is chosen per parameter
                ' from its value.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The test looks at the runtime type of the value, not its SqlDbType, so a
                    ' String value gives LIKE even against a non-text column, while any other
                    ' value, including Nothing or DBNull, falls to equality.
                    If TypeOf aspParam.Value Is String Then
                        ' Wildcards come from the caller inside the value: "ABC%" on
                        ' "@ProductCode" matches every code starting with ABC.
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' LIKE and equality conditions are joined with AND, so a row must satisfy every
                ' parameter.
                If astrWhere.Count > 0 Then strQuery = strQuery & " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strQuery, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        GetRecordLike = New clsDsPOSKit
                        ' As in GetRecord, the result is filled into the "POSKit" table of a new
                        ' data set.
                        daAdapter.Fill(GetRecordLike, "POSKit")
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function

#End Region

#Region " GetDataRow "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves all records for the table specified.
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <returns>DataRow containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPOSKit
        Using LOG As New modPerformance.TraceObject
            ' Preset so that the function returns Nothing when no row comes back and the Return
            ' below is skipped.
            GetDataRow = Nothing

            Try
                Dim strQuery As String

                ' There is neither WHERE nor ORDER BY, so the row returned is whichever the server
                ' sends first, which the query itself does not fix.
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                ' The command joins the caller's transaction, which must belong to scConnection;
                ' reads inside it also see that transaction's own uncommitted changes.
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' The table serves only as the fill target; every row of POSKit is read
                        ' into it although just the first is used.
                        Using dtAdapter As New clsDtPOSKit
                            daAdapter.Fill(dtAdapter)
                            ' The cast relies on clsDtPOSKit building its rows as clsDrPOSKit;
                            ' Return leaves through the enclosing Using blocks, disposing each on
                            ' the way out.
                            If dtAdapter.Rows.Count > 0 Then Return CType(dtAdapter.Rows(0), clsDrPOSKit)
                        End Using
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                ' Any read failure is logged and wrapped, so a caller sees either a row, Nothing,
                ' or an ApplicationException.
                Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves the first record matching the criteria specified (using equality).
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <param name="aspParams">List of parameters to use for query</param>
    ''' <returns>DataRow containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPOSKit
        ' A call with only a connection and a transaction binds to the overload above, which has
        ' no ParamArray, and a Guid argument binds to the identifier overload further below.
        Using LOG As New modPerformance.TraceObject
            ' Preset to Nothing so that an empty result, including one where no row matches the
            ' filter, returns Nothing.
            GetDataRow = Nothing

            Try
                Dim strQuery As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                ' Same equality filter as GetRecord; an empty array leaves the query unfiltered.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                ' Several parameters are combined with AND, so each added parameter can only
                ' narrow the match.
                If astrWhere.Count > 0 Then strQuery = strQuery & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' The caller's transaction is attached, so this read takes part in it like the
                ' other transaction overloads.
                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dtAdapter As New clsDtPOSKit
                            daAdapter.Fill(dtAdapter)
                            ' With several matches only the first row read is returned and no
                            ' ORDER BY is added, so only a filter on a column with distinct values
                            ' picks a definite row.
                            If dtAdapter.Rows.Count > 0 Then Return CType(dtAdapter.Rows(0), clsDrPOSKit)
                        End Using
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves the first record matching the criteria specified (using "LIKE" for characters)
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <param name="aspParams">List of parameters to use for query</param>
    ''' <returns>DataRow containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPOSKit
        Using LOG As New modPerformance.TraceObject
            ' Preset to Nothing so the function returns Nothing when the pattern matches no row.
            GetDataRowLike = Nothing

            Try
                Dim strQuery As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                ' Builds the same mixed LIKE and equality filter as GetRecordLike, but on the
                ' caller's transaction.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Only String values switch to LIKE; a Guid, date or number on the same column
                    ' still compares with equality.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then strQuery = strQuery & " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dtAdapter As New clsDtPOSKit
                            daAdapter.Fill(dtAdapter)
                            ' A broad pattern such as "%" can match many rows, of which only the
                            ' first read is returned.
                            If dtAdapter.Rows.Count > 0 Then Return CType(dtAdapter.Rows(0), clsDrPOSKit)
                        End Using
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves the record with the kit identifier specified.
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <param name="guidPOSKitID">Identifier of the required kit.</param>
    ''' <returns>DataRow containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPOSKitID As Guid) As clsDrPOSKit
        Using LOG As New modPerformance.TraceObject
            ' Preset to Nothing so that an identifier with no matching row returns Nothing.
            GetDataRow = Nothing

            Try
                Dim strQuery As String

                ' The filter is fixed on POSKitID, so no parameter names are parsed and the '@'
                ' check is not needed here.
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid, so the
                    ' comparison is made on that type.
                    scCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dtAdapter As New clsDtPOSKit
                            daAdapter.Fill(dtAdapter)
                            ' With no matching row the preset Nothing stays the result.
                            If dtAdapter.Rows.Count > 0 Then Return CType(dtAdapter.Rows(0), clsDrPOSKit)
                        End Using
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetDataRow: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function

#End Region

#Region " GetDataTable "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves all records for the table specified.
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <returns>DataTable containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPOSKit
        Using LOG As New modPerformance.TraceObject

            Try
                Dim strQuery As String

                ' No filter: the whole POSKit table is read within the caller's transaction.
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' The new table is not disposed here and passes to the caller, who owns
                        ' it; if Fill fails, the handler rethrows and nothing is returned.
                        GetDataTable = New clsDtPOSKit
                        ' Fill without a table name loads the given DataTable directly.
                        daAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves all records for the table specified.
    ''' </summary>
    ''' <param name="strOrderBy">String containing required sort information.</param>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <returns>DataTable containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPOSKit
        Using LOG As New modPerformance.TraceObject

            Try
                Dim strQuery As String

                ' strOrderBy goes into the SQL as raw text, not as a parameter, so it must be a
                ' valid ORDER BY list such as "[PosKitSortOrder], [POSKitDescription] DESC"; an
                ' empty string leaves a bare ORDER BY, and the resulting server error is wrapped
                ' by the handler.
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDtPOSKit
                        ' Rows arrive in the requested order, and the table keeps them in that
                        ' order.
                        daAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves the all records matching the criteria specified (using equality).
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <param name="aspParams">List of parameters to use for query</param>
    ''' <returns>DataTable containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKit
        Using LOG As New modPerformance.TraceObject

            Try
                Dim strQuery As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                ' Equality filter as in GetRecord, built from the caller's parameters.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                ' With zero parameters the query has no WHERE and returns the same rows as the
                ' unfiltered GetDataTable.
                If astrWhere.Count > 0 Then strQuery = strQuery & " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' The parameters are attached after the text is built; their names are the
                    ' placeholders the loop produced.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        GetDataTable = New clsDtPOSKit
                        ' Every matching row is loaded into a new table that the caller owns.
                        daAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Filters by equality like the GetDataTable overload above, then sorts by the caller's ORDER
    ''' BY text, which is inserted as raw SQL.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKit
        Using LOG As New modPerformance.TraceObject

            Try
                Dim strQuery As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Each parameter adds "[Column] = @Column" on the column named by the
                    ' parameter.
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then strQuery = strQuery & " WHERE " & Join(astrWhere.ToArray, " AND ")
                ' ORDER BY must follow WHERE in SQL, so it is appended only after the WHERE
                ' clause; with "@POSKitIsActive" and "[PosKitSortOrder]" the tail is " WHERE
                ' [POSKitIsActive] = @POSKitIsActive ORDER BY [PosKitSortOrder]".
                strQuery = strQuery & " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDtPOSKit
                        ' Sorted, filtered rows are loaded into a new table returned to the
                        ' caller.
                        daAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves the all records matching the criteria specified (using "LIKE" for characters).
    ''' </summary>
    ''' <param name="scConnection">Connection object to use to connect to the database.</param>
    ''' <param name="aspParams">List of parameters to use for query</param>
    ''' <returns>DataTable containing required data and table schema.</returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Friend Overloads Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKit
        Using LOG As New modPerformance.TraceObject

            Try
                Dim strQuery As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                ' Same mixed filter as GetRecordLike, but the result is a data table filled within
                ' the caller's transaction.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The choice depends on the value's runtime type, so setting a parameter's
                    ' Value to a String is what turns on pattern matching.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' Without parameters no WHERE is added and every row is returned, as with
                ' GetDataTable.
                If astrWhere.Count > 0 Then strQuery = strQuery & " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        GetDataTableLike = New clsDtPOSKit
                        ' Every row matching all the conditions is loaded, not just the first.
                        daAdapter.Fill(GetDataTableLike)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE filter of GetDataTableLike with the caller's ORDER BY text, which is
    ''' inserted as raw SQL after the WHERE clause.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKit
        Using LOG As New modPerformance.TraceObject

            Try
                Dim strQuery As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' A String value becomes a LIKE condition and any other value an equality
                    ' condition on the column named by the parameter.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then strQuery = strQuery & " WHERE " & Join(astrWhere.ToArray, " AND ")
                ' Appended last so ORDER BY follows WHERE; "@POSKitDescription" set to "%Box%"
                ' with order "[POSKitDescription]" gives " WHERE [POSKitDescription] LIKE
                ' @POSKitDescription ORDER BY [POSKitDescription]".
                strQuery = strQuery & " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' The same parameter objects supply both the pattern values and the equality
                    ' values.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        GetDataTableLikeSort = New clsDtPOSKit
                        ' The sorted matches are loaded into a new table owned by the caller.
                        daAdapter.Fill(GetDataTableLikeSort)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                LOG.Exception(exError)
                Throw
            Catch exError As Exception
                LOG.Exception(exError)
                ' Failures in filtering, sorting or reading are logged and rethrown as
                ' ApplicationException with the original as inner exception.
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & exError.Message, exError)
            End Try

        End Using
    End Function


#End Region


#End Region

End Class
