' Reads rows of the POSKit table through a caller-supplied SqlConnection into clsDtPOSKit tables
' or clsDsPOSKit datasets. It can read the whole table, the rows for one POSKitID, or the rows
' matching a list of SqlParameters whose names double as column names. Each reader starts from the
' same fixed column list and builds a WHERE clause from the key or from the parameters. The Sort
' variants also append an ORDER BY, which ValidateOrderBy must accept first, and the Like variants
' turn string-valued parameters into LIKE tests. Every reader runs its command with a five-second
' timeout inside a modPerformance.TraceObject scope, rethrows thread aborts unchanged and wraps
' any other exception in an ApplicationException.
Partial Public NotInheritable Class clsDbPOSKit

#Region "SELECT"

    ''' <summary>
    ''' Guards the ORDER BY text that the Sort methods paste verbatim into SQL. Each comma-separated
    ''' term must be one listed column name, optionally in square brackets, optionally followed by
    ''' ASC or DESC in any case. Anything else throws an ApplicationException, which the calling
    ''' method's general Catch then wraps in its own ApplicationException. A Nothing argument
    ''' returns at once without any checks.
    ''' </summary>
    Private Shared Sub ValidateOrderBy(ByVal strOrderBy As String)
        If strOrderBy Is Nothing Then Return
        ' These names are the same fifteen columns the SELECT lists below read, matched
        ' case-insensitively, so "poskitcost" is accepted. A column added to the queries is only
        ' sortable once it is also added here.
        Dim astrColumns() As String = {"POSKitID", "ProductCode", "POSKitDescription", "POSKitAltDescription", "POSKitStartDate", "POSKitEndDate", "POSKitDateDependent", "POSKitCost", "POSKitAllowInterchange", "POSKitIsActive", "POSKitCreated", "POSKitModified", "PosKitForeColor", "PosKitBackColor", "PosKitSortOrder"}
        ' Splits on commas only. "POSKitCost DESC, [ProductCode]" yields the terms "POSKitCost
        ' DESC" and " [ProductCode]". An empty term, as between the commas of "A,,B" or after a
        ' trailing comma, has no parts and is rejected below.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Removing empty entries tolerates extra whitespace: " [ProductCode]" becomes one
            ' part, and "POSKitCost  DESC" with two spaces or a tab becomes two parts.
            Dim astrParts() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            ' Zero parts (an empty term) or three or more (e.g. "POSKitCost DESC NULLS") cannot be
            ' a column plus an optional direction.
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then _
              Throw New ApplicationException("Invalid sort expression.")
            ' A second word may only be a sort direction. "POSKitCost desc" passes, while
            ' "POSKitCost DOWN" throws.
            If astrParts.Length = 2 AndAlso Not (String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then _
              Throw New ApplicationException("Invalid sort expression.")
            ' The first part is the column name, possibly still bracketed.
            Dim strColumn As String = astrParts(0)
            ' Strips one pair of enclosing brackets, so "[ProductCode]" is checked as
            ' "ProductCode". The Length > 2 test leaves "[]" untouched, and since it matches no
            ' column it is rejected.
            If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then strColumn = strColumn.Substring(1, strColumn.Length - 2)
            ' Requires an exact, case-insensitive match against the list. Partial names,
            ' expressions, qualified names such as "POSKit.POSKitCost" and ordinal positions such
            ' as "1" all throw.
            If Not Array.Exists(astrColumns, Function(s As String) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase)) Then _
              Throw New ApplicationException("Invalid sort expression.")
        Next
    End Sub

    ''' <summary>
    ''' Returns a filled DataTable, filtered WHERE a condition on fields is matched by wildcards
    ''' </summary>
    ''' <param name="aspParams">A collection of parameters with which to compare database fields
    ''' (for equality if parameter value is numeric, for partial match if string)</param>
    ''' <returns>A clsDtPOSKit (inherits from System.Data.DataTable) containing the records</returns>
    ''' <remarks>
    ''' Throws an ApplicationException containing the tablename and the condition, plus the InnerException, if any database exception occurs.
    '''          Common InnerExceptions include SqlException and InvalidOperationException.
    ''' </remarks>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                            ) As clsDbPOSKit.clsDtPOSKit

        ' The TraceObject spans the whole call, including the Catch blocks, and is disposed on
        ' every exit path, also when those blocks throw.
        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim param As SqlClient.SqlParameter
                ' Holds one "[Column] op @Name" fragment per parameter; they are joined with AND
                ' below.
                Dim alsearchConditions As New List(Of String)

                ' Build SQL Statement; also validating query parameters

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                ' Each parameter's name serves both as the column name and as the placeholder. A
                ' parameter "@ProductCode" with value "AB%" yields "[ProductCode] LIKE
                ' @ProductCode".
                For Each param In aspParams
                    ' A name without a leading '@' is rejected before any SQL is sent. Because
                    ' this throw is inside the Try, the caller receives it wrapped by the general
                    ' Catch.
                    If Not param.ParameterName.StartsWith("@") Then _
                      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                     param.ParameterName)
                    ' Only a String value selects LIKE. No wildcards are added, so the caller puts
                    ' % or _ into the value; a plain "AB100" behaves like an equality test.
                    ' Numbers, dates, GUIDs, booleans and a Nothing or DBNull value all take the
                    ' equality branch.
                    If TypeOf param.Value Is String Then
                        ' Trim("@"c) removes '@' from both ends of the name, so "@ProductCode"
                        ' becomes the column "[ProductCode]".
                        alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                ' With no parameters, no WHERE clause is added and every row of the table is
                ' returned.
                If alsearchConditions.Count > 0 Then
                    ' Two parameters, "@ProductCode" = "AB%" and "@POSKitIsActive" = True, produce
                    ' " WHERE [ProductCode] LIKE @ProductCode AND [POSKitIsActive] =
                    ' @POSKitIsActive".
                    strQuery &= " WHERE " & Join(alsearchConditions.ToArray, " AND ")
                End If

                ' Execute Query

                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    ' A query running longer than five seconds fails with a timeout SqlException,
                    ' which reaches the caller wrapped in the ApplicationException below.
                    cmdQuery.CommandTimeout = 5 ' seconds

                    ' The caller's own SqlParameter objects are attached to this command and
                    ' supply the values for the placeholders in the WHERE text. SqlClient binds
                    ' them by name, so their order does not matter.
                    cmdQuery.Parameters.AddRange(aspParams)

                    ' Fill opens the connection if it is closed and closes it again afterwards. An
                    ' already open connection is left open, so its lifetime stays with the caller.
                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        ' Assigning to the function name sets the return value. On any exception
                        ' the Catch throws, so a partly filled table is never returned.
                        GetDataTableLike = New clsDtPOSKit
                        ' A search with no matching rows returns an empty clsDtPOSKit, not
                        ' Nothing.
                        daPOSKits.Fill(GetDataTableLike)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are caught separately so they are reported and then rethrown with
                ' their original type and stack, instead of being wrapped like other errors.
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure, including the ApplicationExceptions thrown above for bad
                ' parameter names, is reported to the trace object. It is then rethrown as a new
                ' ApplicationException whose message carries the original text and whose
                ' InnerException is the original exception.
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same filter building as GetDataTableLike, followed by a validated ORDER BY. The sort text is
    ''' checked only after the WHERE fragments are built, so a bad parameter name is reported before
    ''' a bad sort expression.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                            ) As clsDbPOSKit.clsDtPOSKit

        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim param As SqlClient.SqlParameter
                Dim alsearchConditions As New List(Of String)

                ' Build SQL Statement; also validating query parameters

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then _
                      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                     param.ParameterName)
                    ' String values become LIKE tests and all others equality tests, exactly as in
                    ' GetDataTableLike.
                    If TypeOf param.Value Is String Then
                        alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If alsearchConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(alsearchConditions.ToArray, " AND ")
                End If
                ' Validation has to precede the concatenation, because strOrderBy enters the SQL
                ' as text rather than as a parameter.
                ValidateOrderBy(strOrderBy)
                ' "POSKitSortOrder, POSKitDescription DESC" gives "... FROM [POSKit] WHERE ...
                ' ORDER BY POSKitSortOrder, POSKitDescription DESC"; without parameters, ORDER BY
                ' follows FROM [POSKit] directly.
                strQuery &= " ORDER BY " & strOrderBy

                ' Execute Query

                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds

                    ' The same parameter objects whose names shaped the WHERE clause now carry its
                    ' values.
                    cmdQuery.Parameters.AddRange(aspParams)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataTableLikeSort = New clsDtPOSKit
                        ' The rows arrive already in the requested order, so callers need no
                        ' DataView sort for the initial order.
                        daPOSKits.Fill(GetDataTableLikeSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns a filled clsDtPOSKit, filtered WHERE one primary key is equal to a value
    ''' </summary>
    ''' <param name="guidPOSKitID">Saved values for the primary key, to be used in filtering the query</param>
    ''' <returns>A filled clsDtPOSKit containing the records</returns>
    ''' <remarks>
    ''' Throws an ApplicationException containing the tablename and the condition, plus the InnerException, if any database exception occurs.
    '''          Common InnerExceptions include SqlException and InvalidOperationException.
    ''' This function can be used to populate a Table to return to a client tier, 
    ''' with no need for subsequent joins or modifications on the client
    ''' </remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal guidPOSKitID As Guid _
                                ) As clsDbPOSKit.clsDtPOSKit

        ' The query text here is constant, and only the GUID travels as a parameter.
        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SQL Statement
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"

                ' Execute Query
                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds
                    ' AddWithValue infers a uniqueidentifier parameter from the Guid. An ID that
                    ' matches no row yields an empty table rather than an exception.
                    cmdQuery.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataTable = New clsDtPOSKit
                        daPOSKits.Fill(GetDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

  
    ''' <summary>
    ''' Unlike the ParamArray Sort variants, this one validates the sort text before any query text
    ''' exists. The sort only orders the rows that share the one requested POSKitID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal guidPOSKitID As Guid _
                                ) As clsDbPOSKit.clsDtPOSKit

        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SQL Statement
                ValidateOrderBy(strOrderBy)
                ' ORDER BY follows the single WHERE condition directly.
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID ORDER BY " & strOrderBy

                ' Execute Query
                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds
                    ' The same GUID parameter as in GetDataTable; the sort text is the only
                    ' difference between the two queries.
                    cmdQuery.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataTableSort = New clsDtPOSKit
                        daPOSKits.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns a filled dataset, containing all records in the table
    ''' </summary>
    ''' <returns>A filled clsDsPOSKit containing records</returns>
    ''' <remarks>
    ''' Throws an ApplicationException containing the tablename, plus the InnerException, if any database exception occurs.
    '''          Common InnerExceptions include SqlException and InvalidOperationException.
    ''' </remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsPOSKit

        ' Reads every row with no filter into a typed dataset rather than a standalone table.
        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SQL Statement
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"

                ' Execute Query
                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataSet = New clsDsPOSKit
                        ' Rows go into the dataset table named "POSKit"; Fill adds a table of that
                        ' name if the dataset has none.
                        daPOSKits.Fill(GetDataSet, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the whole table ordered by a validated sort expression; no WHERE clause is ever
    ''' added here.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                               ByVal scConnection As SqlClient.SqlConnection) As clsDsPOSKit

        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SQL Statement
                ValidateOrderBy(strOrderBy)
                ' With strOrderBy "PosKitSortOrder DESC" the query ends in "FROM [POSKit] ORDER BY
                ' PosKitSortOrder DESC".
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] ORDER BY " & strOrderBy

                ' Execute Query
                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataSetSort = New clsDsPOSKit
                        daPOSKits.Fill(GetDataSetSort, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns a filled DataSet, filtered WHERE a condition on fields is true
    ''' </summary>
    ''' <param name="aspParams">A collection of parameters with which to compare database fields
    ''' (for equality)</param>
    ''' <returns>A clsDsPOSKit (inherits from System.Data.DataSet) containing the records</returns>
    ''' <remarks>
    ''' Throws an ApplicationException containing the tablename and the condition, plus the InnerException, if any database exception occurs.
    '''          Common InnerExceptions include SqlException and InvalidOperationException.
    ''' </remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                ) As clsDsPOSKit

        ' Filters the dataset by equality on every supplied parameter. Apart from the method name
        ' in its error message, it matches GetDataSetLike minus the LIKE branch.
        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim param As SqlClient.SqlParameter
                Dim alsearchConditions As New List(Of String)

                ' Build SQL Statement; also validating query parameters

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then _
                      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                     param.ParameterName)
                    ' Unlike the Like variants, every parameter, strings included, becomes an
                    ' equality test, so "AB%" matches only a ProductCode that is literally "AB%".
                    alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                ' An explicitly empty parameter array also skips the WHERE clause and returns all
                ' rows.
                If alsearchConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(alsearchConditions.ToArray, " AND ")
                End If

                ' Execute Query

                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds

                    cmdQuery.Parameters.AddRange(aspParams)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataSet = New clsDsPOSKit
                        daPOSKits.Fill(GetDataSet, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality filter plus a validated ORDER BY. A call with only strOrderBy and a connection
    ''' binds to the two-argument overload above, because Visual Basic prefers a candidate that
    ''' needs no ParamArray expansion.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                ) As clsDsPOSKit

        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim param As SqlClient.SqlParameter
                Dim alsearchConditions As New List(Of String)

                ' Build SQL Statement; also validating query parameters

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then _
                      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                     param.ParameterName)
                    ' Equality only; a wildcard in a string value is compared literally.
                    alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If alsearchConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(alsearchConditions.ToArray, " AND ")
                End If
                ' As in GetDataTableLikeSort, parameter names are checked before the sort text.
                ValidateOrderBy(strOrderBy)
                strQuery &= " ORDER BY " & strOrderBy

                ' Execute Query

                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds

                    ' Values bind by name to the placeholders built above.
                    cmdQuery.Parameters.AddRange(aspParams)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataSetSort = New clsDsPOSKit
                        daPOSKits.Fill(GetDataSetSort, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

	
    ''' <summary>
    ''' Returns a filled DataSet, filtered WHERE a condition on fields is matched by wildcards
    ''' </summary>
    ''' <param name="aspParams">A collection of parameters with which to compare database fields
    ''' (for equality if numeric, for partial match, using wildcards, if string)</param>
    ''' <returns>A clsDsPOSKit (inherits from System.Data.DataSet) containing the records</returns>
    ''' <remarks>
    ''' Throws an ApplicationException containing the tablename and the condition, plus the InnerException, if any database exception occurs.
    '''          Common InnerExceptions include SqlException and InvalidOperationException.
    ''' </remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                ) As clsDsPOSKit

        ' Dataset counterpart of GetDataTableLike: the same LIKE/equality rule, with the rows
        ' landing in the "POSKit" table of a clsDsPOSKit.
        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim param As SqlClient.SqlParameter
                Dim alsearchConditions As New List(Of String)

                ' Build SQL Statement; also validating query parameters

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then _
                      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                     param.ParameterName)
                    ' A String value gives LIKE with caller-supplied wildcards; any other value,
                    ' including Nothing, gives equality.
                    If TypeOf param.Value Is String Then
                        alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If alsearchConditions.Count > 0 Then
                    ' Conditions are joined with AND only, so every parameter must match; there is
                    ' no OR form.
                    strQuery &= " WHERE " & Join(alsearchConditions.ToArray, " AND ")
                End If

                ' Execute Query

                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds

                    cmdQuery.Parameters.AddRange(aspParams)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataSetLike = New clsDsPOSKit
                        daPOSKits.Fill(GetDataSetLike, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Dataset counterpart of GetDataTableLikeSort, with the WHERE clause built before the ORDER BY
    ''' is validated and appended.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                ) As clsDsPOSKit

        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim param As SqlClient.SqlParameter
                Dim alsearchConditions As New List(Of String)

                ' Build SQL Statement; also validating query parameters

                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then _
                      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                     param.ParameterName)
                    If TypeOf param.Value Is String Then
                        alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        alsearchConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If alsearchConditions.Count > 0 Then
                    strQuery &= " WHERE " & Join(alsearchConditions.ToArray, " AND ")
                End If
                ' A rejected sort expression surfaces to the caller wrapped in the general Catch's
                ' ApplicationException.
                ValidateOrderBy(strOrderBy)
                strQuery &= " ORDER BY " & strOrderBy

                ' Execute Query

                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds

                    cmdQuery.Parameters.AddRange(aspParams)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataSetLikeSort = New clsDsPOSKit
                        ' The order set by ORDER BY is the order of the rows in the dataset's
                        ' "POSKit" table.
                        daPOSKits.Fill(GetDataSetLikeSort, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a filled DataSet, filtered WHERE one primary key is equal to a value
    ''' </summary>
    ''' <param name="guidPOSKitID">Saved value for the primary key, to be used in filtering the query</param>
    ''' <returns>A filled clsDsPOSKit containing the records</returns>
    ''' <remarks>
    ''' Throws an ApplicationException containing the tablename and the condition, plus the InnerException, if any database exception occurs.
    '''          Common InnerExceptions include SqlException and InvalidOperationException.
    ''' </remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal guidPOSKitID As Guid _
                                ) As clsDsPOSKit

        ' Reads the rows for one POSKitID into a dataset; unlike the ParamArray overload, the
        ' filter column is fixed.
        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SQL Statement
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"

                ' Execute Query
                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds
                    ' The GUID is the only value sent; the query text stays constant.
                    cmdQuery.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataSet = New clsDsPOSKit
                        daPOSKits.Fill(GetDataSet, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

  
    ''' <summary>
    ''' Validates the sort text first, then orders the rows for one POSKitID.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
									 ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal guidPOSKitID As Guid _
                                ) As clsDsPOSKit

        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SQL Statement
                ValidateOrderBy(strOrderBy)
                ' strOrderBy has passed ValidateOrderBy by the time it is appended here.
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID ORDER BY " & strOrderBy

                ' Execute Query
                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds
                    cmdQuery.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetDataSetSort = New clsDsPOSKit
                        daPOSKits.Fill(GetDataSetSort, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

	#End Region
	
    #Region "get one record only"
	
    ''' <summary>
    ''' Returns a filled DataSet, filtered WHERE one primary key is equal to a value
    ''' </summary>
    ''' <param name="guidPOSKitID">Saved value for the primary key, to be used in filtering the query</param>
    ''' <returns>A filled clsDsPOSKit containing the one requested record</returns>
    ''' <remarks>
    ''' Throws an ApplicationException containing the tablename and the condition, plus the InnerException, if any database exception occurs.
    '''          Common InnerExceptions include SqlException and InvalidOperationException.
    ''' </remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal guidPOSKitID As Guid _
                                ) As clsDsPOSKit

        ' Same query, timeout and fill as GetDataSet by POSKitID; only the method name in the
        ' wrapped error message differs. Zero matching rows give an empty "POSKit" table rather
        ' than an exception, so a caller that needs exactly one record must check the row count
        ' itself.
        Using lo As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' Build SQL Statement
                strQuery = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"

                ' Execute Query
                Using cmdQuery As New SqlClient.SqlCommand(strQuery, scConnection)
                    cmdQuery.CommandTimeout = 5 ' seconds
                    ' Binding the GUID as a parameter keeps the query text identical for every ID.
                    cmdQuery.Parameters.AddWithValue("@POSKitID", guidPOSKitID)

                    Using daPOSKits As New SqlClient.SqlDataAdapter(cmdQuery)
                        GetRecord = New clsDsPOSKit
                        ' The row, if any, goes into the dataset's "POSKit" table, as in the other
                        ' dataset readers.
                        daPOSKits.Fill(GetRecord, "POSKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                lo.Exception(ex)
                Throw
            Catch ex As Exception
                lo.Exception(ex)
                ' The message names GetRecord, which lets a log distinguish this path from
                ' GetDataSet.
                Throw New ApplicationException("clsDbPOSKit.GetRecord: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region
End Class
